Imports System.Data.OleDb

Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Liste d'élèves chargée de la base. Chaque chargement remplace le contenu de la liste.
    ''' </summary>
    Public Class Cl_Eleves
        Inherits List(Of Cl_Eleve)

#Region "Chargements"
        ''' <summary>
        ''' Charge les élèves des classes données (toutes les classes si la liste est vide)
        ''' </summary>
        Public Sub ChargerElevesClasses(ByVal noms_classes As List(Of String), ByVal connexion As OleDbConnection, ByVal tri1 As Cl_Eleve.champ, ByVal tri2 As Cl_Eleve.champ, ByVal tri3 As Cl_Eleve.champ, Optional ByVal tri4 As Cl_Eleve.champ = Cl_Eleve.champ.AUCUN)
            ' Conditions are joined with OR, and the values are bound in order to the '?'
            ' placeholders. The no-class label adds a condition but no value, so valeurs stays
            ' aligned with the placeholders. For example, {"6A", pas_de_classe} gives " WHERE
            ' classe = ? OR classe IS NULL OR classe = ''" with the single value "6A".
            Dim conditions As New List(Of String)
            Dim valeurs As New List(Of Object)
            For Each nom_classe As String In noms_classes
                If nom_classe = Cl_Eleve.pas_de_classe Then
                    conditions.Add("classe IS NULL OR classe = ''")
                Else
                    conditions.Add("classe = ?")
                    valeurs.Add(nom_classe)
                End If
            Next
            ' An empty list gives no WHERE clause, so every student is loaded.
            charger(If(conditions.Count = 0, "", " WHERE " & String.Join(" OR ", conditions)), valeurs, connexion, {tri1, tri2, tri3, tri4})
        End Sub

        ''' <summary>
        ''' Charge les élèves d'une classe
        ''' </summary>
        Public Sub ChargerElevesClasse(ByVal nom_classe As String, ByVal connexion As OleDbConnection, ByVal tri1 As Cl_Eleve.champ, ByVal tri2 As Cl_Eleve.champ, Optional ByVal tri3 As Cl_Eleve.champ = Cl_Eleve.champ.AUCUN, Optional ByVal tri4 As Cl_Eleve.champ = Cl_Eleve.champ.AUCUN)
            ' Passing Cl_Eleve.pas_de_classe here loads the students who have no class.
            ChargerElevesClasses(New List(Of String) From {nom_classe}, connexion, tri1, tri2, tri3, tri4)
        End Sub

        ''' <summary>
        ''' Charge les élèves qui partagent leurs nom et prénom avec un autre élève
        ''' </summary>
        Public Sub ChargerElevesHomonymes(ByVal connexion As OleDbConnection, ByVal tri1 As Cl_Eleve.champ, ByVal tri2 As Cl_Eleve.champ, ByVal tri3 As Cl_Eleve.champ, ByVal tri4 As Cl_Eleve.champ)
            ' The correlated subquery needs another row (a different num_auto) with the same nom
            ' and prenom. A row that is null in either column never matches, because = on null is
            ' not true. No parameters are needed.
            charger(" WHERE EXISTS (SELECT 1 FROM eleves AS autre WHERE autre.num_auto <> eleves.num_auto AND autre.nom = eleves.nom AND autre.prenom = eleves.prenom)", New List(Of Object), connexion, {tri1, tri2, tri3, tri4})
        End Sub

        Private Sub charger(ByVal condition As String, ByVal valeurs As List(Of Object), ByVal connexion As OleDbConnection, ByVal tris As Cl_Eleve.champ())
            ' The list is emptied first, so each load replaces the previous contents.
            Clear()
            Dim colonnes_tri As New List(Of String)
            ' Sort fields become columns in order. Fields with no column are skipped, and repeats
            ' are dropped. For example, nom followed by nom_famille both map to "nom", which is
            ' kept once.
            For Each tri As Cl_Eleve.champ In tris
                Dim colonne As String = get_colonne_tri(tri)
                If colonne <> "" AndAlso Not colonnes_tri.Contains(colonne) Then
                    colonnes_tri.Add(colonne)
                End If
            Next
            ' num_auto always ends the sort. It breaks ties between equal rows and keeps ORDER BY
            ' valid when every field is AUCUN, which gives "ORDER BY num_auto".
            colonnes_tri.Add("num_auto")
            Using commande As New OleDbCommand("SELECT * FROM eleves" & condition & " ORDER BY " & String.Join(", ", colonnes_tri) & ";", connexion)
                For Each valeur As Object In valeurs
                    ' OleDb binds '?' placeholders by position, so the shared name "classe" does
                    ' not matter; only the order of valeurs does.
                    commande.Parameters.AddWithValue("classe", valeur)
                Next
                Using lecteur As OleDbDataReader = commande.ExecuteReader()
                    While lecteur.Read()
                        ' The reader constructor assigns each column to the field of the same
                        ' name, so SELECT * fills the student.
                        Add(New Cl_Eleve(lecteur))
                    End While
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Colonne de la table eleves d'un champ de tri ("" si le champ ne trie pas)
        ''' </summary>
        Private Shared Function get_colonne_tri(ByVal tri As Cl_Eleve.champ) As String
            ' nom_famille sorts on the same column as nom. AUCUN, plage_matin and emploi_du_temps
            ' fall to "" and add no sort column.
            Select Case tri
                Case Cl_Eleve.champ.nom, Cl_Eleve.champ.nom_famille
                    Return "nom"
                Case Cl_Eleve.champ.prenom
                    Return "prenom"
                Case Cl_Eleve.champ.classe
                    Return "classe"
                Case Cl_Eleve.champ.statut
                    Return "est_frere_soeur"
                Case Cl_Eleve.champ.particule
                    Return "particule"
                Case Cl_Eleve.champ.idnatio
                    Return "numero_ine"
                Case Else
                    Return ""
            End Select
        End Function
#End Region

#Region "Classes"
        ''' <summary>
        ''' Liste triée des classes ; les élèves sans classe y figurent sous Cl_Eleve.pas_de_classe
        ''' </summary>
        Public Function GetClasses(ByVal connexion As OleDbConnection, ByVal exclure As Object) As List(Of String)
            Dim classes As New List(Of String)
            Using commande As New OleDbCommand("SELECT DISTINCT classe FROM eleves ORDER BY classe;", connexion)
                Using lecteur As OleDbDataReader = commande.ExecuteReader()
                    While lecteur.Read()
                        ' A null class is read as "" so that it is treated the same as an empty
                        ' class.
                        Dim classe As String = If(IsDBNull(lecteur.Item(0)), "", CStr(lecteur.Item(0)))
                        If classe = "" Then
                            classe = Cl_Eleve.pas_de_classe
                        End If
                        ' Null and '' both become the no-class label, which can appear twice in
                        ' the result set. The Contains test keeps a single entry, placed where the
                        ' first of them sorts.
                        If Not classes.Contains(classe) Then
                            classes.Add(classe)
                        End If
                    End While
                End Using
            End Using
            Return classes
        End Function

        ''' <summary>
        ''' Prénom générique suivant d'une classe : NN suivant le plus grand prénom numérique des
        ''' élèves de la classe qui portent ce nom générique
        ''' </summary>
        Public Shared Function get_prochain_numero_eleve_generique(ByVal nom_classe As String, ByVal nom As String) As String
            ' The whole class is scanned, and only students whose nom matches exactly and whose
            ' prenom parses as an integer count. For example, prenoms "01", "07" and "abc" give 7,
            ' so the result is "08". With no match the result is "01".
            Dim plus_grand As Integer = 0
            Dim eleves As New Cl_Eleves
            eleves.ChargerElevesClasse(nom_classe, Cl_Commun.base_eleve, Cl_Eleve.champ.AUCUN, Cl_Eleve.champ.AUCUN)
            For Each eleve As Cl_Eleve In eleves
                Dim numero As Integer
                If eleve.nom = nom AndAlso Integer.TryParse(eleve.prenom, numero) Then
                    plus_grand = Math.Max(plus_grand, numero)
                End If
            Next
            ' The format "00" pads to two digits as a minimum width, so 99 followed by one gives
            ' "100".
            Return (plus_grand + 1).ToString("00")
        End Function
#End Region

    End Class

End Namespace
