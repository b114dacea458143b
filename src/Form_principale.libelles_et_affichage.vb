' Part of the main form that puts language-table text on the menus, labels and buttons, and holds
' several display helpers. charger_menu and charger_libelles both read Cl_Commun.langue;
' charger_libelles also writes shared text fields on Cl_Commun and Cl_Eleve that other code reads.
' The helpers cover sending diagnostics to support, licence-group form changes, the class-photo
' zoom, fitting the name fonts, the sibling marker and the picture boxes in the photo panel. Most
' helpers catch their own exceptions and either report them with Cl_Fonctions.affiche_erreur or
' drop them silently.
Imports System.Runtime.InteropServices
Imports TrombinoCommun

Imports System.IO


Imports WIA

Imports System.Threading

Partial Public Class Form_principale
    Inherits TrombinoCommun.Form_principale

#Region "formulaire"

    ''' <summary>
    ''' Sets each menu entry's caption from its language key, logging at the start and end so a
    ''' missing key can be traced to this step.
    ''' </summary>
    Private Sub charger_menu()
        Logger.info(Me.Name, "charger_menu", "debut", Logger.TypeLog.INFORMATION)
        Me.mnu_fichier.Text = Cl_Commun.langue.get_texte("menuFichier")
        Me.mnu_fichier_nouveau.Text = Cl_Commun.langue.get_texte("menuFichierNouveau")
        Me.mnu_fichier_ouvrir.Text = Cl_Commun.langue.get_texte("menuFichierOuvrir")
        Me.mnu_fichier_importer.Text = Cl_Commun.langue.get_texte("menuFichierImporter")
        Me.mnu_fichier_transferer.Text = Cl_Commun.langue.get_texte("menuFichierTransferer")
        Me.mnu_fichier_quitter.Text = Cl_Commun.langue.get_texte("menuFichierQuitter")

        Me.mnu_eleve.Text = Cl_Commun.langue.get_texte("menuEleve")
        Me.mnu_eleve_ajouter.Text = Cl_Commun.langue.get_texte("menuEleveAjouter")
        Me.mnu_eleve_modifier.Text = Cl_Commun.langue.get_texte("menuEleveModifier")
        Me.mnu_eleve_modifier_classe.Text = Cl_Commun.langue.get_texte("menuEleveRenommerClasse")
        Me.mnu_eleve_rechercher.Text = Cl_Commun.langue.get_texte("menuEleveRechercher")
        Me.mnu_eleve_homonymes.Text = Cl_Commun.langue.get_texte("menuEleveHomonymes")
        Me.mnu_eleve_supprimer.Text = Cl_Commun.langue.get_texte("menuEleveSupprimer")
        Me.mnu_eleve_exporter.Text = Cl_Commun.langue.get_texte("menuEleveExporter")
        Me.mnu_eleve_etablissement.Text = Cl_Commun.langue.get_texte("menuEleveEtablissement")
        Me.mnu_eleve_imprimer.Text = Cl_Commun.langue.get_texte("menuEleveImprimer")
        Me.mnu_eleve_imprimer_trombino_tous.Text = Cl_Commun.langue.get_texte("menuEleveImprimerTrombiTous")
        Me.mnu_eleve_imprimer_trombino_classes.Text = Cl_Commun.langue.get_texte("menuEleveImprimerTrombiClasses")
        Me.mnu_eleve_imprimer_trombino_classe.Text = Cl_Commun.langue.get_texte("menuEleveImprimerTrombiClasse")
        Me.mnu_eleve_imprimer_classe.Text = Cl_Commun.langue.get_texte("menuEleveImprimerParClasse")
        Me.mnu_eleve_imprimer_classes.Text = Cl_Commun.langue.get_texte("menuEleveImprimerClasses")

        Me.mnu_photos.Text = Cl_Commun.langue.get_texte("menuPhotos")
        Me.mnu_photos_import_asynchrone.Text = Cl_Commun.langue.get_texte("menuPhotosImportAsynchrone")
        Me.mnu_photos_generer.Text = Cl_Commun.langue.get_texte("menuPhotosGenererNumeros")
        Me.mnu_photos_exporter.Text = Cl_Commun.langue.get_texte("menuPhotosExporter")

        Me.mnu_options.Text = Cl_Commun.langue.get_texte("menuOptions")
        Me.mnu_options_configuration.Text = Cl_Commun.langue.get_texte("menuOptionsConfiguration")
        Me.mnu_options_statistiques.Text = Cl_Commun.langue.get_texte("menuOptionsStats")

        Me.mnu_aide_aide.Text = Cl_Commun.langue.get_texte("menuAide")
        Me.mnu_aide_a_propos_de.Text = Cl_Commun.langue.get_texte("menuAideAProposDe")
        Me.mnu_aide_raccourcis.Text = Cl_Commun.langue.get_texte("menuAideRaccourcisClavier")
        Logger.info(Me.Name, "charger_menu", "fin", Logger.TypeLog.INFORMATION)
    End Sub


    ''' <summary>
    ''' Sets the control captions and also assigns shared text fields on Cl_Commun and Cl_Eleve, so
    ''' any reader of those fields sees the current language only after this runs.
    ''' </summary>
    Private Sub charger_libelles()
        Logger.info(Me.Name, "charger_libelles", "debut", Logger.TypeLog.INFORMATION)
        Me.lbl_classe.Text = Cl_Commun.langue.get_texte("classeLibelle")
        ' The menu caption carries an ampersand for its access key, so it is removed before the
        ' caption is reused as the group title.
        Me.grp_eleve.Text = Cl_Commun.langue.get_texte("menuEleve").Replace("&", "")
        Me.lbl_chargement.Text = Cl_Commun.langue.get_texte("photoChargement")
        Me.grp_suivant.Text = Cl_Commun.langue.get_texte("sePrepare")

        Me.btn_appareil.Text = Cl_Commun.langue.get_texte("ActiverDetectionAppareil")
        Me.btn_supprimer.Text = Cl_Commun.langue.get_texte("SuprimerPhotoEleve")
        Me.lbl_mise_a_jour_disponible1.Text = Cl_Commun.langue.get_texte("nouvelleVersionDisponible")
        Me.btn_absent.Text = Cl_Commun.langue.get_texte("photoEleveAbsent")
        Me.lbl_ouverture_liste.Text = Cl_Commun.langue.get_texte("generationListeEnCours")
        Me.lbl_ouverture_liste2.Text = Cl_Commun.langue.get_texte("OperationPrendreQuelquesMinutes")
        Me.lbl_titre_numero_eleve.Text = Cl_Commun.langue.get_texte("numeroLibelle")
        Me.lbl_titre_numero_photo.Text = Cl_Commun.langue.get_texte("numeroPhotoLibelle")

        ' Builds the update notice from two keys around the application title, each part joined
        ' with a space, so the result reads as "<uneNouvelleVersion> <title> <estDisponible>".
        Me.lbl_mise_a_jour_disponible1.Text = Cl_Commun.langue.get_texte("uneNouvelleVersion") + " " + Cl_Commun.infos_application.titre_application + " " + Cl_Commun.langue.get_texte("estDisponible")
        Me.grp_photo_classe.Text = Cl_Commun.langue.get_texte("titrePhotoClasse")
        Me.btn_parcourir_photo_classe.Texte = Cl_Commun.langue.get_texte("parcourir")
        Cl_Commun.texte_chargement = Cl_Commun.langue.get_texte("photoChargement")
        ' The text for a pupil with no class is wrapped in square brackets here, so readers get
        ' the finished marker.
        Cl_Eleve.pas_de_classe = "[" + Cl_Commun.langue.get_texte("pasDeClasse") + "]"
        ' Only the opening bracket and a trailing space are stored here, not a closing bracket.
        Cl_Eleve.pas_de_numero_debut = "[" + Cl_Commun.langue.get_texte("pasDeNumero") + " "
        ' Outside demo mode the demo suffix is not assigned by this method and keeps whatever
        ' value it already had.
        If Cl_Commun.infos_application.est_demo Then
            Cl_Commun.titre_version_demo = " (" + Cl_Commun.langue.get_texte("versionDemonstration") + ")"
        End If
        Me.btn_eleve_precedent.Texte = Cl_Commun.langue.get_texte("btnElevePrecedent")
        Me.btn_eleve_suivant.Texte = Cl_Commun.langue.get_texte("btnEleveSuivante")
        Me.btn_eleve_premier.Texte = Cl_Commun.langue.get_texte("btnElevePremier")
        ' The first and last buttons use a symbol font at size 12, so their captions are drawn as
        ' glyphs rather than letters.
        Me.btn_eleve_premier.Police = New Font("Webdings", 12)
        Me.btn_eleve_dernier.Texte = Cl_Commun.langue.get_texte("btnEleveDernier")
        Me.btn_eleve_dernier.Police = New Font("Webdings", 12)
        ' The "+" captions are fixed and not translated; only the size changes to 12 while each
        ' button's own font family is kept.
        Me.btn_ajouter_classe.Texte = "+"
        Me.btn_ajouter_classe.Police = New Font(Me.btn_ajouter_classe.Font.FontFamily, 12)

        Me.btn_ajouter_eleve.Texte = "+"
        Me.btn_ajouter_eleve.Police = New Font(Me.btn_ajouter_eleve.Font.FontFamily, 12)

        Logger.info(Me.Name, "charger_libelles", "fin", Logger.TypeLog.INFORMATION)

    End Sub
