' Rescales, rotates and re-encodes a student photo as JPEG in place, keeping its metadata where
' the graphics backend allows, and deletes or renumbers a student's photo files on disk. Deletion
' comes in pairs: a *_thread method marshals through Me.Invoke into a *_delegate method that does
' the work on the UI thread. While it works, Cl_Commun.suppression_photo_en_cours is raised, and
' it is lowered again on both success and error. Deletion waits for
' Cl_Commun.nb_copie_photo_originale_en_cours to reach zero before touching files, then refreshes
' the photo display and class tabs. The same Invoke pattern lets the timed auto-advance and the
' update notice act on the form from background code, and most methods report errors through
' Cl_Fonctions.affiche_erreur instead of throwing.
Imports System.IO
Imports TrombinoCommun

Partial Public Class Form_principale
    Inherits TrombinoCommun.Form_principale


#Region "Methodes"
#Region "Photo"
    ''' <summary>
    ''' Overwrites the file at chemin_photo with a copy scaled to qualite percent in each dimension,
    ''' optionally turned a quarter turn, and encoded as JPEG with quality qualite. A missing file
    ''' is ignored without any message, and failures are reported through affiche_erreur rather than
    ''' thrown.
    ''' </summary>
    Public Sub modifier_photo(ByVal chemin_photo As String, ByVal angle As Integer, ByVal qualite As Integer, Optional ByVal metaCommentaire As String = "")
        Try
            If File.Exists(chemin_photo) Then
                Logger.info(Me.Name, "modifier_photo", "chemin_photo=" & chemin_photo, Logger.TypeLog.INFO)
                ' Backslashes are converted to the platform separator so that paths stored with
                ' '\' still open under Mono.
                Dim bm As Bitmap = New System.Drawing.Bitmap(chemin_photo.Replace("\", Path.DirectorySeparatorChar))

                Dim bm_final As Bitmap
                ' The / operator yields a Double, which the Integer assignment rounds: qualite 50
                ' on a 4000x3000 source gives 2000x1500. A qualite of 0 gives a zero-pixel size,
                ' for which the Bitmap constructor throws, and the outer Catch reports it.
                Dim haut_bm As Integer = (bm.Height * qualite) / 100
                Dim larg_bm As Integer = (bm.Width * qualite) / 100
                bm_final = New Bitmap(larg_bm, haut_bm)
                Dim graphicsHandle As Graphics = Graphics.FromImage(bm_final)
                ' DrawImage stretches the whole source into the smaller canvas; only pixels are
                ' carried over, which is why the property items are copied separately below.
                graphicsHandle.DrawImage(bm, 0, 0, larg_bm, haut_bm)


                ' An angle of 90 turns the picture a quarter turn counterclockwise. Any other
                ' non-zero value, such as 270 or -90, turns it a quarter turn clockwise, and 0
                ' leaves it as it is.
                If angle <> 0 Then
                    If angle = 90 Then
                        bm_final.RotateFlip(RotateFlipType.Rotate270FlipNone)
                    Else
                        bm_final.RotateFlip(RotateFlipType.Rotate90FlipNone)
                    End If
                End If

                ' Drawing onto a new Bitmap carries no metadata, so the source's property items
                ' are copied over one by one.
                ' libgdiplus (Mono) cannot set property items: the photo is then saved without its metadata.
                Try
                For Each propItem As System.Drawing.Imaging.PropertyItem In bm.PropertyItems
                    bm_final.SetPropertyItem(propItem)
                Next

                ' On enleve la propriete orientation
                Dim orientationPropertyId As Integer = 274 'Correspond à la propriété "Orientation"
                ' The saved pixels already have their final orientation, so the EXIF orientation
                ' tag copied from the source is dropped; this keeps viewers that honour the tag
                ' from turning the picture again.
                If bm_final.PropertyIdList.Contains(orientationPropertyId) Then
                    bm_final.RemovePropertyItem(orientationPropertyId)
                End If

                ' The comment is written only when metaCommentaire is non-empty. It is stored as
                ' the ASCII bytes of the text, so any character outside ASCII is written as '?'.
                If Not String.IsNullOrEmpty(metaCommentaire) AndAlso bm.PropertyIdList.Length > 0 Then
                    Dim propertyItem As System.Drawing.Imaging.PropertyItem
                    ' PropertyItem has no public constructor, so an existing item is reused as a
                    ' template. A source with no properties has none, and gets no comment. bm
                    ' must still be alive here, so this block stays before bm.Dispose.
                    propertyItem = bm.GetPropertyItem(bm.PropertyIdList(0))
                    propertyItem.Type = 2 ' corresponds to an ASCII string
                    propertyItem.Id = 37510 ' Correspond à la propriété "UserComment"
                    propertyItem.Len = metaCommentaire.Length
                    Dim tb_bytes As Byte() = System.Text.Encoding.ASCII.GetBytes(metaCommentaire) ' transforme en tableau de byte
                    propertyItem.Value = tb_bytes
                    bm_final.SetPropertyItem(propertyItem)
                End If
                Catch ex_metadonnees As NotSupportedException
                End Try

                ' bm must be disposed before the FileStream reopens chemin_photo with
                ' FileMode.Create, because a GDI+ Bitmap built from a file keeps that file locked
                ' and overwriting it would fail.
                graphicsHandle.Dispose()
                bm.Dispose()
                Dim fs As New FileStream(chemin_photo, FileMode.Create, FileAccess.Write)

                ' Encoders are searched by MIME type, trying image/jpg before the standard
                ' image/jpeg.
                Dim ci As Imaging.ImageCodecInfo = getImageCodec("image/jpg")
                If ci Is Nothing Then
                    ci = getImageCodec("image/jpeg")
                End If

                Dim ep As New Imaging.EncoderParameters(1)
                ' The same qualite percentage that scaled the image is reused as the JPEG quality
                ' (0–100), so a lower value both shrinks the photo and compresses it harder.
                ep.Param(0) = New Imaging.EncoderParameter(Imaging.Encoder.Quality, qualite)
                bm_final.Save(fs, ci, ep)
                fs.Close()
                bm_final.Dispose()
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurModificationPhoto"), ex.Message, "modifier_photo", Me.Name, True)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the first installed encoder whose MimeType equals mimetype, or Nothing when none
    ''' matches; modifier_photo tries two spellings for this reason.
    ''' </summary>
    Private Function getImageCodec(ByVal mimetype As String) As Imaging.ImageCodecInfo
        For Each ic As Imaging.ImageCodecInfo In Imaging.ImageCodecInfo.GetImageEncoders()
            If ic.MimeType = mimetype Then
                Return ic
            End If
        Next ic
        Return Nothing
    End Function

    ''' <summary>
    ''' Sleeps on the calling thread for temps_defilement_auto seconds and touches the form only
    ''' through Me.Invoke, so it can be called from a worker thread without freezing the form.
    ''' defilement_auto is checked again after the sleep because it may have been switched off
    ''' meanwhile. Example: with nb_photos_par_eleve = 2, a student holding 2 or more ELEVE photos
    ''' causes the next student to be selected, with a beep if jouer_son_quand_change_eleve_auto is
    ''' set.
    ''' </summary>
    Private Sub faire_defilement_auto()
        Try
            If Cl_Commun.defilement_auto Then
                Logger.info(Me.Name, "faire_defilement_auto", "debut", Logger.TypeLog.INFO)
                Threading.Thread.Sleep(Cl_Commun.temps_defilement_auto * 1000)
                If Cl_Commun.defilement_auto Then
                    Dim eleve_en_cours As Cl_Eleve = Me.Invoke(New delegate_type_return_cleleve(AddressOf get_eleve_selectionne))
                    If eleve_en_cours IsNot Nothing Then
                        Dim nb_photos As Integer = eleve_en_cours.get_nb_photos(TrombinoCommun.Cl_Commun.TypePhoto.ELEVE)
                        If nb_photos >= Cl_Commun.nb_photos_par_eleve Then 'si l'eleve a assez de photos, alors on change d'eleve
                            Me.Invoke(New delegate_type(AddressOf selectionner_eleve_suivant))
                            If Cl_Commun.jouer_son_quand_change_eleve_auto = True Then
                                System.Media.SystemSounds.Beep.Play() 'joue un son pour avertir que l'on change d'eleve
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurDefilementAuto"), ex.Message, "faire_defilement_auto", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' The button offers the opposite of the current state: the 'activate' text while auto-advance
    ''' is off and the 'deactivate' text while it is on. Nothing here watches the flag, so this must
    ''' be called again whenever defilement_auto changes.
    ''' </summary>
    Public Sub remplir_bouton_defilement_auto()
        Try
            If Cl_Commun.defilement_auto = False Then
                btn_mode_auto.Text = TrombinoCommun.Cl_Commun.langue.get_texte("activerDefilementAuto") 'activer defilement auto
            Else
                btn_mode_auto.Text = TrombinoCommun.Cl_Commun.langue.get_texte("desactiverDefilementAuto") 'desactiver defilement auto
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurRemplissageBoutonDefilement"), ex.Message, "remplir_bouton_defilement_auto", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Routes the label change through a blocking Me.Invoke so it happens on the UI thread,
    ''' whichever thread calls this method.
    ''' </summary>
    Public Overrides Sub afficher_mise_a_jour(ByVal etat As Boolean)
        Try
            If etat = True Then
                Me.Invoke(New delegate_type(AddressOf afficher_infos_mise_a_jour))
            Else
                Me.Invoke(New delegate_type(AddressOf cacher_infos_mise_a_jour))
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAffichageInfosMiseAJour"), ex.Message, "afficher_mise_a_jour", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Touches a control directly, so it must run on the UI thread; afficher_mise_a_jour invokes it
    ''' there.
    ''' </summary>
    Public Sub afficher_infos_mise_a_jour()
        Try
            lbl_mise_a_jour_disponible1.Visible = True
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAffichageInfosMiseAJour"), ex.Message, "afficher_mise_a_jour", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of afficher_infos_mise_a_jour, also reached through the Invoke in
    ''' afficher_mise_a_jour.
    ''' </summary>
    Public Sub cacher_infos_mise_a_jour()
        Try
            lbl_mise_a_jour_disponible1.Visible = False
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAffichageInfosMiseAJour"), ex.Message, "cacher_mise_a_jour", Me.Name, True)
        End Try
    End Sub


    ''' <summary>
    ''' Me.Invoke blocks this thread until the deletion has finished on the UI thread; the Boolean
    ''' is boxed into the argument array to match delegate_type_supprimer_photos.
    ''' </summary>
    Private Sub supprimer_toutes_photos_eleve_thread(Optional ByVal decaler_photos As Boolean = True)
        Try
            Me.Invoke(New delegate_type_supprimer_photos(AddressOf Me.supprimer_toutes_photos_eleve_delegate), New Object() {decaler_photos})
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurSuppressionPhoto"), ex.Message, "supprimer_toutes_photos_eleve_thread", Me.Name, True)
        End Try
    End Sub
    Private Sub supprimer_photo_eleve_thread(ByVal index_photo_a_supprimer As Integer, Optional ByVal decaler_photos As Boolean = True)
        Try
            ' The histogram window belongs to the UI thread, so it too is hidden through Invoke,
            ' before the photo is deleted.
            If frm_histogramme.Visible = True Then
                Me.Invoke(New delegate_type(AddressOf frm_histogramme.Hide))
            End If

            ' The arguments follow the parameter order of supprimer_photo_eleve_delegate: the
            ' index first, then decaler_photos.
            Me.Invoke(New delegate_type_supprimer_photo(AddressOf Me.supprimer_photo_eleve_delegate), New Object() {index_photo_a_supprimer, decaler_photos})
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurSuppressionPhoto"), ex.Message, "supprimer_photo_eleve_thread", Me.Name, True)
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the UI thread, in a fixed order: empty the image boxes, wait for pending copies of
    ''' originals, empty the boxes again, run the optional DRARATRO cleanup, delete every ELEVE,
    ''' EXTERNE and THUMBNAIL file, then refresh the photos, class tabs and student list.
    ''' </summary>
    Private Sub supprimer_toutes_photos_eleve_delegate(ByVal decaler_photos As Boolean)
        Try
            Dim eleve_en_cours As Cl_Eleve = get_eleve_selectionne()
            Cl_Commun.suppression_photo_en_cours = True
            Logger.info(Me.Name, "supprimer_toutes_photos_eleve_delegate", "debut", Logger.TypeLog.INFO)
            supprimer_imgboxs_photos_eleve()
            ' Polls every 200 ms until no copy of an original photo is running; because this runs
            ' on the UI thread, the form does not respond while it waits.
            While Cl_Commun.nb_copie_photo_originale_en_cours > 0
                System.Threading.Thread.Sleep(200)
            End While
            supprimer_imgboxs_photos_eleve()

            ' Photo indexes run from 1 to the ELEVE count, so each photo is passed to
            ' supprimer_photos_draratro before its files are deleted below.
            If Cl_Specifique.licence_appartient_groupe(Cl_Specifique.groupes.LYCEE_DRARATRO) = True Then
                Dim nb_photos = eleve_en_cours.get_nb_photos(TrombinoCommun.Cl_Commun.TypePhoto.ELEVE)
                ' Cross-thread checks are off only for the duration of supprimer_photos_draratro
                ' and are turned back on afterwards, even when it fails.
                System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
                Try
                For i = 1 To nb_photos
                    frm_export_permanent.supprimer_photos_draratro(eleve_en_cours, i)
                Next
                Finally
                System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = True
                End Try
            End If

            'suppression des photos
            Dim tb_fichiers = eleve_en_cours.get_toutes_photos(TrombinoCommun.Cl_Commun.TypePhoto.ELEVE)
            ' Each listed file is deleted only if it still exists, so a file already removed
            ' raises no exception; the three loops differ only in the photo type.
            For Each fich As IO.FileInfo In tb_fichiers
                Logger.info(Me.Name, "supprimer_toutes_photos_eleve_delegate", "supprimer " & fich.FullName & " ?", Logger.TypeLog.INFO)
                If File.Exists(fich.FullName) Then
                    IO.File.Delete(fich.FullName)
                End If
            Next
            tb_fichiers = eleve_en_cours.get_toutes_photos(TrombinoCommun.Cl_Commun.TypePhoto.EXTERNE)
            For Each fich As IO.FileInfo In tb_fichiers
                Logger.info(Me.Name, "supprimer_toutes_photos_eleve_delegate", "supprimer " & fich.FullName & " ?", Logger.TypeLog.INFO)
                If File.Exists(fich.FullName) Then
                    IO.File.Delete(fich.FullName)
                End If
            Next
            tb_fichiers = eleve_en_cours.get_toutes_photos(TrombinoCommun.Cl_Commun.TypePhoto.THUMBNAIL)
            For Each fich As IO.FileInfo In tb_fichiers
                Logger.info(Me.Name, "supprimer_toutes_photos_eleve_delegate", "supprimer " & fich.FullName & " ?", Logger.TypeLog.INFO)
                If File.Exists(fich.FullName) Then
                    IO.File.Delete(fich.FullName)
                End If
            Next
            ' The display is refreshed only after all three photo types are gone, so no deleted
            ' file is shown again.
            afficher_photos_eleve(eleve_en_cours)
            rechercher_classe_commencee(eleve_en_cours.classe, True)
            rechercher_classe_finie(eleve_en_cours.classe, True)
            selectionner_liste_eleves()
            ' The flag is lowered both here and in the Catch, so it never stays True once this
            ' method returns.
            Cl_Commun.suppression_photo_en_cours = False
        Catch ex As Exception
            Cl_Commun.suppression_photo_en_cours = False
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurSuppressionPhoto"), ex.Message, "supprimer_toutes_photos_eleve_delegate", Me.Name, True)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes the ELEVE, EXTERNE and THUMBNAIL files of one photo index, with the same
    ''' wait-and-clear sequence as the all-photos variant, then optionally closes the gap through
    ''' decaler_photos_eleve.
    ''' </summary>
    Private Sub supprimer_photo_eleve_delegate(ByVal index_photo_a_supprimer As Integer, ByVal decaler_photos As Boolean)
        Try
            Dim eleve_en_cours As Cl_Eleve = get_eleve_selectionne()
            Cl_Commun.suppression_photo_en_cours = True
            Logger.info(Me.Name, "supprimer_photo_eleve_delegate", "debut", Logger.TypeLog.INFO)
            supprimer_imgboxs_photos_eleve()
            While Cl_Commun.nb_copie_photo_originale_en_cours > 0
                System.Threading.Thread.Sleep(200)
            End While
            supprimer_imgboxs_photos_eleve()

            If Cl_Specifique.licence_appartient_groupe(Cl_Specifique.groupes.LYCEE_DRARATRO) = True Then
                System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = False
                Try

                frm_export_permanent.supprimer_photos_draratro(eleve_en_cours, index_photo_a_supprimer)
                Finally
                System.Windows.Forms.Control.CheckForIllegalCrossThreadCalls = True
                End Try
            End If

            'suppression de la photo
            Dim chemin_photo = eleve_en_cours.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.ELEVE, index_photo_a_supprimer)
            Logger.info(Me.Name, "supprimer_photo_eleve_delegate", "supprimer " & chemin_photo & " ?", Logger.TypeLog.INFO)
            If File.Exists(chemin_photo) Then
                File.Delete(chemin_photo)
            End If
            chemin_photo = eleve_en_cours.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.EXTERNE, index_photo_a_supprimer)
            Logger.info(Me.Name, "supprimer_photo_eleve_delegate", "supprimer " & chemin_photo & " ?", Logger.TypeLog.INFO)
            If File.Exists(chemin_photo) Then
                File.Delete(chemin_photo)
            End If
            'suppression du thumbnail
            chemin_photo = eleve_en_cours.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.THUMBNAIL, index_photo_a_supprimer)
            Logger.info(Me.Name, "supprimer_photo_eleve_delegate", "supprimer " & chemin_photo & " ?", Logger.TypeLog.INFO)
            If File.Exists(chemin_photo) Then
                File.Delete(chemin_photo)
            End If

            ' Renumbering happens after all three files are deleted, so the freed index is empty
            ' when the later photos move down into it.
            If decaler_photos = True Then
                decaler_photos_eleve(eleve_en_cours, index_photo_a_supprimer)
            End If
            afficher_photos_eleve(eleve_en_cours)

            'mise à jour des onglets
            rechercher_classe_commencee(eleve_en_cours.classe, True)
            rechercher_classe_finie(eleve_en_cours.classe, True)
            Cl_Commun.suppression_photo_en_cours = False
        Catch ex As Exception
            Cl_Commun.suppression_photo_en_cours = False
            Cl_Fonctions.affiche_erreur("", ex.Message, "supprimer_photo_eleve_delegate", Me.Name, True)
        End Try

    End Sub
    ''' <summary>
    ''' Moves each ELEVE and THUMBNAIL file whose index is above the deleted one down by one;
    ''' EXTERNE files are not renumbered. Example: with photos 1–4 and photo 2 deleted, 3 becomes 2,
    ''' then 4 becomes 3. A move is skipped when its target exists, so the result depends on
    ''' get_toutes_photos listing files in ascending index order. There is no Try here, so
    ''' exceptions reach the caller's handler.
    ''' </summary>
    Private Sub decaler_photos_eleve(ByVal eleve_en_cours As Cl_Eleve, ByVal index_photo_a_supprimer As Integer)
        Logger.info(Me.Name, "decaler_photos_eleve", "decalage", Logger.TypeLog.INFO)
        Dim tb_photos_eleve As ArrayList
        tb_photos_eleve = eleve_en_cours.get_toutes_photos(TrombinoCommun.Cl_Commun.TypePhoto.ELEVE)
        Dim index_photo_fichier As Integer

        Dim chemin_photo_decalee As String

        For Each fich As IO.FileInfo In tb_photos_eleve
            index_photo_fichier = Cl_Fonctions.get_index_photo(fich.Name) 'index de la photo en cours de traitement
            If index_photo_fichier > index_photo_a_supprimer Then
                chemin_photo_decalee = eleve_en_cours.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.ELEVE, index_photo_fichier - 1)
                If Not File.Exists(chemin_photo_decalee) Then
                    File.Move(fich.FullName, chemin_photo_decalee)
                End If
            End If
        Next

        tb_photos_eleve = eleve_en_cours.get_toutes_photos(TrombinoCommun.Cl_Commun.TypePhoto.THUMBNAIL)

        For Each fich As IO.FileInfo In tb_photos_eleve
            index_photo_fichier = Cl_Fonctions.get_index_photo(fich.Name) 'index de la photo en cours de traitement
            If index_photo_fichier > index_photo_a_supprimer Then
                chemin_photo_decalee = eleve_en_cours.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.THUMBNAIL, index_photo_fichier - 1)
                If Not File.Exists(chemin_photo_decalee) Then
                    File.Move(fich.FullName, chemin_photo_decalee)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Renumbers the ELEVE photos so their indexes run 1, 2, 3… with no gaps, moving each thumbnail
    ''' along with its photo. index_photo_en_cours is the slot the current file should hold.
    ''' Example: with files 1, 3 and 4, file 1 stays, 3 moves to 2 and 4 moves to 3. Any move whose
    ''' target already exists is skipped, so this also depends on ascending order.
    ''' </summary>
    Private Sub supprimer_trous_entre_photos(ByVal eleve As Cl_Eleve)
        Dim index_photo As Integer
        Dim index_photo_en_cours As Integer = 1

        Dim chemin_photo_destination As String
        Dim chemin_photo_source As String
        Try
            Logger.info(Me.Name, "supprimer_trous_entre_photos", "decalage", Logger.TypeLog.INFO)
            Dim photos_eleve As ArrayList = eleve.get_toutes_photos(TrombinoCommun.Cl_Commun.TypePhoto.ELEVE)

            For Each fich As IO.FileInfo In photos_eleve
                index_photo = Cl_Fonctions.get_index_photo(fich.Name) 'index de la photo en cours de traitement
                If index_photo > index_photo_en_cours Then
                    chemin_photo_destination = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.ELEVE, index_photo_en_cours)
                    If Not File.Exists(chemin_photo_destination) Then
                        File.Move(fich.FullName, chemin_photo_destination)
                    End If
                    chemin_photo_destination = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.THUMBNAIL, index_photo_en_cours)
                    If Not File.Exists(chemin_photo_destination) Then
                        ' The thumbnail is found by its old index, because at this point only the
                        ' main photo has been renamed.
                        chemin_photo_source = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.THUMBNAIL, index_photo)
                        File.Move(chemin_photo_source, chemin_photo_destination)
                    End If

                End If
                ' The counter advances for every file, moved or not, so it always equals the
                ' file's position in the list.
                index_photo_en_cours += 1 ' incrementation du compteur de photo
            Next
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur("", ex.Message, "supprimer_trous_entre_photos", Me.Name, True)
        End Try


    End Sub
    ''' <summary>
    ''' The class photo is disposed before the reference is cleared, which releases its resources at
    ''' once and leaves the box without a disposed image; the cursor and zoom icon are reset as
    ''' well.
    ''' </summary>
    Public Sub vidage_photo_classe()
        Try
            img_photo_classe.Cursor = Cursors.Default
            If img_photo_classe.Image IsNot Nothing Then
                img_photo_classe.Image.Dispose()
                img_photo_classe.Image = Nothing
            End If

            img_loupe_photo_classe.Visible = False 'cache la loupe
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurVidagePhotoClasse"), ex.Message, "vidage_photo_classe", Me.Name, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Converts the A4 size from millimetres to pixels with get_nombre_pixels and passes it to the
    ''' generic printer. When impression_portrait is True the two dimensions are swapped, so largeur
    ''' receives the page height.
    ''' </summary>
    Private Sub imprimer_trombinoscope_classe_thread(ByVal noms_classes As List(Of String), ByVal est_qualite_normale As Boolean)
        Try
            Dim largeur As Integer = Cl_Fonctions.get_nombre_pixels(TrombinoCommun.Cl_Commun.largeur_page_A4_mm)
            Dim hauteur As Integer = Cl_Fonctions.get_nombre_pixels(TrombinoCommun.Cl_Commun.hauteur_page_A4_mm)

            If Cl_Commun.impression_portrait = True Then
                largeur = Cl_Fonctions.get_nombre_pixels(TrombinoCommun.Cl_Commun.hauteur_page_A4_mm)
                hauteur = Cl_Fonctions.get_nombre_pixels(TrombinoCommun.Cl_Commun.largeur_page_A4_mm)
            End If
            imprimer_trombinoscope_generique_thread(False, noms_classes, est_qualite_normale, largeur, hauteur, 0, 0)

        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurGenerationTrombiClasse"), ex.Message, "imprimer_trombinoscope_classe_thread", Me.Name, True)
        End Try
    End Sub

#End Region
End Class
