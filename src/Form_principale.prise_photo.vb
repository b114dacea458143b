' Receives photos from a camera and files them under a student, by three routes: an event callback
' from a device reached through WPD/MTP, a loop that polls a folder for new image files, and WIA
' item transfers run through a delegate. The first two routes read the selected student, ask
' before replacing when the last photo slot is taken, and write a full-size and a reduced copy
' numbered one past the existing photos. They then refresh the display, update class progress and
' scroll on. While a photo is handled, a helper thread animates a waiting label on the UI thread,
' and it is aborted when the photo is done. Shared counters in Cl_Commun hold the photos taken,
' checked against the demo limit, and the WIA copies still running, which the MTP callback waits
' on.
Imports System.IO
Imports System.ServiceProcess
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Threading
Imports TrombinoCommun

Partial Public Class Form_principale
    Inherits TrombinoCommun.Form_principale

#Region "Variables"
#End Region

#Region "callback"
    ''' <summary>
    ''' Handles one device event. eventCode is narrowed to UShort and eventValue to UInteger, so a
    ''' value outside those ranges throws and reaches the general Catch, which reports a connection
    ''' error. Only code 16386 imports a photo, and it uses eventValue as the object handle for both
    ''' MTP requests. Codes 16390 to 16397 do nothing, and any other code is logged as a
    ''' disconnection and closes the device view.
    ''' </summary>
    Public Sub callback_appareil_photo_wpd(ByVal eventCode As Object, ByVal eventValue As Object)
        ' Declared outside the Try so the Catch can stop it. If the error comes before the thread
        ' is created, it is still Nothing, and the inner Try in the Catch absorbs the failed
        ' Abort.
        Dim thread_afficher_attente As Thread = Nothing
        Try
            Logger.info(Me.Name, "callback_appareil_photo_wpd", "eventValue : " & eventValue, Logger.TypeLog.normal)
            Dim code_evenement As UShort = CUShort(eventCode)
            Dim valeur_evenement As UInteger = CUInt(eventValue)
            Select Case code_evenement
                Case 16386
                    If TrombinoCommun.Cl_Commun.base_eleve IsNot Nothing Then
                        ' And is not short-circuit, so both sides are evaluated. In a demo build
                        ' with a maximum of 10, the eleventh event finds nb_photos_prises = 10 >=
                        ' 10, so only the message appears and nothing is copied from the device.
                        If TrombinoCommun.Cl_Commun.infos_application.est_demo And Cl_Commun.nb_photos_prises >= Cl_Commun.nb_photos_prises_max Then
                            Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("versionDeDemoDe") & " " & TrombinoCommun.Cl_Commun.infos_application.titre_application & " " & TrombinoCommun.Cl_Commun.langue.get_texte("nePermetPasPlusDe") & " " & CStr(Cl_Commun.nb_photos_prises_max) & " " & TrombinoCommun.Cl_Commun.langue.get_texte("photos"), "appareil_callback_fonction", Me.Name)
                        Else
                            Logger.info(Me.Name, "callback_appareil_photo_wpd", "debut thread attente copie arriere plan", Logger.TypeLog.normal)
                            ' Blocks this callback, checking every 200 ms, until no WIA copy is
                            ' counted as running, so the photo count read below includes the
                            ' photos those copies are writing. There is no timeout.
                            While Cl_Commun.nb_copie_photo_originale_en_cours > 0
                                Logger.info(Me.Name, "callback_appareil_photo_wpd", "Cl_Commun.nb_copie_photo_originale_en_cours=" & CStr(Cl_Commun.nb_copie_photo_originale_en_cours), Logger.TypeLog.normal)
                                Thread.Sleep(200)
                            End While
                            Logger.info(Me.Name, "callback_appareil_photo_wpd", "fin thread attente copie arriere plan", Logger.TypeLog.normal)
                            ' The one-element parameter array holds the object handle, and it is
                            ' reused unchanged for the GetObject request further down.
                            Dim parametres As UInteger() = New UInteger() {valeur_evenement}
                            ' GetObjectInfo is asked first so the object's format can be checked
                            ' before its bytes are downloaded. A response without data ends the
                            ' event silently.
                            Dim reponse_mtp As WpdMtpLib.MtpResponse = Cl_Commun.wpd_command.Execute(WpdMtpLib.MtpOperationCode.GetObjectInfo, parametres, Nothing)
                            If reponse_mtp.Data IsNot Nothing Then
                                ' A visible waiting label means a photo is already being
                                ' processed, and then this event is dropped, not queued.
                                If Not lbl_chargement.Visible Then
                                    thread_afficher_attente = New Thread(AddressOf afficher_attente_thread)
                                    thread_afficher_attente.Start()
                                    Control.CheckForIllegalCrossThreadCalls = False
                                    ' The cross-thread check is off only for this read of the
                                    ' selected student, and it is turned back on straight after.
                                    Dim eleve As Cl_Eleve = get_eleve_selectionne()
                                    Control.CheckForIllegalCrossThreadCalls = True
                                    Dim nb_photos As Integer = eleve.get_nb_photos(TrombinoCommun.Cl_Commun.TypePhoto.grand)
                                    ' With 2 full-size photos the new one becomes number 3. The
                                    ' number is fixed here, before any deletion that the question
                                    ' below may cause.
                                    Dim numero_photo As Integer = nb_photos + 1
                                    Dim infos_objet As New WpdMtpLib.ObjectInfo(reponse_mtp.Data)
                                    If infos_objet IsNot Nothing Then
                                        ' Only objects whose ObjectFormat equals 14337 are
                                        ' downloaded. Any other object only ends the waiting
                                        ' animation.
                                        If infos_objet.ObjectFormat = 14337 Then
                                            Dim photo_supprimee As Boolean = False
                                            ' Defaults to Yes, so a student whose last slot is
                                            ' free gets the photo without being asked.
                                            Dim reponse As Integer = MsgBoxResult.Yes
                                            ' Asks only when slot nb_photos_par_eleve is filled.
                                            ' With 3 photos per student and photo 3 present, Yes
                                            ' deletes slot 3 before the download, and No keeps the
                                            ' student's photos and skips the download.
                                            If eleve.photo_existe(Cl_Commun.nb_photos_par_eleve, TrombinoCommun.Cl_Commun.TypePhoto.grand) Then
                                                'sous Mono, une boîte modale ouverte par ce fil lit le handle de la fenêtre principale
                                                Control.CheckForIllegalCrossThreadCalls = False
                                                reponse = MsgBox(TrombinoCommun.Cl_Commun.langue.get_texte("attentionEleveADejaPhoto"), MsgBoxStyle.YesNo, TrombinoCommun.Cl_Commun.langue.get_texte("photoExistante"))
                                                If reponse = MsgBoxResult.Yes Then
                                                    photo_supprimee = True
                                                    supprimer_photo_eleve_thread(Cl_Commun.nb_photos_par_eleve, False)
                                                End If
                                            End If
                                            ' Clears the student's picture boxes on the UI thread
                                            ' before afficher_photos_eleve redraws them. It is
                                            ' skipped after a deletion, so the boxes are not
                                            ' cleared twice.
                                            If Not photo_supprimee Then Me.Invoke(New delegate_type(AddressOf supprimer_imgboxs_photos_eleve))
                                            If reponse = MsgBoxResult.Yes Then
                                                ' Downloads the object's bytes with the same handle.
                                                ' If the response code is not OK, nothing is written
                                                ' and only the label is hidden further down.
                                                reponse_mtp = Cl_Commun.wpd_command.Execute(WpdMtpLib.MtpOperationCode.GetObject, parametres, Nothing)
                                                If reponse_mtp.ResponseCode = WpdMtpLib.MtpResponseCode.OK Then
                                                    Dim chemin_photo_destination As String = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.grand, numero_photo)
                                                    If File.Exists(chemin_photo_destination) Then File.Delete(chemin_photo_destination)
                                                    Dim chemin_photo_reduit As String
                                                    ' The downloaded bytes are written as they are, and
                                                    ' the rotation and quality settings are applied
                                                    ' afterwards by modifier_photo.
                                                    Using flux As New FileStream(chemin_photo_destination, FileMode.Create, FileAccess.Write)
                                                        flux.Write(reponse_mtp.Data, 0, reponse_mtp.Data.Length)
                                                    End Using
                                                    modifier_photo(chemin_photo_destination, Cl_Commun.rotation_photo, Cl_Commun.qualite_photo, "")
                                                    chemin_photo_reduit = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.reduit, numero_photo)
                                                    If File.Exists(chemin_photo_reduit) Then File.Delete(chemin_photo_reduit)
                                                    ' The reduced copy is taken from the full-size file
                                                    ' that has already been rotated, which is why the
                                                    ' next call passes a rotation of 0 so the image is
                                                    ' not turned twice.
                                                    File.Copy(chemin_photo_destination, chemin_photo_reduit)
                                                    modifier_photo(chemin_photo_reduit, 0, Cl_Commun.qualite_photo_reduit, "")
                                                    ' Runs only once both files for numero_photo exist.
                                                    supprimer_trous_entre_photos(eleve)
                                                    Logger.info(Me.Name, "callback_appareil_photo_wpd", "nouvelle photo : afficher réduit", Logger.TypeLog.normal)
                                                    afficher_photos_eleve(eleve)
                                                    ' Class progress is refreshed for the photographed
                                                    ' student's class through Invoke, first the started
                                                    ' state and then the finished state.
                                                    Me.Invoke(New delegate_type_rechercher_classe_finie(AddressOf rechercher_classe_commencee), New Object() {eleve.classe, True})
                                                    Me.Invoke(New delegate_type_rechercher_classe_finie(AddressOf rechercher_classe_finie), New Object() {eleve.classe, True})
                                                    'le défilement ne change pas d'élève tant que le label d'attente est affiché
                                                    thread_afficher_attente.Abort()
                                                    Me.Invoke(New delegate_type(AddressOf cacher_label_attente))
                                                    faire_defilement_auto()
                                                    ' Counted only after both files are written. This is
                                                    ' the counter that the demo limit checks.
                                                    Cl_Commun.nb_photos_prises = Cl_Commun.nb_photos_prises + 1
                                                End If
                                            Else
                                                ' After No, the existing photos are drawn again in
                                                ' the boxes cleared just above, and nothing is
                                                ' downloaded.
                                                afficher_photos_eleve(eleve)
                                            End If
                                        End If
                                    End If
                                    ' Reached by every path that started the waiting thread,
                                    ' including the successful one, which has already stopped it
                                    ' and hidden the label.
                                    thread_afficher_attente.Abort()
                                    Me.Invoke(New delegate_type(AddressOf cacher_label_attente))
                                End If
                            End If
                        End If
                    End If
                Case 16390
                Case 16392
                Case 16394
                Case 16396
                Case 16397
                ' Any code not listed above, including unknown ones, is treated as the device
                ' going away.
                Case Else
                    Logger.info(Me.Name, "callback_appareil_photo_wpd", "WPDEventDeviceDisconnected", Logger.TypeLog.normal)
                    Me.Invoke(New delegate_type(AddressOf fermer_et_afficher_connection_appareil))
            End Select
        Catch ex_abort As ThreadAbortException
        Catch ex As Exception
            ' Any other failure shows the connection error, stops the waiting animation and then
            ' reports the capture error with the exception message.
            Me.Invoke(New delegate_type(AddressOf afficher_erreur_connection_appareil))
            Try
                Logger.info(Me.Name, "callback_appareil_photo_wpd", "thread_afficher_attente.Suspend()", Logger.TypeLog.normal)
                thread_afficher_attente.Abort()
            Catch ex2 As Exception
            End Try
            Me.Invoke(New delegate_type(AddressOf cacher_label_attente))
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurCapturePhoto"), ex.Message, "callback_appareil_photo_wpd", Me.Name, True)
        End Try
    End Sub
#End Region

#Region "nouvelle photo (sens active)"
    ''' <summary>
    ''' Runs as an endless loop, one pass every 500 ms, until its thread is aborted. Each pass
    ''' compares the image files under Cl_Commun.chemin_appareil_photo with the baseline in
    ''' Cl_Commun.photos_dans_appareil, which must be set before the loop starts. Fewer files only
    ''' resets the baseline. More files imports each file whose full name is not in the baseline. An
    ''' equal count checks instead for a new subfolder to watch.
    ''' </summary>
    Private Sub detecter_nouvelle_photo()
        Dim thread_afficher_attente As Thread = Nothing
        Try
            Dim photos_actuelles, sous_repertoires_actuels As ArrayList
            Dim fichier_photo As FileInfo = Nothing
            Dim nouveau_repertoire As String = ""
            Dim image_trouvee As Boolean = False
            Dim repertoire_trouve As Boolean = False
            Dim i As Integer
            Dim chemin_photo_destination, chemin_photo_reduit As String
            Dim message_demo_affiche As Boolean = False
            ' Starts as an empty student so the class updates after the file loop always have an
            ' object. They read it only when a file was found.
            Dim eleve As New Cl_Eleve()

            ' Subfolders that already exist when polling starts form the baseline, so only folders
            ' created later are offered.
            Cl_Commun.sous_repertoires_complement = Cl_Fonctions.get_sous_repertoires_dans_repertoire(Cl_Commun.chemin_appareil_photo, True)
            Logger.info(Me.Name, "detecter_nouvelle_photo", "Cl_Commun.sous_repertoires_complement.Count= " & Cl_Commun.sous_repertoires_complement.Count.ToString(), Logger.TypeLog.normal)
            While True
                If TrombinoCommun.Cl_Commun.base_eleve IsNot Nothing Then
                    If TrombinoCommun.Cl_Commun.infos_application.est_demo And Cl_Commun.nb_photos_prises >= Cl_Commun.nb_photos_prises_max Then
                        ' The demo message is shown once per run of this loop, but polling goes
                        ' on, so a baseline taken later could still change.
                        If Not message_demo_affiche Then
                            Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("versionDeDemoDe") & " " & TrombinoCommun.Cl_Commun.infos_application.titre_application & " " & TrombinoCommun.Cl_Commun.langue.get_texte("nePermetPasPlusDe") & " " & CStr(Cl_Commun.nb_photos_prises_max) & " " & TrombinoCommun.Cl_Commun.langue.get_texte("photos"), "appareil_callback_fonction", Me.Name)
                            message_demo_affiche = True
                        End If
                    Else
                        ' A pass is skipped while the waiting label is shown, so two photos are
                        ' never processed at the same time.
                        If Not lbl_chargement.Visible Then
                            photos_actuelles = Cl_Fonctions.get_fichiers_images_dans_repertoire(Cl_Commun.chemin_appareil_photo, True)
                            ' Fewer files, for example after photos were deleted on the camera,
                            ' only replaces the baseline, and nothing is imported.
                            If Cl_Commun.photos_dans_appareil.Count > photos_actuelles.Count Then
                                Logger.info(Me.Name, "detecter_nouvelle_photo", "Cl_Commun.photos_dans_appareil.Count " & Cl_Commun.photos_dans_appareil.Count.ToString() & " > photos_actuelles.Count " & photos_actuelles.Count.ToString(), Logger.TypeLog.normal)
                                Cl_Commun.photos_dans_appareil = photos_actuelles
                            ElseIf Cl_Commun.photos_dans_appareil.Count < photos_actuelles.Count Then
                                Logger.info(Me.Name, "detecter_nouvelle_photo", "Cl_Commun.photos_dans_appareil.Count " & Cl_Commun.photos_dans_appareil.Count.ToString() & " < photos_actuelles.Count " & photos_actuelles.Count.ToString(), Logger.TypeLog.normal)
                                ' A file is new when its full name is missing from the baseline.
                                ' With baseline {a, b} and current {a, b, c, d}, c and d are
                                ' imported, d first. A renamed file also counts as new.
                                Dim noms_photos As New ArrayList()
                                Dim nom_photo As String
                                For i = 0 To Cl_Commun.photos_dans_appareil.Count - 1
                                    noms_photos.Add(CType(Cl_Commun.photos_dans_appareil(i), FileInfo).FullName)
                                Next
                                image_trouvee = False
                                eleve = New Cl_Eleve()
                                ' The loop runs backwards so that RemoveAt(i) further down leaves
                                ' the indexes still to be visited unchanged.
                                For i = photos_actuelles.Count - 1 To 0 Step -1
                                    nom_photo = CType(photos_actuelles(i), FileInfo).FullName
                                    If Array.IndexOf(noms_photos.ToArray(), nom_photo) = -1 Then
                                        fichier_photo = CType(photos_actuelles(i), FileInfo)
                                        image_trouvee = True
                                        Logger.info(Me.Name, "detecter_nouvelle_photo", "image_trouvee = True", Logger.TypeLog.normal)
                                        thread_afficher_attente = New Thread(AddressOf afficher_attente_thread)
                                        thread_afficher_attente.Start()
                                        Control.CheckForIllegalCrossThreadCalls = False
                                        ' The selected student is read again for each new file, so
                                        ' each photo goes to whoever is selected while it is
                                        ' processed.
                                        eleve = get_eleve_selectionne()
                                        Control.CheckForIllegalCrossThreadCalls = True
                                        Dim photo_supprimee As Boolean = False
                                        Dim reponse As Integer = MsgBoxResult.Yes
                                        If eleve.photo_existe(Cl_Commun.nb_photos_par_eleve, TrombinoCommun.Cl_Commun.TypePhoto.grand) Then
                                            'sous Mono, une boîte modale ouverte par ce fil lit le handle de la fenêtre principale
                                            Control.CheckForIllegalCrossThreadCalls = False
                                            reponse = MsgBox(TrombinoCommun.Cl_Commun.langue.get_texte("attentionEleveADejaPhoto"), MsgBoxStyle.YesNo, TrombinoCommun.Cl_Commun.langue.get_texte("photoExistante"))
                                            If reponse = MsgBoxResult.Yes Then
                                                photo_supprimee = True
                                                ' In this route the boxes are cleared before the
                                                ' deletion, so they are not cleared again
                                                ' afterwards.
                                                Me.Invoke(New delegate_type(AddressOf supprimer_imgboxs_photos_eleve))
                                                supprimer_photo_eleve_thread(Cl_Commun.nb_photos_par_eleve, False)
                                            End If
                                        End If
                                        If Not photo_supprimee Then Me.Invoke(New delegate_type(AddressOf supprimer_imgboxs_photos_eleve))
                                        If reponse = MsgBoxResult.Yes Then
                                            Dim nb_photos As Integer = eleve.get_nb_photos(TrombinoCommun.Cl_Commun.TypePhoto.grand)
                                            Dim numero_photo As Integer = nb_photos + 1
                                            chemin_photo_destination = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.grand, numero_photo)
                                            Logger.info(Me.Name, "detecter_nouvelle_photo", "chemin_photo_destination = " & chemin_photo_destination, Logger.TypeLog.normal)
                                            ' The camera may still be writing the file. The code
                                            ' waits up to 10 × 100 ms for a non-zero length and
                                            ' then up to 10 × 100 ms for the file to be unlocked,
                                            ' and after that it copies anyway.
                                            fichier_photo.Refresh()
                                            Dim nb_essais As Integer = 10
                                            While nb_essais > 0 And fichier_photo.Length = 0
                                                Thread.Sleep(100)
                                                fichier_photo.Refresh()
                                                nb_essais = nb_essais - 1
                                            End While
                                            nb_essais = 10
                                            While nb_essais > 0 And Cl_Fonctions.EstFichierVerrouille(fichier_photo)
                                                Thread.Sleep(100)
                                                fichier_photo.Refresh()
                                                nb_essais = nb_essais - 1
                                            End While
                                            ' Overwrites any file at the destination. The source
                                            ' file stays in place unless
                                            ' supprimer_photos_complement is set.
                                            File.Copy(fichier_photo.FullName, chemin_photo_destination, True)
                                            ' The source file's name is passed on to
                                            ' modifier_photo with the rotation and quality for
                                            ' full size.
                                            modifier_photo(chemin_photo_destination, Cl_Commun.rotation_photo, Cl_Commun.qualite_photo, fichier_photo.Name)
                                            ' With a standard-group licence, the permanent export
                                            ' runs after the full image is saved and before the
                                            ' reduced one. It uses the student and class of this
                                            ' photo.
                                            If Cl_Specifique.licence_appartient_groupe(Cl_Specifique.groupes.standard) Then
                                                Control.CheckForIllegalCrossThreadCalls = False
                                                Try
                                                frm_export_permanent.exporter_photos_format(Cl_Commun.format_export_permanent, Cl_InfosApplication.repertoire_en_cours & Cl_InfosApplication.repertoire_photos_export_permanent, True, eleve.num_auto.ToString(), eleve.classe, Cl_Commun.creer_sous_repertoire_export_permanent, True)
                                                Finally
                                                Control.CheckForIllegalCrossThreadCalls = True
                                                End Try
                                            End If
                                            chemin_photo_reduit = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.reduit, numero_photo)
                                            ' The reduced copy comes from the untouched source,
                                            ' not from the full-size result, so rotation_photo has
                                            ' to be applied again in the next call.
                                            File.Copy(fichier_photo.FullName, chemin_photo_reduit, True)
                                            modifier_photo(chemin_photo_reduit, Cl_Commun.rotation_photo, Cl_Commun.qualite_photo_reduit, fichier_photo.Name)
                                            ' The student is not redrawn while a photo deletion is
                                            ' in progress.
                                            If Not Cl_Commun.suppression_photo_en_cours Then afficher_photos_eleve(eleve)
                                            ' Deleting the source is best-effort. Once it is gone,
                                            ' it leaves the baseline too, so a photo arriving
                                            ' before the next poll is still new.
                                            If Cl_Commun.supprimer_photos_complement Then
                                                Try
                                                    File.Delete(fichier_photo.FullName)
                                                    photos_actuelles.RemoveAt(i)
                                                Catch ex_suppression As Exception
                                                End Try
                                            End If
                                            Cl_Commun.nb_photos_prises = Cl_Commun.nb_photos_prises + 1
                                            thread_afficher_attente.Abort()
                                            Me.Invoke(New delegate_type(AddressOf cacher_label_attente))
                                        Else
                                            ' After No, nothing is copied. The file stays in the
                                            ' new baseline set at the end of this pass, so the
                                            ' question is not asked again for it.
                                            afficher_photos_eleve(eleve)
                                            thread_afficher_attente.Abort()
                                            Me.Invoke(New delegate_type(AddressOf cacher_label_attente))
                                        End If
                                    End If
                                Next
                                ' Class progress and auto-scroll run once after all the new files,
                                ' using the student of the last file processed.
                                If image_trouvee Then
                                    Me.Invoke(New delegate_type_rechercher_classe_finie(AddressOf rechercher_classe_commencee), New Object() {eleve.classe, True})
                                    Me.Invoke(New delegate_type_rechercher_classe_finie(AddressOf rechercher_classe_finie), New Object() {eleve.classe, True})
                                    faire_defilement_auto()
                                End If
                                ' The new baseline is the current listing minus any source files
                                ' deleted in this pass.
                                Cl_Commun.photos_dans_appareil = photos_actuelles
                            Else
                                ' An equal file count leads to a check for a new subfolder.
                                ' Scanning from the end, the first name missing from the subfolder
                                ' baseline is the one offered.
                                sous_repertoires_actuels = Cl_Fonctions.get_sous_repertoires_dans_repertoire(Cl_Commun.chemin_appareil_photo, True)
                                If sous_repertoires_actuels.Count > Cl_Commun.sous_repertoires_complement.Count Then
                                    For i = sous_repertoires_actuels.Count - 1 To 0 Step -1
                                        If Array.IndexOf(Cl_Commun.sous_repertoires_complement.ToArray(), sous_repertoires_actuels(i)) = -1 Then
                                            nouveau_repertoire = CStr(sous_repertoires_actuels(i))
                                            repertoire_trouve = True
                                            Exit For
                                        End If
                                    Next
                                    If repertoire_trouve Then
                                        ' The subfolder baseline is replaced before the answer is
                                        ' read, so the folder is not offered again whatever the
                                        ' answer. Only bouton1 switches the watched path. The file
                                        ' baseline stays as it was and is compared with the new
                                        ' folder on the next pass.
                                        Dim msgbox_repertoire As New Form_MsgBox(TrombinoCommun.Cl_Commun.langue.get_texte("utiliserNouveauRepertoireDebut") & nouveau_repertoire & TrombinoCommun.Cl_Commun.langue.get_texte("utiliserNouveauRepertoireFin"), TrombinoCommun.Cl_Commun.langue.get_texte("detection"), TrombinoCommun.Cl_Commun.langue.get_texte("valeurOui"), TrombinoCommun.Cl_Commun.langue.get_texte("valeurNon"), "")
                                        Cl_Commun.sous_repertoires_complement = sous_repertoires_actuels
                                        If msgbox_repertoire.boutonClick = Form_MsgBox.bouton1 Then
                                            Cl_Commun.chemin_appareil_photo = nouveau_repertoire
                                        End If
                                    End If
                                Else
                                    ' Any count that does not grow only resets the subfolder
                                    ' baseline.
                                    Cl_Commun.sous_repertoires_complement = sous_repertoires_actuels
                                End If
                            End If
                        Else
                            Logger.info(Me.Name, "detecter_nouvelle_photo", "Me.lbl_chargement.Visible est True", Logger.TypeLog.normal)
                        End If
                    End If
                Else
                    Logger.info(Me.Name, "detecter_nouvelle_photo", "Pas de BDD eleves chargée", Logger.TypeLog.normal)
                End If
                ' Every pass sleeps, including passes skipped because of the label, the demo limit
                ' or the missing student database.
                Thread.Sleep(500)
            End While
        Catch ex_abort As ThreadAbortException
        Catch ex As Exception
            ' Stops the animation if it was running, and ignores the failure when the thread was
            ' never created.
            Try
                thread_afficher_attente.Abort()
                Me.Invoke(New delegate_type(AddressOf cacher_label_attente))
            Catch ex2 As Exception
            End Try
            ' After an error the loop is over. The device view is closed and shown again, and
            ' polling does not restart from here.
            Me.Invoke(New delegate_type(AddressOf fermer_et_afficher_connection_appareil))
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurCapturePhotoRepertoire"), ex.Message, "detecter_nouvelle_photo", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the UI thread once a second to update the label, until the thread is aborted. Invoke
    ''' waits for the UI thread each time, and the abort ends the loop without an error message.
    ''' </summary>
    Private Sub afficher_attente_thread()
        Try
            While True
                Me.Invoke(New delegate_type(AddressOf afficher_attente_delegate))
                Thread.Sleep(1000)
            End While
        Catch ex_abort As ThreadAbortException
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The first call after the label was hidden shows it and resets its text to texte_chargement,
    ''' and every call appends caractere_attente while the text is shorter than 20. If the base text
    ''' has 12 characters and the appended one has 1, the text reaches 13 at once and stops at 20
    ''' after 8 calls.
    ''' </summary>
    Private Sub afficher_attente_delegate()
        Try
            If Not lbl_chargement.Visible Then
                lbl_chargement.Visible = True
                lbl_chargement.Text = Cl_Commun.texte_chargement
            End If
            If lbl_chargement.Text.Length < 20 Then lbl_chargement.Text = lbl_chargement.Text & Cl_Commun.caractere_attente
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAffichageLabelChargementEnCours"), ex.Message, "afficher_attente_delegate", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Errors while hiding the label are ignored, because the handlers that call this are
    ''' themselves handling an end or an error.
    ''' </summary>
    Private Sub cacher_label_attente()
        Try
            lbl_chargement.Visible = False
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "recopier photo"
#Region "recopier asynchrone"
    ''' <summary>
    ''' Wraps the copy with an Interlocked counter so the MTP callback can wait until no WIA copy is
    ''' running. The copy catches its own errors, so normally the decrement runs and the counter
    ''' returns to zero.
    ''' </summary>
    Private Sub recopier_photo_delegate_asynchrone(ByVal objetWIA As WIA.Item, eleve As Cl_Eleve)
        Try
            Logger.info(Me.Name, "recopier_photo_delegate_asynchrone", "Cl_Commun.nb_copie_photo_originale_en_cours = " & CStr(Cl_Commun.nb_copie_photo_originale_en_cours) & "+1", Logger.TypeLog.normal)
            Interlocked.Increment(Cl_Commun.nb_copie_photo_originale_en_cours)
            Logger.info(Me.Name, "recopier_photo_delegate_asynchrone", "recopier_une_photo_en_grand(numero_eleve) = (" & eleve.numero & ")", Logger.TypeLog.normal)
            recopier_une_photo_en_grand(objetWIA, eleve)
            Logger.info(Me.Name, "recopier_photo_delegate_asynchrone", "Cl_Commun.nb_copie_photo_originale_en_cours = " & CStr(Cl_Commun.nb_copie_photo_originale_en_cours) & "-1", Logger.TypeLog.normal)
            Interlocked.Decrement(Cl_Commun.nb_copie_photo_originale_en_cours)
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurCopieAsynchrone"), ex.Message, "recopier_photo_delegate_asynchrone", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Transfers the WIA item, saves it as the next full-size photo and copies it to the reduced
    ''' slot before either one is processed. Both files therefore come from the same original and
    ''' both get rotation_photo, each with its own quality. The student is passed in, not read from
    ''' the form, so the photo goes to the student chosen when the copy began.
    ''' </summary>
    Private Sub recopier_une_photo_en_grand(ByVal objetWIA As WIA.Item, eleve As Cl_Eleve)
        Try
            Dim chemin_photo_destination, chemin_photo_mini, chemin_photo_reduit As String
            Dim i As Integer
            Dim image_wia As WIA.ImageFile
            ' Counts photos when the copy starts. If the student's photos change before the save,
            ' the number may already be taken, and then that file is deleted and replaced.
            Dim nb_photos As Integer = eleve.get_nb_photos(TrombinoCommun.Cl_Commun.TypePhoto.grand)
            Dim numero_photo As Integer = nb_photos + 1
            chemin_photo_destination = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.grand, numero_photo)
            Logger.info(Me.Name, "recopier_une_photo_en_grand", "sauve: chemin_photo_destination = " & chemin_photo_destination, Logger.TypeLog.normal)
            ' The item's data is transferred here, and the existing file is removed before
            ' SaveFile writes the new image.
            image_wia = CType(objetWIA.Transfer(), WIA.ImageFile)
            If File.Exists(chemin_photo_destination) Then File.Delete(chemin_photo_destination)
            image_wia.SaveFile(chemin_photo_destination)
            chemin_photo_reduit = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.reduit, numero_photo)
            If File.Exists(chemin_photo_reduit) Then File.Delete(chemin_photo_reduit)
            File.Copy(chemin_photo_destination, chemin_photo_reduit)
            Logger.info(Me.Name, "recopier_une_photo_en_grand", "modifier_photo " & CStr(Cl_Commun.rotation_photo) & " - " & CStr(Cl_Commun.qualite_photo), Logger.TypeLog.normal)
            modifier_photo(chemin_photo_destination, Cl_Commun.rotation_photo, Cl_Commun.qualite_photo, "")
            Logger.info(Me.Name, "recopier_une_photo_en_grand", "modifier_photo reduit " & CStr(Cl_Commun.rotation_photo) & " - " & CStr(Cl_Commun.qualite_photo_reduit), Logger.TypeLog.normal)
            modifier_photo(chemin_photo_reduit, Cl_Commun.rotation_photo, Cl_Commun.qualite_photo_reduit, "")
            Logger.info(Me.Name, "recopier_une_photo_en_grand", "modifier_photo reduit FIN", Logger.TypeLog.normal)
            Control.CheckForIllegalCrossThreadCalls = False
            ' The student is redrawn only if it is still the one on screen, because the copy may
            ' finish after the user has moved on.
            If eleve.numero = lbl_numero_eleve.Text Then
                If Not Cl_Commun.suppression_photo_en_cours Then afficher_photos_eleve(eleve)
            End If
            Control.CheckForIllegalCrossThreadCalls = True
            ' In this route the permanent export runs after both images are saved and after the
            ' display refresh.
            If Cl_Specifique.licence_appartient_groupe(Cl_Specifique.groupes.standard) Then
                Control.CheckForIllegalCrossThreadCalls = False
                Try
                frm_export_permanent.exporter_photos_format(Cl_Commun.format_export_permanent, Cl_InfosApplication.repertoire_en_cours & Cl_InfosApplication.repertoire_photos_export_permanent, True, eleve.num_auto.ToString(), eleve.classe, Cl_Commun.creer_sous_repertoire_export_permanent, True)
                Finally
                Control.CheckForIllegalCrossThreadCalls = True
                End Try
            End If
            Logger.info(Me.Name, "recopier_une_photo_en_grand", "recherche mini a supprimer", Logger.TypeLog.normal)
            ' The mini file uses the same number as the new full-size photo.
            chemin_photo_mini = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.mini, numero_photo)
            Logger.info(Me.Name, "recopier_une_photo_en_grand", "mini a supprimer : " & chemin_photo_mini, Logger.TypeLog.normal)
            ' The mini file for this number is queued, and the whole queue is retried on every
            ' call. Entries leave the queue only once their file existed and was deleted. Files
            ' that do not exist yet stay queued. Copies running side by side share the queue.
            SyncLock Cl_Commun.fichiers_mini_a_supprimer
            Cl_Commun.fichiers_mini_a_supprimer.Add(chemin_photo_mini)
            Logger.info(Me.Name, "recopier_une_photo_en_grand", "Cl_Commun.fichiers_mini_a_supprimer.Count=" & CStr(Cl_Commun.fichiers_mini_a_supprimer.Count), Logger.TypeLog.normal)
            ' Walks backwards so that RemoveAt keeps the remaining indexes valid. Each entry has
            ' its own Try, so one file that cannot be deleted stays queued without stopping the
            ' others.
            For i = Cl_Commun.fichiers_mini_a_supprimer.Count - 1 To 0 Step -1
                Try
                    chemin_photo_mini = Cl_Commun.fichiers_mini_a_supprimer(i).ToString()
                    If File.Exists(chemin_photo_mini) Then
                        File.Delete(chemin_photo_mini)
                        Cl_Commun.fichiers_mini_a_supprimer.RemoveAt(i)
                    End If
                Catch ex_mini As Exception
                End Try
            Next
            End SyncLock
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurCopieDeleguee"), ex.Message, "recopier_une_photo_en_grand", Me.Name, True)
        End Try
        ' Logged whether or not the copy failed, because it sits outside the Try.
        Logger.info(Me.Name, "recopier_une_photo_en_grand", "fin", Logger.TypeLog.normal)
    End Sub

    ''' <summary>
    ''' Completion callback for the asynchronous copy. result.AsyncState must hold the
    ''' delegate_type_recopier_photo that was started. EndInvoke is called only when no copy is
    ''' counted as running, and it rethrows any exception from the call, which is then reported
    ''' here.
    ''' </summary>
    Public Sub recopier_photo_callback(ByVal result As System.IAsyncResult)
        Try
            If Cl_Commun.nb_copie_photo_originale_en_cours = 0 Then
                Dim delegue_recopier As delegate_type_recopier_photo = CType(result.AsyncState, delegate_type_recopier_photo)
                If result.IsCompleted Then delegue_recopier.EndInvoke(result)
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurFinCopiePhoto"), ex.Message, "recopier_photo_callback", Me.Name, True)
        End Try
    End Sub
#End Region
#End Region
End Class
