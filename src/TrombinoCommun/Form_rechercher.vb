Imports System.Data.OleDb

Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Recherche d'un élève par une partie de son nom, de son prénom ou de son numéro. L'élève
    ''' choisi est sélectionné dans les listes des classes et des élèves de la fenêtre principale.
    ''' </summary>
    Public Class Form_rechercher
        Inherits Form

#Region "DECLARATIONS"
        ''' <summary>
        ''' Fenêtre principale dont les listes reçoivent l'élève choisi
        ''' </summary>
        Private frm_principale As Form_principale

        ''' <summary>
        ''' Elèves trouvés, dans l'ordre de la liste des résultats
        ''' </summary>
        Public eleves_trouves As New Cl_Eleves

        Private WithEvents txt_recherche As New TextBox
        Private WithEvents lst_resultats As New ListBox
        Private WithEvents btn_rechercher As New Cl_Bouton
        Private WithEvents btn_selectionner As New Cl_Bouton
        Private WithEvents btn_annuler As New Cl_Bouton
#End Region

#Region "NEW"
        Public Sub New(ByVal frm_principale_param As Form_principale)
            Me.frm_principale = frm_principale_param

            Me.Name = "Form_rechercher"
            Me.Text = Cl_Commun.langue.get_texte("titreRechercher")
            Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
            Me.StartPosition = FormStartPosition.CenterParent
            Me.BackColor = Color.FromArgb(226, 239, 255)
            Me.ClientSize = New Size(420, 296)

            txt_recherche.SetBounds(8, 12, 236, 20)
            btn_rechercher.SetBounds(252, 10, 160, 26)
            lst_resultats.SetBounds(8, 44, 404, 206)
            btn_annuler.SetBounds(8, 260, 120, 26)
            btn_selectionner.SetBounds(292, 260, 120, 26)
            btn_rechercher.Texte = Cl_Commun.langue.get_texte("rechercherEleve")
            btn_selectionner.Texte = "OK"
            btn_annuler.Texte = Cl_Commun.langue.get_texte("annuler")
            For Each bouton As Cl_Bouton In {btn_rechercher, btn_selectionner, btn_annuler}
                bouton.initialiser()
            Next
            Me.Controls.AddRange({txt_recherche, btn_rechercher, lst_resultats, btn_annuler, btn_selectionner})
        End Sub
#End Region

#Region "EVENEMENTS"
        Private Sub btn_rechercher_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_rechercher.evenement_click
            afficher_resultats()
        End Sub

        Private Sub btn_selectionner_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_selectionner.evenement_click, lst_resultats.DoubleClick
            If lst_resultats.SelectedIndex >= 0 Then selectionner_eleve(eleves_trouves(lst_resultats.SelectedIndex))
        End Sub

        Private Sub btn_annuler_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_annuler.evenement_click
            Me.Close()
        End Sub

        ''' <summary>
        ''' Entrée lance la recherche depuis la zone de saisie et choisit l'élève depuis la liste ;
        ''' Echap ferme la fenêtre.
        ''' </summary>
        Private Sub touches_raccourci(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_recherche.KeyPress, lst_resultats.KeyPress
            If Asc(e.KeyChar) = Keys.Escape Then
                e.Handled = True
                Me.Close()
            ElseIf Asc(e.KeyChar) = Keys.Enter Then
                e.Handled = True
                If sender Is txt_recherche Then afficher_resultats() Else btn_selectionner_Click(sender, e)
            End If
        End Sub
#End Region

#Region "METHODES"
        ''' <summary>
        ''' Charge les élèves dont le nom, le prénom ou le numéro contient chaque mot du texte
        ''' (sans tenir compte de la casse), triés par classe, nom et prénom
        ''' </summary>
        Public Sub rechercher(ByVal texte As String)
            eleves_trouves.Clear()
            Dim conditions As New List(Of String)
            For Each mot As String In texte.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                conditions.Add("(nom LIKE ? OR prenom LIKE ? OR numero LIKE ?)")
            Next
            If conditions.Count = 0 Then Exit Sub
            Using commande As New OleDbCommand("SELECT * FROM eleves WHERE " & String.Join(" AND ", conditions) & " ORDER BY classe, nom, prenom;", Cl_Commun.base_eleve)
                For Each mot As String In texte.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                    For i As Integer = 1 To 3
                        commande.Parameters.AddWithValue("mot", "%" & mot & "%")
                    Next
                Next
                Using lecteur As OleDbDataReader = commande.ExecuteReader()
                    While lecteur.Read()
                        eleves_trouves.Add(New Cl_Eleve(lecteur))
                    End While
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Affiche les élèves trouvés ; un seul élève trouvé est sélectionné aussitôt
        ''' </summary>
        Private Sub afficher_resultats()
            Try
                rechercher(txt_recherche.Text.Trim())
                lst_resultats.Items.Clear()
                For Each eleve As Cl_Eleve In eleves_trouves
                    lst_resultats.Items.Add(eleve.nom & " " & eleve.prenom & " - " & If(eleve.classe = "", Cl_Eleve.pas_de_classe, eleve.classe) & " - " & eleve.numero)
                Next
                If eleves_trouves.Count = 0 Then
                    Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("aucunEleveTrouve"), "afficher_resultats", Me.Name)
                ElseIf eleves_trouves.Count = 1 Then
                    selectionner_eleve(eleves_trouves(0))
                Else
                    lst_resultats.SelectedIndex = 0
                    lst_resultats.Focus()
                End If
            Catch ex As Exception
                Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurChargementEleve"), ex.Message, "afficher_resultats", Me.Name, True)
            End Try
        End Sub

        ''' <summary>
        ''' Sélectionne la classe puis l'élève choisi dans la fenêtre principale et ferme la fenêtre
        ''' </summary>
        Public Sub selectionner_eleve(ByVal eleve As Cl_Eleve)
            Try
                frm_principale.get_objet_lst_classes().SelectedValue = If(eleve.classe = "", Cl_Eleve.pas_de_classe, eleve.classe)
                frm_principale.get_objet_lst_eleves().SelectedValue = eleve.num_auto
                Me.Close()
            Catch ex As Exception
                Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurChargementEleve"), ex.Message, "selectionner_eleve", Me.Name, True)
            End Try
        End Sub
#End Region

    End Class

End Namespace
