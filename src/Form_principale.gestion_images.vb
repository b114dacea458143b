' Lays out a student's photos as a grid inside pnl_photos_eleve, puts small clickable icon boxes
' on each displayed photo (delete, choose best, rotate left and right, histogram), and handles
' their clicks. redimensionner_positionner_photos_eleve numbers the photo boxes from 1 and passes
' each one to redimensionner_photo_eleve, which sizes and places it and then adds its icon boxes.
' Each icon stores either the photo's path or its 1-based position in its Tag, and the matching
' click handler reads that value back. Handlers that change files on disk end by calling
' afficher_photos_eleve, which rebuilds the display from the files. The thread routines run camera
' detection on the UI thread through Invoke and poll a connected MTP device until it stops
' answering.
Imports System.IO
Imports TrombinoCommun
Imports TrombinoCommun.Cl_Commun
Imports TrombinoCommun.Cl_Fonctions

Partial Public Class Form_principale
    Inherits TrombinoCommun.Form_principale

#Region "Variables"

    'pour gérer le périphérique d'acquisition de photos

    'relatif à l'affichage de l'histogramme

#End Region

#Region "Fonctions Gestion images"

    'retourne une picture box de rotation pour les photos éleve
    Private Function get_img_rotation_photo_eleve(img_photo_eleve As PictureBox, chemin_photo_eleve As String, rotation_gauche As Boolean) As PictureBox
        ' The icon file is read fully into memory so the file on disk is not kept open. The
        ' MemoryStream is never closed, because GDI+ needs the source stream for as long as the
        ' Image exists.
        Try
            'charge l'image stockée en flux binaire
            Dim bm As New MemoryStream(File.ReadAllBytes(Application.StartupPath & repertoire_images & IIf(rotation_gauche, nom_img_rotation_gauche, nom_img_rotation_droite)))

            Dim img_rotation_photo_eleve As New PictureBox
            ' The name ends in "gauche" or "droite", so the two rotation buttons of one photo have
            ' different names among the panel's controls.
            img_rotation_photo_eleve.Name = "img_rotation_" & IIf(rotation_gauche, "gauche", "droite")
            img_rotation_photo_eleve.Image = Image.FromStream(bm, True, False)
            img_rotation_photo_eleve.Cursor = Cursors.Hand
            img_rotation_photo_eleve.Size = New Size(23, 20)

            'détermine une bulle d'aide
            Dim aide_img As New ToolTip()
            ' ToolTip delays are in milliseconds: the text stays for 5 s, appears after 0.5 s, and
            ' reappears after 50 ms when the pointer moves to another control. Every tooltip in
            ' this file uses these values.
            aide_img.AutoPopDelay = 5000
            aide_img.InitialDelay = 500
            aide_img.ReshowDelay = 50
            aide_img.ShowAlways = True
            aide_img.SetToolTip(img_rotation_photo_eleve, IIf(rotation_gauche, langue.get_texte("rotationGauche"), langue.get_texte("rotationDroite")))

            ' Both rotation buttons sit on the photo's bottom edge at its right end, and the left
            ' one is shifted one more button width to the left. Example: photo Left 10, Width 200,
            ' Top 0, Height 300 gives the right button at (187, 280) and the left button at (164,
            ' 280).
            img_rotation_photo_eleve.Location = New Point((img_photo_eleve.Left + img_photo_eleve.Width) - img_rotation_photo_eleve.Width - IIf(rotation_gauche, img_rotation_photo_eleve.Width, 0), img_photo_eleve.Top + img_photo_eleve.Height - img_rotation_photo_eleve.Height)
            ' The Tag holds the photo's file path, which pivoter_photo_eleve_gauche and
            ' pivoter_photo_eleve_droite read back.
            img_rotation_photo_eleve.Tag = chemin_photo_eleve

            If rotation_gauche Then
                AddHandler img_rotation_photo_eleve.Click, AddressOf pivoter_photo_eleve_gauche
            Else
                AddHandler img_rotation_photo_eleve.Click, AddressOf pivoter_photo_eleve_droite
            End If

            Return img_rotation_photo_eleve
        Catch ex As Exception
            ' If anything fails, such as a missing icon file, the error is reported and Nothing is
            ' returned instead of a button.
            affiche_erreur("", ex.Message, "get_img_rotation_photo_eleve", Name, True)
            Return Nothing
        End Try
    End Function

    'retourne une picture box pour les photos éleve
    'sert à identifier la meilleure photo de l'éleve
    Private Function get_img_meilleure_photo_eleve(img_photo_eleve As PictureBox, index_photo As Integer) As PictureBox
        Try
            'charge l'image stockée en flux binaire
            Dim bm As New MemoryStream(File.ReadAllBytes(Application.StartupPath & repertoire_images & nom_img_choix_photo))

            Dim img_meilleure_photo_eleve As New PictureBox
            img_meilleure_photo_eleve.Name = "img_meilleure"
            img_meilleure_photo_eleve.Image = Image.FromStream(bm, True, False)
            img_meilleure_photo_eleve.Cursor = Cursors.Hand
            img_meilleure_photo_eleve.Size = New Size(23, 20)
            img_meilleure_photo_eleve.SizeMode = PictureBoxSizeMode.StretchImage
            img_meilleure_photo_eleve.BackColor = Color.White
            img_meilleure_photo_eleve.BorderStyle = BorderStyle.FixedSingle

            ' Top-right corner of the photo. Example: a photo with Right 210 and Top 0 puts this
            ' button at (187, 0).
            img_meilleure_photo_eleve.Location = New Point(img_photo_eleve.Right - img_meilleure_photo_eleve.Width, img_photo_eleve.Top)

            'détermine une bulle d'aide
            Dim aide_img As New ToolTip()
            aide_img.AutoPopDelay = 5000
            aide_img.InitialDelay = 500
            aide_img.ReshowDelay = 50
            aide_img.ShowAlways = True
            aide_img.SetToolTip(img_meilleure_photo_eleve, langue.get_texte("aideChoixPhoto"))

            ' The Tag holds the 1-based position, which selectionner_meilleure_photo uses to
            ' choose which file becomes slot 1.
            img_meilleure_photo_eleve.Tag = index_photo

            AddHandler img_meilleure_photo_eleve.Click, AddressOf selectionner_meilleure_photo

            Return img_meilleure_photo_eleve
        Catch ex As Exception
            affiche_erreur("", ex.Message, "get_img_meilleure_photo_eleve", Name, True)
            Return Nothing
        End Try
    End Function

    'retourne une picture box de suppression pour les photos éleve
    Private Function get_img_supprimer_photo_eleve(img_photo_eleve As PictureBox, chemin_photo_eleve As String, index_photo As Integer) As PictureBox
        Try
            'charge l'image stockée en flux binaire
            Dim bm As New MemoryStream(File.ReadAllBytes(Application.StartupPath & repertoire_images & nom_img_supprimer))

            Dim img_supprimer_photo_eleve As New PictureBox
            img_supprimer_photo_eleve.Name = "img_supprimer"
            img_supprimer_photo_eleve.Image = Image.FromStream(bm, True, False)
            img_supprimer_photo_eleve.Cursor = Cursors.Hand
            ' This button is 21 pixels high, while the rotation buttons are 20.
            img_supprimer_photo_eleve.Size = New Size(23, 21)
            img_supprimer_photo_eleve.SizeMode = PictureBoxSizeMode.StretchImage
            img_supprimer_photo_eleve.BackColor = Color.White
            img_supprimer_photo_eleve.BorderStyle = BorderStyle.FixedSingle

            'détermine une bulle d'aide
            Dim aide_img As New ToolTip()
            aide_img.AutoPopDelay = 5000
            aide_img.InitialDelay = 500
            aide_img.ReshowDelay = 50
            aide_img.ShowAlways = True
            aide_img.SetToolTip(img_supprimer_photo_eleve, langue.get_texte("aideSupprimerPhoto"))

            ' Bottom-left corner, on the same bottom edge as the rotation buttons at the right
            ' end.
            img_supprimer_photo_eleve.Location = New Point(img_photo_eleve.Left, img_photo_eleve.Top + img_photo_eleve.Height - img_supprimer_photo_eleve.Height)
            ' The Tag holds the 1-based position, which supprimer_photo_eleve passes on to
            ' supprimer_photo_eleve_thread.
            img_supprimer_photo_eleve.Tag = index_photo

            AddHandler img_supprimer_photo_eleve.Click, AddressOf supprimer_photo_eleve

            Return img_supprimer_photo_eleve
        Catch ex As Exception
            affiche_erreur("", ex.Message, "get_img_supprimer_photo_eleve", Name, True)
            Return Nothing
        End Try
    End Function

    'retourne une picture box histogramme pour les photos éleve
    Private Function get_img_histogramme_photo_eleve(img_photo_eleve As PictureBox, chemin_photo_eleve As String) As PictureBox
        Try
            'charge l'image stockée en flux binaire
            Dim bm As New MemoryStream(File.ReadAllBytes(Application.StartupPath & repertoire_images & nom_img_histogramme))

            Dim img_histogramme_photo_eleve As New PictureBox
            img_histogramme_photo_eleve.Name = "img_histogramme"
            img_histogramme_photo_eleve.Image = Image.FromStream(bm, True, False)
            img_histogramme_photo_eleve.Cursor = Cursors.Hand
            img_histogramme_photo_eleve.Size = New Size(23, 21)
            img_histogramme_photo_eleve.SizeMode = PictureBoxSizeMode.StretchImage
            img_histogramme_photo_eleve.BackColor = Color.White
            img_histogramme_photo_eleve.BorderStyle = BorderStyle.FixedSingle

            'détermine une bulle d'aide
            Dim aide_img As New ToolTip()
            aide_img.AutoPopDelay = 5000
            aide_img.InitialDelay = 500
            aide_img.ReshowDelay = 50
            aide_img.ShowAlways = True
            aide_img.SetToolTip(img_histogramme_photo_eleve, langue.get_texte("aideHistogrammePhoto"))

            ' Top-left corner, across from the best-photo button at the top right.
            img_histogramme_photo_eleve.Location = New Point(img_photo_eleve.Left, img_photo_eleve.Top)
            ' The Tag holds the photo path. The click handler reads it, and so does
            ' afficher_histogramme_changement_photo_eleve, which finds this box by its name
            ' "img_histogramme".
            img_histogramme_photo_eleve.Tag = chemin_photo_eleve

            AddHandler img_histogramme_photo_eleve.Click, AddressOf afficher_histogramme_photo_eleve

            Return img_histogramme_photo_eleve
        Catch ex As Exception
            affiche_erreur("", ex.Message, "get_img_histogramme_photo_eleve", Name, True)
            Return Nothing
        End Try
    End Function

    'affiche le zoom pour une photo trombinoscope éleve
    Private Sub afficher_photo_eleve_zoom(sender As Object, e As EventArgs)
        Try
            ' The sender is the photo box itself, whose Tag redimensionner_photo_eleve set to its
            ' position.
            Dim img As PictureBox = sender
            Dim index_photo As Integer = img.Tag
            Dim eleve As Cl_Eleve = get_eleve_selectionne()
            Dim img_chemin As String = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.trombine, index_photo)
            ' When the trombine file exists, Form_zoom loads it from its path at the size of the
            ' screen showing this form. Otherwise the image already shown in the box is used at
            ' the size of the primary screen.
            If File.Exists(img_chemin) Then
                Dim form_zoom As New Form_zoom(img_chemin, 0, 0, Screen.FromControl(Me).Bounds.Width, Screen.FromControl(Me).Bounds.Height)
                form_zoom.ShowDialog()
                ' A form shown with ShowDialog is not disposed when it closes, so it is disposed
                ' here.
                form_zoom.Dispose()
            Else
                ' A clone is used so that disposing it after the dialog leaves the box's own image
                ' intact.
                Dim img_zoom As Image = img.Image.Clone
                Dim form_zoom As New Form_zoom(img_zoom, 0, 0, Screen.PrimaryScreen.Bounds.Width, Screen.PrimaryScreen.Bounds.Height)
                form_zoom.ShowDialog()
                form_zoom.Dispose()
                img_zoom.Dispose()
            End If
        Catch ex As Exception
            affiche_erreur("", ex.Message, "afficher_zoom_photo_eleve", Name, True)
        End Try
    End Sub

    'selectionner la meilleure photo de l'eleve
    Private Sub selectionner_meilleure_photo(sender As Object, e As EventArgs)
        Try

            Dim img As PictureBox = sender
            ' The Tag is the 1-based position of the clicked photo.
            Dim index_photo As Integer = img.Tag
            Dim eleve As Cl_Eleve = get_eleve_selectionne()

            'selectionne la meilleure photo
            'ordre d'actions critique
            'nécessite echange de photos en cours d'execution
            supprimer_imgboxs_photos_eleve()
            ' This loop blocks the caller, checking every 200 ms, until the copy counter shared in
            ' Cl_Commun reaches zero.
            While Cl_Commun.nb_copie_photo_originale_en_cours > 0
                Threading.Thread.Sleep(200)
            End While
            ' The panel is cleared again after the wait, before any file is renamed.
            supprimer_imgboxs_photos_eleve()

            ' A shared setting chooses between keeping only the chosen photo and swapping the
            ' chosen photo with photo 1.
            If Cl_Commun.supprimer_autres_photos_que_choix Then

                'supprimer toutes les autres photos et remasteriser la meilleure photo en photo 1
                'gestion suppression des autres photos
                Dim img_chemin As String
                Dim nb_photos As Integer = eleve.get_nb_photos(TrombinoCommun.Cl_Commun.TypePhoto.trombine)
                ' Example: with 3 photos and photo 3 chosen, the trombine and reference files of
                ' photos 1 and 2 are deleted.
                For i As Integer = 1 To nb_photos
                    If i <> index_photo Then
                        img_chemin = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.trombine, i)
                        If File.Exists(img_chemin) Then File.Delete(img_chemin)
                        img_chemin = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.reference, i)
                        If File.Exists(img_chemin) Then File.Delete(img_chemin)
                    End If
                Next

                ' If photo 1 was chosen, nothing is moved. Otherwise slot 1 was deleted in the
                ' loop above, so File.Move can put the chosen files there without hitting an
                ' existing file.
                If index_photo <> 1 Then
                    Dim img_chemin_reference As String = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.trombine, 1)
                    img_chemin = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.trombine, index_photo)
                    File.Move(img_chemin, img_chemin_reference)

                    img_chemin_reference = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.reference, 1)
                    img_chemin = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.reference, index_photo)
                    File.Move(img_chemin, img_chemin_reference)
                End If

            Else

                ' File.Move fails when the destination exists, so the swap goes through a ".tmp"
                ' name. Example, choosing photo 3: 1 becomes 1.tmp, 3 becomes 1, then 1.tmp
                ' becomes 3.
                If index_photo <> 1 Then

                    Dim img_chemin_reference As String = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.trombine, 1)
                    Dim img_chemin As String = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.trombine, index_photo)
                    '1 - 3
                    Dim img_chemin_reference_temp As String = img_chemin_reference & ".tmp"
                    File.Move(img_chemin_reference, img_chemin_reference_temp)
                    '3 - 1
                    File.Move(img_chemin, img_chemin_reference)
                    '2 - 3
                    File.Move(img_chemin_reference_temp, img_chemin)

                    ' The reference files get the same swap, so trombine and reference files with
                    ' the same index stay paired.
                    img_chemin_reference = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.reference, 1)
                    img_chemin = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.reference, index_photo)
                    '1 - 3
                    img_chemin_reference_temp = img_chemin_reference & ".tmp"
                    File.Move(img_chemin_reference, img_chemin_reference_temp)
                    '3 - 1
                    File.Move(img_chemin, img_chemin_reference)
                    '2 - 3
                    File.Move(img_chemin_reference_temp, img_chemin)

                End If

            End If

            ' The display is rebuilt from the renamed files.
            afficher_photos_eleve(eleve)
        Catch ex As Exception
            affiche_erreur("", ex.Message, "selectionner_meilleure_photo", Name, True)
        End Try
    End Sub

    'pivoter l'image vers la gauche
    Private Sub pivoter_photo_eleve_gauche(sender As Object, e As EventArgs)
        Try
            Dim img As PictureBox = sender
            ' The Tag holds the file path set by get_img_rotation_photo_eleve.
            Dim chemin_photo As String = img.Tag
            pivoter_photo_eleve(chemin_photo, True)
        Catch ex As Exception
            affiche_erreur("", ex.Message, "pivoter_photo_eleve_gauche", Name, True)
        End Try
    End Sub

    'pivoter l'image vers la droite
    Private Sub pivoter_photo_eleve_droite(sender As Object, e As EventArgs)
        Try
            Dim img As PictureBox = sender
            Dim chemin_photo As String = img.Tag
            pivoter_photo_eleve(chemin_photo, False)
        Catch ex As Exception
            affiche_erreur("", ex.Message, "pivoter_photo_eleve_droite", Name, True)
        End Try
    End Sub

    'pivoter la photo
    Private Sub pivoter_photo_eleve(chemin_photo As String, est_gauche As Boolean)
        Try
            ' The Bitmap is read from a copy of the file in memory, so the file is not held open when
            ' the FileStream below recreates the same path.
            Dim bmp_img As New Bitmap(New MemoryStream(File.ReadAllBytes(chemin_photo)))
            Dim bmp_img_source As Bitmap
            Dim grp_img As Graphics
            Dim h As Integer = bmp_img.Height
            Dim w As Integer = bmp_img.Width

            ' The image is drawn into a new bitmap of the same pixel size, so the bitmap that gets
            ' rotated and saved is separate from the one read from the stream.
            bmp_img_source = New Bitmap(w, h)
            grp_img = Graphics.FromImage(bmp_img_source)
            grp_img.DrawImage(bmp_img, 0, 0, w, h)

            ' Rotate270FlipNone turns the image 270° clockwise, which is a quarter turn to the
            ' left. Width and height swap, so 400x300 becomes 300x400.
            If est_gauche Then
                bmp_img_source.RotateFlip(RotateFlipType.Rotate270FlipNone)
            Else
                bmp_img_source.RotateFlip(RotateFlipType.Rotate90FlipNone)
            End If

            grp_img.Dispose()
            bmp_img.Dispose()

            ' FileMode.Create overwrites the existing file. The photo is always saved as JPEG, so
            ' each rotation compresses it again.
            Dim fs_img As New FileStream(chemin_photo, FileMode.Create, FileAccess.Write)
            bmp_img_source.Save(fs_img, Imaging.ImageFormat.Jpeg)
            fs_img.Close()
            bmp_img_source.Dispose()

            ' The selected student's photos are shown again so the new orientation and layout
            ' appear.
            Dim eleve As Cl_Eleve = get_eleve_selectionne()

            afficher_photos_eleve(eleve)

        Catch ex As Exception
            affiche_erreur("", ex.Message, "pivoter_photo_eleve", Name, True)
        End Try
    End Sub

    'suppression d'une photo eleve
    Private Sub supprimer_photo_eleve(sender As Object, e As EventArgs)
        Try
            Dim img As PictureBox = sender
            ' The Tag holds the 1-based position, and the deletion itself is done by
            ' supprimer_photo_eleve_thread.
            Dim index_photo As Integer = img.Tag

            supprimer_photo_eleve_thread(index_photo, True)

        Catch ex As Exception
            affiche_erreur("", ex.Message, "supprimer_photo_eleve", Name, True)
        End Try
    End Sub

    'affichage de l'histogramme d'une photo eleve
    Private Sub afficher_histogramme_photo_eleve(sender As Object, e As EventArgs)
        Try
            Dim img_histogramme As PictureBox = sender
            Dim chemin_photo As String = img_histogramme.Tag

            ' The histogram form is filled from the photo at this path. Show opens it without
            ' blocking, so it can stay open beside the main form.
            frm_histogramme.afficher_histogramme(chemin_photo)
            frm_histogramme.Show()
        Catch ex As Exception
            affiche_erreur("", ex.Message, "afficher_histogramme_photo_eleve", Name, True)
        End Try
    End Sub

    'affichage de l'histogramme d'une photo eleve
    Private Sub afficher_histogramme_changement_photo_eleve()
        Try
            ' The histogram is refreshed only when the shared setting is on or the histogram
            ' window is already visible. It uses the first control named "img_histogramme" in the
            ' panel, searching nested controls too.
            If Cl_Commun.afficher_histogramme Then
                Dim img_histogramme As PictureBox
                Dim elements() As Control = pnl_photos_eleve.Controls.Find("img_histogramme", True)
                If elements.Length >= 1 Then
                    img_histogramme = elements(0)
                    afficher_histogramme_photo_eleve(img_histogramme, Nothing)
                Else
                    ' When no histogram button exists, a new empty PictureBox is passed, so the
                    ' handler reads a Tag of Nothing as the path.
                    afficher_histogramme_photo_eleve(New PictureBox, Nothing)
                End If
            Else
                If frm_histogramme.Visible Then
                    Dim img_histogramme As PictureBox
                    Dim elements() As Control = pnl_photos_eleve.Controls.Find("img_histogramme", True)
                    If elements.Length >= 1 Then
                        img_histogramme = elements(0)
                        afficher_histogramme_photo_eleve(img_histogramme, Nothing)
                    Else
                        afficher_histogramme_photo_eleve(New PictureBox, Nothing)
                    End If
                End If

            End If
        Catch ex As Exception
            affiche_erreur("", ex.Message, "afficher_histogramme_changement_photo_eleve", Name, True)
        End Try
    End Sub

    'redimensionner les photos d'un élève
    Private Sub redimensionner_positionner_photos_eleve(eleve As Cl_Eleve)

        ' Positions start at 1, the same numbering used by get_chemin_photo and the button Tags.
        Dim pos As Integer = 1
        Dim liste_imgboxs As List(Of PictureBox) = get_imgboxs_photo_eleve()

        For Each img As PictureBox In liste_imgboxs
            ' The total count is passed so that each box's place in the grid is computed for the
            ' whole set.
            redimensionner_photo_eleve(eleve, img, pnl_photos_eleve, liste_imgboxs.Count, pos)
            pos += 1
        Next

    End Sub

    'redimensionner la photo de la classe
    Private Sub redimensionner_photo_classe()
        ' Nothing is resized when no class photo is loaded.
        If img_photo_classe.Image Is Nothing Then Exit Sub

        ' The box starts as a square whose side is the panel's smaller dimension, then one side is
        ' cut down to keep the image's proportions. Example: an 800x600 image in a 500x400 panel
        ' gives a side of 400, then a height of 300. The box is centred at left offset 50 and top
        ' offset 50.
        Dim h_max As Integer = pnl_photo_classe.Width
        If pnl_photo_classe.Height < h_max Then h_max = pnl_photo_classe.Height
        Dim t As Integer = pnl_photo_classe.Top
        Dim l As Integer = pnl_photo_classe.Left
        img_photo_classe.Height = h_max
        img_photo_classe.Width = h_max
        img_photo_classe.Top = t
        img_photo_classe.Left = l

        'réglage des proportions
        If img_photo_classe.Image.Width > img_photo_classe.Image.Height Then
            img_photo_classe.Height = img_photo_classe.Image.Height / img_photo_classe.Image.Width * h_max
        ElseIf img_photo_classe.Image.Height > img_photo_classe.Image.Width Then
            img_photo_classe.Width = img_photo_classe.Image.Width / img_photo_classe.Image.Height * h_max
        End If

        img_photo_classe.Top = t + (pnl_photo_classe.Height - img_photo_classe.Height) / 2
        img_photo_classe.Left = l + (pnl_photo_classe.Width - img_photo_classe.Width) / 2

        ' Refresh runs through Invoke on the thread that owns the control, and Invoke waits until
        ' it has run.
        Invoke(New delegate_type(AddressOf img_photo_classe.Refresh))
    End Sub

    'redimensionner les photos de l'élève
    Private Sub redimensionner_photo_eleve(eleve As Cl_Eleve, img As PictureBox, pnl_modele_largeur As Panel, nb_photos_dans_panel As Integer, position As Integer)

        'résultats
        Dim result_height As Integer = 0
        Dim result_width As Integer = 0

        'temporaire
        Dim w_max As Integer = 0
        Dim h_max As Integer = 0
        Dim w_reel As Integer = 0
        Dim h_reel As Integer = 0

        'incrémenter variable, on quitte quand elle ne s'améliore plus
        Dim nb_lignes As Integer = 1

        Dim nb_colonnes As Integer
        Dim ligne_entree As Integer
        Dim colonne_entree As Integer

        Dim totalw As Integer = 0
        Dim totalh As Integer = 0


        Try

            ' A box without an image gets no size, no buttons and no zoom handler.
            If img.Image IsNot Nothing Then

                'suppression des boucles qui permet de gérer les cas de panel supérieurs
                'sur des écrans hauts (plus grands que larges)
                While w_reel >= result_width And h_reel >= result_height

                    ' nb_lignes divides the panel height, and nb_colonnes = ceil(n / nb_lignes)
                    ' divides its width. Each pass keeps the layout if neither side
                    ' shrinks, then tries one more. The first pass always wins because the results
                    ' start at 0. Example: 4 photos of 400x300 in an 800x600 panel with spacing 10
                    ' give 195x146 for 1, 393x295 for 2, then 260x195 for 3, which stops the loop.
                    nb_colonnes = Math.Ceiling(nb_photos_dans_panel / nb_lignes)

                    'déduction de la largeur et du nombre de colonnes max
                    'on enlève un petit espace entre deux images
                    w_max = pnl_photos_eleve.Width / nb_colonnes - Cl_Commun.espace_entre_photos_eleve / 2
                    ' Half the photo spacing is taken off each cell's width and height.
                    h_max = pnl_photos_eleve.Height / nb_lignes - Cl_Commun.espace_entre_photos_eleve / 2

                    'initialisation du test pour la largeur
                    w_reel = w_max

                    'déduction de la hauteur pour une largeur donnée
                    h_reel = img.Image.Height / img.Image.Width * w_reel

                    'tentative avec la hauteur max
                    'si dépassement de la taille impossible, on adapte
                    If h_reel > h_max Then
                        ' When the height limit is reached, the width is recomputed from the
                        ' image's proportions. If rounding makes it wider than the cell, the width
                        ' is set to 0, which fails the comparison below once a layout has been
                        ' accepted.
                        h_reel = h_max
                        w_reel = img.Image.Width / img.Image.Height * h_reel
                        If w_reel > w_max Then w_reel = 0
                    End If

                    'on test si l'on peux faire mieux
                    If w_reel >= result_width And h_reel >= result_height Then
                        result_width = w_reel
                        result_height = h_reel
                        ' The row count increases only when a layout is accepted. When the loop
                        ' ends, nb_lignes is one past the last accepted layout, and the line below
                        ' steps it back.
                        nb_lignes += 1
                    End If

                End While

                'problème de dépassement donc on recule d'une ligne
                If nb_lignes > 1 Then nb_lignes -= 1

                'détermination des positions
                nb_colonnes = Math.Ceiling(nb_photos_dans_panel / nb_lignes)
                ' Example: with 4 photos on 2 rows there are 2 columns. Position 3 then goes to
                ' row ceil(3/2) = 2 and column ((3 - 1) Mod 2) + 1 = 1.
                ligne_entree = Math.Ceiling(position / nb_colonnes)
                colonne_entree = ((position - 1) Mod nb_colonnes) + 1

                'redimensionnement
                img.Width = result_width
                img.Height = result_height

                'positionnement
                totalw = (pnl_modele_largeur.Width - (nb_colonnes * img.Width) - ((nb_colonnes - 1) * Cl_Commun.espace_entre_photos_eleve / 2)) / 2
                ' The grid is centred by splitting the leftover space in two. Example: 800x600
                ' panel, two 393x295 boxes per row and column, spacing 10: left margin = (800 -
                ' 786 - 5) / 2 = 4.5 and top margin = (600 - 590 - 5) / 2 = 2.5, both rounded when
                ' stored as Integer.
                totalh = (pnl_modele_largeur.Height - (nb_lignes * img.Height) - ((nb_lignes - 1) * Cl_Commun.espace_entre_photos_eleve / 2)) / 2
                img.Top = totalh + ((ligne_entree - 1) * (img.Height + Cl_Commun.espace_entre_photos_eleve / 2))
                img.Left = totalw + ((colonne_entree - 1) * (img.Width + Cl_Commun.espace_entre_photos_eleve / 2))

                ' The box is refreshed on its owning thread through Invoke.
                Invoke(New delegate_type(AddressOf img.Refresh))

                'ajout de la picture box qui va permettre de supprimer l'image si besoin
                Dim chemin_photo_eleve As String = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.trombine, position)
                ' The trombine path of this position is shared by the delete, rotation and
                ' histogram buttons.
                pnl_photos_eleve.Controls.Add(get_img_supprimer_photo_eleve(img, chemin_photo_eleve, position))

                'ajout de la picture box qui va permettre de choisir la meilleure photo
                'si une seule photo, pas le bouton
                If nb_photos_dans_panel > 1 Then

                    pnl_photos_eleve.Controls.Add(get_img_meilleure_photo_eleve(img, position))

                End If

                'ajout des boutons de rotation
                pnl_photos_eleve.Controls.Add(get_img_rotation_photo_eleve(img, chemin_photo_eleve, True))

                ' Both rotation buttons are added. get_img_rotation_photo_eleve places the left
                ' one one button width further left.
                pnl_photos_eleve.Controls.Add(get_img_rotation_photo_eleve(img, chemin_photo_eleve, False))

                'ajout du bouton d'affichage de l'histogramme
                pnl_photos_eleve.Controls.Add(get_img_histogramme_photo_eleve(img, chemin_photo_eleve))

                'ajout du zoom sur la photo
                img.Tag = position
                ' The Tag becomes the position that afficher_photo_eleve_zoom reads, and clicking
                ' the photo opens the zoom.
                AddHandler img.Click, AddressOf afficher_photo_eleve_zoom
                ' Sending the photo to the back keeps the icon boxes drawn above it, so they can
                ' be clicked.
                img.SendToBack()
            End If
        Catch ex As Exception
            ' Errors are reported with a localized message, and any buttons already added stay in
            ' the panel.
            affiche_erreur(langue.get_texte("erreurRedimensionnementPhotoEleve"), ex.Message, "redimensionner_photo", Name, True)
        End Try
    End Sub

    Private Sub creer_bulles_aide()
        ' Tooltips for the first-student, last-student and next-students buttons, with the same
        ' delays as the photo buttons.
        Try
            'bulle aide accès eleve lie au photos
            Dim aide_acceder_premier_eleve As New ToolTip()
            Dim aide_acceder_dernier_eleve As New ToolTip()
            Dim aide_afficher_eleves_suivants As New ToolTip()


            'definition du texte d aide accès eleve lie au photos
            aide_acceder_premier_eleve.AutoPopDelay = 5000
            aide_acceder_premier_eleve.InitialDelay = 500
            aide_acceder_premier_eleve.ReshowDelay = 50
            aide_acceder_premier_eleve.ShowAlways = True
            aide_acceder_premier_eleve.SetToolTip(btn_eleve_premier, langue.get_texte("accederPremierEleve"))

            'definition du texte d aide accès eleve lie au photos
            aide_acceder_dernier_eleve.AutoPopDelay = 5000
            aide_acceder_dernier_eleve.InitialDelay = 500
            aide_acceder_dernier_eleve.ReshowDelay = 50
            aide_acceder_dernier_eleve.ShowAlways = True
            aide_acceder_dernier_eleve.SetToolTip(btn_eleve_dernier, langue.get_texte("accederDernierEleve"))

            'definition du texte d aide accès eleve lie au photos
            aide_afficher_eleves_suivants.AutoPopDelay = 5000
            aide_afficher_eleves_suivants.InitialDelay = 500
            aide_afficher_eleves_suivants.ReshowDelay = 50
            aide_afficher_eleves_suivants.ShowAlways = True
            aide_afficher_eleves_suivants.SetToolTip(btn_eleves_suivants_nouvelle_fenetre, langue.get_texte("aideAfficherElevesSuivantsNouvelleFenetre"))
        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurCreationInfosBulles"), ex.Message, "creer_bulles_aide", Name, True)
        End Try
    End Sub

