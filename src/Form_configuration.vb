' Shows the application's shared settings (working directory, auto-scroll, photo quality,
' rotation, brightness, photos per student and similar) in a dialog and writes them back. On load,
' the labels are localized, then every control is filled from the shared setting variables. On
' save, the working directory is checked and a lowered photo count is confirmed against existing
' files. Only after that are the control values copied back, the configuration file written and
' the main form told to refresh. The three rotation controls are kept in step through
' activer_rotation alone.
Imports TrombinoCommun
Imports TrombinoCommun.Cl_Commun
Imports TrombinoCommun.Cl_Fonctions
Imports TrombinoCommun.Cl_Specifique
Imports TrombinoCommun.Cl_InfosApplication

''' <summary>
''' Modal settings window that holds no setting values itself; it reads and writes the shared
''' variables directly.
''' </summary>
Public Class Form_configuration
    '------------------
    '-DECLARATIONS-
    '------------------
    Private frm_principale As Form_principale

    '------------------
    '---METHODES SPECIFIQUES---
    '------------------
    Sub New(ByRef frm_principale_param As Form_principale)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        ' Kept so that enregistrer_configuration can make the main form rebuild its auto-scroll
        ' button and student lists once the new settings are saved.
        frm_principale = frm_principale_param

    End Sub

    '-------------------
    '---ACCÈS ÉVÈNEMENTS---
    '-------------------
    Private Sub Form_configuration_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' All setup runs here rather than in the constructor, so the controls are localized and
        ' filled just before the window first appears.
        charger_formulaire()
    End Sub
    Private Sub btn_parcourir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_parcourir.evenement_click
        parcourir_repertoire_travail()
    End Sub
    Private Sub coch_defilement_auto_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles coch_defilement_auto.CheckedChanged
        active_defilement_auto()
    End Sub
    Private Sub btn_annuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_annuler.evenement_click
        annuler()
    End Sub
    Private Sub btn_enregistrer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_enregistrer.evenement_click
        enregistrer_configuration()
    End Sub
    Private Sub coch_rotation_photo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles coch_rotation_photo.CheckedChanged
        ' Checking the box turns rotation on with +90 preselected, and unchecking clears both
        ' directions. activer_rotation sets this checkbox to the value it already has, so
        ' CheckedChanged is not raised again.
        If coch_rotation_photo.Checked Then
            activer_rotation(True, False)
        Else
            activer_rotation(False, False)
        End If
    End Sub
    Private Sub coch_supprimer_complement_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles coch_supprimer_complement.CheckedChanged
    End Sub
    Private Sub lbl_choix_supprimer_autres_photos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbl_choix_supprimer_autres_photos.Click
        ' Lets the caption label act as part of its radio button, so a click on the text selects
        ' the option.
        opt_choix_supprimer_autres_photos.Checked = True
    End Sub
    Private Sub lbl_choix_meilleure_premier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbl_choix_meilleure_premier.Click
        opt_choix_meilleure_premier.Checked = True
    End Sub

    '-------------------
    '---ACCÈS MÉTHODES---
    '-------------------
    Private Sub charger_formulaire()
        Try
            ' These buttons expose evenement_click and Texte instead of the standard button
            ' members, and each is initialized before its text is set in charger_libelles.
            btn_parcourir.initialiser()
            btn_annuler.initialiser()
            btn_enregistrer.initialiser()

            init_image_bouton(img_rotation_plus90, "")
            init_image_bouton(img_rotation_moins90, "")

            ' Labels come first; remplir_champs then sets the Checked states, which fires the
            ' CheckedChanged handlers above.
            charger_libelles()
            remplir_champs()

            ' Under the limited licence group, auto-scroll is hidden and forced off, so a later
            ' save always stores defilement_auto as False for such users.
            If licence_appartient_groupe(Cl_Specifique.groupes.GROUPE_LIMITE) Then
                coch_defilement_auto.Visible = False
                lst_temps_defilement_auto.Visible = False
                coch_defilement_auto.Checked = False
                lbl_secondes.Visible = False
            End If
        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurChargementFenetre"), ex.Message, "charger_formulaire", Name, True)
        End Try
    End Sub
    Private Sub annuler()
        Try
            Close()
        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurFermetureFenetre"), ex.Message, "annuler", Name, True)
        End Try
    End Sub
    Private Sub enregistrer_configuration()
        Try
            Dim res As Boolean = True

            ' Validation runs in order: empty text, then a directory that does not exist, then a
            ' directory whose contents cannot be listed. Each failure shows a message and leaves
            ' the window open.
            If txt_repertoire_travail.Text = "" Then
                affiche_information(langue.get_texte("selectionnerRepertoireTravail"), "enregistrer_configuration", Name)
            Else
                If Not IO.Directory.Exists(txt_repertoire_travail.Text) Then
                    affiche_information(langue.get_texte("selectionnerRepertoireTravailExistant"), "enregistrer_configuration", Name)
                Else
                    Try
                        ' Listing the directory's entries serves as an access check. If the
                        ' listing throws, for example on a folder the user may not read, the Catch
                        ' below marks the path invalid.
                        Dim di As New IO.DirectoryInfo(txt_repertoire_travail.Text)
                        If di.GetFileSystemInfos.IsReadOnly Then
                            res = False
                            affiche_information((langue.get_texte("selectionnerRepertoireTravailValideDans") + " '" + txt_repertoire_travail.Text + "'."), "enregistrer_configuration", Name)
                        End If
                    Catch ex As Exception
                        res = False
                        affiche_information(langue.get_texte("selectionnerRepertoireTravailValide"), "enregistrer_configuration", Name)
                    End Try

                    If res Then
                        '---------------------------------
                        '---on vérifie si aucune photo portant l'index sélectionné existe dans le répertoire photo
                        '---------------------------------
                        If base_eleve IsNot Nothing Then
                            ' Checked only when a student base is loaded and the photo count is
                            ' being lowered. Example: the stored count is 3 and the new value is
                            ' 2, so index is 3 and the filter is "*-3_*". If any photo file
                            ' matches, the user is asked to confirm, and answering No cancels the
                            ' whole save.
                            If lst_nb_photos_par_eleve.Value < nb_photos_par_eleve Then
                                Dim fichiers_images As ArrayList
                                Dim rep As String = repertoire_en_cours + repertoire_photos
                                ' Value is a Decimal from the numeric control, so it is converted
                                ' before building the index for the file pattern.
                                Dim index As Integer = CInt(lst_nb_photos_par_eleve.Value + 1)
                                fichiers_images = get_fichiers_images_dans_repertoire_filtre(rep, "*-" + index.ToString + "_*", False)
                                If fichiers_images.Count > 0 Then
                                    Dim resp As Integer = MsgBoxResult.Yes
                                    resp = MsgBox((langue.get_texte("choixPhotoIndexTropPetitDebut") + " " + lst_nb_photos_par_eleve.Value.ToString + langue.get_texte("choixPhotoIndexTropPetitFin")), MsgBoxStyle.YesNo, (langue.get_texte("choixPhotoIndexTropPetitTitre")))
                                    If resp <> MsgBoxResult.Yes Then
                                        res = False
                                    End If
                                End If
                            End If
                        End If

                        If res Then
                            ' The text is known to be non-empty here, so Substring(Length - 1) is
                            ' safe. A trailing backslash is appended so that later path
                            ' concatenations work, for example "C:\Photos" becomes "C:\Photos\".
                            If txt_repertoire_travail.Text.Substring(txt_repertoire_travail.Text.Length - 1) <> "\" Then
                                txt_repertoire_travail.Text += "\"
                            End If

                            ' The shared settings are changed only past this point, after every
                            ' check has passed, so a cancelled or failed validation leaves them
                            ' untouched.
                            repertoire_travail = txt_repertoire_travail.Text
                            defilement_auto = coch_defilement_auto.Checked
                            temps_defilement_auto = CInt(lst_temps_defilement_auto.Value)
                            qualite_photo = bar_qualite.Value
                            qualite_photo_reduit = bar_qualite_reduite.Value
                            ' Rotation is stored as 90, -90 or 0. When the rotation box is
                            ' unchecked, activer_rotation has cleared both options, so 0 is
                            ' stored.
                            If opt_rotation_plus90.Checked Then
                                rotation_photo = 90
                            ElseIf opt_rotation_moins90.Checked Then
                                rotation_photo = -90
                            Else
                                rotation_photo = 0
                            End If
                            nb_eleves_precedents = CInt(lst_nb_eleves_precedents.Value)
                            nb_eleves_suivants = CInt(lst_nb_eleves_suivants.Value)
                            mise_a_jour_auto = coch_mise_a_jour_auto.Checked
                            supprimer_photos_complement = coch_supprimer_complement.Checked
                            ' The brightness track bar works in tenths. A bar value of 12 is
                            ' stored as 1.2, and remplir_champs multiplies by 10 to go back.
                            luminosite_photos = CSng(bar_luminosite.Value / 10)
                            impression_portrait = coch_imprime_portrait.Checked
                            nb_photos_par_eleve = CInt(lst_nb_photos_par_eleve.Value)
                            supprimer_autres_photos_que_choix = opt_choix_supprimer_autres_photos.Checked
                            jouer_son_quand_change_eleve_auto = coch_jouer_son_quand_change_eleve_auto.Checked
                            afficher_histogramme = coch_afficher_histogramme.Checked

                            ' The file is written before the main form refreshes, so the refresh
                            ' reads settings that are already saved.
                            Cl_Configuration.generer_fichier_configuration()
                            frm_principale.remplir_bouton_defilement_auto()
                            frm_principale.charger_eleves_suivants()

                            ' If a student is selected in the main list, that student's photos are
                            ' redisplayed so new settings such as rotation, brightness or photo
                            ' count show at once. The fourth column of the selected row holds the
                            ' Cl_Eleve object.
                            If frm_principale.get_objet_lst_eleves.SelectedIndex >= 0 Then
                                '--------------
                                '---on recharge le document affiché si besoin
                                '--------------
                                Dim eleve As Cl_Eleve = CType(frm_principale.get_objet_lst_eleves.SelectedItem.row(3), Cl_Eleve)
                                frm_principale.afficher_photos_eleve(eleve)
                            End If

                            ' The window closes only on this success path. Every rejected case
                            ' above leaves it open for correction.
                            Close()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' The message includes the configuration file path, since a failure here is usually
            ' while writing that file.
            affiche_erreur(langue.get_texte("erreurEnregistrementConfiguration") + " " + chemin_fichier_configuration, ex.Message, "enregistrer_configuration", Name, True)
        End Try
    End Sub
    Private Sub parcourir_repertoire_travail()
        Try
            ' The dialog opens on the current path. Cancelling leaves the text box unchanged, and
            ' nothing is saved until enregistrer_configuration runs.
            dlg_repertoire.SelectedPath = txt_repertoire_travail.Text
            If dlg_repertoire.ShowDialog() = DialogResult.OK Then
                txt_repertoire_travail.Text = dlg_repertoire.SelectedPath
            End If
        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurSelectionRepertoireTravail"), ex.Message, "parcourir_repertoire_travail", Name, True)
        End Try
    End Sub
    Private Sub active_defilement_auto()
        Try
        Catch ex As Exception
            affiche_erreur("", ex.Message, "active_defilement_auto", Name, True)
        End Try
    End Sub
    Private Sub remplir_champs()
        Try
            txt_repertoire_travail.Text = repertoire_travail
            coch_defilement_auto.Checked = defilement_auto
            lst_temps_defilement_auto.Value = temps_defilement_auto
            bar_qualite.Value = qualite_photo
            bar_qualite_reduite.Value = qualite_photo_reduit
            ' A stored value other than 0, 90 or -90 matches no branch, so the rotation controls
            ' keep their designer state.
            If rotation_photo = 0 Then
                activer_rotation(False, False)
            ElseIf rotation_photo = 90 Then
                activer_rotation(True, False)
            ElseIf rotation_photo = -90 Then
                activer_rotation(False, True)
            End If
            lst_nb_eleves_precedents.Value = nb_eleves_precedents
            lst_nb_eleves_suivants.Value = nb_eleves_suivants
            coch_mise_a_jour_auto.Checked = mise_a_jour_auto
            coch_jouer_son_quand_change_eleve_auto.Checked = jouer_son_quand_change_eleve_auto
            coch_supprimer_complement.Checked = supprimer_photos_complement
            coch_imprime_portrait.Checked = impression_portrait
            ' This reverses the division done on save: 1.2 gives 12. Assigning a value outside a
            ' control's Minimum/Maximum throws. The Catch below then reports it, and the fields
            ' after that point stay unfilled.
            bar_luminosite.Value = CInt(luminosite_photos * 10)
            lst_nb_photos_par_eleve.Value = nb_photos_par_eleve
            ' Exactly one of the two radio options is set, so the form always opens with a choice
            ' made.
            If supprimer_autres_photos_que_choix Then
                opt_choix_supprimer_autres_photos.Checked = True
            Else
                opt_choix_meilleure_premier.Checked = True
            End If
            coch_afficher_histogramme.Checked = afficher_histogramme
        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurChargementInformationsConfiguration"), ex.Message, "remplir_champs", Name, True)
        End Try
    End Sub
    ''' <summary>
    ''' The single place that drives the rotation checkbox, both radio buttons and their images.
    ''' Example: (True, False) checks the box, enables all four controls and selects +90, while
    ''' (False, False) unchecks the box and disables them.
    ''' </summary>
    Private Sub activer_rotation(ByVal etat_plus90 As Boolean, ByVal etat_moins90 As Boolean)
        Try
            coch_rotation_photo.Checked = etat_plus90 Or etat_moins90
            opt_rotation_plus90.Enabled = etat_plus90 Or etat_moins90
            img_rotation_plus90.Enabled = etat_plus90 Or etat_moins90
            opt_rotation_moins90.Enabled = etat_plus90 Or etat_moins90
            img_rotation_moins90.Enabled = etat_plus90 Or etat_moins90
            opt_rotation_plus90.Checked = etat_plus90
            opt_rotation_moins90.Checked = etat_moins90
        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurAffichageImagesRotation"), ex.Message, "activer_rotation", Name, True)
        End Try
    End Sub
    Private Sub charger_libelles()
        ' There is no Try here, so any exception from the localization lookup is reported by the
        ' Catch in charger_formulaire instead.
        lbl_titre.Text = langue.get_texte("parametrageLogiciel")
        lbl_repertoire_travail.Text = langue.get_texte("repertoireTravail")
        lbl_secondes.Text = langue.get_texte("secondes")
        coch_defilement_auto.Text = langue.get_texte("defilementAuto")
        lbl_qualite.Text = langue.get_texte("qualitePhotos")
        lbl_qualite_reduit.Text = langue.get_texte("qualitePhotosReduites")
        coch_mise_a_jour_auto.Text = langue.get_texte("laisserRechercheMiseAJour")
        coch_afficher_histogramme.Text = langue.get_texte("afficherHistogramme")
        coch_rotation_photo.Text = langue.get_texte("fairePivoterPhotos")
        coch_supprimer_complement.Text = langue.get_texte("supprimerPhotosComplement")
        coch_jouer_son_quand_change_eleve_auto.Text = langue.get_texte("jouerSonEleveSuivantAuto")
        lbl_nb_suivants.Text = langue.get_texte("nbElevesSuivants")
        lbl_nb_precedents.Text = langue.get_texte("nbElevesPrecedents")
        lbl_bonne_reduit.Text = langue.get_texte("excellente")
        lbl_mauvaise_reduit.Text = langue.get_texte("mauvaise")
        lbl_luminosite.Text = langue.get_texte("optionLuminosite")
        lbl_luminosite_fonce.Text = langue.get_texte("optionLuminositeFonce")
        lbl_luminosite_normal.Text = langue.get_texte("optionLuminositeNormal")
        lbl_luminosite_clair.Text = langue.get_texte("optionLuminositeClair")
        lbl_nb_photos_par_eleve.Text = langue.get_texte("optionNbPhotosParEleve")
        coch_imprime_portrait.Text = langue.get_texte("imprimerPortrait")
        lbl_choix_meilleure_premier.Text = langue.get_texte("choixEnPremierQuandChoixMeilleure")
        lbl_choix_supprimer_autres_photos.Text = langue.get_texte("choixSupprimerAutresPhotosQuandChoixMeilleure")
        ' The window title is the localized caption followed by the application title.
        Text = langue.get_texte("titreConfiguration") + " " + infos_application.titre_application

        ' The buttons' Texte property is used instead of Text, matching their initialiser setup in
        ' charger_formulaire.
        btn_parcourir.Texte = langue.get_texte("parcourir")
        btn_annuler.Texte = langue.get_texte("annuler")
        btn_enregistrer.Texte = langue.get_texte("btnEnregistrer")
    End Sub
End Class
