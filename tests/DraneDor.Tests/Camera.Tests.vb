Imports System.Reflection

''' <summary>
''' Appareil photo : connexion, prise MTP, répertoire surveillé, prise WIA, défilement auto.
''' L'appareil de remplacement est un dossier (DRANEDOR_APPAREIL pour MTP, DRANEDOR_APPAREIL_WIA pour WIA) :
''' chaque image qui y arrive est un déclenchement.
''' </summary>
Public Class Camera_Tests
    Implements IDisposable

    Private ReadOnly frm As DraneDor.Form_principale
    ''' <summary>
    ''' A new folder per test; the constructor points DRANEDOR_APPAREIL at it, so each image written
    ''' there is a shot.
    ''' </summary>
    Private ReadOnly appareil As String = Outils.nouveau_repertoire()

#Region "Préparation"
    ''' <summary>
    ''' Base neuve ouverte (6A : Dupont, Durand ; Dupont sélectionné), photo tournée de 90°, réduite à 50 % et 25 %
    ''' </summary>
    Public Sub New()
        Outils.nouvelle_base("Collège Test", "Lyon", "2025-2026", "0691234")
        ' The photos folder of the new base must exist before any photo is saved.
        Directory.CreateDirectory(Cl_InfosApplication.repertoire_en_cours & Cl_Commun.repertoire_photos)
        For Each nom As String In {"Dupont", "Durand"}
            Call New Cl_Eleve With {.nom = nom, .prenom = "Jean", .classe = "6A", .numero = Cl_Fonctions.generer_numero_eleve()}.Inserer()
        Next
        ' Shared settings are reset for each test. Worked example: a 400×600 shot turned 90° is
        ' 600×400, and 50 % gives the 300×200 large photo the tests check.
        Cl_Commun.nb_photos_par_eleve = 1
        Cl_Commun.rotation_photo = 90
        Cl_Commun.qualite_photo = 50
        Cl_Commun.qualite_photo_reduit = 25
        Cl_Commun.defilement_auto = False
        Cl_Commun.supprimer_photos_complement = False
        Cl_Commun.temps_defilement_auto = 1
        DraneDor.Cl_Commun.nb_photos_prises = 0
        Environment.SetEnvironmentVariable("DRANEDOR_APPAREIL", appareil)
        ' Cleared so only the MTP folder is active by default; the WIA test swaps the two.
        Environment.SetEnvironmentVariable("DRANEDOR_APPAREIL_WIA", Nothing)
        frm = New DraneDor.Form_principale()
        ' Creating the handle lets the device threads Invoke onto the form although it is never
        ' shown.
        Dim handle As IntPtr = frm.Handle
        ' Filling the classes selects 6A and its first student, Dupont.
        Outils.executer_avec_dialogues(Sub() frm.remplir_liste_classes())
        frm.GetType().GetField("frm_histogramme", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, New DraneDor.Form_histogramme(frm))
        ' The histogram window and WIA manager are set by reflection because nothing else creates
        ' them while the form is not shown.
        frm.GetType().GetProperty("wiaManager", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, New WIA.DeviceManager())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The watched-folder thread is stopped before the device connection and then the base are
        ' closed.
        If DraneDor.Cl_Commun.thread_chemin_appareil_photo IsNot Nothing Then DraneDor.Cl_Commun.thread_chemin_appareil_photo.Abort()
        appeler("fermer_connexion_appareil", False)
        Cl_Commun.base_eleve.Close()
        Cl_Commun.base_eleve = Nothing
    End Sub

    Private Function appeler(ByVal methode As String, ParamArray ByVal arguments As Object()) As Object
        ' Unlike the helper in Base_Tests, public methods are found too, and the result is
        ' returned.
        Return frm.GetType().GetMethod(methode, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(frm, arguments)
    End Function

    Private Function bouton(ByVal nom As String) As Button
        ' Searches nested controls and takes the first match; a missing name fails on the index.
        Return CType(frm.Controls.Find(nom, True)(0), Button)
    End Function

    ''' <summary>
    ''' Clic sur un bouton de la fenêtre (non affichée : PerformClick ne ferait rien)
    ''' </summary>
    Private Sub appuyer(ByVal nom As String)
        ' The event handler is called directly with the button as sender, since the hidden form
        ' would ignore PerformClick.
        appeler(nom & "_Click", bouton(nom), EventArgs.Empty)
    End Sub

    Private Function eleve() As Cl_Eleve
        ' The fourth column of the selected row holds the Cl_Eleve.
        Return CType(frm.get_objet_lst_eleves().SelectedItem.row(3), Cl_Eleve)
    End Function

    ''' <summary>
    ''' Laisse tourner les messages de la fenêtre (Invoke des fils de l'appareil) jusqu'à la condition, 20 s au plus
    ''' </summary>
    Private Shared Function attendre(ByVal condition As Func(Of Boolean)) As Boolean
        Dim fin As Date = Now.AddSeconds(20)
        While Not condition() AndAlso Now < fin
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        ' The condition is evaluated once more, so a timeout returns False instead of throwing and
        ' the caller can assert on it.
        Return condition()
    End Function

    ''' <summary>
    ''' Appuie sur le bouton de l'appareil, répond « Automatique » et attend la fin de la détection
    ''' </summary>
    Private Sub connecter()
        Outils.executer_avec_dialogues(Sub()
                                           appuyer("btn_appareil")
                                           ' Either colour ends the wait, so a failed detection
                                           ' returns promptly and the test checks which one it
                                           ' got.
                                           attendre(Function() bouton("btn_appareil").BackColor = DraneDor.Cl_Commun.couleur_detection_ok OrElse bouton("btn_appareil").BackColor = DraneDor.Cl_Commun.couleur_detection_erreur)
                                       End Sub, Outils.cliquer(Cl_Commun.langue.get_texte("automatique")))
    End Sub

    ''' <summary>
    ''' Une photo de l'appareil : JPEG de largeur × hauteur avec ses données EXIF (marque, orientation), écrit
    ''' à côté puis déplacé dans le dossier, comme un fichier complet qui arrive
    ''' </summary>
    Private Shared Sub declencher(ByVal dossier As String, ByVal nom As String, ByVal largeur As Integer, ByVal hauteur As Integer)
        Dim flux As New MemoryStream()
        Using image As New Bitmap(largeur, hauteur)
            image.Save(flux, Imaging.ImageFormat.Jpeg)
        End Using
        Dim jpeg As Byte() = flux.ToArray()
        Dim tiff As Byte() = {&H49, &H49, &H2A, 0, 8, 0, 0, 0, 2, 0, &HF, 1, 2, 0, 6, 0, 0, 0, &H26, 0, 0, 0, &H12, 1, 3, 0, 1, 0, 0, 0, 1, 0, 0, 0, 0, 0, 0, 0, &H43, &H61, &H6E, &H6F, &H6E, 0}
        ' The EXIF header of six bytes followed by the bytes above.
        Dim app1 As Byte() = Text.Encoding.ASCII.GetBytes("Exif" & ChrW(0) & ChrW(0)).Concat(tiff).ToArray()
        ' The length field counts its own two bytes but not the marker, high byte first: an app1
        ' of 300 bytes gives 302, written as 1 and 46.
        Dim segment As Byte() = New Byte() {&HFF, &HE1, CByte((app1.Length + 2) \ 256), CByte((app1.Length + 2) Mod 256)}.Concat(app1).ToArray()
        Dim provisoire As String = Path.Combine(Outils.nouveau_repertoire(), nom)
        ' The segment goes right after the JPEG start marker, the first two bytes, so the rest of
        ' the image follows unchanged.
        File.WriteAllBytes(provisoire, jpeg.Take(2).Concat(segment).Concat(jpeg.Skip(2)).ToArray())
        File.Move(provisoire, Path.Combine(dossier, nom))
    End Sub

    Private Shared Function dimensions(ByVal chemin As String) As Size
        ' Reading the bytes first leaves the file unlocked, so the programme can still replace or
        ' delete it.
        Using image As Image = Image.FromStream(New MemoryStream(File.ReadAllBytes(chemin)))
            Return image.Size
        End Using
    End Function

    ''' <summary>
    ''' Ouvre l'appareil MTP sur son dossier, tel que le programme le garde, et rend le handle de la photo déjà prise
    ''' </summary>
    Private Function ouvrir_appareil_avec(ByVal nom As String, ByVal largeur As Integer, ByVal hauteur As Integer) As UInteger
        declencher(appareil, nom, largeur, hauteur)
        DraneDor.Cl_Commun.wpd_command = New WpdMtpLib.MtpCommand()
        DraneDor.Cl_Commun.wpd_command.Open(appareil)
        ' The number of files in the folder, 1 after the first shot in a fresh folder, is returned
        ' as the handle of that shot.
        Return CUInt(Directory.GetFiles(appareil).Length)
    End Function
#End Region

    <Fact>
    Public Sub bouton_appareil_connecte_deconnecte_et_erreur_sans_appareil()
        connecter()
        Assert.Equal(DraneDor.Cl_Commun.couleur_detection_ok, bouton("btn_appareil").BackColor)
        Assert.True(DraneDor.Cl_Commun.wpd_command.IsOpened())
        appuyer("btn_appareil")
        ' Pressing again disconnects, which clears wpd_command.
        Assert.True(attendre(Function() DraneDor.Cl_Commun.wpd_command Is Nothing))
        Assert.Equal(Cl_Commun.langue.get_texte("ActiverDetectionAppareil"), bouton("btn_appareil").Text)
        ' A folder that does not exist makes detection end in error with no command kept.
        Environment.SetEnvironmentVariable("DRANEDOR_APPAREIL", Path.Combine(appareil, "absent"))
        connecter()
        Assert.Equal(DraneDor.Cl_Commun.couleur_detection_erreur, bouton("btn_appareil").BackColor)
        Assert.Null(DraneDor.Cl_Commun.wpd_command)
    End Sub

    <Fact>
    Public Sub photo_mtp_devient_celle_de_l_eleve_tournee_et_reduite()
        connecter()
        declencher(appareil, "IMG_0001.JPG", 400, 600)
        Assert.True(attendre(Function() DraneDor.Cl_Commun.nb_photos_prises = 1))
        ' 400×600 turned is 600×400: 50 % gives 300×200 and the reduced photo here is 75×50, a
        ' quarter of the large one.
        Assert.Equal(New Size(300, 200), dimensions(eleve().get_chemin_photo(Cl_Commun.TypePhoto.grand, 1)))
        Assert.Equal(New Size(75, 50), dimensions(eleve().get_chemin_photo(Cl_Commun.TypePhoto.reduit, 1)))
        'l'histogramme ouvert, Oui remplace la photo et cache la fenêtre de l'histogramme
        Dim histogramme As Form = CType(frm.GetType().GetField("frm_histogramme", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), Form)
        histogramme.Show()
        Outils.executer_avec_dialogues(Sub()
                                           declencher(appareil, "IMG_0002.JPG", 40, 60)
                                           attendre(Function() DraneDor.Cl_Commun.nb_photos_prises = 2)
                                       End Sub, Outils.cliquer("Yes"))
        ' 40×60 turned is 60×40, halved to 30×20: the new shot replaced the first.
        Assert.Equal(New Size(30, 20), dimensions(eleve().get_chemin_photo(Cl_Commun.TypePhoto.grand, 1)))
        Assert.False(histogramme.Visible)
    End Sub

    <Fact>
    Public Sub eleve_complet_garde_ou_remplace_sa_photo_selon_la_reponse()
        Dim numero As UInteger = ouvrir_appareil_avec("IMG_0002.JPG", 400, 600)
        Dim photo As String = eleve().get_chemin_photo(Cl_Commun.TypePhoto.grand, 1)
        Using ancienne As New Bitmap(10, 10), flux As New MemoryStream()
            ancienne.Save(flux, Imaging.ImageFormat.Jpeg)
            ' A 10×10 photo stands in the student's only slot, so the next shot makes the student
            ' complete.
            File.WriteAllBytes(photo, flux.ToArray())
        End Using
        ' Event &H4002 with the shot's handle is processed as a new photo.
        Dim textes As List(Of String) = evenement(&H4002US, numero, Outils.cliquer("No"))
        Assert.Contains(Cl_Commun.langue.get_texte("attentionEleveADejaPhoto"), textes(0))
        Assert.Equal(New Size(10, 10), dimensions(photo))
        ' No keeps the old photo and adds no second one, since only one photo per student is
        ' allowed.
        Assert.False(File.Exists(eleve().get_chemin_photo(Cl_Commun.TypePhoto.grand, 2)))
        evenement(&H4002US, numero, Outils.cliquer("Yes"))
        ' Yes replaces it with the 300×200 version.
        Assert.Equal(New Size(300, 200), dimensions(photo))
        Assert.False(File.Exists(eleve().get_chemin_photo(Cl_Commun.TypePhoto.grand, 2)))
    End Sub

    <Fact>
    Public Sub sixieme_photo_de_la_session_refusee_en_demo()
        Dim numero As UInteger = ouvrir_appareil_avec("IMG_0003.JPG", 40, 60)
        ' The counter already at its maximum, the next shot is refused.
        DraneDor.Cl_Commun.nb_photos_prises = DraneDor.Cl_Commun.nb_photos_prises_max
        Dim textes As List(Of String) = evenement(&H4002US, numero)
        ' The message states the limit, 5.
        Assert.Contains(Cl_Commun.langue.get_texte("nePermetPasPlusDe") & " 5 ", textes.Single())
        Assert.Equal(0, eleve().get_nb_photos(Cl_Commun.TypePhoto.grand))
        DraneDor.Cl_Commun.handle_appareil_photo = New WIA.Device(appareil)
        textes = Outils.executer_avec_dialogues(Sub() appeler("wiaManager_OnEvent", WIA.EventID.wiaEventItemCreated, appareil, "IMG_0003.JPG"))
        Assert.Contains(Cl_Commun.langue.get_texte("nePermetPasPlusDe") & " 5 ", textes.Single())
        ' The refused WIA shot leaves no copy counted as running.
        Assert.Equal(0, DraneDor.Cl_Commun.nb_copie_photo_originale_en_cours)
        Assert.Equal(0, eleve().get_nb_photos(Cl_Commun.TypePhoto.grand))
    End Sub

    <Fact>
    Public Sub evenements_mtp_ignores_gardent_la_connexion_les_autres_la_ferment()
        ouvrir_appareil_avec("IMG_0004.JPG", 40, 60)
        For Each code As UShort In {&H4006US, &H4008US, &H400AUS, &H400CUS, &H400DUS}
            ' None of these codes closes the connection.
            frm.callback_appareil_photo_wpd(code, 0UI)
        Next
        Assert.True(DraneDor.Cl_Commun.wpd_command.IsOpened())
        ' &HC001 closes it and resets the button text.
        frm.callback_appareil_photo_wpd(&HC001US, 0UI)
        Assert.Null(DraneDor.Cl_Commun.wpd_command)
        Assert.Equal(Cl_Commun.langue.get_texte("ActiverDetectionAppareil"), bouton("btn_appareil").Text)
    End Sub

    ''' <summary>
    ''' Choisit le répertoire du complément : la fenêtre de dossier est validée sur ce chemin la première fois,
    ''' annulée quand elle revient (Mono réaffiche la même fenêtre, qu'il faut annuler par son bouton)
    ''' </summary>
    Private Function choisir_complement(ByVal dossier As String) As List(Of String)
        Dim dialogue As FolderBrowserDialog = CType(frm.GetType().GetProperty("dlg_repertoire_photos", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), FolderBrowserDialog)
        ' Preset so the folder window only has to be confirmed.
        dialogue.SelectedPath = dossier
        Dim fenetre_dossier As Form = Nothing
        ' Every 200 ms the timer cancels the folder window if it is visible again.
        Dim annulation As New Timer With {.Interval = 200}
        AddHandler annulation.Tick, Sub() If fenetre_dossier IsNot Nothing AndAlso fenetre_dossier.Visible Then Outils.cliquer("Cancel")(fenetre_dossier)
        Try
            Return Outils.executer_avec_dialogues(Sub() appeler("detecter_appareil_complement"),
                                                  Sub(fenetre As Form)
                                                      ' The first window with a tree view is the folder
                                                      ' chooser and gets OK; any later window is closed
                                                      ' and starts the timer.
                                                      If Outils.tous_controles(fenetre).OfType(Of TreeView)().Any() AndAlso fenetre_dossier Is Nothing Then
                                                          fenetre_dossier = fenetre
                                                          Outils.cliquer("OK")(fenetre)
                                                      Else
                                                          annulation.Start()
                                                          fenetre.Close()
                                                      End If
                                                  End Sub)
        Finally
            ' Stopped even on failure, so it cannot act on a later test's windows.
            annulation.Stop()
        End Try
    End Function

    ''' <summary>
    ''' Un événement de l'appareil MTP traité par le programme ; le label d'attente que son fil relance est ensuite caché
    ''' comme le ferait la fenêtre, qui n'a pas tourné pendant l'appel
    ''' </summary>
    Private Function evenement(ByVal code As UShort, ByVal valeur As UInteger, Optional ByVal repondre As Action(Of Form) = Nothing) As List(Of String)
        Dim textes As List(Of String) = Outils.executer_avec_dialogues(Sub() frm.callback_appareil_photo_wpd(code, valeur), repondre)
        ' The short wait and DoEvents let the thread's Invoke calls run before the label is
        ' hidden.
        Threading.Thread.Sleep(50)
        Application.DoEvents()
        appeler("cacher_label_attente")
        Return textes
    End Function

    <Fact>
    Public Sub repertoire_sous_le_repertoire_de_travail_refuse()
        ' Built with forward slashes; it must still be recognised as inside the working directory
        ' and refused.
        Dim sous_repertoire As String = Path.Combine(Cl_Commun.repertoire_travail.Replace("\", "/"), "boitier")
        Directory.CreateDirectory(sous_repertoire)
        Dim textes As List(Of String) = choisir_complement(sous_repertoire)
        Assert.Contains(textes, Function(t) t.Contains(Cl_Commun.langue.get_texte("destinationPhotoKO")))
        Assert.Equal("", DraneDor.Cl_Commun.chemin_appareil_photo)
        Assert.Equal(DraneDor.Cl_Commun.couleur_detection_erreur, bouton("btn_appareil").BackColor)
    End Sub

    <Fact>
    Public Sub nouvelle_photo_du_repertoire_surveille_devient_celle_de_l_eleve()
        choisir_complement(appareil)
        Assert.Equal(appareil, DraneDor.Cl_Commun.chemin_appareil_photo)
        Assert.Equal(DraneDor.Cl_Commun.couleur_detection_ok, bouton("btn_appareil").BackColor)
        'une photo réduite restée à la place de la nouvelle est remplacée ; le fichier de l'appareil supprimé,
        'la photo suivante arrivée avant le prochain passage est prise aussi
        File.WriteAllBytes(eleve().get_chemin_photo(Cl_Commun.TypePhoto.reduit, 1), {1})
        Cl_Commun.supprimer_photos_complement = True
        ' Originals are deleted once used, and two photos per student let the second shot go to
        ' slot 2 of the same student.
        Cl_Commun.nb_photos_par_eleve = 2
        declencher(appareil, "DSC_0001.JPG", 400, 600)
        Assert.True(attendre(Function() DraneDor.Cl_Commun.nb_photos_prises = 1))
        declencher(appareil, "DSC_0002.JPG", 40, 60)
        Assert.True(attendre(Function() DraneDor.Cl_Commun.nb_photos_prises = 2))
        Assert.Equal(New Size(300, 200), dimensions(eleve().get_chemin_photo(Cl_Commun.TypePhoto.grand, 1)))
        ' The reduced photo is 25 % of 600×400: 150×100, replacing the one-byte file.
        Assert.Equal(New Size(150, 100), dimensions(eleve().get_chemin_photo(Cl_Commun.TypePhoto.reduit, 1)))
        Assert.Equal(New Size(30, 20), dimensions(eleve().get_chemin_photo(Cl_Commun.TypePhoto.grand, 2)))
        ' Both originals were deleted from the watched folder.
        Assert.Empty(Directory.GetFiles(appareil))
    End Sub

    <Fact>
    Public Sub photo_wia_devient_celle_de_l_eleve_complet_il_garde_ou_remplace_puis_defile()
        Environment.SetEnvironmentVariable("DRANEDOR_APPAREIL", Nothing)
        ' The variables are swapped so detection finds the WIA device instead of MTP.
        Environment.SetEnvironmentVariable("DRANEDOR_APPAREIL_WIA", appareil)
        connecter()
        Assert.NotNull(DraneDor.Cl_Commun.handle_appareil_photo)
        Dim dupont As Cl_Eleve = eleve()
        Dim photo As String = dupont.get_chemin_photo(Cl_Commun.TypePhoto.grand, 1)
        Dim photo_reduite As String = dupont.get_chemin_photo(Cl_Commun.TypePhoto.reduit, 1)
        declencher(appareil, "IMG_0005.JPG", 400, 600)
        ' The wait covers both the reduced file and the end of the original copy, since either may
        ' finish last.
        Assert.True(attendre(Function() File.Exists(photo_reduite) AndAlso DraneDor.Cl_Commun.nb_copie_photo_originale_en_cours = 0))
        Assert.Equal(New Size(300, 200), dimensions(photo))
        Assert.Equal(New Size(150, 100), dimensions(photo_reduite))
        ' l'élève a sa photo : Non la garde sans rien compter, Oui la remplace puis le défilement passe à l'élève suivant
        Dim textes As List(Of String) = Outils.executer_avec_dialogues(Sub() appeler("wiaManager_OnEvent", WIA.EventID.wiaEventItemCreated, appareil, "IMG_0005.JPG"), Outils.cliquer("No"))
        Assert.Contains(Cl_Commun.langue.get_texte("attentionEleveADejaPhoto"), textes.Single())
        Assert.Equal(1, DraneDor.Cl_Commun.nb_photos_prises)
        appuyer("btn_mode_auto")
        Outils.executer_avec_dialogues(Sub()
                                           declencher(appareil, "IMG_0006.JPG", 40, 60)
                                           ' With auto mode on, the wait ends when the selection
                                           ' moves on to Durand.
                                           attendre(Function() eleve().nom = "Durand")
                                       End Sub, Outils.cliquer("Yes"))
        Assert.Equal("Durand", eleve().nom)
        Assert.Equal(New Size(30, 20), dimensions(photo))
        ' Dupont still has a single photo: the replacement took the same slot.
        Assert.Equal(1, dupont.get_nb_photos(Cl_Commun.TypePhoto.grand))
    End Sub

    <Fact>
    Public Sub defilement_auto_passe_a_l_eleve_suivant_apres_la_photo_desactive_il_reste()
        appuyer("btn_mode_auto")
        Assert.True(Cl_Commun.defilement_auto)
        Dim numero As UInteger = ouvrir_appareil_avec("IMG_0006.JPG", 40, 60)
        ' With auto mode on, the photo goes to Dupont and the selection moves on to Durand.
        evenement(&H4002US, numero)
        Assert.Equal("Durand", eleve().nom)
        appuyer("btn_mode_auto")
        Assert.False(Cl_Commun.defilement_auto)
        ' With auto mode off, the shot goes to Durand and the selection stays.
        evenement(&H4002US, numero)
        Assert.Equal("Durand", eleve().nom)
        ' Durand received exactly one photo, from the second event.
        Assert.Equal(1, eleve().get_nb_photos(Cl_Commun.TypePhoto.grand))
    End Sub

End Class
