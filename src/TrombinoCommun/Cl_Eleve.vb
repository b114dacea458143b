Imports System.Data.OleDb

Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Un élève (une ligne de la table eleves) et ses fichiers photo.
    ''' Les photos d'un élève sont [base]\photos\[numero]-[index]_[type].jpg ;
    ''' un index inférieur à 1 désigne la photo principale (index 1).
    ''' </summary>
    Public Class Cl_Eleve

        ''' <summary>
        ''' Champs de tri des chargements d'élèves
        ''' </summary>
        Public Enum champ
            AUCUN = 0
            nom = 1
            prenom = 2
            classe = 3
            statut = 4
            nom_famille = 5
            particule = 6
            plage_matin = 7
            emploi_du_temps = 8
            idnatio = 9
        End Enum

#Region "Declaration des variables"
        ''' <summary>
        ''' Libellés affichés pour un élève sans classe et un élève sans numéro (fixés au démarrage selon la langue)
        ''' </summary>
        Public Shared pas_de_classe As String = "[Pas de classe]"
        Public Shared pas_de_numero_debut As String = "[Pas de numéro "
        Public Shared toutes_les_classes As String = "Toutes les classes"

        Public num_auto As Long = 0
        Public numero As String = ""
        Public numero_ine As String = ""
        Public numero_photo As String = ""
        Public nom As String = ""
        Public particule As String = ""
        Public prenom As String = ""
        Public classe As String = ""
        Public est_frere_soeur As Boolean = False
        Public sexe_garcon As Boolean = False
        Public date_naissance As String = ""
        Public lieu_naissance As String = ""
        Public langue1 As String = ""
        Public langue2 As String = ""
        Public option1 As String = ""
        Public option2 As String = ""
        Public etablissement_origine As String = ""
        Public ville_origine As String = ""
        Public formation_origine As String = ""
        Public nom_responsable_legal As String = ""
        Public prenom_responsable_legal As String = ""
        Public csp_responsable_legal As String = ""
        Public adresse1_responsable_legal As String = ""
        Public adresse2_responsable_legal As String = ""
        Public code_postal_responsable_legal As String = ""
        Public ville_responsable_legal As String = ""
        Public tel_domicile_responsable_legal As String = ""
        Public tel_travail_responsable_legal As String = ""
        Public tel_portable_responsable_legal As String = ""
        Public regime As String = ""
        Public redouble As Boolean = False

        ''' <summary>
        ''' Colonnes de la table eleves, dans l'ordre du constructeur complet
        ''' </summary>
        Friend Shared ReadOnly colonnes As String() = {"num_auto", "numero", "numero_ine", "numero_photo", "nom", "particule", "prenom", "classe", "est_frere_soeur", "sexe_garcon", "date_naissance", "lieu_naissance", "langue1", "langue2", "option1", "option2", "etablissement_origine", "ville_origine", "formation_origine", "nom_responsable_legal", "prenom_responsable_legal", "csp_responsable_legal", "adresse1_responsable_legal", "adresse2_responsable_legal", "code_postal_responsable_legal", "ville_responsable_legal", "tel_domicile_responsable_legal", "tel_travail_responsable_legal", "tel_portable_responsable_legal", "regime", "redouble"}
#End Region

#Region "Constructeurs"
        Public Sub New()
        End Sub

        Public Sub New(ByVal num_auto As Long, ByVal numero As String, ByVal numero_ine As String, ByVal numero_photo As String, ByVal nom As String, ByVal particule As String, ByVal prenom As String, ByVal classe As String, ByVal est_frere_soeur As Boolean, ByVal sexe_garcon As Boolean, ByVal date_naissance As String, ByVal lieu_naissance As String, ByVal langue1 As String, ByVal langue2 As String, ByVal option1 As String, ByVal option2 As String, ByVal etablissement_origine As String, ByVal ville_origine As String, ByVal formation_origine As String, ByVal nom_responsable_legal As String, ByVal prenom_responsable_legal As String, ByVal csp_responsable_legal As String, ByVal adresse1_responsable_legal As String, ByVal adresse2_responsable_legal As String, ByVal code_postal_responsable_legal As String, ByVal ville_responsable_legal As String, ByVal tel_domicile_responsable_legal As String, ByVal tel_travail_responsable_legal As String, ByVal tel_portable_responsable_legal As String, ByVal regime As String, ByVal redouble As Boolean)
            Dim valeurs As Object() = {num_auto, numero, numero_ine, numero_photo, nom, particule, prenom, classe, est_frere_soeur, sexe_garcon, date_naissance, lieu_naissance, langue1, langue2, option1, option2, etablissement_origine, ville_origine, formation_origine, nom_responsable_legal, prenom_responsable_legal, csp_responsable_legal, adresse1_responsable_legal, adresse2_responsable_legal, code_postal_responsable_legal, ville_responsable_legal, tel_domicile_responsable_legal, tel_travail_responsable_legal, tel_portable_responsable_legal, regime, redouble}
            For i As Integer = 0 To colonnes.Length - 1
                affecter(colonnes(i), valeurs(i))
            Next
        End Sub

        ''' <summary>
        ''' Crée l'élève de la ligne en cours d'un lecteur de la table eleves
        ''' </summary>
        Friend Sub New(ByVal lecteur As OleDbDataReader)
            For i As Integer = 0 To lecteur.FieldCount - 1
                affecter(lecteur.GetName(i), lecteur.Item(i))
            Next
        End Sub

        ''' <summary>
        ''' Affecte une colonne ; une valeur nulle garde la valeur par défaut
        ''' </summary>
        Private Sub affecter(ByVal colonne As String, ByVal valeur As Object)
            Dim champ_eleve As Reflection.FieldInfo = GetType(Cl_Eleve).GetField(colonne)
            If champ_eleve Is Nothing OrElse valeur Is Nothing OrElse IsDBNull(valeur) Then
                Return
            End If
            champ_eleve.SetValue(Me, Convert.ChangeType(valeur, champ_eleve.FieldType))
        End Sub
