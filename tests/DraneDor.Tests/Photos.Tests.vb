Imports System.Reflection

''' <summary>
''' Photos d'un élève : affichage, suppression, absent, meilleure photo, rotation, zoom,
''' histogramme, photo de classe, import d'un répertoire, export ; puis les règles sur lesquelles ils reposent.
''' </summary>
Public Class Photos_Tests

#Region "Préparation"
    ''' <summary>
    ''' Elèves de la base de test : 3A (3 élèves), 4B (2 élèves)
    ''' </summary>
    Private Shared Function eleves_base() As IEnumerable(Of Cl_Eleve)
        ' Builds five students from pipe-separated lines in the order class, number, surname,
        ' first name and INE. Students 1002 and 2002 get an empty numero_ine. The INE export test
        ' relies on this: student 1002 has a photo but no INE, so it produces no file.
        Return From ligne In {"3A|1001|DURAND|Alice|INE1", "3A|1002|MARTIN|Bruno|", "3A|1003|PETIT|Chloé|INE3", "4B|2001|BERNARD|Hugo|INE4", "4B|2002|LEROY|Inès|"} Let champs = ligne.Split("|"c)
               Select New Cl_Eleve With {.classe = champs(0), .numero = champs(1), .nom = champs(2), .prenom = champs(3), .numero_ine = champs(4)}
    End Function

    ''' <summary>
    ''' Ecrit une photo (paire normale et réduite) unie de la couleur donnée, de largeur x hauteur
    ''' </summary>
    Private Shared Sub ecrire_photo(ByVal eleve As Cl_Eleve, ByVal index As Integer, ByVal couleur As Color, Optional ByVal largeur As Integer = 30, Optional ByVal hauteur As Integer = 40)
        ' Each call writes identical bytes under both TypePhoto.grand and TypePhoto.reduit at the
        ' given index. The tests later read these files back through other TypePhoto names
        ' (NORMALE, REDUITE, trombine, reference), so those names must resolve to these same two
        ' files.
        For Each type_photo As Cl_Commun.TypePhoto In {Cl_Commun.TypePhoto.grand, Cl_Commun.TypePhoto.reduit}
            File.WriteAllBytes(eleve.get_chemin_photo(type_photo, index), image_jpeg(couleur, largeur, hauteur))
        Next
    End Sub

    ''' <summary>
    ''' Encodes a plain-colour bitmap as JPEG bytes. JPEG compression can shift colours slightly, so
    ''' the checks below use thresholds rather than exact colour equality.
    ''' </summary>
    Private Shared Function image_jpeg(ByVal couleur As Color, ByVal largeur As Integer, ByVal hauteur As Integer) As Byte()
        Using image As New Bitmap(largeur, hauteur), flux As New MemoryStream()
            Graphics.FromImage(image).Clear(couleur)
            image.Save(flux, Imaging.ImageFormat.Jpeg)
            Return flux.ToArray()
        End Using
    End Function

    ''' <summary>
    ''' Couleur du centre d'une photo
    ''' </summary>
    Private Shared Function couleur_photo(ByVal chemin As String) As Color
        ' The Bitmap is built from an in-memory copy of the bytes rather than from the path. This
        ' keeps the file itself free for the deletions, renames and rewrites the tests make
        ' afterwards.
        Using image As New Bitmap(New MemoryStream(File.ReadAllBytes(chemin)))
            ' Samples the centre pixel: a 30x40 photo is read at (15,20), and the rotated 40x60
            ' photo at (20,30).
            Return image.GetPixel(image.Width \ 2, image.Height \ 2)
        End Using
    End Function

    Private Shared Function est_rouge(ByVal chemin As String) As Boolean
        Dim c As Color = couleur_photo(chemin)
        ' The thresholds tolerate JPEG drift. Pure red (255,0,0) passes, while Color.Lime
        ' (0,255,0) and Color.Blue (0,0,255) both fail.
        Return c.R > 200 AndAlso c.G < 60 AndAlso c.B < 60
    End Function

    ''' <summary>
    ''' Icône d'action (img_supprimer, img_meilleure, img_rotation_droite, img_histogramme) de la photo position
    ''' </summary>
    Private Shared Function icone(ByVal fenetre As Form, ByVal nom As String, ByVal position As Integer) As PictureBox
        ' Searches the whole window recursively for controls with this name and keeps the one
        ' whose Tag ends with the position. Rotation and histogram icons carry a file path ending
        ' in "-<position>_normale.jpg", so for position 1 the suffix is "-1_normale.jpg". Other
        ' icons simply end with the number. First() throws if no icon matches.
        Return fenetre.Controls.Find(nom, True).Cast(Of PictureBox)().Where(Function(p) CStr(p.Tag).EndsWith(If(nom.StartsWith("img_rotation") OrElse nom = "img_histogramme", "-" & position & "_normale.jpg", CStr(position)))).First()
    End Function

    Private Shared Sub cliquer(ByVal controle As Control)
        ' OnClick is protected, so it is invoked through reflection to raise Click exactly as the
        ' window's handlers would receive it. DoEvents then processes any messages the handler
        ' posted before the test checks the result.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(controle, {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    Private Shared Function appeler(ByVal objet As Object, ByVal methode As String, ParamArray ByVal parametres As Object()) As Object
        ' Finds only non-public instance methods, so public ones cannot be called this way.
        ' Exceptions thrown by the target come back wrapped by Invoke in a
        ' TargetInvocationException.
        Return objet.GetType().GetMethod(methode, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objet, parametres)
    End Function

    ''' <summary>
    ''' Ferme la base et cache la fenêtre (la fermer quitte le programme par End)
    ''' </summary>
    Private Shared Sub fermer(ByVal fenetre As DraneDor.Form_principale)
        fenetre.fermer_connexion_base_eleves()
        fenetre.Hide()
    End Sub

    ''' <summary>
    ''' Photos > Importer les photos d'un dossier, sur la première classe
    ''' </summary>
    Private Shared Function importer_photos(ByVal fenetre As DraneDor.Form_principale) As DraneDor.Form_importer_asynchrone
        ' The form is created on the main window, and Show runs inside executer_avec_dialogues so
        ' that any dialog opened while showing goes through the helper instead of blocking the
        ' test.
        Dim import As New DraneDor.Form_importer_asynchrone(fenetre)
        Outils.executer_avec_dialogues(Sub() import.Show())
        ' Index 0 is the first class in the list; the directory import test later reloads class 3A
        ' to check where the files went.
        DirectCast(import.Controls.Find("lst_classes", True)(0), ComboBox).SelectedIndex = 0
        Return import
    End Function

    Private Shared Function photos_affichees(ByVal fenetre As Form) As Integer
        ' Counts only PictureBoxes with an empty Name inside pnl_photos_eleve. Named controls in
        ' that panel are therefore not counted as photos.
        Return fenetre.Controls.Find("pnl_photos_eleve", True)(0).Controls.OfType(Of PictureBox)().Count(Function(p) p.Name = "")
    End Function
