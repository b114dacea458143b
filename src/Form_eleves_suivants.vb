''' <summary>
''' Shows the names of the students who come after the one selected in the main form's student list,
''' up to Cl_Commun.nb_eleves_suivants of them. The main form given to the constructor is the only
''' data source. get_nb_eleves_a_afficher counts how many list items follow the selection.
''' afficher_noms_eleves_suivants writes those names into the label, and redimensionner_police sizes
''' the font from that same count and the window height. A user close only hides the window, so the
''' instance keeps its main form reference and the Public afficher_noms_eleves_suivants can refresh
''' it later.
''' </summary>
Public Class Form_eleves_suivants

    ''' <summary>
    ''' Set once by the constructor and used for every list read; while it is Nothing the count is 0
    ''' and the label stays empty.
    ''' </summary>
    Dim frm_principale As Form_principale

    Sub New(ByVal form_principale As Form_principale)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        frm_principale = form_principale
    End Sub

    Private Sub Form_eleves_suivants_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        charger_formulaire()
    End Sub

    Private Sub Form_eleves_suivants_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        touches_raccourci(e)
    End Sub

    Private Sub Form_eleves_suivants_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        redimensionner_police()
    End Sub

    ''' <summary>
    ''' WinForms also reports fermer's Me.Close call as UserClosing, so Escape hides the window too
    ''' instead of disposing it.
    ''' </summary>
    Private Sub Form_eleves_suivants_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        'on intercepte une demande de fermeture de l'utilisateur
        If e.CloseReason = CloseReason.UserClosing Then
            'on annule la demande de fermeture
            e.Cancel = True
            'on ferme la fenetre
            Me.Hide()
        End If
    End Sub

    Private Sub charger_formulaire()
        Try
            charger_libelles()
            afficher_noms_eleves_suivants()
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurChargementFenetre"), ex.Message, "charger_formulaire", Me.Name, True)
        End Try
    End Sub

    Private Sub fermer()
        Try
            Me.Close()
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurFermetureFenetre"), ex.Message, "fermer", Me.Name, True)
        End Try
    End Sub

    Private Sub touches_raccourci(ByVal touche As KeyPressEventArgs)
        Try
            ' KeyChar is compared by its character code with the Keys value, so code 27 (Escape)
            ' matches Keys.Escape.
            If Asc(touche.KeyChar) = Keys.Escape Then
                touche.Handled = True
                fermer()
            End If
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAccesToucheRaccourci"), ex.Message, "touches_raccourci", Me.Name, True)
        End Try
    End Sub

    Private Sub charger_libelles()
        ' Texte de la fenetre
        Me.Text = TrombinoCommun.Cl_Commun.langue.get_texte("sePreparent") & "..."
    End Sub

    Private Sub redimensionner_police()
        Try
            ' CLng rounds to the nearest integer, for example Height 367 gives 2. A height under
            ' 85 would give 0, and a zero size makes New Font throw, so the factor is at least 1.
            Dim facteur As Long = Math.Max(1, CLng(Me.Height / 170))
            ' This is the same count that afficher_noms_eleves_suivants displays, so the size
            ' follows the number of names listed.
            Dim nb_eleves As Integer = get_nb_eleves_a_afficher()
            ' Fewer names get a larger base size, from 19 for one name down to 14 for five, and 0
            ' or any other count falls to the Else and gets 14. With facteur 2 and three names the
            ' font is 32 points.
            If nb_eleves = 5 Then
                lbl_eleves_suivants.Font = New Font(lbl_eleves_suivants.Font.FontFamily, facteur * 14, lbl_eleves_suivants.Font.Style, GraphicsUnit.Point, CType(0, Byte))
            ElseIf nb_eleves = 4 Then
                lbl_eleves_suivants.Font = New Font(lbl_eleves_suivants.Font.FontFamily, facteur * 15, lbl_eleves_suivants.Font.Style, GraphicsUnit.Point, CType(0, Byte))
            ElseIf nb_eleves = 3 Then
                lbl_eleves_suivants.Font = New Font(lbl_eleves_suivants.Font.FontFamily, facteur * 16, lbl_eleves_suivants.Font.Style, GraphicsUnit.Point, CType(0, Byte))
            ElseIf nb_eleves = 2 Then
                lbl_eleves_suivants.Font = New Font(lbl_eleves_suivants.Font.FontFamily, facteur * 17, lbl_eleves_suivants.Font.Style, GraphicsUnit.Point, CType(0, Byte))
            ElseIf nb_eleves = 1 Then
                lbl_eleves_suivants.Font = New Font(lbl_eleves_suivants.Font.FontFamily, facteur * 19, lbl_eleves_suivants.Font.Style, GraphicsUnit.Point, CType(0, Byte))
            Else
                lbl_eleves_suivants.Font = New Font(lbl_eleves_suivants.Font.FontFamily, facteur * 14, lbl_eleves_suivants.Font.Style, GraphicsUnit.Point, CType(0, Byte))
            End If
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurRedimensionnementTaillePolice"), ex.Message, "redimensionner_police", Me.Name, True)
        End Try
    End Sub

    Private Function get_nb_eleves_a_afficher() As Integer
        Dim nb_eleves_a_afficher As Integer = 0
        Try
            If Not frm_principale Is Nothing Then
                If Not frm_principale.get_objet_lst_eleves() Is Nothing Then
                    ' This counts the items after the selected one and stops at the last index or
                    ' at the limit. For example, with 10 items and selection 7: 7<9 gives 1, 8<9
                    ' gives 2, then 9<9 stops, so the count is 2. Selecting the last item gives 0.
                    While (frm_principale.get_objet_lst_eleves.SelectedIndex + nb_eleves_a_afficher < frm_principale.get_objet_lst_eleves.Items.Count - 1) And (nb_eleves_a_afficher < Cl_Commun.nb_eleves_suivants)
                        nb_eleves_a_afficher += 1
                    End While
                End If
            End If
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurCompteNbEleves"), ex.Message, "get_nb_eleves_a_afficher", Me.Name, True)
        End Try
        Return nb_eleves_a_afficher
    End Function

    Public Sub afficher_noms_eleves_suivants()
        Try
            ' The label is cleared first so that a missing list or a zero count leaves no stale
            ' names.
            lbl_eleves_suivants.Text = String.Empty
            If Not frm_principale Is Nothing Then
                If Not frm_principale.get_objet_lst_eleves() Is Nothing Then
                    Dim nb_eleves_a_afficher As Integer = get_nb_eleves_a_afficher()
                    Dim eleve_courant As TrombinoCommun.Cl_Eleve
                    Dim i As Integer
                    For i = (frm_principale.get_objet_lst_eleves.SelectedIndex + 1) To (frm_principale.get_objet_lst_eleves.SelectedIndex + nb_eleves_a_afficher)
                        ' The fourth column of each item's row holds the Cl_Eleve object; if it
                        ' holds anything else, DirectCast throws and the error lands in the Catch.
                        eleve_courant = DirectCast(frm_principale.get_objet_lst_eleves.Items(i).row(3), TrombinoCommun.Cl_Eleve)
                        ' Each line is built as "nom (particule), prenom", with " (frère/soeur)"
                        ' added for siblings; the particule part is skipped when it is null or
                        ' empty.
                        lbl_eleves_suivants.Text &= eleve_courant.nom & IIf(Not String.IsNullOrEmpty(eleve_courant.particule), " (" & eleve_courant.particule & ")", String.Empty) & ", " & eleve_courant.prenom & IIf(eleve_courant.est_frere_soeur, " (frère/soeur)", String.Empty)
                        If i < (frm_principale.get_objet_lst_eleves.SelectedIndex + nb_eleves_a_afficher) Then
                            lbl_eleves_suivants.Text &= vbCrLf
                        End If
                    Next
                    ' After the loop, i is one past the last index shown, so this is true only
                    ' when more items remain beyond those listed. For example, with 10 items,
                    ' selection 2 and 5 names shown, i is 8, so "..." is added.
                    If i < frm_principale.get_objet_lst_eleves.Items.Count Then
                        lbl_eleves_suivants.Text &= "..."
                    End If

                    ' The caption is singular for 0 or 1 name and plural otherwise.
                    If nb_eleves_a_afficher <= 1 Then
                        lbl_se_prepare.Text = TrombinoCommun.Cl_Commun.langue.get_texte("sePrepare") & "..."
                    Else
                        lbl_se_prepare.Text = TrombinoCommun.Cl_Commun.langue.get_texte("sePreparent") & "..."
                    End If
                    ' The font size follows the number of names shown.
                    redimensionner_police()
                End If
            End If
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurChargementElevesPrepares"), ex.Message, "afficher_noms_eleves_suivants", Me.Name, True)
        End Try
    End Sub

End Class