#End Region


#Region "envoi_debug_support"


    ''' <summary>
    ''' Asks whether to send diagnostics automatically or manually. Only the first button tries the
    ''' automatic send. Any other answer, a False return or an exception falls through to the manual
    ''' path, which writes the support address into the log and opens that log with the default viewer (Notepad on Windows).
    ''' </summary>
    Private Sub gerer_envoi_infos_debug()
        Try
            Dim erreur_rencontree As Boolean = False
            Dim frmMsgBox As New Form_MsgBox(Cl_Commun.langue.get_texte("typeEnvoiSupportTexte"), _
                      Cl_Commun.langue.get_texte("typeEnvoiSupportTitre"), _
                      Cl_Commun.langue.get_texte("typeEnvoiSupportAuto"), _
                      Cl_Commun.langue.get_texte("typeEnvoiSupportManuel"), _
                      "")
            ' Only the first button (the automatic choice) tries the send; envoyerDebug receives
            ' the configuration file path and a False result counts as a failure.
            If frmMsgBox.boutonClick = Form_MsgBox.bouton1 Then
                Try
                    If Not Logger.envoyerDebug(Cl_Commun.chemin_fichier_configuration) Then
                        erreur_rencontree = True
                    Else

                    End If
                Catch ex As Exception
                    ' An exception in the automatic send shows an error and then still falls
                    ' through to the manual path.
                    Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurEnvoiDebugAuto"), ex.Message, "quitter", Me.Name, True)
                    erreur_rencontree = True
                End Try
            Else
                erreur_rencontree = True
            End If
            If erreur_rencontree Then

                ' An empty entry is written first so the support address stands apart from the
                ' earlier log lines.
                Logger.info("", "", "", Logger.TypeLog.INFORMATION)
                Logger.info("", "", Cl_Commun.langue.get_texte("envoiMailSupport") + " " + Cl_Commun.email_support, Logger.TypeLog.INFORMATION)
                Dim chemin_log As String = Logger.getCheminLog()
                ' Any failure here, including the viewer not starting, is swallowed by the outer
                ' catch with no message.
                Cl_Fonctions.ouvrir_avec_application_par_defaut(chemin_log)
            End If

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "licence"

    ''' <summary>
    ''' Starts a separate thread so the caller does not wait for the send; the lambda captures
    ''' marque and modele. The surrounding catch covers only creating and starting the thread, not
    ''' errors raised inside it.
    ''' </summary>
    Private Sub envoyer_infos_boitier(ByVal marque As String, ByVal modele As String)
        'envoi de l'info
        Try
            Dim thread_1_envoi_infos As New System.Threading.Thread(Sub() envoyer_infos_boitier_thread(marque, modele))
            thread_1_envoi_infos.Start()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub envoyer_infos_boitier_thread(ByVal marque As String, ByVal modele As String)
    End Sub

