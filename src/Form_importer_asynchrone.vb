Imports TrombinoCommun
Imports TrombinoCommun.Cl_Commun
Imports TrombinoCommun.Cl_Fonctions

Public Class Form_importer_asynchrone

#Region "Propriétés"
    Private frm_principale As Form_principale
#End Region

#Region "Constructeurs"
    Public Sub New(ByRef frm_principale_param As Form_principale)
        InitializeComponent()
        frm_principale = frm_principale_param
    End Sub
#End Region

#Region "Evènements de la form"
    Private Sub Form_importer_asynchrone_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        charger_formulaire()
    End Sub
    Private Sub btn_annuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_annuler.evenement_click
        annuler()
    End Sub

    Private Sub btn_parcourir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_parcourir.evenement_click
        parcourir_repertoire_photos()
    End Sub

    Private Sub btn_simuler_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_simuler.evenement_click
        simuler()
    End Sub

    Private Sub btn_valider_simulation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_valider_simulation.evenement_click
        valider_simulation()
    End Sub
#End Region

#Region "Sous-programmes liés à la form"
    Private Sub charger_formulaire()

        Try
            'Initialisation des boutons
            btn_annuler.initialiser()
            btn_simuler.initialiser()
            btn_parcourir.initialiser()
            btn_valider_simulation.initialiser()

            'Chargement des libellés de la form
            charger_libelles()

            'Chargement des classes
            charger_classes()

            'Affichage de la première étape
            afficher_etape(1)

        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurChargementFenetre"), ex.Message, "charger_formulaire", Me.Name, True)
        End Try

    End Sub
    Private Sub annuler()

        Try
            Me.Close()
        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurFermetureFenetre"), ex.Message, "annuler", Me.Name, True)
        End Try

    End Sub
    Private Sub parcourir_repertoire_photos()

        Try
            'Récupération du répertoire des photos
            dlg_repertoire.SelectedPath = txt_repertoire.Text
            If dlg_repertoire.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' InStr returns 0 when the working folder path is not found in the chosen path. A
                ' chosen path containing it anywhere is refused, not only its subfolders.
                If InStr(dlg_repertoire.SelectedPath.Replace("\", "/"), repertoire_travail.Replace("\", "/")) = 0 Then
                    'Cela signifie que l'utilisateur n'a pas sélectionné un répertoire fils de photos_temp
                    txt_repertoire.Text = dlg_repertoire.SelectedPath
                Else
                    ' The text box keeps its previous value when the choice is refused.
                    affiche_erreur(langue.get_texte("destinationPhotoKO"), "", "parcourir_repertoire_photos", Me.Name, True)
                End If
            End If

        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurSelectionRepertoireImportPhotos"), ex.Message, "parcourir_repertoire_photos", Me.Name, True)
        End Try

    End Sub

    Private Sub simuler()

        Try
            If String.IsNullOrEmpty(txt_repertoire.Text) Then
                affiche_information(langue.get_texte("selectionRepertoireImportPhotosKo"), "simuler", Me.Name)
                Exit Sub
            End If
            If Not (IO.Directory.Exists(txt_repertoire.Text)) Then
                affiche_information(langue.get_texte("selectionRepertoireImportPhotosKo"), "simuler", Me.Name)
                Exit Sub
            End If

            If lst_classes.SelectedIndex < 0 Then
                affiche_information(langue.get_texte("saisirClasse"), "simuler", Me.Name)
                Exit Sub
            End If

            'On vérifie que l'utilisateur n'a pas sélectionné un fichier sans photos
            Dim continuer As Boolean = True
            ' The folder is only checked for images here. The files are read again when the tiles
            ' are built.
            Dim fichiers_images As ArrayList = get_fichiers_images_dans_repertoire(txt_repertoire.Text, False)
            If fichiers_images.Count = 0 Then
                affiche_information(langue.get_texte("selectionRepertoireImportPhotosSansPhotos"), "simuler", Me.Name)
                continuer = False
            End If


            'Si on continue, on vérifie si la classe a des photos elèves
            If continuer Then
                'Vérifie si la classe a déjà ds photos normales ou réduites
                If existe_photos_normales(lst_classes.SelectedValue.ToString, "", Nothing, "") Or existe_photos_reduites(lst_classes.SelectedValue.ToString, "", Nothing, "") Then
                    Dim msgbox As New Form_MsgBox(langue.get_texte("demandeEcraseImportPhotos"), langue.get_texte("demandeEcraseImportPhotosTitre"), langue.get_texte("demandeEcraseImportPhotosOui"), langue.get_texte("demandeEcraseImportPhotosNon"), String.Empty)
                    ' The second button keeps existing photos and the screen stays on step 1.
                    If msgbox.boutonClick = Form_MsgBox.bouton2 Then
                        continuer = False
                    End If
                End If
            End If


            'On affiche le panel d'aperçu des images
            If continuer Then
                afficher_etape(2)
            End If

        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurSimulationImportPhotos"), ex.Message, "simuler", Me.Name, True)
        End Try

    End Sub

    Private Sub valider_simulation()

        Try
            Dim valider As Boolean = True

            'Vérifie si la classe a déjà ds photos normales ou réduites
            If existe_photos_normales(lst_classes.SelectedValue.ToString, "", Nothing, "") Or existe_photos_reduites(lst_classes.SelectedValue.ToString, "", Nothing, "") Then
                ' The overwrite question is asked again at confirmation, because the class photos
                ' may have changed since the preview. The second button ends without copying
                ' anything.
                Dim msgbox As New Form_MsgBox(langue.get_texte("demandeEcraseImportPhotos"), langue.get_texte("demandeEcraseImportPhotosTitre"), langue.get_texte("demandeEcraseImportPhotosOui"), langue.get_texte("demandeEcraseImportPhotosNon"), String.Empty)
                If msgbox.boutonClick = Form_MsgBox.bouton2 Then
                    valider = False
                End If
            End If

            If valider Then
                'Dans un premier temps, on charge les élèves de la classe
                Dim eleves_classe As New Cl_Eleves
                ' Loads pupils sorted by last name then first name. This must match the order in
                ' generer_visuels_photo_eleve.
                eleves_classe.ChargerElevesClasse(lst_classes.SelectedValue.ToString, base_eleve, Cl_Eleve.champ.nom, Cl_Eleve.champ.prenom, Cl_Eleve.champ.aucun, Cl_Eleve.champ.aucun)

                'On associe ensuite les visuels aux élèves
                Dim eleve As Cl_Eleve
                Dim photo As Cl_Photo
                Dim numero_photo As Integer
                Dim chemin_photo_destination As String
                Dim nb_photos_associees As Integer = 0
                ' Tiles are paired with pupils by position, so pupils must load in the same name
                ' and first-name order as in generer_visuels_photo_eleve. The loop stops at
                ' whichever is shorter, the pupil list or the tile list.
                For numero_photo = 0 To eleves_classe.Count - 1
                    If numero_photo < pnl_photos.Controls.Count Then
                        eleve = eleves_classe(numero_photo)
                        ' The cast assumes every control in pnl_photos is a Cl_Photo. Only
                        ' generer_visuels_photo_eleve adds controls to it.
                        photo = pnl_photos.Controls(numero_photo)
                        ' An empty path means "no photo", set by enlever_photo_eleve, and that
                        ' pupil is skipped and not counted. The absent placeholder path is not
                        ' empty, so it is copied like a real photo.
                        If Not String.IsNullOrEmpty(photo.chemin_fichier) Then
                            'Copie de la photo normale
                            chemin_photo_destination = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.normale, -1)
                            ' Overwrite is on, so the pupil's existing full-size file is replaced
                            ' without a further question. The copy must exist before
                            ' modifier_photo reworks it in place.
                            IO.File.Copy(photo.chemin_fichier, chemin_photo_destination, True)
                            frm_principale.modifier_photo(chemin_photo_destination, Cl_Commun.rotation_photo, Cl_Commun.qualite_photo, String.Empty)

                            'Copie de la photo réduite
                            chemin_photo_destination = eleve.get_chemin_photo(TrombinoCommun.Cl_Commun.TypePhoto.reduite, -1)
                            ' The same source file is copied a second time, and only the quality
                            ' value passed to modifier_photo differs from the full-size copy.
                            IO.File.Copy(photo.chemin_fichier, chemin_photo_destination, True)
                            frm_principale.modifier_photo(chemin_photo_destination, Cl_Commun.rotation_photo, Cl_Commun.qualite_photo_reduit, String.Empty)

                            'On incrémente le compteur de photos
                            nb_photos_associees += 1
                        End If
                    End If
                Next

                'On prévient l'utilisateur que le traitement est terminé
                affiche_information(langue.get_texte("importPhotosTermine") & Space(1) & nb_photos_associees.ToString, "valider_simulation", Me.Name)

                'Puis, on revient à la fenêtre principale
                frm_principale.remplir_liste_classes()
                ' Setting Text selects the imported class in the main list after it is refilled.
                frm_principale.lst_classes.Text = lst_classes.SelectedValue.ToString
                frm_principale.lst_eleves.SelectedIndex = 0
                Me.Close()
            End If

        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurAffectationPhotosImportPhotos"), ex.Message, "valider_simulation", Me.Name, True)
        End Try

    End Sub

    Private Sub charger_libelles()

        Me.Text = langue.get_texte("titreFormImportAsynchrone")
        lbl_titre.Text = langue.get_texte("titreImportAsynchrone")
        btn_annuler.Texte = langue.get_texte("annuler")
        btn_parcourir.Texte = langue.get_texte("parcourir")
        btn_simuler.Texte = langue.get_texte("simulerImportAsynchrone")
        btn_valider_simulation.Texte = langue.get_texte("validerSimulationImportAsynchrone")
        lbl_selection_repertoire.Text = langue.get_texte("selectionRepertoireImportPhotos")
        lbl_selection_classe.Text = langue.get_texte("selectionClasseImportPhotos")
        lbl_infos_etape1.Text = langue.get_texte("selectionInfosEtape1")
        lbl_infos_etape2.Text = langue.get_texte("selectionInfosEtape2")

    End Sub

    Private Sub charger_classes()

        Try
            Dim eleves As New Cl_Eleves
            Dim tab_classes As New DataTable
            Dim liste_classes As List(Of String)

            'Vidage du combo des classes
            lst_classes.DataSource = Nothing
            ' The data source is cleared before the table is rebuilt so the combo does not keep
            ' the old binding.
            lst_classes.Text = ""

            'Initialisation du tableau de classes
            tab_classes.Columns.Add(New DataColumn("Nom", GetType(String)))

            'Remplissage du tableau de classes
            liste_classes = eleves.GetClasses(base_eleve, Nothing)
            For Each classe As String In liste_classes
                ' The table holds only class names. Pupils without a class cannot be a target.
                If classe <> Cl_Eleve.pas_de_classe Then ' On n'affiche pas la classe PasDeClasse
                    tab_classes.Rows.Add(tab_classes.NewRow)
                    tab_classes.Rows(tab_classes.Rows.Count - 1)(0) = classe
                End If
            Next

            'Enfin, on vient remplir le composant
            lst_classes.DisplayMember = "Nom"
            ' Display and value both use the class name, so SelectedValue.ToString gives the name
            ' passed to the loaders.
            lst_classes.ValueMember = "Nom"
            lst_classes.DataSource = tab_classes

        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurExtractionListeClasses"), ex.Message, "charger_classes", Me.Name, True)
        End Try

    End Sub

    Private Sub afficher_etape(ByVal numero_etape As Integer)

        Try
            Dim affiche_etape1 As Boolean = (numero_etape = 1)

            'Affichage
            pnl_etape1.Visible = affiche_etape1
            ' Any step number other than 1 shows step 2. Only step 2 rebuilds the tiles, and that
            ' discards earlier corrections.
            pnl_etape2.Visible = Not (affiche_etape1)

            'Boutons
            btn_simuler.Visible = affiche_etape1
            btn_valider_simulation.Visible = Not (affiche_etape1)

            'Remplissage de l'aperçu des photos
            If numero_etape = 2 Then generer_visuels_photo_eleve()

        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurAffichagePanelImportPhotos"), ex.Message, "afficher_etape", Me.Name, True)
        End Try

    End Sub

    ''' <summary>
    ''' Builds one tile per pupil. The nth file in ascending file-name order goes to the nth pupil.
    ''' Spare files are left out. Spare pupils get the absent placeholder.
    ''' </summary>
    Private Sub generer_visuels_photo_eleve()

        Try
            Const nb_photos_par_ligne As Integer = 5
            ' Five tiles per row, each 15 pixels narrower than a fifth of the panel. Example: 800
            ' / 5 - 15 = 145.
            Dim dim_photo As Integer = CInt(Me.pnl_photos.Width / nb_photos_par_ligne - 15)

            'Récupère la liste des photos du répertoire
            Dim fichiers_image As ArrayList = get_fichiers_images_dans_repertoire(txt_repertoire.Text, False)

            'Index de la prochaine photo utilisée
            Dim num_photo As Integer = 0

            'Information sur la photo
            Dim fichier_photo As IO.FileInfo = Nothing

            'Si il n'y a pas de photo, c'est qu'il y a un pb...
            If fichiers_image.Count = 0 Then
                ' Reached only if the folder lost its images after simuler checked it. The tile
                ' panel is left as it was.
                affiche_erreur("Le répertoire sélectionné ne contient pas de photos", String.Empty, "generer_visuels_photo_eleve", Me.Name, False)
                Exit Sub
            End If

            'On trie les fichiers de photo au cas où ils seraient dans le désordre
            fichiers_image = trier_fichiers(fichiers_image, TrombinoCommun.Cl_Commun.CritereTri.nom_fichier_croissant)

            'Charge les élèves
            Dim eleves As New Cl_Eleves
            eleves.ChargerElevesClasse(lst_classes.SelectedValue.ToString, base_eleve, Cl_Eleve.champ.nom, Cl_Eleve.champ.prenom, Cl_Eleve.champ.aucun, Cl_Eleve.champ.aucun)

            'Si la classe est composée de 0 élève, c'est qu'il y a pb
            If eleves.Count = 0 Then
                ' An empty class leaves the previous tiles in place because Clear has not run yet.
                affiche_erreur("Aucun élève reconnu dans la classe en cours", String.Empty, "generer_visuels_photo_eleve", Me.Name, False)
                Exit Sub
            End If

            'Suppression des photos actuelles
            pnl_photos.Controls.Clear()

            'Affichage des photos
            For Each eleve As Cl_Eleve In eleves
                ' If building a tile fails, the pupil gets a tile without photo and that file is
                ' passed over, so tile index and pupil index stay equal.
                Try
                    'Déclaration de la photo
                    Dim photo As Cl_Photo

                    'On crée la photo et on l'affiche
                    If num_photo < fichiers_image.Count Then
                        'Dans ce cas, il reste un visuel que l'on affecte par défaut à l'élève parcouru dans la boucle
                        fichier_photo = fichiers_image(num_photo)
                        photo = New Cl_Photo(num_photo + 1, fichier_photo.FullName, eleve.prenom & Space(1) & eleve.nom, fichier_photo.Name, False, pnl_photos.Width, dim_photo, Cl_Commun.rotation_photo)
                    Else
                        'Dans ce cas, il reste plus de visuel, on met "Plus de photo disponible"
                        photo = New Cl_Photo(num_photo + 1, Cl_Commun.photo_eleve_absent, eleve.prenom & Space(1) & eleve.nom, langue.get_texte("pasDePhototrouve"), False, pnl_photos.Width, dim_photo, Cl_Commun.rotation_photo)
                    End If

                    'On associe les évènements du menu clic droit de la photo
                    AddHandler photo.evt_click_droit_absent, AddressOf assigner_image_eleve_absent
                    ' The three right-click actions change paths along the whole tile row, not
                    ' just the clicked tile.
                    AddHandler photo.evt_click_droit_ignorer, AddressOf decaler_images_eleves
                    AddHandler photo.evt_click_droit_pas_de_photo, AddressOf enlever_photo_eleve

                    'Affichage de la photo
                    pnl_photos.Controls.Add(photo)
                    photo.Refresh()
                    ' Advanced only after the tile is added, so tile index and pupil index stay
                    ' equal.
                    num_photo = num_photo + 1

                Catch ex As Exception
                    affiche_erreur("Erreur sur la photo " & fichier_photo.Name & " et sur l'élève " & eleve.nom & Space(1) & eleve.prenom, ex.Message, "generer_visuels_photo_eleve", Me.Name, False)
                    Dim photo_vide As New Cl_Photo(num_photo + 1, String.Empty, eleve.prenom & Space(1) & eleve.nom, langue.get_texte("menuClicPasPhotoImportPhotos"), False, pnl_photos.Width, dim_photo, Cl_Commun.rotation_photo)
                    AddHandler photo_vide.evt_click_droit_absent, AddressOf assigner_image_eleve_absent
                    AddHandler photo_vide.evt_click_droit_ignorer, AddressOf decaler_images_eleves
                    AddHandler photo_vide.evt_click_droit_pas_de_photo, AddressOf enlever_photo_eleve
                    pnl_photos.Controls.Add(photo_vide)
                    num_photo = num_photo + 1
                End Try
            Next

        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurGenerationVisuelsImportPhotos"), ex.Message, "generer_visuels_photo_eleve", Me.Name, True)
        End Try

    End Sub

    Private Sub assigner_image_eleve_absent(ByVal sender As Object, ByVal e As EventArgs)

        Try
            Dim photo_cliquee As Cl_Photo = sender
            Dim photo_courante, photo_precedente As Cl_Photo

            'On provoque le décalage des images vers la droite
            If pnl_photos.Controls.Count > 1 Then
                'On récupère la photo sur laquelle l'utilisateur a cliqué
                Dim trouve As Boolean = False
                Dim index As Integer

                For index = 0 To pnl_photos.Controls.Count - 1
                    photo_courante = pnl_photos.Controls(index)
                    If photo_courante Is photo_cliquee Then
                        trouve = True
                        Exit For
                    End If
                Next

                'Puis on commence à décaler les images
                If trouve Then
                    ' The absent action shifts files right from the clicked tile. The loop runs
                    ' from the end backwards so no file is overwritten before being copied on. The
                    ' last tile's file drops off. Example: A B C with a click on B gives A
                    ' (absent) B.
                    For numero_photo_deplacement As Integer = pnl_photos.Controls.Count - 1 To index + 1 Step -1
                        photo_courante = pnl_photos.Controls(numero_photo_deplacement)
                        photo_precedente = pnl_photos.Controls(numero_photo_deplacement - 1)
                        ' Only the path and tooltip move. Each tile keeps the pupil name it was
                        ' built with, so the pupil order stays fixed.
                        photo_courante.chemin_fichier = photo_precedente.chemin_fichier
                        photo_courante.texte_tooltip = photo_precedente.texte_tooltip
                    Next
                End If
            End If

            'Puis, on affecte l'image "Cache" à la photo cliquée
            photo_cliquee.chemin_fichier = Cl_Commun.photo_eleve_absent
            ' The placeholder image path is not empty, so on confirmation it is copied into this
            ' pupil's photo files.
            photo_cliquee.texte_tooltip = langue.get_texte("photoEleveAbsent")


        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurAssignationAbsentImportPhotos"), ex.Message, "assigner_image_eleve_absent", Me.Name, True)
        End Try

    End Sub

    Private Sub decaler_images_eleves(ByVal sender As Object, ByVal e As EventArgs)

        Try
            Dim photo_cliquee As Cl_Photo = sender
            Dim photo_courante, photo_suivante As Cl_Photo


            ' With a single tile there is nothing to shift, and the tile is left unchanged.
            If pnl_photos.Controls.Count > 1 Then
                'On récupère la photo sur laquelle l'utilisateur a cliqué
                Dim trouve As Boolean = False
                Dim index As Integer

                For index = 0 To pnl_photos.Controls.Count - 1
                    photo_courante = pnl_photos.Controls(index)
                    If photo_courante Is photo_cliquee Then
                        trouve = True
                        Exit For
                    End If
                Next

                'Puis on commence à décaler les images
                If trouve Then
                    ' The "ignore" action shifts files left. The loop runs forward so each tile
                    ' reads its right neighbour before that neighbour changes. The last tile keeps
                    ' its own file, so it now repeats the file of the tile before it.
                    Dim chemin_fichier_ignore As String = photo_cliquee.chemin_fichier
                    For numero_photo_deplacement As Integer = index To pnl_photos.Controls.Count - 2
                        photo_courante = pnl_photos.Controls(numero_photo_deplacement)
                        photo_suivante = pnl_photos.Controls(numero_photo_deplacement + 1)

                        photo_courante.chemin_fichier = photo_suivante.chemin_fichier
                        photo_courante.texte_tooltip = photo_suivante.texte_tooltip
                    Next

                    'Une fois le décalage effectué, la dernière photo reçoit le fichier qui succède à la dernière photo existante
                    Dim fichiers_image As ArrayList = get_fichiers_images_dans_repertoire(txt_repertoire.Text, False)
                    ' The listing is read and sorted again here and must use the same sort as
                    ' generer_visuels_photo_eleve. Otherwise "the next file" would not match the
                    ' order shown.
                    fichiers_image = trier_fichiers(fichiers_image, TrombinoCommun.Cl_Commun.CritereTri.nom_fichier_croissant)
                    ' The last tile is refilled with the file that follows the one it holds in the
                    ' sorted folder listing. Example: tiles A B C, files A B C D, ignore on B
                    ' gives A C C, then A C D.
                    Dim derniere_photo As Cl_Photo = pnl_photos.Controls(pnl_photos.Controls.Count - 1)
                    Dim chemin_fichier_dernier_photo As String = derniere_photo.chemin_fichier
                    Dim trouve_fichier As Boolean = False
                    Dim numero_fichier As Integer

                    'On cherche l'index du dernier fichier de photo
                    For numero_fichier = 0 To fichiers_image.Count - 1
                        Dim fichier_image As IO.FileInfo = fichiers_image(numero_fichier)
                        ' Exact full-path match. The absent placeholder or an empty path never
                        ' matches a file in the folder.
                        If fichier_image.FullName = chemin_fichier_dernier_photo Then
                            trouve_fichier = True
                            Exit For
                        End If
                    Next

                    'Si la photo n'est pas présente (élève absent ou sans photo), on traite le fichier qui suit le dernier fichier utilisé
                    If Not trouve_fichier Then
                        ' The last file shown by a tile or just ignored is found. With -1, the
                        ' increment below gives index 0, so the first file of the folder is used.
                        numero_fichier = -1
                        For numero As Integer = 0 To fichiers_image.Count - 1
                            Dim chemin_fichier As String = CType(fichiers_image(numero), IO.FileInfo).FullName
                            If chemin_fichier = chemin_fichier_ignore OrElse pnl_photos.Controls.Cast(Of Cl_Photo)().Any(Function(photo) photo.chemin_fichier = chemin_fichier) Then numero_fichier = numero
                        Next
                        trouve_fichier = True
                    End If

                    'Dans ce cas, on peut traiter et affecter une nouvelle photo
                    If trouve_fichier Then
                        numero_fichier = numero_fichier + 1
                        ' When no next file exists, the last tile keeps the duplicate left by the
                        ' shift.
                        If numero_fichier < fichiers_image.Count Then
                            Dim fichier_image As IO.FileInfo = fichiers_image(numero_fichier)
                            derniere_photo.chemin_fichier = fichier_image.FullName
                            derniere_photo.texte_tooltip = fichier_image.Name
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurRetraitImportPhotos"), ex.Message, "decaler_images_eleves", Me.Name, True)
        End Try

    End Sub

    Private Sub enlever_photo_eleve(ByVal sender As Object, ByVal e As EventArgs)

        Try
            Dim photo_cliquee As Cl_Photo = sender
            Dim photo_courante, photo_precedente As Cl_Photo

            'On provoque le décalage des images vers la droite
            If pnl_photos.Controls.Count > 1 Then

                'On récupère la photo sur laquelle l'utilisateur a cliqué
                Dim trouve As Boolean = False
                Dim index As Integer

                For index = 0 To pnl_photos.Controls.Count - 1
                    photo_courante = pnl_photos.Controls(index)
                    If photo_courante Is photo_cliquee Then
                        trouve = True
                        Exit For
                    End If
                Next

                'Puis on commence à décaler les images
                If trouve Then
                    ' Same right shift as for an absent pupil. Only the value given to the clicked
                    ' tile differs.
                    For numero_photo_deplacement As Integer = pnl_photos.Controls.Count - 1 To index + 1 Step -1
                        photo_courante = pnl_photos.Controls(numero_photo_deplacement)
                        photo_precedente = pnl_photos.Controls(numero_photo_deplacement - 1)
                        photo_courante.chemin_fichier = photo_precedente.chemin_fichier
                        photo_courante.texte_tooltip = photo_precedente.texte_tooltip
                    Next
                End If
            End If

            'Puis, on retire l'image de la photo cliquée
            photo_cliquee.chemin_fichier = String.Empty
            ' The clicked tile now has an empty path, so valider_simulation copies nothing for
            ' this pupil.
            photo_cliquee.texte_tooltip = langue.get_texte("menuClicPasPhotoImportPhotos")


        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurAssignationPasDePhotoImportPhotos"), ex.Message, "enlever_photo_eleve", Me.Name, True)
        End Try

    End Sub

#End Region

End Class