#End Region

#Region "Base de données"
        ''' <summary>
        ''' Charge l'élève qui porte ce numéro ; num_auto reste 0 s'il n'existe pas
        ''' </summary>
        Public Sub Charger(ByVal numero As String, ByVal connexion As OleDbConnection)
            Using commande As New OleDbCommand("SELECT * FROM eleves WHERE numero = ?;", connexion)
                commande.Parameters.AddWithValue("numero", numero)
                Using lecteur As OleDbDataReader = commande.ExecuteReader()
                    If lecteur.Read() Then
                        For i As Integer = 0 To lecteur.FieldCount - 1
                            affecter(lecteur.GetName(i), lecteur.Item(i))
                        Next
                    End If
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Ajoute l'élève dans la base (la base ouverte si aucune n'est donnée) et relit son num_auto
        ''' </summary>
        Public Sub Inserer(Optional ByVal connexion As OleDbConnection = Nothing)
            If connexion Is Nothing Then
                connexion = Cl_Commun.base_eleve
            End If
            Dim noms As New List(Of String)(colonnes.Skip(1))
            Using commande As New OleDbCommand("INSERT INTO eleves (" & String.Join(", ", noms) & ") VALUES (" & String.Join(", ", noms.Select(Function(n) "?")) & ");", connexion)
                For Each colonne As String In noms
                    commande.Parameters.AddWithValue(colonne, GetType(Cl_Eleve).GetField(colonne).GetValue(Me))
                Next
                commande.ExecuteNonQuery()
            End Using
            Using commande As New OleDbCommand("SELECT MAX(num_auto) FROM eleves;", connexion)
                num_auto = CLng(commande.ExecuteScalar())
            End Using
        End Sub
#End Region

#Region "Photos"
        ''' <summary>
        ''' Chemin d'une photo de l'élève
        ''' </summary>
        Public Function get_chemin_photo(ByVal type_photo As Cl_Commun.TypePhoto, ByVal index_photo As Integer) As String
            Throw New NotImplementedException("Photos of a pupil: display, delete, absent, best photo, rotate, zoom, histogram, class photo, folder import, photo export")
        End Function

        Public Function get_chemin_photo_classe(ByVal type_photo As Cl_Commun.TypePhoto) As String
            Throw New NotImplementedException("Photos of a pupil: display, delete, absent, best photo, rotate, zoom, histogram, class photo, folder import, photo export")
        End Function

        ''' <summary>
        ''' Répertoire des photos nominatives de la classe de l'élève ([base]\nominatives\[classe]\)
        ''' </summary>
        Public ReadOnly Property repertoire_photo_nominative As String
            Get
                Return Cl_InfosApplication.repertoire_en_cours & Cl_Commun.repertoire_photos_nominatives & Cl_Fonctions.enlever_caracteres_speciaux(classe) & "\"
            End Get
        End Property

        ''' <summary>
        ''' Photo nominative de l'élève : [Nom] [Prenom].jpg, puis [Nom] [Prenom]-[index].jpg au-delà de la première
        ''' </summary>
        Public Function get_chemin_photo_nominative(ByVal index_photo As Integer) As String
            Return repertoire_photo_nominative & Cl_Fonctions.enlever_caracteres_speciaux(nom & " " & prenom) & If(index_photo > 1, "-" & index_photo, "") & Cl_Commun.extension_photos
        End Function

        Public Function get_nb_photos(ByVal type_photo As Cl_Commun.TypePhoto) As Integer
            Throw New NotImplementedException("Photos of a pupil: display, delete, absent, best photo, rotate, zoom, histogram, class photo, folder import, photo export")
        End Function

        Public Function photo_existe(ByVal index_photo As Integer, ByVal type_photo As Cl_Commun.TypePhoto) As Boolean
            Throw New NotImplementedException("Photos of a pupil: display, delete, absent, best photo, rotate, zoom, histogram, class photo, folder import, photo export")
        End Function

        Public Function get_toutes_photos(ByVal type_photo As Cl_Commun.TypePhoto) As ArrayList
            Throw New NotImplementedException("Photos of a pupil: display, delete, absent, best photo, rotate, zoom, histogram, class photo, folder import, photo export")
        End Function

        Public Sub supprimer_photos(ByVal type_photo As Cl_Commun.TypePhoto)
            Throw New NotImplementedException("Photos of a pupil: display, delete, absent, best photo, rotate, zoom, histogram, class photo, folder import, photo export")
        End Sub

        Public Sub renommer_photos(ByVal nouvel_eleve As Cl_Eleve)
            Throw New NotImplementedException("Photos of a pupil: display, delete, absent, best photo, rotate, zoom, histogram, class photo, folder import, photo export")
        End Sub
#End Region

    End Class

End Namespace