#End Region

#Region "overrides"
    Public Overrides Sub afficher_lbl_ouverture(ByVal etat As Boolean)

    End Sub

#End Region

#Region "groupes"

    ''' <summary>
    ''' Applies changes tied to licence groups, and the two checks are independent, so a licence in
    ''' both groups gets both changes. Any exception is swallowed without a message.
    ''' </summary>
    Private Sub charger_formulaire_specifique()
        Try
            ' For this group an export form is built once and kept in frm_export_permanent: it is
            ' loaded, the current pupil is ticked and the all-classes option is enabled.
            If Cl_Specifique.licence_appartient_groupe(Cl_Specifique.groupes.Discr_full) Then
                frm_export_permanent = New Form_exporter_photos(Me, Cl_Commun.infos_application)
                frm_export_permanent.charger_formulaire()
                frm_export_permanent.cocher_eleve_en_cours()
                frm_export_permanent.active_coche_toutes_les_classes(True)
            End If
            ' For this group the automatic-mode button and the class-photo group are hidden.
            If Cl_Specifique.licence_appartient_groupe(Cl_Specifique.groupes.custo_ac_lantetec) Then
                btn_mode_auto.Visible = False
                grp_photo_classe.Visible = False
            End If

        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "photo classe"

    ''' <summary>
    ''' Opens the selected pupil's normal-size class photo in a modal zoom form sized from the main
    ''' form's position and size.
    ''' </summary>
    Private Sub afficher_photo_classe_zoom()
        Try
            If IsNothing(Me.lst_eleves) = False Then
                ' If no pupil is selected and this returns Nothing, the next call raises, and the
                ' catch below reports it.
                Dim eleve As Cl_Eleve = get_eleve_selectionne()
                Dim chemin_photo_classe As String = eleve.get_chemin_photo_classe(Cl_Commun.TypePhoto.NORMALE)
                ' When the file is missing, nothing is shown and no message appears.
                If File.Exists(chemin_photo_classe) Then
                    Logger.info(Me.Name, "afficher_photo_classe_zoom", "affichage de " + chemin_photo_classe, Logger.TypeLog.INFORMATION)
                    Dim frm As New Form_zoom(chemin_photo_classe, Me.Left, Me.Top, Me.Width, Me.Height)
                    frm.ShowDialog()
                End If

            End If

        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurZoomPhotoClasse"), ex.Message, "afficher_photo_classe_zoom", Me.Name, True)
        End Try

    End Sub