#End Region

#Region "Travaux"
    <Fact>
    Public Sub photos_affichees_avec_icones_et_suppression_renumerote()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim eleve As Cl_Eleve = Outils.selectionner(fenetre, "4B", 0)
        ecrire_photo(eleve, 1, Color.Red)
        ecrire_photo(eleve, 2, Color.Lime)
        ecrire_photo(eleve, 3, Color.Blue)
        ' Switching to the other 4B student and back makes the window redisplay the first student,
        ' now including the three files written after it was first selected.
        eleve = Outils.selectionner(fenetre, "4B", 1)
        eleve = Outils.selectionner(fenetre, "4B", 0)
        Assert.Equal(3, photos_affichees(fenetre))
        ' One "best photo" icon is expected per displayed photo: three.
        Assert.Equal(3, fenetre.Controls.Find("img_meilleure", True).Length)
        ' Deletes the lime photo 2. The assertions then show renumbering: blue photo 3 becomes
        ' photo 2 in both the normal and reduced sets, and red stays photo 1.
        cliquer(icone(fenetre, "img_supprimer", 2))
        Assert.Equal(2, eleve.get_nb_photos(Cl_Commun.TypePhoto.ELEVE))
        Assert.True(est_rouge(eleve.get_chemin_photo(Cl_Commun.TypePhoto.NORMALE, 1)))
        Assert.True(couleur_photo(eleve.get_chemin_photo(Cl_Commun.TypePhoto.NORMALE, 2)).B > 200)
        Assert.True(couleur_photo(eleve.get_chemin_photo(Cl_Commun.TypePhoto.REDUITE, 2)).B > 200)
        Assert.Equal(2, photos_affichees(fenetre))
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub supprimer_photo_efface_toutes_les_photos()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim eleve As Cl_Eleve = Outils.selectionner(fenetre, "4B", 0)
        ecrire_photo(eleve, 1, Color.Red)
        ecrire_photo(eleve, 2, Color.Blue)
        ' Only this student had photos, so after the call the photos directory must contain no
        ' file at all and the panel must show none.
        appeler(fenetre, "supprimer_toutes_photos_eleve", False)
        Assert.Empty(Directory.GetFiles(Cl_InfosApplication.repertoire_en_cours & Cl_Commun.repertoire_photos))
        Assert.Equal(0, photos_affichees(fenetre))
        'une suppression qui échoue (plus d'élève sélectionné) donne son message et ne reste pas en cours
        fenetre.get_objet_lst_eleves().SelectedIndex = -1
        ' Exactly one dialog text is expected (Single), and it must contain the localized deletion
        ' error.
        Dim textes As List(Of String) = Outils.executer_avec_dialogues(Sub() appeler(fenetre, "supprimer_toutes_photos_eleve_delegate", True))
        Assert.Contains(Cl_Commun.langue.get_texte("erreurSuppressionPhoto"), textes.Single())
        ' The shared flag must be back to False after the failure, not left set by the aborted
        ' deletion.
        Assert.False(DraneDor.Cl_Commun.suppression_photo_en_cours)
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub absent_devient_photo_et_classe_finie()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim eleve As Cl_Eleve = Outils.selectionner(fenetre, "4B", 1)
        ' The first 4B student also gets a photo. Once the second is marked absent, every student
        ' of 4B then has one, which is what puts 4B in classes_photos_finies.
        ecrire_photo(Outils.selectionner(fenetre, "4B", 0), 1, Color.Red)
        eleve = Outils.selectionner(fenetre, "4B", 1)
        ecrire_photo(eleve, 1, Color.Red)
        ecrire_photo(eleve, 2, Color.Red)
        ' The two red photos are replaced by a single file whose bytes equal photo_eleve_absent
        ' exactly.
        appeler(fenetre, "placer_photo_eleve_absent")
        Assert.Equal(1, eleve.get_nb_photos(Cl_Commun.TypePhoto.photo_eleve))
        Assert.Equal(File.ReadAllBytes(DraneDor.Cl_Commun.photo_eleve_absent), File.ReadAllBytes(eleve.get_chemin_photo(Cl_Commun.TypePhoto.fidentite, 1)))
        ' The field is looked up with both NonPublic and Public flags, so it is found whatever its
        ' declared visibility.
        Assert.Contains("4B", DirectCast(GetType(DraneDor.Form_principale).GetField("classes_photos_finies", BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Public).GetValue(fenetre), List(Of String)))
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub meilleure_photo_devient_photo_1_rotation_zoom_histogramme()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim eleve As Cl_Eleve = Outils.selectionner(fenetre, "4B", 0)
        ecrire_photo(eleve, 1, Color.Blue)
        ' A landscape 60x40 red photo, so that a right rotation can be detected as a size change
        ' to 40x60.
        ecrire_photo(eleve, 2, Color.Red, 60, 40)
        eleve = Outils.selectionner(fenetre, "4B", 1)
        eleve = Outils.selectionner(fenetre, "4B", 0)
        ' Making photo 2 the best moves it to index 1: the red picture is now read back as photo 1
        ' under the trombine and reference names.
        cliquer(icone(fenetre, "img_meilleure", 2))
        Assert.True(est_rouge(eleve.get_chemin_photo(Cl_Commun.TypePhoto.trombine, 1)))
        Assert.True(est_rouge(eleve.get_chemin_photo(Cl_Commun.TypePhoto.reference, 1)))
        ' Rotating photo 1 (now the 60x40 red one) right swaps its dimensions, which the next
        ' lines check on the stored NORMALE file.
        cliquer(icone(fenetre, "img_rotation_droite", 1))
        Using image As New Bitmap(New MemoryStream(File.ReadAllBytes(eleve.get_chemin_photo(Cl_Commun.TypePhoto.NORMALE, 1))))
            Assert.Equal(New Size(40, 60), image.Size)
        End Using
        Dim fenetres As New List(Of Form)
        ' Photo thumbnails are the unnamed PictureBoxes, and their Tag holds the photo index as a
        ' number (CInt succeeds), unlike icon tags. Clicking photo 1 must open exactly one form,
        ' which the handler records and closes.
        Outils.executer_avec_dialogues(Sub() cliquer(fenetre.Controls.Find("pnl_photos_eleve", True)(0).Controls.OfType(Of PictureBox)().First(Function(p) p.Name = "" AndAlso CInt(p.Tag) = 1)), Sub(f)
                                                                                                                                                                                              fenetres.Add(f)
                                                                                                                                                                                              f.Close()
                                                                                                                                                                                          End Sub)
        Assert.IsType(Of DraneDor.Form_zoom)(fenetres.Single())
        ' The histogram window is checked among Application.OpenForms, and must be visible after
        ' the click.
        cliquer(icone(fenetre, "img_histogramme", 1))
        Assert.Contains(Application.OpenForms.Cast(Of Form)(), Function(f) TypeOf f Is DraneDor.Form_histogramme AndAlso f.Visible)
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub parcourir_place_la_photo_de_classe_avec_loupe()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim eleve As Cl_Eleve = Outils.selectionner(fenetre, "3A", 0)
        ' The source image is 80x50 red and lives in a fresh directory outside the application's
        ' working folders.
        Dim source As String = Path.Combine(Outils.nouveau_repertoire(), "classe.jpg")
        File.WriteAllBytes(source, image_jpeg(Color.Red, 80, 50))
        ' La boîte de choix de fichier de Mono n'est pas une fenêtre de l'application : elle est remplie par ses champs
        Dim dialogue As FileDialog = DirectCast(GetType(DraneDor.Form_principale).GetProperty("dlg_selectionner_photo_classe", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(fenetre), FileDialog)
        ' Reads a private FileDialog field by name. If the runtime's implementation lacks a field
        ' of that name, GetField returns Nothing and GetValue throws.
        Dim champ = Function(nom As String) GetType(FileDialog).GetField(nom, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialogue)
        ' A 200 ms timer keeps ticking while the modal dialog runs its own message loop. It polls
        ' until the Open button is visible, meaning the dialog is up. It stops itself before
        ' typing the path and clicking, so this happens only once.
        Dim minuterie As New Timer With {.Interval = 200}
        AddHandler minuterie.Tick, Sub()
                                       If DirectCast(champ("openSaveButton"), Button).Visible Then
                                           minuterie.Stop()
                                           DirectCast(champ("fileNameComboBox"), ComboBox).Text = source
                                           DirectCast(champ("openSaveButton"), Button).PerformClick()
                                       End If
                                   End Sub
        minuterie.Start()
        ' parcourir_photo_classe blocks in the modal dialog until the timer's click returns the
        ' chosen file.
        Outils.executer_avec_dialogues(Sub() appeler(fenetre, "parcourir_photo_classe"))
        ' The class photo must be the red source; a reduced copy must also exist, and the
        ' magnifier icon becomes visible.
        Assert.True(est_rouge(eleve.get_chemin_photo_classe(Cl_Commun.TypePhoto.photo_de_classe)))
        Assert.True(File.Exists(eleve.get_chemin_photo_classe(Cl_Commun.TypePhoto.photo_reduit)))
        Assert.True(fenetre.Controls.Find("img_loupe_photo_classe", True)(0).Visible)
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub import_repertoire_avec_absent_et_pas_de_photo()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim repertoire As String = Outils.nouveau_repertoire()
        ' Files are written out of name order (b, a, c) so the simulation's alphabetical ordering
        ' shows in the tiles.
        For Each nom_couleur In {("b.jpg", Color.Lime), ("a.jpg", Color.Red), ("c.jpg", Color.Blue)}
            File.WriteAllBytes(Path.Combine(repertoire, nom_couleur.Item1), image_jpeg(nom_couleur.Item2, 30, 40))
        Next
        Dim import As DraneDor.Form_importer_asynchrone = importer_photos(fenetre)
        import.Controls.Find("txt_repertoire", True)(0).Text = repertoire
        Outils.executer_avec_dialogues(Sub() appeler(import, "simuler"))
        Dim tuiles As List(Of DraneDor.Cl_Photo) = import.Controls.Find("pnl_photos", True)(0).Controls.Cast(Of DraneDor.Cl_Photo)().ToList()
        ' One tile per 3A student in name order, so a.jpg goes to DURAND, b.jpg to MARTIN and
        ' c.jpg to PETIT.
        Assert.Equal({"a.jpg", "b.jpg", "c.jpg"}, tuiles.Select(Function(t) Path.GetFileName(t.chemin_fichier)))
        ' The assertions below show the effects: menu item 0 on MARTIN's tile makes him absent,
        ' and item 2 on PETIT's tile leaves him with no photo.
        tuiles(1).ContextMenuStrip.Items(0).PerformClick()
        tuiles(2).ContextMenuStrip.Items(2).PerformClick()
        Dim textes As List(Of String) = Outils.executer_avec_dialogues(Sub() appeler(import, "valider_simulation"))
        ' The final message reports 2: DURAND's photo plus MARTIN's absent picture. PETIT receives
        ' nothing.
        Assert.Contains(textes, Function(t) t.Contains(Cl_Commun.langue.get_texte("importPhotosTermine") & " 2"))
        Dim eleves As New Cl_Eleves
        ' Reloads 3A from the database sorted by surname then first name, so indices 0, 1 and 2
        ' are DURAND, MARTIN and PETIT.
        eleves.ChargerElevesClasse("3A", Cl_Commun.base_eleve, Cl_Eleve.champ.nom, Cl_Eleve.champ.prenom)
        Assert.True(est_rouge(eleves(0).get_chemin_photo(Cl_Commun.TypePhoto.photo_eleve, 1)))
        Assert.True(eleves(1).photo_existe(1, Cl_Commun.TypePhoto.fidentite))
        Assert.Equal(0, eleves(2).get_nb_photos(Cl_Commun.TypePhoto.NORMALE))
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub import_tuiles_restent_celles_des_eleves_apres_une_image_illisible_et_un_ignorer()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim import As DraneDor.Form_importer_asynchrone = importer_photos(fenetre)
        ' Writes the given files into a fresh directory, re-runs the simulation on the same import
        ' form and returns the new tiles. Names starting with "illisible" get three bytes that are
        ' not an image.
        Dim tuiles = Function(fichiers As String()) As List(Of DraneDor.Cl_Photo)
                         Dim repertoire As String = Outils.nouveau_repertoire()
                         For Each fichier As String In fichiers
                             File.WriteAllBytes(Path.Combine(repertoire, fichier), If(fichier.StartsWith("illisible"), New Byte() {1, 2, 3}, image_jpeg(Color.Red, 30, 40)))
                         Next
                         import.Controls.Find("txt_repertoire", True)(0).Text = repertoire
                         Outils.executer_avec_dialogues(Sub() appeler(import, "simuler"))
                         Return import.Controls.Find("pnl_photos", True)(0).Controls.Cast(Of DraneDor.Cl_Photo)().ToList()
                     End Function
        ' une image illisible laisse son élève sans photo, les suivants gardent la leur
        Dim photos As List(Of DraneDor.Cl_Photo) = tuiles({"a.jpg", "illisible.jpg", "z.jpg"})
        ' The unreadable file gives the second tile no file name, while z.jpg still reaches the
        ' third tile.
        Assert.Equal({"a.jpg", "", "z.jpg"}, photos.Select(Function(t) Path.GetFileName(t.chemin_fichier)))
        ' le dernier absent, ignorer la première photo : le dernier reçoit le fichier qui suit le dernier utilisé
        photos = tuiles({"a.jpg", "b.jpg", "c.jpg", "d.jpg"})
        ' Four files for three students: menu item 0 marks the third tile's student absent, then
        ' item 1 ignores the first tile's file.
        photos(2).ContextMenuStrip.Items(0).PerformClick()
        photos(0).ContextMenuStrip.Items(1).PerformClick()
        ' Expected result: the first tile now holds b.jpg, the second the absent picture, and the
        ' third c.jpg.
        Assert.Equal({"b.jpg", Path.GetFileName(Cl_Commun.photo_eleve_absent), "c.jpg"}, photos.Select(Function(t) Path.GetFileName(t.chemin_fichier)))
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub import_repertoire_sans_image_donne_le_message()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim import As DraneDor.Form_importer_asynchrone = importer_photos(fenetre)
        import.Controls.Find("txt_repertoire", True)(0).Text = Outils.nouveau_repertoire()
        ' An empty directory must produce the "no photos" message.
        Dim textes As List(Of String) = Outils.executer_avec_dialogues(Sub() appeler(import, "simuler"))
        Assert.Contains(textes, Function(t) t.Contains(Cl_Commun.langue.get_texte("selectionRepertoireImportPhotosSansPhotos")))
        ' The form must stay on its first step after that message.
        Assert.True(import.Controls.Find("pnl_etape1", True)(0).Visible)
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub import_repertoire_sous_le_repertoire_de_travail_refuse()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim import As DraneDor.Form_importer_asynchrone = importer_photos(fenetre)
        ' la fenêtre de dossier (celle qui a un arbre) est validée sur le chemin du champ, le message est fermé
        Dim choisir = Function(dossier As String) As List(Of String)
                          Directory.CreateDirectory(dossier)
                          import.Controls.Find("txt_repertoire", True)(0).Text = dossier
                          Return Outils.executer_avec_dialogues(Sub() appeler(import, "parcourir_repertoire_photos"), Sub(f As Form) If Outils.tous_controles(f).OfType(Of TreeView)().Any() Then Outils.cliquer("OK")(f) Else f.Close())
                      End Function
        Dim refus As Predicate(Of String) = Function(t) t.Contains(Cl_Commun.langue.get_texte("destinationPhotoKO"))
        ' The working directory path is written with forward slashes before appending "boitier".
        ' This gives a folder beneath the working directory, which must draw the
        ' destinationPhotoKO refusal.
        Assert.Contains(choisir(Path.Combine(Cl_Commun.repertoire_travail.Replace("\", "/"), "boitier")), refus)
        ' A fresh folder elsewhere must not be refused.
        Assert.DoesNotContain(choisir(Outils.nouveau_repertoire()), refus)
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub exporter_les_photos_des_eleves_coches()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        ecrire_photo(Outils.selectionner(fenetre, "3A", 0), 1, Color.Red)
        ' 4B's first student also has a photo but is not expected in the result, showing that only
        ' the checked entry is exported.
        ecrire_photo(Outils.selectionner(fenetre, "4B", 0), 1, Color.Blue)
        Dim destination As String = Outils.nouveau_repertoire()
        Outils.executer_avec_dialogues(Sub() appeler(fenetre, "exporter_photos"), Sub(f)
                                                                                   If TypeOf f Is Form_exporter_photos Then
                                                                                       Dim liste As CheckedListBox = f.Controls.OfType(Of CheckedListBox)().First()
                                                                                       liste.SetItemChecked(0, True)
                                                                                       f.Controls.OfType(Of ComboBox)().First().Text = "[classe]_[Prenom] [Nom]"
                                                                                       f.Controls.OfType(Of CheckBox)().Last().Checked = True
                                                                                       f.Controls.OfType(Of TextBox)().First().Text = destination
                                                                                       ' The second button is clicked through BeginInvoke,
                                                                                       ' so the click runs from the form's message loop
                                                                                       ' after this handler has returned and the form is
                                                                                       ' fully set up.
                                                                                       f.BeginInvoke(New Action(AddressOf f.Controls.OfType(Of Button)().ElementAt(1).PerformClick))
                                                                                   Else
                                                                                       ' Any other form, such as a confirmation message, is
                                                                                       ' simply closed.
                                                                                       f.Close()
                                                                                   End If
                                                                               End Sub)
        ' Exactly one file must exist in the whole destination tree: the 3A student, in a 3A
        ' subfolder, named by the chosen pattern.
        Assert.Equal({Path.Combine(destination, "3A", "3A_Alice DURAND.jpg")}, Directory.GetFiles(destination, "*", SearchOption.AllDirectories))
        ' The pattern typed into the export form must also be saved to the configuration file.
        Assert.Contains("[classe]_[Prenom] [Nom]", File.ReadAllText(Cl_Commun.chemin_fichier_configuration))
        fermer(fenetre)
    End Sub
#End Region

#Region "Règles"
    <Fact>
    Public Sub type_photo_ce_que_la_prise_ecrit_est_ce_que_les_autres_lisent()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim eleve As Cl_Eleve = Outils.selectionner(fenetre, "3A", 0)
        ' Number "10011" starts with the selected student's "1001". Its photo must not be counted
        ' for her, so files are not matched by prefix alone.
        Dim autre As New Cl_Eleve With {.numero = "10011"}
        ' Indices 10, 2 and 9 are written out of order.
        ecrire_photo(eleve, 10, Color.Red)
        ecrire_photo(eleve, 2, Color.Red)
        ecrire_photo(eleve, 9, Color.Red)
        ecrire_photo(autre, 1, Color.Red)
        ' An extra 4x4 mini file at index 2 that must not be counted among the normal photos.
        File.WriteAllBytes(eleve.get_chemin_photo(Cl_Commun.TypePhoto.mini, 2), image_jpeg(Color.Red, 4, 4))
        ' Ordre croissant des index (10 après 9) et seuls les fichiers de cet élève et de ce type
        Assert.Equal({2, 9, 10}, eleve.get_toutes_photos(Cl_Commun.TypePhoto.ELEVE).Cast(Of FileInfo)().Select(Function(f) Cl_Fonctions.get_index_photo(f.Name)))
        Assert.Equal(3, eleve.get_nb_photos(Cl_Commun.TypePhoto.photo_eleve))
        Assert.Equal(3, eleve.get_toutes_photos(Cl_Commun.TypePhoto.THUMBNAIL).Count)
        Assert.True(eleve.photo_existe(2, Cl_Commun.TypePhoto.fidentite))
        ' L'import écrit l'index -1, que l'affichage, l'impression et le zoom lisent en photo 1
        Assert.Equal(eleve.get_chemin_photo(Cl_Commun.TypePhoto.normale, -1), eleve.get_chemin_photo(Cl_Commun.TypePhoto.trombine, 1))
        eleve.supprimer_photos(Cl_Commun.TypePhoto.MINIATURE)
        ' Before the deletion there are 9 files: 3 indices x 2 for the student, 2 for "10011" and
        ' 1 mini. After it, 8 remain, so deleting MINIATURE removed exactly one file.
        Assert.Equal(8, Directory.GetFiles(Cl_InfosApplication.repertoire_en_cours & Cl_Commun.repertoire_photos).Length)
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub changer_de_numero_renomme_les_photos()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim eleve As Cl_Eleve = Outils.selectionner(fenetre, "3A", 0)
        ecrire_photo(eleve, 1, Color.Red)
        ecrire_photo(eleve, 2, Color.Red)
        Dim modifie As New Cl_Eleve With {.numero = "9999"}
        ' Moves the photos to number 9999. The old number must then have none, and the new one
        ' must have 2 normal and 2 reduced photos.
        eleve.renommer_photos(modifie)
        Assert.Equal(0, eleve.get_nb_photos(Cl_Commun.TypePhoto.NORMALE))
        Assert.Equal(2, modifie.get_nb_photos(Cl_Commun.TypePhoto.NORMALE))
        Assert.Equal(2, modifie.get_nb_photos(Cl_Commun.TypePhoto.REDUITE))
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub formats_d_export_homonymes_et_photos_suivantes()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim hugo As Cl_Eleve = Outils.selectionner(fenetre, "4B", 0)
        hugo.particule = "de" : hugo.est_frere_soeur = True
        ' The database row for 2001 is updated as well as the object, so the export sees Hugo as a
        ' sibling named DURAND Alice with particle "de", a namesake of 3A's DURAND Alice.
        Cl_Fonctions.ExecuterSQL(Cl_Commun.base_eleve, "UPDATE eleves SET particule = 'de', est_frere_soeur = 1, nom = 'DURAND', prenom = 'Alice' WHERE numero = '2001';")
        ecrire_photo(hugo, 1, Color.Red)
        ecrire_photo(hugo, 2, Color.Blue)
        ecrire_photo(Outils.selectionner(fenetre, "3A", 0), 1, Color.Red)
        ecrire_photo(Outils.selectionner(fenetre, "3A", 1), 1, Color.Red)
        ' Built directly on the window, loaded, and with every student checked: 3A's first two
        ' students and Hugo have photos.
        Dim export As New Form_exporter_photos(fenetre, Cl_Commun.infos_application)
        export.charger_formulaire()
        export.cocher_tous_les_eleves()
        Dim destination As String = Outils.nouveau_repertoire()
        ' With the sibling flag, Hugo's names start with "FS". Students without a particle keep
        ' the surrounding "-" and space, as in "3A- MARTIN Bruno". Only this export also writes
        ' Hugo's photo 2, with the "-2" suffix.
        export.exporter_photos_format("[est_frere_soeur][classe]-[particule] [Nom] [Prenom]", destination & "\labo", True, "", "", False, True)
        export.exporter_photos_format("[Nom] [Prenom]", destination & "\alpha", False, "", "", False, False)
        export.exporter_photos_format("[numero_ine]", destination & "\ine", False, "", "", False, False)
        ' Ordinal order is used so the expected arrays are fixed. A space (0x20) sorts before "."
        ' (0x2E), putting "DURAND Alice (2).jpg" first; "-" (0x2D) sorts before ".", putting
        ' "Alice-2" before "Alice.jpg".
        Dim noms = Function(sous As String) Directory.GetFiles(Path.Combine(destination, sous)).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(n) n, StringComparer.Ordinal).ToArray()
        Assert.Equal({"3A- DURAND Alice.jpg", "3A- MARTIN Bruno.jpg", "FS-4B-de DURAND Alice-2.jpg", "FS-4B-de DURAND Alice.jpg"}, noms("labo"))
        ' The two namesakes are told apart by " (2)". The next assertion checks that this file is
        ' Hugo's reduced photo 1.
        Assert.Equal({"DURAND Alice (2).jpg", "DURAND Alice.jpg", "MARTIN Bruno.jpg"}, noms("alpha"))
        ' Only INE1 and INE4 appear. Student 1002 has a photo but an empty INE, 1003 has an INE
        ' but no photo, and Hugo's second photo adds no file here.
        Assert.Equal({"INE1.jpg", "INE4.jpg"}, noms("ine"))
        Assert.Equal(File.ReadAllBytes(hugo.get_chemin_photo(Cl_Commun.TypePhoto.REDUITE, 1)), File.ReadAllBytes(Path.Combine(destination, "alpha", "DURAND Alice (2).jpg")))
        fermer(fenetre)
    End Sub
#End Region

End Class