#End Region

#Region "Fonctions thread"

    'detection de l'appareil photo
    Private Sub pre_detecter_appareil_thread()

        Logger.info(Name, "pre_detecter_appareil_thread", "debut", Logger.TypeLog.info)

        ' Invoke runs detection on the UI thread and blocks this worker until detection returns,
        ' so "fin" is logged only after it finishes.
        Try
            'detection de l'appareil photo
            Invoke(New delegate_type(AddressOf pre_detecter_appareil_delegate))
            Logger.info(Name, "pre_detecter_appareil_thread", "fin", Logger.TypeLog.info)
        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurDetectionAppareilPhotos"), ex.Message, "pre_detecter_appareil_thread", Name, True)
        End Try
    End Sub

    'detection de l'appareil photo
    Private Sub detecter_appareil_thread()
        Logger.info(Name, "detecter_appareil_thread", "debut", Logger.TypeLog.info)

        ' Same as the routine above, but it runs detecter_appareil_delegate on the UI thread.
        Try
            'detection de l'appareil photo
            Invoke(New delegate_type(AddressOf detecter_appareil_delegate))
            Logger.info(Name, "detecter_appareil_thread", "fin", Logger.TypeLog.info)
        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurDetectionAppareilPhotos"), ex.Message, "detecter_appareil_thread", Name, True)
        End Try
    End Sub

    'teste la connexion avec le WPD
    'pour voir si le wpd est encore actif
    Private Sub tester_connexion_wpd_active()

        ' This flag keeps its initial value, so the loop runs only while the peripheral list
        ' reports a connected device.
        Dim estconnecte As Boolean = True

        Try
            ' Every 500 ms an MTP GetDeviceInfo command is sent through the command object shared
            ' in Cl_Commun.
            While estconnecte And listePeripheriques.APeripheriqueConnecte()
                Dim mtpResponse As WpdMtpLib.MtpResponse = Cl_Commun.wpd_command.Execute(WpdMtpLib.MtpOperationCode.GetDeviceInfo, Nothing, Nothing)
                ' A response without data counts as a disconnection. Throwing sends it to the same
                ' catch as any communication error.
                If mtpResponse.Data Is Nothing Then Throw New Exception("Disconnected")

                Threading.Thread.Sleep(500)
            End While
        Catch ex As Exception
            ' On any failure the device connection is closed and the error is shown on the UI
            ' thread through Invoke. If the loop ends because no device is reported, neither step
            ' runs.
            fermer_connexion_appareil(False)
            Invoke(New delegate_type(AddressOf afficher_erreur_connection_appareil))
        End Try
    End Sub


#End Region

End Class