#End Region


#Region "taille police"

    ''' <summary>
    ''' Picks font sizes for the surname and first-name labels. Each starts at 5/9 of the label
    ''' height and drops by one until size times character count fits the width. Example: height 36
    ''' gives 20; with "DUPONT" (6 characters) and width 100 the products are 120, 114, 108, 102,
    ''' then 96, so the size becomes 16.
    ''' </summary>
    Private Sub redimensionner_taille_police_nomprenom()
        Try
            Dim ratio_hauteur As Double = 5 / 9
            Dim hauteur_police As Integer = CInt(lbl_nom.Height * ratio_hauteur)
            ' Empty text gives a product of 0, so the starting size is kept. If the loop drives
            ' the size to 0, the Font constructor rejects it and the catch reports the error.
            While hauteur_police * lbl_nom.Text.Length > lbl_nom.Width
                hauteur_police -= 1
            End While
            lbl_nom.Font = New Font(lbl_nom.Font.FontFamily, hauteur_police)


            hauteur_police = CInt(lbl_prenom.Height * ratio_hauteur)
            While hauteur_police * lbl_prenom.Text.Length > lbl_prenom.Width
                hauteur_police -= 1
            End While
            lbl_prenom.Font = New Font(lbl_prenom.Font.FontFamily, hauteur_police)

        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurTaillePoliceNomPrenom"), ex.Message, "redimensionner_taille_police_nomprenom", Me.Name, True)
        End Try
    End Sub

