' Handles the main form's command actions: choosing the camera's photo folder, deleting or
' replacing a pupil's photos, starting the printed class sheets, opening side windows, keyboard
' shortcuts, owner-drawn colouring of the class and pupil lists, and a three-part photo export.
' Several methods first check that Cl_Commun.base_eleve holds a loaded pupil database and, where a
' pupil is involved, that lst_eleves has a selection. Each method wraps its work in a Try that
' reports failures through Cl_Fonctions.affiche_erreur with a localised message. Long work leaves
' the UI thread: deletion may run on a new Thread and printing goes through delegate BeginInvoke.
' pnl_ouverture_liste and lbl_chargement act as visible busy flags that block a second start.
' frm_export_permanent is created by exporter_photos_image92_ecole and reused by
' placer_photo_eleve_absent, so that later step needs the export form to have been created first.
Imports System.Data
Imports System.Data.OleDb
Imports System.Drawing.Image
Imports System.Drawing.Printing
Imports System.IO
Imports System.Threading
Imports TrombinoCommun
Imports System.Runtime.InteropServices

Partial Public Class Form_principale
    Inherits TrombinoCommun.Form_principale

    ''' <summary>
    ''' Asks for the folder where the camera stores its photos. Once a folder is accepted, the
    ''' images already there are recorded in Cl_Commun.photos_dans_appareil before
    ''' detecter_nouvelle_photo starts on a background thread, so that list is filled before the
    ''' thread begins. The button then takes the success or error colour and text.
    ''' </summary>
    Private Sub detecter_appareil_complement()
        Try
            dlg_repertoire_photos.Description = Cl_Commun.langue.get_texte("selectionnerRepertoireBoitier")
            If dlg_repertoire_photos.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' The folder is refused if the working directory path appears anywhere inside it,
                ' after both are turned to forward slashes. For example, working directory
                ' C:\trombi rejects C:\trombi\photos but accepts D:\camera. A refused choice shows
                ' an error and reopens the dialog by calling this method again, so it loops until
                ' an acceptable folder is chosen or the dialog is cancelled.
                If InStr(dlg_repertoire_photos.SelectedPath.Replace("\", "/"), Cl_Commun.repertoire_travail.Replace("\", "/")) = 0 Then
                    Cl_Commun.chemin_appareil_photo = dlg_repertoire_photos.SelectedPath

                    Logger.info(Name, "detecter_appareil_complement", "Cl_Commun.chemin_appareil_photo= " & Cl_Commun.chemin_appareil_photo, Logger.TypeLog.INFO)
                    Cl_Commun.photos_dans_appareil = Cl_Fonctions.get_fichiers_images_dans_repertoire(Cl_Commun.chemin_appareil_photo, True)
                    Cl_Commun.thread_chemin_appareil_photo = New Thread(AddressOf detecter_nouvelle_photo)
                    Cl_Commun.thread_chemin_appareil_photo.Start()

                    btn_appareil.Text = Cl_Commun.langue.get_texte("repertoirePhotosOK")
                    btn_appareil.BackColor = Cl_Commun.couleur_detection_ok
                Else
                    Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("destinationPhotoKO"), "", "detecter_appareil_complement", Me.Name, True)
                    'erreur parce destination chemin incorrect
                    '=> on boucle
                    detecter_appareil_complement()
                End If
            Else
                ' On cancel, chemin_appareil_photo is left as it was and no watching thread is
                ' started; only the button shows the failure.
                Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("aucunRepertoireSelectionne"), "", "detecter_appareil_complement", Me.Name, True)
                btn_appareil.BackColor = Cl_Commun.couleur_detection_erreur
                btn_appareil.Text = Cl_Commun.langue.get_texte("erreurDetectionBoitier")
            End If
            ' Runs after both an accepted and a cancelled choice; with the recursive retry it runs
            ' once for each nested call as they return.
            selectionner_liste_eleves()
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurDetectionBoitier"), ex.Message, "detecter_appareil_complement", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Flips the automatic-scroll flag shared in Cl_Commun, then redraws the toggle button from the
    ''' new value and reselects the pupil list; calling it twice restores the original state.
    ''' </summary>
    Private Sub activer_mode_auto()
        Try
            Cl_Commun.defilement_auto = Not Cl_Commun.defilement_auto
            remplir_bouton_defilement_auto()
            selectionner_liste_eleves()
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurActivationModeAutomatique"), ex.Message, "activer_mode_auto", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Validates the database and the selection, then deletes every photo of the selected pupil
    ''' through supprimer_toutes_photos_eleve_thread, by default on a new thread. While
    ''' lbl_chargement is visible nothing happens, and no message is shown.
    ''' </summary>
    Private Sub supprimer_toutes_photos_eleve(Optional ByVal utilise_thread As Boolean = True)
        Try
            If Cl_Commun.base_eleve Is Nothing Then
                'aucune BDD chargee
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "", "supprimer_photo_eleve")
            Else
                If lst_eleves.SelectedItem Is Nothing Then
                    Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("aucuneEleveSelectionneSuppression"), "", "supprimer_photo_eleve")
                Else
                    If lbl_chargement.Visible = False Then
                        If utilise_thread Then
                            ' The lambda passes True to the worker whatever utilise_thread is;
                            ' utilise_thread only decides which thread does the work.
                            Dim thread_supp As New Thread(Sub() supprimer_toutes_photos_eleve_thread(True))
                            thread_supp.Start()
                        Else
                            supprimer_toutes_photos_eleve_thread(True)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurSuppressionPhotoEleve"), ex.Message, "supprimer_photo_eleve", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the selected pupil's photos with the shared "absent" image. All existing photos are
    ''' deleted, that image is copied as photo number 1 in both reduced and normal sizes, the
    ''' display is refreshed, an optional permanent export runs, and the class started/finished
    ''' searches are run again for the pupil's class.
    ''' </summary>
    Private Sub placer_photo_eleve_absent()
        Try
            If Cl_Commun.base_eleve Is Nothing Then
                'aucune BDD chargee
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "", "supprimer_photo_eleve")
            Else
                If lst_eleves.SelectedItem Is Nothing Then
                    Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("aucunEleveSelectionnePhotoAbsent"), "", "supprimer_photo_eleve")
                Else
                    If lbl_chargement.Visible = False Then
                        Dim eleve As Cl_Eleve = get_eleve_selectionne()

                        ' Deletion runs synchronously here. File.Copy without an overwrite flag
                        ' throws if the target file already exists, so the old photo 1 must be
                        ' gone before the two copies below.
                        supprimer_toutes_photos_eleve_thread(True)

                        ' photo "absent" comme numéro 1
                        Dim fichier As String = eleve.get_chemin_photo(Cl_Commun.TypePhoto.REDUITE, 1)

                        Logger.info(Me.Name, "placer_photo_eleve_absent", "copie 1 vers " & fichier, Logger.TypeLog.INFO)
                        File.Copy(Cl_Commun.photo_eleve_absent, fichier)

                        ' The reduced copy comes first; if it throws, the normal copy is never
                        ' attempted and the Catch reports the error.
                        fichier = eleve.get_chemin_photo(Cl_Commun.TypePhoto.NORMALE, 1)

                        Logger.info(Me.Name, "placer_photo_eleve_absent", "copie 2 vers " & fichier, Logger.TypeLog.INFO)
                        File.Copy(Cl_Commun.photo_eleve_absent, fichier)

                        'reactualise l'affichage des photos
                        afficher_photos_eleve(eleve)

                        'export permanent
                        If TrombinoCommun.Cl_Specifique.licence_appartient_groupe(TrombinoCommun.Cl_Specifique.groupes.DRAREVEX) Then
                            ' Runs only for licences in the named group. Cross-thread checks are
                            ' lifted just for this export call, and the Finally restores them even
                            ' when the export throws.
                            Control.CheckForIllegalCrossThreadCalls = False
                            Try
                            ' Both combos must have a selected value, otherwise ToString throws
                            ' and the Catch below reports the error. frm_export_permanent is the
                            ' form last created by exporter_photos_image92_ecole.
                            frm_export_permanent.exporter_photos_format(Cl_Commun.format_export_permanent, Cl_InfosApplication.repertoire_en_cours & Cl_InfosApplication.repertoire_photos_export_permanent, True, lst_eleves.SelectedValue.ToString(), lst_classes.SelectedValue.ToString(), Cl_Commun.creer_sous_repertoire_export_permanent, True)
                            Finally
                            Control.CheckForIllegalCrossThreadCalls = True
                            End Try
                        End If

                        'on actualise pour les classes commencees / finies

                        rechercher_classe_commencee(eleve.classe, True)
                        ' Called after the copies, so both searches run with the new photo 1
                        ' already on disk.
                        rechercher_classe_finie(eleve.classe, True)
                    End If
                End If
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurPlacementPhotoEleveAbsent"), ex.Message, "placer_photo_eleve_absent", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the update site address held in Cl_Commun with the system's default handler; the
    ''' failure message repeats that address so the user can open it by hand.
    ''' </summary>
    Private Sub ouvrir_site_mise_a_jour()
        Try
            Cl_Fonctions.ouvrir_avec_application_par_defaut(Cl_Commun.site_calrovio)
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurOuvertureSite") & " " & Cl_Commun.site_calrovio & ". " & Cl_Commun.langue.get_texte("veuillezRecommencer"), ex.Message, "confirmer_supprimer_photo_eleve", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Starts printing for every class in the database. pnl_ouverture_liste doubles as a busy flag:
    ''' it is shown here and checked on entry, so a second request while it is visible only gets a
    ''' message. The photo size depends on what exists. Normal and reduced photos both present: the
    ''' user picks. Only normal photos: True. No normal photos: False, whether or not reduced photos
    ''' exist.
    ''' </summary>
    Private Sub imprimer_trombinoscope_classes()
        Try
            If Cl_Commun.base_eleve Is Nothing Then
                'aucune BDD chargee
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "imprimer_trombinoscope_classes", Me.Name)
            Else
                If pnl_ouverture_liste.Visible = True Then
                    'panel déjà ouvert, fenêtre déjà lancée
                    Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("calrovioscopeDejaOuvert"), "imprimer_trombinoscope_classes", Me.Name)
                Else
                    pnl_ouverture_liste.Visible = True
                    pnl_ouverture_liste.BringToFront()
                    Dim eleves As New Cl_Eleves
                    Dim liste_classes As New List(Of String)
                    ' The class list is built once on the UI thread and handed to the worker,
                    ' which receives it as its first argument.
                    liste_classes = eleves.GetClasses(Cl_Commun.base_eleve, Nothing)

                    ' BeginInvoke on this delegate runs imprimer_trombinoscope_classe_thread on a
                    ' thread-pool thread and returns at once; the two trailing Nothing arguments
                    ' are the callback and state, so nothing here waits for or observes
                    ' completion.
                    Dim i_thread_imprime As New delegate_type_imprime(AddressOf imprimer_trombinoscope_classe_thread)

                    'si photos dans BDD 1 et BDD 2, propose de choisir un format : maximal / reduit
                    If Cl_Fonctions.existe_photos_normales("", "", Nothing, "") Then
                        If Cl_Fonctions.existe_photos_reduites("", "", Nothing, "") Then
                            'fenêtre de choix
                            Dim fenetre As New Form_MsgBox(Cl_Commun.langue.get_texte("imprimerQualiteMaxReduite"), Cl_Commun.langue.get_texte("qualite"), Cl_Commun.langue.get_texte("maximale"), Cl_Commun.langue.get_texte("reduite"), "")
                            ' boutonClick is read straight after New, so the constructor is where
                            ' the user's answer is collected. bouton1 means normal photos (True)
                            ' and bouton2 reduced (False). Any other result cancels and hides the
                            ' panel through cacher_lbl_ouverture_liste, invoked on the UI thread.
                            If fenetre.boutonClick = Form_MsgBox.bouton1 Then
                                'avec photos normales
                                i_thread_imprime.BeginInvoke(liste_classes, True, Nothing, Nothing)
                            ElseIf fenetre.boutonClick = Form_MsgBox.bouton2 Then
                                'avec photos réduites
                                i_thread_imprime.BeginInvoke(liste_classes, False, Nothing, Nothing)
                            Else
                                'annulation
                                Me.Invoke(New delegate_type(AddressOf cacher_lbl_ouverture_liste))
                            End If
                        Else

                            ' Only normal photos exist, so they are used without asking.
                            i_thread_imprime.BeginInvoke(liste_classes, True, Nothing, Nothing)
                        End If
                    Else
                        i_thread_imprime.BeginInvoke(liste_classes, False, Nothing, Nothing)
                    End If
                End If
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurPreparationAffichageCalrovioscope"), ex.Message, "imprimer_trombinoscope_classes", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as imprimer_trombinoscope_classes but for the single class selected in
    ''' lst_classes, whose value is both the only list entry and the filter for the photo checks. If
    ''' nothing is selected, SelectedValue.ToString throws after the panel has been shown, and the
    ''' Catch hides it again.
    ''' </summary>
    Private Sub imprimer_trombinoscope_classe()
        Try
            If Cl_Commun.base_eleve Is Nothing Then
                'aucune BDD chargee
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "imprimer_trombinoscope_classe", Me.Name)
            Else
                If pnl_ouverture_liste.Visible = True Then
                    'panel déjà ouvert, fenêtre déjà lancée
                    Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("calrovioscopeDejaOuvert"), "imprimer_trombinoscope_classe", Me.Name)
                Else
                    pnl_ouverture_liste.Visible = True
                    pnl_ouverture_liste.BringToFront()

                    Dim liste_classes As New List(Of String)
                    liste_classes.Add(lst_classes.SelectedValue.ToString)

                    Dim i_thread_imprime As New delegate_type_imprime(AddressOf imprimer_trombinoscope_classe_thread)

                    'si photos dans BDD 1 et BDD 2, propose de choisir un format : maximal / reduit
                    If Cl_Fonctions.existe_photos_normales(lst_classes.SelectedValue.ToString, "", Nothing, "") Then
                        If Cl_Fonctions.existe_photos_reduites(lst_classes.SelectedValue.ToString, "", Nothing, "") Then
                            Dim fenetre As New Form_MsgBox(Cl_Commun.langue.get_texte("imprimerQualiteMaxReduite"), Cl_Commun.langue.get_texte("qualite"), Cl_Commun.langue.get_texte("maximale"), Cl_Commun.langue.get_texte("reduite"), "")

                            If fenetre.boutonClick = Form_MsgBox.bouton1 Then
                                i_thread_imprime.BeginInvoke(liste_classes, True, Nothing, Nothing)
                            ElseIf fenetre.boutonClick = Form_MsgBox.bouton2 Then
                                i_thread_imprime.BeginInvoke(liste_classes, False, Nothing, Nothing)
                            Else
                                'annulation
                                Me.Invoke(New delegate_type(AddressOf cacher_lbl_ouverture_liste))
                            End If
                        Else
                            i_thread_imprime.BeginInvoke(liste_classes, True, Nothing, Nothing)
                        End If
                    Else
                        ' No normal photos for this class, so reduced size is passed without
                        ' checking that reduced photos exist.
                        i_thread_imprime.BeginInvoke(liste_classes, False, Nothing, Nothing)
                    End If
                End If
            End If
        Catch ex As Exception
            ' The panel shown above is hidden again, so a later print is not refused.
            pnl_ouverture_liste.Visible = False
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurPreparationAffichageCalrovioscope"), ex.Message, "imprimer_trombinoscope_classe", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the general sheet window modally, passing this form. Unlike the class prints, it never
    ''' shows pnl_ouverture_liste itself; it only refuses to open while another print has the panel
    ''' visible.
    ''' </summary>
    Private Sub imprimer_trombinoscope_global()
        Try
            If Cl_Commun.base_eleve Is Nothing Then
                'aucune BDD chargee 
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "imprimer_trombinoscope_global", Me.Name)
            Else
                If pnl_ouverture_liste.Visible = True Then
                    'panel déjà ouvert, fenêtre déjà lancée
                    Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("calrovioscopeDejaOuvert"), "imprimer_trombinoscope_global", Me.Name)
                Else
                    Dim frm_trombinoscope_general As New Form_trombinoscope_general(Me)
                    frm_trombinoscope_general.ShowDialog()
                End If
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurPreparationAffichageCalrovioscope"), ex.Message, "imprimer_trombinoscope_global", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the transfer window modally, and only once a pupil database is loaded.
    ''' </summary>
    Private Sub ouvrir_transferer()
        Try
            If Cl_Commun.base_eleve Is Nothing Then
                'aucune BDD chargee
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "ouvrir_transferer", Me.Name)
            Else
                Dim frm_transferer As New Form_transferer
                frm_transferer.ShowDialog()
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurOuvertureFenetre") & " """ & Cl_Commun.langue.get_texte("titreTransfert") & """. " & Cl_Commun.langue.get_texte("veuillezRecommencer"), ex.Message, "ouvrir_transferer", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Form-level shortcuts: PageUp moves to the previous pupil, PageDown or Enter to the next, F8
    ''' marks the pupil absent and F1 opens help. F6 is only marked handled, so it is consumed with
    ''' no action. Any other key passes through untouched.
    ''' </summary>
    Private Sub touches_raccourci(ByVal touche As KeyEventArgs)
        Try
            If touche.KeyValue = Keys.PageUp Then
                touche.Handled = True
                selectionner_eleve_precedent()
            ElseIf touche.KeyValue = Keys.PageDown Or touche.KeyValue = Keys.Enter Then
                touche.Handled = True
                selectionner_eleve_suivant()
            ElseIf touche.KeyValue = Keys.F6 Then
                touche.Handled = True
            ElseIf touche.KeyValue = Keys.F8 Then
                touche.Handled = True
                placer_photo_eleve_absent()
            ElseIf touche.KeyValue = Keys.F1 Then
                'le HelpProvider de Mono n'ouvre pas le fichier d'aide
                touche.Handled = True
                ouvrir_aide()
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurAccesToucheRaccourci"), ex.Message, "touches_raccourci", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Shortcuts for the pupil list. Deletion uses the default threaded mode, so the handler
    ''' returns before the files are removed. Left and Right are marked handled but have no action
    ''' of their own.
    ''' </summary>
    Private Sub touches_raccourci_lst_eleves(ByVal touche As KeyEventArgs)
        Try
            ' Delete and Backspace both remove every photo of the selected pupil.
            ' SuppressKeyPress stops the key from also reaching the combo.
            If touche.KeyValue = Keys.Delete Then
                supprimer_toutes_photos_eleve()
                touche.Handled = True
                touche.SuppressKeyPress = True
            ElseIf touche.KeyValue = Keys.Back Then
                supprimer_toutes_photos_eleve()
                touche.Handled = True
                touche.SuppressKeyPress = True
            ElseIf touche.KeyValue = Keys.Left Then
                touche.Handled = True
            ElseIf touche.KeyValue = Keys.Right Then
                touche.Handled = True
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurAccesToucheRaccourciLstEleves"), ex.Message, "touches_raccourci_lst_eleves", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Owner-draw handler for lst_classes; the class name is column 0 of each item's DataRowView. A
    ''' selected item gets the menu highlight. Otherwise the background shows progress: green if the
    ''' name is in classes_photos_finies, light coral if it is only in classes_photos_commencees,
    ''' and the list's normal colour in every other case.
    ''' </summary>
    Private Sub surligner_classes_finies(ByVal e As DrawItemEventArgs)
        Try
            ' Index is -1 when there is no item to draw, and the range test skips it; the edit
            ' portion of the combo is then left undrawn by the empty branch.
            If e.Index >= 0 And e.Index < lst_classes.Items.Count Then
                'si combobox
                If (e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit Then
                Else
                    Dim brush As SolidBrush

                    'si selectionne
                    If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                        'surlignage de l'item
                        brush = New SolidBrush(SystemColors.MenuHighlight)
                        e.Graphics.FillRectangle(brush, e.Bounds)

                        'texte
                        Dim row As DataRowView = lst_classes.Items(e.Index)
                        Dim texte As String = row(0)

                        brush = New SolidBrush(SystemColors.HighlightText)
                        e.Graphics.DrawString(texte, lst_classes.Font, brush, e.Bounds)
                        e.DrawFocusRectangle()
                    Else

                        Dim row As DataRowView = lst_classes.Items(e.Index)
                        Dim texte As String = row(0)

                        ' Finished is tested first, so a class present in both lists is drawn
                        ' green.
                        If classes_photos_finies.Contains(texte) Then
                            'vert
                            brush = New SolidBrush(Color.LightGreen)
                        ElseIf classes_photos_commencees.Contains(texte) Then
                            'rouge
                            brush = New SolidBrush(Color.LightCoral)
                        Else
                            brush = New SolidBrush(lst_classes.BackColor)
                        End If

                        e.Graphics.FillRectangle(brush, e.Bounds)

                        e.Graphics.DrawString(texte, lst_classes.Font, New SolidBrush(lst_classes.ForeColor), e.Bounds)
                        e.DrawFocusRectangle()
                    End If
                End If
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurSurlignageClassesFinies"), ex.Message, "surligner_classes_finies", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Owner-draw handler for lst_eleves. Each item's DataRowView holds the display text in column
    ''' 1 and the Cl_Eleve object in column 3. An unselected pupil with at least one normal photo is
    ''' drawn green, any other in the list's background colour. For example, a pupil with 0 normal
    ''' photos but some reduced ones stays uncoloured.
    ''' </summary>
    Private Sub surligner_eleves_finis(ByVal e As DrawItemEventArgs)
        Try
            If e.Index >= 0 And e.Index < lst_eleves.Items.Count Then
                'si combobox
                If (e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit Then
                Else

                    Dim brush As SolidBrush

                    If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                        'surlignage de l'item
                        brush = New SolidBrush(SystemColors.MenuHighlight)
                        e.Graphics.FillRectangle(brush, e.Bounds)

                        'texte
                        Dim row As DataRowView = lst_eleves.Items(e.Index)
                        Dim texte As String = row(1)

                        brush = New SolidBrush(SystemColors.HighlightText)
                        e.Graphics.DrawString(texte, lst_eleves.Font, brush, e.Bounds)
                        e.DrawFocusRectangle()
                    Else

                        Dim row As DataRowView = lst_eleves.Items(e.Index)
                        Dim texte As String = row(1)

                        ' DirectCast throws if column 3 does not hold a Cl_Eleve; the Catch then
                        ' reports it for that item.
                        Dim eleve As Cl_Eleve = DirectCast(row(3), Cl_Eleve)
                        Dim nb_photos As Integer = eleve.get_nb_photos(Cl_Commun.TypePhoto.NORMALE)

                        If nb_photos >= 1 Then
                            'vert
                            brush = New SolidBrush(Color.LightGreen)
                        Else
                            brush = New SolidBrush(lst_eleves.BackColor)
                        End If

                        e.Graphics.FillRectangle(brush, e.Bounds)

                        e.Graphics.DrawString(texte, lst_eleves.Font, New SolidBrush(lst_eleves.ForeColor), e.Bounds)
                        e.DrawFocusRectangle()
                    End If
                End If
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurSurlignageElevesFinies"), ex.Message, "surligner_eleves_finis", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Produces up to three photo exports into one chosen folder: alphabetical, by class with the
    ''' sub-directory flag on, and by INE number when any pupil has one. It first asks where name
    ''' particles go if any pupil has one, then builds the file-name pattern from the answer. Next
    ''' it creates frm_export_permanent with every pupil checked and runs the exports in order,
    ''' switching the all-classes check between them.
    ''' </summary>
    Private Sub exporter_photos_image92_ecole()
        Try
            Dim code_ecole As String = String.Empty

            Dim faut_traiter_particules As Boolean = False
            Dim traiter_particules_avant As Boolean = False
            Dim traiter_particules_apres As Boolean = False

            Dim liste_eleves As New Cl_Eleves

            ' Loaded with the surname and particle fields, which the scan below reads; the loop
            ' stops at the first non-empty particle.
            liste_eleves.ChargerElevesClasses(New List(Of String),
                                              Cl_Commun.base_eleve,
                                              Cl_Eleve.champ.nom_famille,
                                              Cl_Eleve.champ.particule,
                                              Cl_Eleve.champ.aucun,
                                              Cl_Eleve.champ.aucun)
            'On vérifie la présence de particules dans les noms de famille
            For Each eleve As Cl_Eleve In liste_eleves
                If Not String.IsNullOrEmpty(eleve.particule) Then
                    faut_traiter_particules = True
                    Exit For
                End If
            Next

            'Si on en a trouvé, on demande l'ordre
            If faut_traiter_particules Then
                ' bouton1 puts the particle before the surname and bouton2 after it. The third
                ' button, or any other way of closing, sets neither flag, so the particle is left
                ' out of the pattern.
                Dim frm_msgbox As New Form_MsgBox("Certains élèves ont des noms à particule. Où souhaitez-vous placer la particule ?",
                                                  "Particules",
                                                  "Avant le nom de famille",
                                                  "Après le nom de famille",
                                                  "Ne pas utiliser la particule")
                If frm_msgbox.boutonClick = Form_MsgBox.bouton1 Then
                    traiter_particules_avant = True
                ElseIf frm_msgbox.boutonClick = Form_MsgBox.bouton2 Then
                    traiter_particules_apres = True
                End If
            End If

            ' The pattern becomes "[particule] [Nom] [Prenom]" for before, "[Nom] [particule]
            ' [Prenom]" for after and "[Nom] [Prenom]" otherwise. Cancelling this folder dialog
            ' skips every export without a message.
            dlg_repertoire_photos.Description = "Sélectionnez le répertoire où copier les 3 exports"

            If dlg_repertoire_photos.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim repertoire As String = dlg_repertoire_photos.SelectedPath

                ' Stored in the form field so that placer_photo_eleve_absent can reuse this export
                ' form later; each run replaces the previous instance.
                frm_export_permanent = New Form_exporter_photos(Me, Cl_Commun.infos_application)
                frm_export_permanent.charger_formulaire()

                frm_export_permanent.cocher_tous_les_eleves()
                frm_export_permanent.active_coche_toutes_les_classes(False)

                ' Turned off before the exports; the matching Finally below turns it back on.
                Control.CheckForIllegalCrossThreadCalls = False
                Try

                Try
                    ' The school code prefixes each export folder name, followed by a dash; for
                    ' example, code X gives X-EXPORT-ALPHABETIQUE. It is read from the first row
                    ' only when that row has at least five columns. Any failure in the query is
                    ' ignored, and the folders then get no prefix.
                    Dim sql As String = "SELECT * FROM infos_etablissement;"

                    Dim dr_ecole As OleDbDataReader = Cl_Fonctions.ExecuterSQLRetour(Cl_Commun.base_eleve, sql, False)

                    If dr_ecole.Read Then
                        If dr_ecole.FieldCount >= 5 Then
                            code_ecole = dr_ecole.Item("code").ToString & "-"
                        End If
                    End If

                    dr_ecole.Close()
                Catch ex As Exception

                End Try

                'export 1 : alphabetique, sans classe
                frm_export_permanent.exporter_photos_format(IIf(traiter_particules_avant, "[particule] ", String.Empty) & "[Nom] " & IIf(traiter_particules_apres, "[particule] ", String.Empty) & "[Prenom]",
                                                            repertoire & "\" & code_ecole & "EXPORT-ALPHABETIQUE",
                                                            False,
                                                            String.Empty,
                                                            String.Empty,
                                                            False,
                                                            False)

                ' Export 1 ran with the all-classes check off and a False sub-directory flag;
                ' export 2 turns the check on and passes True.
                frm_export_permanent.active_coche_toutes_les_classes(True)

                'export 2 : par classe, avec classe pour le trombi
                frm_export_permanent.exporter_photos_format(IIf(traiter_particules_avant, "[particule] ", String.Empty) & "[Nom] " & IIf(traiter_particules_apres, "[particule] ", String.Empty) & "[Prenom]",
                                                            repertoire & "\" & code_ecole & "EXPORT-PAR-CLASSE",
                                                            False,
                                                            String.Empty,
                                                            String.Empty,
                                                            True,
                                                            False)

                'export 3 : numéro INE
                liste_eleves.ChargerElevesClasses(New List(Of String),
                                                  Cl_Commun.base_eleve,
                                                  Cl_Eleve.champ.nom_famille,
                                                  Cl_Eleve.champ.particule,
                                                  Cl_Eleve.champ.aucun,
                                                  Cl_Eleve.champ.aucun)

                Dim faut_traiter_ine As Boolean = False

                'On vérifie la présence de numéros INE
                For Each eleve As Cl_Eleve In liste_eleves
                    If Not String.IsNullOrEmpty(eleve.numero_ine) Then
                        faut_traiter_ine = True
                        Exit For
                    End If
                Next

                ' The INE export is skipped when no loaded pupil has a number; before it, the
                ' all-classes check is turned off again, as for export 1.
                If faut_traiter_ine Then
                    frm_export_permanent.active_coche_toutes_les_classes(False)
                    frm_export_permanent.exporter_photos_format("[numero_ine]",
                                                                                repertoire & "\" & code_ecole & "NUMERO-GESTION-ELEVE",
                                                                                False,
                                                                                String.Empty,
                                                                                String.Empty,
                                                                                False,
                                                                                False)
                End If

                ' Cross-thread checks stay off across all three exports and are switched back on
                ' here, also when an export fails.
                Finally
                Control.CheckForIllegalCrossThreadCalls = True
                End Try

                ' Reached only after every export returns without throwing. A failing export goes
                ' to the outer Catch instead, after the Finally has restored the cross-thread
                ' checks.
                Cl_Fonctions.affiche_information("Exportation terminée", "exporter_photos_image92_ecole", Me.Name)
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur("Erreur d'exportation des photos pour l'établissement scolaire", ex.Message, "exporter_photos_image92_ecole", Me.Name, True)
        End Try
    End Sub

End Class
