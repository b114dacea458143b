Imports TrombinoCommun

Public Class Form_importer
    Inherits Form

    Public nom_nouvelle_base As String = ""

    Public Sub New(ByVal chemin_fichier As String, ByVal p2 As Boolean, ByVal p3 As String)
        Throw New NotImplementedException("Pupil database: create, import, open, browse, transfer, statistics")
    End Sub

    Public Function est_importation_ok() As Boolean
        Return False
    End Function

#Region "Création de la base"
    ''' <summary>
    ''' Crée une base d'élèves vide (tables eleves et infos_etablissement, avec la ligne de l'établissement)
    ''' </summary>
    Public Shared Sub creer_base_eleve(ByVal nom_fichier As String, ByVal libelle As String, ByVal ville As String, ByVal annee_scolaire As String, ByVal code As String)
        Dim chaine_connexion As String = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & nom_fichier
        Dim catalogue As Object = CreateObject("ADOX.Catalog")
        catalogue.Create(chaine_connexion)
        Dim connexion As OleDb.OleDbConnection = Cl_Fonctions.ouvrir_connexion_access(nom_fichier)
        Try
            Cl_Fonctions.ExecuterSQL(connexion, "CREATE TABLE eleves (num_auto COUNTER PRIMARY KEY, numero TEXT(50), numero_ine TEXT(50), numero_photo MEMO, nom TEXT(255), particule MEMO, prenom TEXT(255), classe TEXT(255), est_frere_soeur YESNO, sexe_garcon YESNO, date_naissance TEXT(10), lieu_naissance TEXT(255), langue1 TEXT(255), langue2 TEXT(255), option1 TEXT(255), option2 TEXT(255), etablissement_origine TEXT(255), ville_origine TEXT(255), formation_origine TEXT(255), nom_responsable_legal TEXT(255), prenom_responsable_legal TEXT(255), csp_responsable_legal TEXT(255), adresse1_responsable_legal TEXT(255), adresse2_responsable_legal TEXT(255), code_postal_responsable_legal TEXT(10), ville_responsable_legal TEXT(255), tel_domicile_responsable_legal TEXT(50), tel_travail_responsable_legal TEXT(50), tel_portable_responsable_legal TEXT(50), regime TEXT(255), redouble YESNO);")
            Cl_Fonctions.ExecuterSQL(connexion, "CREATE TABLE infos_etablissement (id COUNTER PRIMARY KEY, libelle TEXT(255), ville TEXT(255), annee_scolaire TEXT(50), code MEMO);")
            Using commande As New OleDb.OleDbCommand("INSERT INTO infos_etablissement (libelle, ville, annee_scolaire, code) VALUES (?, ?, ?, ?);", connexion)
                commande.Parameters.AddWithValue("libelle", libelle)
                commande.Parameters.AddWithValue("ville", ville)
                commande.Parameters.AddWithValue("annee_scolaire", annee_scolaire)
                commande.Parameters.AddWithValue("code", code)
                commande.ExecuteNonQuery()
            End Using
        Finally
            connexion.Close()
        End Try
    End Sub
#End Region

End Class
