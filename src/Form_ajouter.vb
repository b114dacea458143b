Imports TrombinoCommun

''' <summary>
''' Saisie d'un nouvel élève (nom, prénom, numéro, classe). L'enregistrement vérifie les champs
''' comme Form_modifier, ajoute l'élève dans la base puis le sélectionne dans la fenêtre principale.
''' </summary>
Public Class Form_ajouter
    Inherits Form

#Region "DECLARATIONS"
    ''' <summary>
    ''' Fenêtre principale dont les listes montrent ensuite le nouvel élève
    ''' </summary>
    Private frm_principale As Form_principale

    ''' <summary>
    ''' Friend fields, visible to the rest of the assembly. Their order matches the label keys built
    ''' in New, so index i of the two arrays there pairs a caption with its input.
    ''' </summary>
    Friend txt_nom As New TextBox
    Friend txt_prenom As New TextBox
    Friend txt_numero As New TextBox
    Friend lst_classes As New ComboBox
    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind to each button's evenement_click event, not
    ''' to the standard Click.
    ''' </summary>
    Private WithEvents btn_generer_numero As New Cl_Bouton
    Private WithEvents btn_ajouter As New Cl_Bouton
    Private WithEvents btn_annuler As New Cl_Bouton
#End Region

#Region "NEW"
    Public Sub New(ByVal frm_principale_param As Form_principale)
        Me.frm_principale = frm_principale_param

        Me.Name = "Form_ajouter"
        Me.Text = Cl_Commun.langue.get_texte("titreajouterEleve")
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.StartPosition = FormStartPosition.CenterParent
        Me.BackColor = Color.FromArgb(226, 239, 255)
        Me.ClientSize = New Size(360, 230)

        ' Parallel arrays: index i gives the label key and its control, 40 pixels below the
        ' previous pair. For example, i = 2 (number) puts the label at y = 100 and a 100-wide box
        ' at y = 98, which leaves room for btn_generer_numero at x = 204, y = 96.
        Dim libelles As String() = {"nomLibelle", "prenomLibelle", "numeroLibelle", "classeLibelle"}
        Dim saisies As Control() = {txt_nom, txt_prenom, txt_numero, lst_classes}
        For i As Integer = 0 To 3
            Me.Controls.Add(New Label With {.Text = Cl_Commun.langue.get_texte(libelles(i)), .Location = New Point(8, 20 + 40 * i), .Size = New Size(84, 20), .BackColor = Color.Transparent})
            saisies(i).SetBounds(96, 18 + 40 * i, If(i = 2, 100, 232), 20)
            ' Every input shares one KeyPress handler, so Escape and Enter work from any field,
            ' including the class combo.
            AddHandler saisies(i).KeyPress, AddressOf touches_raccourci
        Next
        Me.Controls.AddRange(saisies)
        btn_generer_numero.SetBounds(204, 96, 124, 26)
        btn_annuler.SetBounds(24, 190, 130, 26)
        btn_ajouter.SetBounds(206, 190, 130, 26)
        btn_generer_numero.Texte = Cl_Commun.langue.get_texte("btnGenererNumero")
        btn_annuler.Texte = Cl_Commun.langue.get_texte("annuler")
        btn_ajouter.Texte = Cl_Commun.langue.get_texte("titreajouterEleve")
        For Each bouton As Cl_Bouton In {btn_generer_numero, btn_annuler, btn_ajouter}
            bouton.initialiser()
        Next
        Me.Controls.AddRange({btn_generer_numero, btn_annuler, btn_ajouter})

        ' Runs after frm_principale has been stored, because it copies the class currently shown
        ' in the main window.
        remplir_liste_classes()
    End Sub
#End Region

#Region "EVENEMENTS"
    Private Sub btn_generer_numero_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_generer_numero.evenement_click
        ' The generated number replaces whatever was typed. It is still checked against existing
        ' students when the student is saved.
        txt_numero.Text = Cl_Fonctions.generer_numero_eleve(Nothing)
    End Sub

    Private Sub btn_ajouter_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_ajouter.evenement_click
        ajouter_eleve()
    End Sub

    Private Sub btn_annuler_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn_annuler.evenement_click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Echap ferme la fenêtre, Entrée enregistre
    ''' </summary>
    Private Sub touches_raccourci(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' The typed character's code is compared with Keys values: Escape (27) and Enter (13)
        ' equal those characters' codes. Setting Handled keeps the character out of the control.
        If Asc(e.KeyChar) = Keys.Escape Then
            e.Handled = True
            Me.Close()
        ElseIf Asc(e.KeyChar) = Keys.Enter Then
            e.Handled = True
            ajouter_eleve()
        End If
    End Sub
#End Region

#Region "METHODES"
    ''' <summary>
    ''' Propose les classes de la base, la classe affichée dans la fenêtre principale étant choisie
    ''' </summary>
    Private Sub remplir_liste_classes()
        Try
            ' On failure the error is shown, and the combo keeps whatever was added before the
            ' exception.
            lst_classes.Items.AddRange(New Cl_Eleves().GetClasses(Cl_Commun.base_eleve, Nothing).ToArray())
            lst_classes.Text = frm_principale.get_objet_lst_classes().Text
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurExtractClasses"), ex.Message, "remplir_liste_classes", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Le premier champ obligatoire vide, ou un numéro déjà porté par un autre élève, arrête
    ''' l'ajout avec un message. Renvoie True si l'élève a été ajouté.
    ''' </summary>
    Public Function ajouter_eleve() As Boolean
        Try
            ' Checks run in field order, on trimmed text. The first failure shows its message and
            ' returns False, leaving the form open for correction.
            If Me.txt_nom.Text.Trim() = "" Then
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("saisirNomFamille"), "ajouter_eleve", Me.Name) : Return False
            ElseIf Me.txt_prenom.Text.Trim() = "" Then
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("saisirPrenom"), "ajouter_eleve", Me.Name) : Return False
            ElseIf Me.txt_numero.Text.Trim() = "" Then
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("saisirNumeroEleve"), "ajouter_eleve", Me.Name) : Return False
            ElseIf Me.lst_classes.Text.Trim() = "" Or Me.lst_classes.Text = Cl_Eleve.pas_de_classe Then
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("saisirClasse"), "ajouter_eleve", Me.Name) : Return False
            End If

            Dim eleve As New Cl_Eleve
            ' Charger is used as an existence test: num_auto > 0 means a record already carries
            ' this number. Otherwise the same object is filled and inserted, and its num_auto is
            ' then used to select the new row.
            eleve.Charger(Me.txt_numero.Text.Trim(), Cl_Commun.base_eleve)
            If eleve.num_auto > 0 Then
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("numeroEleveDejaExistantTitre"), "ajouter_eleve", Me.Name) : Return False
            End If

            eleve.nom = Me.txt_nom.Text.Trim()
            eleve.prenom = Me.txt_prenom.Text.Trim()
            eleve.numero = Me.txt_numero.Text.Trim()
            eleve.classe = Me.lst_classes.Text.Trim()
            eleve.Inserer()

            ' La liste des classes est reconstruite (la classe peut être nouvelle) avant de
            ' sélectionner la classe puis l'élève ajouté.
            Me.frm_principale.remplir_liste_classes()
            ' The class is set before SelectedValue so that the student list shows the new
            ' student's class when num_auto is matched.
            Me.frm_principale.get_objet_lst_classes().Text = eleve.classe
            Me.frm_principale.get_objet_lst_eleves().SelectedValue = eleve.num_auto
            ' The form closes only after a successful insert. An exception is reported and leaves
            ' it open with False returned.
            Me.Close()
            Return True
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurAjoutEleve"), ex.Message, "ajouter_eleve", Me.Name, True)
            Return False
        End Try
    End Function
#End Region

End Class
