' Lets the user edit an existing student's name, first name, number, class, INE number and birth
' date, and writes those fields back to the eleves table of the shared student database. On load,
' the form initialises its buttons, sets localized labels, fills the class list from the database
' and copies the student's current values into the controls, in that order. Saving validates the
' input and builds a separate copy of the student so old and new values can be compared. It can
' then overwrite another student holding the new number, move and rename photo files, run the
' UPDATE and refresh the main form's class and student lists. Escape and Enter in the main entry
' controls act as cancel and save.
Imports System.IO

Public Class Form_modifier

    '****************************************************************************************
    '*****************************DECLARATIONS***********************************************
    '****************************************************************************************
#Region "DECLARATIONS"

    'Eleve(s) à modifier
    Private eleve_modifie As TrombinoCommun.Cl_Eleve

    ''' <summary>
    ''' Main form whose class list and selected student are refreshed after a save so they reflect
    ''' the edited values.
    ''' </summary>
    Private frm_principale As Form_principale

#End Region

    '****************************************************************************************
    '***********************************NEW**************************************************
    '****************************************************************************************
#Region "NEW"
    ''' <summary>
    ''' Stores the student to edit and the main form. The student object is read to pre-fill the
    ''' controls and as the source of the old number, class and photo paths during saving; it is
    ''' also the object on which the photo rename is called after the update.
    ''' </summary>
    Public Sub New(ByVal un_eleve As TrombinoCommun.Cl_Eleve, ByRef frm_principale_param As Form_principale)

        ' Appel requis par le concepteur.
        InitializeComponent()

        ' Ajouter une initialisation quelconque après l'appel InitializeComponent().

        Me.eleve_modifie = un_eleve
        Me.frm_principale = frm_principale_param
    End Sub
#End Region

    '****************************************************************************************
    '***************************************EVENEMENTS***************************************
    '****************************************************************************************

#Region "EVENEMENTS"

    ''' <summary>
    ''' Loading is delegated to charger_formulaire, whose own try/catch reports any failure.
    ''' </summary>
    Private Sub Form_modifier_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        charger_formulaire()
    End Sub

    ''' <summary>
    ''' Only fills the number text box; nothing is written to the database until the save button or
    ''' Enter is used.
    ''' </summary>
    Private Sub btn_generer_numero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_generer_numero.evenement_click
        remplir_nouveau_numero_eleve()
    End Sub

    Private Sub btn_modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_modifier.evenement_click
        modifier_eleve()
    End Sub

    Private Sub btn_annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_annuler.evenement_click
        annuler()
    End Sub

    ''' <summary>
    ''' These four controls send each key press to touches_raccourci, so Escape and Enter act as
    ''' cancel and save only while focus is in one of them; the INE and birth date boxes have no
    ''' such handler.
    ''' </summary>
    Private Sub txt_nom_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_nom.KeyPress
        touches_raccourci(e)
    End Sub

    Private Sub txt_numero_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_numero.KeyPress
        touches_raccourci(e)
    End Sub

    Private Sub txt_prenom_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_prenom.KeyPress
        touches_raccourci(e)
    End Sub

    Private Sub lst_classes_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles lst_classes.KeyPress
        touches_raccourci(e)
    End Sub
#End Region

    '****************************************************************************************
    '***************************************METHODES*****************************************
    '****************************************************************************************
#Region "METHODES"
    ''' <summary>
    ''' Order matters: remplir_liste_classes must bind the class list before charger_eleve sets
    ''' SelectedValue, otherwise the student's class cannot be selected. charger_libelles has no
    ''' handler of its own, so a failure there lands in this catch and the remaining steps are
    ''' skipped.
    ''' </summary>
    Private Sub charger_formulaire()
        Try

            btn_generer_numero.initialiser()
            btn_annuler.initialiser()
            btn_modifier.initialiser()

            charger_libelles()
            remplir_liste_classes()
            charger_eleve()

        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurChargementFenetre"), ex.Message, "charger_formulaire", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Closing is wrapped so that a failure while closing is reported through the shared error
    ''' dialog instead of being raised.
    ''' </summary>
    Private Sub annuler()
        Try
            Me.Close()
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurFermetureFenetre"), ex.Message, "annuler", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' The generator is called with Nothing and its result replaces whatever is typed; the value
    ''' still goes through the existing-number check in modifier_eleve when saved.
    ''' </summary>
    Private Sub remplir_nouveau_numero_eleve()
        Try
            Me.txt_numero.Text = TrombinoCommun.Cl_Fonctions.generer_numero_eleve(Nothing)

        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurRemplissageNouveauNumeroEleve"), ex.Message, "remplir_nouveau_numero_eleve", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Required fields are checked in the order name, first name, number, class, stopping at the
    ''' first empty one with an information message; the placeholder pas_de_classe counts as no
    ''' class.
    ''' </summary>
    Private Sub modifier_eleve()
        Try
            If Me.txt_nom.Text = "" Then
                TrombinoCommun.Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("saisirNomFamille"), "modifier_eleve", Me.Name) : Exit Sub
            ElseIf Me.txt_prenom.Text = "" Then
                TrombinoCommun.Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("saisirPrenom"), "modifier_eleve", Me.Name) : Exit Sub
            ElseIf Me.txt_numero.Text = "" Then
                TrombinoCommun.Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("saisirNumeroEleve"), "modifier_eleve", Me.Name) : Exit Sub
            ElseIf Me.lst_classes.Text = "" Then
                TrombinoCommun.Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("saisirClasse"), "modifier_eleve", Me.Name) : Exit Sub
            ElseIf Me.lst_classes.Text = TrombinoCommun.Cl_Eleve.pas_de_classe Then
                TrombinoCommun.Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("saisirClasse"), "modifier_eleve", Me.Name) : Exit Sub
            End If

            Dim sql As String
            ' ok_maj stays True unless the user picks the second button in the duplicate-number
            ' dialog; even then the main form is refreshed and this form closes, just without the
            ' update.
            Dim ok_maj As Boolean = True

            ' A new object is built from every field of eleve_modifie so the form's edits go into
            ' the copy, while eleve_modifie keeps the old number, class and photo paths needed for
            ' the duplicate check, the photo move and the rename below.
            Dim eleve As New TrombinoCommun.Cl_Eleve(eleve_modifie.num_auto, eleve_modifie.numero, eleve_modifie.numero_ine, eleve_modifie.numero_photo, eleve_modifie.nom, eleve_modifie.particule, eleve_modifie.prenom, eleve_modifie.classe, eleve_modifie.est_frere_soeur, eleve_modifie.sexe_garcon, eleve_modifie.date_naissance, eleve_modifie.lieu_naissance, eleve_modifie.langue1, eleve_modifie.langue2, eleve_modifie.option1, eleve_modifie.option2, eleve_modifie.etablissement_origine, eleve_modifie.ville_origine, eleve_modifie.formation_origine, eleve_modifie.nom_responsable_legal, eleve_modifie.prenom_responsable_legal, eleve_modifie.csp_responsable_legal, eleve_modifie.adresse1_responsable_legal, eleve_modifie.adresse2_responsable_legal, eleve_modifie.code_postal_responsable_legal, eleve_modifie.ville_responsable_legal, eleve_modifie.tel_domicile_responsable_legal, eleve_modifie.tel_travail_responsable_legal, eleve_modifie.tel_portable_responsable_legal, eleve_modifie.regime, eleve_modifie.redouble)

            eleve.numero = Me.txt_numero.Text.Trim()
            eleve.nom = Me.txt_nom.Text.Trim()
            eleve.prenom = Me.txt_prenom.Text.Trim()
            eleve.classe = Me.lst_classes.Text
            eleve.numero_ine = Me.txt_numero_ine.Text.Trim()
            eleve.date_naissance = Me.txt_date_naissance.Text.Trim()

            ' An empty birth date is allowed and saved empty. A non-empty one must be 10
            ' characters long, with slashes at positions 2 and 5 and numeric pairs at 0-1, 3-4 and
            ' 6-7; for example 05/03/2009 passes, while 5/03/2009 fails on length.
            If Not String.IsNullOrEmpty(eleve.date_naissance) Then
                If eleve.date_naissance.Length <> 10 Then
                    TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurFormatDateDeNaissance"), String.Empty, "modifier_eleve", Me.Name, True)
                    Exit Sub
                ElseIf eleve.date_naissance.Substring(2, 1) <> "/" Or eleve.date_naissance.Substring(5, 1) <> "/" Then
                    TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurFormatDateDeNaissance"), String.Empty, "modifier_eleve", Me.Name, True)
                    Exit Sub
                ElseIf IsNumeric(eleve.date_naissance.Substring(0, 2)) = False Or IsNumeric(eleve.date_naissance.Substring(3, 2)) = False Or IsNumeric(eleve.date_naissance.Substring(6, 2)) = False Then
                    TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurFormatDateDeNaissance"), String.Empty, "modifier_eleve", Me.Name, True)
                    Exit Sub
                End If
            End If

            ' The number typed in the form is looked up; a num_auto above zero on the loaded
            ' object is taken to mean a record already holds it.
            Dim eleve_exist As New TrombinoCommun.Cl_Eleve
            eleve_exist.Charger(eleve.numero, TrombinoCommun.Cl_Commun.base_eleve)

            ' The check applies only when the number changed, so keeping the student's own number
            ' never prompts.
            If eleve_exist.num_auto > 0 And eleve_modifie.numero <> eleve.numero Then
                Dim form_msgbox As New TrombinoCommun.Form_MsgBox(TrombinoCommun.Cl_Commun.langue.get_texte("numeroElevesDejaExistant"), TrombinoCommun.Cl_Commun.langue.get_texte("numeroEleveDejaExistantTitre"), TrombinoCommun.Cl_Commun.langue.get_texte("genererNumerosEcraser"), TrombinoCommun.Cl_Commun.langue.get_texte("genererNumerosAnnuler"), "")
                ' Choosing the first button deletes every row with the new number, then deletes
                ' the nominative and normal photo files reported by the edited copy, before the
                ' update gives that number to this student.
                If form_msgbox.boutonClick = TrombinoCommun.Form_MsgBox.bouton1 Then
                    sql = "DELETE FROM eleves WHERE numero = '" & eleve.numero.Replace("'", "''") & "';"
                    TrombinoCommun.Cl_Fonctions.ExecuterSQL(TrombinoCommun.Cl_Commun.base_eleve, sql)
                    'Il faut également supprimer les anciennes photos.
                    Dim liste_anciennes_photos As ArrayList = eleve.get_toutes_photos(TrombinoCommun.Cl_Commun.TypePhoto.nominative)
                    liste_anciennes_photos.AddRange(eleve.get_toutes_photos(TrombinoCommun.Cl_Commun.TypePhoto.normale))
                    For Each file_info As FileInfo In liste_anciennes_photos
                        If file_info.Exists = True Then file_info.Delete()
                    Next
                End If
                If form_msgbox.boutonClick = TrombinoCommun.Form_MsgBox.bouton2 Then
                    ok_maj = False
                End If
            End If

            If ok_maj = True Then
                'on déplace l'ancienne photo nominative si besoin
                If TrombinoCommun.Cl_Specifique.licence_appartient_groupe(TrombinoCommun.Cl_Specifique.groupes.QUANEREN) = True Then
                    ' The old nominative photo path comes from eleve_modifie and the new one from
                    ' the edited copy. When they differ and the old file exists, the target
                    ' directory is created if needed, the file is copied and then the original is
                    ' deleted. File.Copy does not overwrite, so an existing target file raises an
                    ' exception; the catch reports it and the UPDATE is not run.
                    Dim nouveau_repertoire_photo_nominative As String = eleve.repertoire_photo_nominative
                    Dim path_photo As String = eleve_modifie.get_chemin_photo_nominative(-1)
                    Dim nouvelle_photo As String = eleve.get_chemin_photo_nominative(-1)

                    If File.Exists(path_photo) And path_photo <> nouvelle_photo Then
                        If Directory.Exists(nouveau_repertoire_photo_nominative) = False Then Directory.CreateDirectory(nouveau_repertoire_photo_nominative)
                        File.Copy(path_photo, nouvelle_photo)
                        File.Delete(path_photo)
                    End If
                End If

                ' The row is matched by num_auto, which the copy kept unchanged, so a changed
                ' number still updates the same record. Single quotes are doubled in each text
                ' value, so a name like D'Arc is written as D''Arc inside the literal.
                sql = "UPDATE eleves SET nom = '" & eleve.nom.Replace("'", "''") & "', prenom = '" & eleve.prenom.Replace("'", "''") & "', numero = '" & eleve.numero.Replace("'", "''") & "', classe = '" & eleve.classe.Replace("'", "''") & "', numero_ine = '" & eleve.numero_ine.Replace("'", "''") & "', date_naissance = '" & eleve.date_naissance.Replace("'", "''") & "' WHERE num_auto = " & eleve.num_auto & ";"
                TrombinoCommun.Cl_Fonctions.ExecuterSQL(TrombinoCommun.Cl_Commun.base_eleve, sql)

                'on supprime de la liste toutes les imgbox de l'eleve!
                'ca enleve la photo de la main
                Form_principale.supprimer_imgboxs_photos_eleve()

                'MAJ du nom des fichiers si besoin!
                eleve_modifie.renommer_photos(eleve)
                'ca marche pour la classe et le numero (sans doute pb de reference, d'ou la necessite de passe par une nouvelle variable
            End If

            ' Runs whether or not the update happened: the main form's class list is rebuilt, its
            ' class is set to the edited class and the student is reselected by num_auto before
            ' this form closes.
            Me.frm_principale.remplir_liste_classes()
            Me.frm_principale.get_objet_lst_classes().Text = eleve.classe
            Me.frm_principale.get_objet_lst_eleves().SelectedValue = eleve.num_auto
            Me.Close()
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurMiseAJourEleve"), ex.Message, "modifier_eleve", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Enter triggers the full save path, including validation messages and the duplicate dialog,
    ''' so a message box may open from within a key press.
    ''' </summary>
    Private Sub touches_raccourci(ByVal touche As KeyPressEventArgs)
        Try
            ' Escape closes the form. Enter saves. Handled stops the control from processing the
            ' key further.
            If Asc(touche.KeyChar) = Keys.Escape Then
                touche.Handled = True

                annuler()
            ElseIf Asc(touche.KeyChar) = Keys.Enter Then
                touche.Handled = True

                modifier_eleve()
            End If
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAccesToucheRaccourci"), ex.Message, "touches_raccourci", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Values are copied from eleve_modifie; the class is chosen through SelectedValue, which
    ''' matches because the list's ValueMember is the class name.
    ''' </summary>
    Private Sub charger_eleve()
        Try

            Me.txt_nom.Text = eleve_modifie.nom
            Me.txt_prenom.Text = eleve_modifie.prenom
            Me.txt_numero.Text = eleve_modifie.numero
            Me.lst_classes.SelectedValue = eleve_modifie.classe

            Me.txt_numero_ine.Text = eleve_modifie.numero_ine
            Me.txt_date_naissance.Text = eleve_modifie.date_naissance

        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("lectureEleveImpossible"), ex.Message, "charger_eleve", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Without an open student database, an information message is shown and the list is left as it
    ''' was.
    ''' </summary>
    Private Sub remplir_liste_classes()
        Try
            If TrombinoCommun.Cl_Commun.base_eleve Is Nothing Then
                TrombinoCommun.Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("aucuneBDDOuverte"), "remplir_liste_classes", Me.Name)
                Exit Sub
            End If

            Dim nom_classe As String
            Dim data_reader As System.Data.OleDb.OleDbDataReader
            Dim sql As String
            Dim data_table As New System.Data.DataTable

            ' The data source is detached before clearing Text so the previous binding does not
            ' keep its selection.
            Me.lst_classes.DataSource = Nothing
            Me.lst_classes.Text = ""

            'Mise à jour de l'affichage de la liste des classes
            Dim data_column As New DataColumn("Nom", GetType(String))
            data_table.Columns.Add(data_column)
            ' The first branch returns each distinct non-null class, the second adds one
            ' empty-string row when any student has a null class, and the union is sorted by
            ' class.
            sql = "SELECT DISTINCT classe FROM eleves WHERE classe IS NOT NULL " & _
                  "UNION SELECT DISTINCT """" FROM eleves WHERE classe IS NULL ORDER BY classe;"

            data_reader = TrombinoCommun.Cl_Fonctions.ExecuterSQLRetour(TrombinoCommun.Cl_Commun.base_eleve, sql, False)

            While data_reader.Read
                'Ajout d'une ligne dans la table
                data_table.Rows.Add(data_table.NewRow())

                'Si on a une classe renseigner, on la recupère
                If Not data_reader("classe").Equals(System.DBNull.Value) Then
                    If data_reader("classe").ToString <> "" Then
                        nom_classe = data_reader("classe").ToString
                    Else
                        nom_classe = TrombinoCommun.Cl_Eleve.pas_de_classe
                    End If
                Else
                    nom_classe = TrombinoCommun.Cl_Eleve.pas_de_classe
                End If

                'Et on rempli la table avec les classes trouvées
                data_table.Rows(data_table.Rows.Count - 1).Item(0) = nom_classe
            End While

            data_reader.Close()

            ' Display and value both use the Nom column, so SelectedValue and Text are the class
            ' name that modifier_eleve saves.
            Me.lst_classes.DisplayMember = "Nom"
            Me.lst_classes.ValueMember = "Nom"
            Me.lst_classes.DataSource = data_table

        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurExtractClasses"), ex.Message, "remplir_liste_classes", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Every label and button text comes from the current language through get_texte keys. There is
    ''' no error handling here, so exceptions reach charger_formulaire.
    ''' </summary>
    Private Sub charger_libelles()
        lbl_titre.Text = TrombinoCommun.Cl_Commun.langue.get_texte("modifierEleve")
        lbl_classe.Text = TrombinoCommun.Cl_Commun.langue.get_texte("classeLibelle")
        lbl_nom.Text = TrombinoCommun.Cl_Commun.langue.get_texte("nomLibelle")
        lbl_prenom.Text = TrombinoCommun.Cl_Commun.langue.get_texte("prenomLibelle")
        lbl_numero.Text = TrombinoCommun.Cl_Commun.langue.get_texte("numeroLibelle")
        lbl_numero_ine.Text = TrombinoCommun.Cl_Commun.langue.get_texte("numeroINELibelle")
        lbl_date_de_naissance.Text = TrombinoCommun.Cl_Commun.langue.get_texte("dateNaissanceLibelle")
        Me.Text = TrombinoCommun.Cl_Commun.langue.get_texte("titreModifierEleve")
        btn_generer_numero.Texte = TrombinoCommun.Cl_Commun.langue.get_texte("btnGenererNumero")
        btn_annuler.Texte = TrombinoCommun.Cl_Commun.langue.get_texte("annuler")
        btn_modifier.Texte = TrombinoCommun.Cl_Commun.langue.get_texte("btnModifier")
    End Sub
#End Region

End Class