#End Region



#Region "frere soeur"

    ''' <summary>
    ''' Colours the sibling button only while it is visible: green-yellow for a pupil flagged
    ''' est_frere_soeur, otherwise Color.Empty so the button takes its default background again.
    ''' </summary>
    Private Sub afficher_frere_soeur(ByVal eleve As Cl_Eleve)
        Try
            If Me.btn_frere_soeur.Visible Then
                ' IIf evaluates both colours and returns Object, so the result is converted back
                ' to Color.
                Dim couleur As System.Drawing.Color = CType(IIf(eleve.est_frere_soeur, Color.GreenYellow, Color.Empty), System.Drawing.Color)
                Me.btn_frere_soeur.BackColor = couleur
            End If

        Catch ex As Exception
            Cl_Fonctions.affiche_erreur("", ex.Message, "afficher_frere_soeur", Me.Name, True)
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Removes every picture box from the photo panel. The boxes are gathered into a separate list
    ''' first, so the panel's Controls collection is not changed while it is being looped over.
    ''' </summary>
    Public Sub supprimer_imgboxs_photos_eleve()
        Try
            Dim pic_boxes As List(Of PictureBox) = Me.get_imgboxs_photo_eleve
            For Each pic As PictureBox In pic_boxes
                Me.pnl_photos_eleve.Controls.Remove(pic)

            Next

        Catch ex As Exception
            Cl_Fonctions.affiche_erreur("", ex.Message, "supprimer_imgboxs_photos_eleve", Me.Name, True)

        End Try
    End Sub

    Private Function get_imgboxs_photo_eleve() As List(Of PictureBox)
        Dim liste_imgbox As New List(Of PictureBox)
        Try
            For Each c As Control In Me.pnl_photos_eleve.Controls
                ' The exact type is compared, so controls of a class derived from PictureBox are
                ' not collected.
                If c.GetType Is GetType(PictureBox) Then


                    liste_imgbox.Add(CType(c, PictureBox))
                End If
            Next

        Catch ex As Exception
            Cl_Fonctions.affiche_erreur("", ex.Message, "get_imgs_photo_eleve", Me.Name, True)
        End Try

        ' If an exception stops the loop, the boxes gathered so far are still returned after the
        ' error is shown.
        Return liste_imgbox
    End Function

    ''' <summary>
    ''' Delegate signatures, one per parameter list; they include one that takes a WIA.Item with a
    ''' pupil and one function that returns a Cl_Eleve.
    ''' </summary>
    Private Delegate Sub delegate_type()
    Private Delegate Sub delegate_type_afficher_photo(ByVal chemin_photo As String)
    Private Delegate Sub delegate_type_eleve(ByVal eleve As Cl_Eleve)
    Private Delegate Sub delegate_type_imprime(ByVal noms_classes As List(Of String), ByVal est_qualite_normale As Boolean)
    Private Delegate Sub delegate_type_imprime_tous(ByVal est_qualite_normale As Boolean)
    Private Delegate Sub delegate_type_rechercher_classe_finie(ByVal nom_classe As String, ByVal forcer_paint As Boolean)
    Private Delegate Sub delegate_type_recopier_photo(ByVal objetWIA As WIA.Item, ByVal eleve As Cl_Eleve)
    Private Delegate Function delegate_type_return_cleleve() As Cl_Eleve
    Private Delegate Sub delegate_type_supprimer_photo(ByVal index_photo_a_supprimer As Integer, ByVal decaler_photos As Boolean)
    Private Delegate Sub delegate_type_supprimer_photos(ByVal decaler_photos As Boolean)

End Class
