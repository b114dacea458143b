Imports System.Data.OleDb

Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Informations de l'établissement de la base ouverte (nom, ville, année scolaire, code) :
    ''' la ligne de infos_etablissement est affichée puis enregistrée.
    ''' </summary>
    Public Class Form_etablissement
        Inherits Form

#Region "DECLARATIONS"
        ''' <summary>
        ''' These fields are Friend, so other code in the assembly can read or fill these fields
        ''' directly.
        ''' </summary>
        Friend txt_libelle As New TextBox
        Friend txt_ville As New TextBox
        Friend txt_annee_scolaire As New TextBox
        Friend txt_code As New TextBox
        ''' <summary>
        ''' These Cl_Bouton controls raise evenement_click rather than Click, which is why the
        ''' handlers below are attached to that event.
        ''' </summary>
        Private WithEvents btn_enregistrer As New Cl_Bouton
        Private WithEvents btn_annuler As New Cl_Bouton
#End Region

#Region "NEW"
        Public Sub New()
            Me.Name = "Form_etablissement"
            Me.Text = Cl_Commun.langue.get_texte("informationsEtablissement")
            Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
            Me.StartPosition = FormStartPosition.CenterParent
            Me.BackColor = Color.FromArgb(226, 239, 255)
            Me.ClientSize = New Size(400, 210)

            ' The label keys and the text boxes are parallel arrays. Row i sits 40 pixels below
            ' row i-1: for i = 3 the label is at y 140 and the box at y 138.
            Dim libelles As String() = {"etablissementScolaire", "villeLibelle", "anneeScolaire", "codeEtablissementLibelle"}
            Dim saisies As TextBox() = {txt_libelle, txt_ville, txt_annee_scolaire, txt_code}
            For i As Integer = 0 To 3
                Me.Controls.Add(New Label With {.Text = Cl_Commun.langue.get_texte(libelles(i)), .Location = New Point(8, 20 + 40 * i), .Size = New Size(124, 20), .BackColor = Color.Transparent})
                saisies(i).SetBounds(136, 18 + 40 * i, 256, 20)
            Next
            ' The text boxes are added in one batch after they are placed. The labels were added
            ' inside the loop.
            Me.Controls.AddRange(saisies)
            btn_annuler.SetBounds(40, 172, 120, 26)
            btn_enregistrer.SetBounds(240, 172, 120, 26)
            btn_annuler.Texte = Cl_Commun.langue.get_texte("annuler")
            btn_enregistrer.Texte = Cl_Commun.langue.get_texte("btnEnregistrer")
            ' The button text is set before initialiser is called on each button.
            btn_annuler.initialiser()
            btn_enregistrer.initialiser()
            Me.Controls.AddRange({btn_annuler, btn_enregistrer})

            ' The data is loaded last, once every text box exists, so it fills controls that are
            ' already on the form.
            charger_informations()
        End Sub
#End Region

#Region "EVENEMENTS"
        ''' <summary>
        ''' The form closes after saving even if the save fails. The failure is reported inside
        ''' enregistrer_informations.
        ''' </summary>
        Private Sub btn_enregistrer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_enregistrer.evenement_click
            enregistrer_informations()
            Me.Close()
        End Sub

        Private Sub btn_annuler_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_annuler.evenement_click
            Me.Close()
        End Sub
#End Region

#Region "METHODES"
        ''' <summary>
        ''' Remplit les zones avec la ligne de l'établissement (le code n'existe que dans les bases
        ''' qui ont la colonne code)
        ''' </summary>
        Private Sub charger_informations()
            Try
                ' The table is read as a single row of settings.
                Using lecteur As OleDbDataReader = Cl_Fonctions.ExecuterSQLRetour(Cl_Commun.base_eleve, "SELECT * FROM infos_etablissement;", True)
                    ' Only the first row is used. If the table is empty, every box stays blank.
                    If lecteur.Read() Then
                        txt_libelle.Text = lecteur("libelle").ToString()
                        txt_ville.Text = lecteur("ville").ToString()
                        txt_annee_scolaire.Text = lecteur("annee_scolaire").ToString()
                        ' The query is SELECT *, so the base columns number four. A fifth column
                        ' means the code column is present, and only then is it read.
                        If lecteur.FieldCount >= 5 Then txt_code.Text = lecteur("code").ToString()
                    End If
                End Using
            Catch ex As Exception
                ' On a read error, the message is shown and the boxes keep whatever was read
                ' before the failure.
                Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurLectureNomEtablissement"), ex.Message, "charger_informations", Me.Name, True)
            End Try
        End Sub

        ''' <summary>
        ''' Enregistre les zones dans la ligne de l'établissement
        ''' </summary>
        Public Sub enregistrer_informations()
            Try
                ' The UPDATE has no WHERE clause, so it rewrites every row of infos_etablissement.
                ' OleDb matches the ? placeholders by position, not by name, so the Add calls must
                ' stay in the same order as the columns in the SQL.
                Using commande As New OleDbCommand("UPDATE infos_etablissement SET libelle = ?, ville = ?, annee_scolaire = ?, code = ?;", Cl_Commun.base_eleve)
                    ' Values are trimmed, so leading or trailing spaces typed by the user are not
                    ' stored.
                    commande.Parameters.AddWithValue("libelle", txt_libelle.Text.Trim())
                    commande.Parameters.AddWithValue("ville", txt_ville.Text.Trim())
                    commande.Parameters.AddWithValue("annee_scolaire", txt_annee_scolaire.Text.Trim())
                    commande.Parameters.AddWithValue("code", txt_code.Text.Trim())
                    commande.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurEnregistrementEtablissement"), ex.Message, "enregistrer_informations", Me.Name, True)
            End Try
        End Sub
#End Region

    End Class

End Namespace
