Imports TrombinoCommun
Imports System.IO
Imports System.Data.OleDb
Imports TrombinoCommun.Cl_Fonctions
Imports System.Threading
Imports System.ServiceProcess

Partial Public Class Form_principale
    Inherits TrombinoCommun.Form_principale

#Region "Propriétés"
#End Region

#Region "Contrôles"
#End Region

    ''' <summary>
    ''' Récupère les informations liées à l'établissement, et les affiches dans le titre de la fenêtre
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub remplir_informations_titre()
        Try
            Me.afficher_titre_par_defaut()
            If Cl_Commun.base_eleve Is Nothing Then
                affiche_erreur(Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "", "rempli_liste_classes", Me.Name, True)
            Else
                Dim reader As OleDbDataReader
                Dim requeteSQL As String
                Dim code_etablissement As String = String.Empty
                requeteSQL = "SELECT * FROM infos_etablissement;"
                reader = Cl_Fonctions.ExecuterSQLRetour(Cl_Commun.base_eleve, requeteSQL, False)
                ' Only the first row is used. If the table is empty, the title stays at its
                ' default and the menus stay disabled.
                If reader.Read() Then
                    ' The code column is read only when infos_etablissement has at least five
                    ' columns. Otherwise the title leaves the code out.
                    If reader.FieldCount >= 5 Then
                        code_etablissement = reader("code").ToString
                    End If
                    If Not Cl_Commun.infos_application.compile_version_demo Then
                        Me.Text = Cl_Commun.infos_application.titre_application & Cl_Commun.titre_separateur &
                                                        IIf(String.IsNullOrEmpty(code_etablissement), String.Empty, code_etablissement & Cl_Commun.titre_separateur) &
                                                        reader("libelle").ToString
                    Else
                        Me.Text = Cl_Commun.infos_application.titre_application & Cl_Commun.titre_version_demo & Cl_Commun.titre_separateur &
                                                        IIf(String.IsNullOrEmpty(code_etablissement), String.Empty, code_etablissement & Cl_Commun.titre_separateur) &
                                                        reader("libelle").ToString
                    End If
                    mnu_eleve.Enabled = True
                    mnu_photos.Enabled = True
                    mnu_options_statistiques.Enabled = True
                    btn_parcourir_photo_classe.Enabled = True
                End If
                reader.Close()
            End If
        Catch ex As Exception
            ' Any failure while reading the title closes the whole database and resets the
            ' controls.
            Me.fermer_connexion_base_eleves()
            affiche_erreur(Cl_Commun.langue.get_texte("erreurModificationTitre"), ex.Message, "remplir_informations_titre", Me.Name, True)
        End Try
    End Sub
    ''' <summary>
    ''' Affiche le nombre d'élèves suivants devant être chargés dans le frm_eleves_suivants
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub charger_eleves_suivants()
        Try
            lbl_eleves_suivants.Text = ""
            If lst_eleves.SelectedIndex > -1 Then
                ' This counts the items after the selection. With 10 students and index 7
                ' selected, 10 - 7 - 1 = 2 remain.
                Dim nb_eleves_restant As Integer = lst_eleves.Items.Count - lst_eleves.SelectedIndex() - 1
                Dim eleve_suivant As Cl_Eleve
                Dim i As Integer
                lbl_eleves_suivants.Text &= Cl_Commun.langue.get_texte("reste") & " " & nb_eleves_restant.ToString & " "
                If nb_eleves_restant <= 1 Then
                    lbl_eleves_suivants.Text &= Cl_Commun.langue.get_texte("eleve")
                Else
                    lbl_eleves_suivants.Text &= Cl_Commun.langue.get_texte("eleves")
                End If
                lbl_eleves_suivants.Text &= IIf(nb_eleves_restant > 0, " :", String.Empty) & vbNewLine & vbNewLine

                i = 0
                ' The loop stops at the last item in the list or after
                ' Cl_Commun.nb_eleves_suivants names, whichever comes first. At the end, i is the
                ' number of names written.
                Do While lst_eleves.SelectedIndex + i < lst_eleves.Items.Count - 1 And i < Cl_Commun.nb_eleves_suivants
                    i += 1
                    ' Column 3 of each list item's row holds the Cl_Eleve object;
                    ' get_eleve_selectionne reads the same column.
                    eleve_suivant = lst_eleves.Items(lst_eleves.SelectedIndex + i).row(3)
                    lbl_eleves_suivants.Text &= eleve_suivant.nom &
                       IIf(Not String.IsNullOrEmpty(eleve_suivant.particule), " (" & eleve_suivant.particule & ")", String.Empty) & ", " & eleve_suivant.prenom &
                       IIf(eleve_suivant.est_frere_soeur, " (frère/soeur)", String.Empty)
                    ' Names are separated by line breaks. The name that reaches the cap is
                    ' followed by "..." instead.
                    lbl_eleves_suivants.Text &= IIf(i < Cl_Commun.nb_eleves_suivants, vbNewLine, "...")

                Loop
                ' Zero or one name uses the singular heading.
                If i <= 1 Then
                    Me.grp_suivant.Text = Cl_Commun.langue.get_texte("sePrepare") & "..."
                Else
                    Me.grp_suivant.Text = Cl_Commun.langue.get_texte("sePreparent") & "..."
                End If
                ' The font shrinks as more names are listed: 1 name gives 19 pt, 2 gives 17, 3
                ' gives 16, 4 gives 15 and 5 gives 14. Zero names or more than five also give 14
                ' pt.
                If i = 5 Then
                    lbl_eleves_suivants.Font = New Font(lbl_eleves_suivants.Font.FontFamily, 14.0, lbl_eleves_suivants.Font.Style, GraphicsUnit.Point, Byte.MinValue)
                ElseIf i = 4 Then
                    lbl_eleves_suivants.Font = New Font(lbl_eleves_suivants.Font.FontFamily, 15.0, lbl_eleves_suivants.Font.Style, GraphicsUnit.Point, Byte.MinValue)
                ElseIf i = 3 Then
                    lbl_eleves_suivants.Font = New Font(lbl_eleves_suivants.Font.FontFamily, 16.0, lbl_eleves_suivants.Font.Style, GraphicsUnit.Point, Byte.MinValue)
                ElseIf i = 2 Then
                    lbl_eleves_suivants.Font = New Font(lbl_eleves_suivants.Font.FontFamily, 17.0, lbl_eleves_suivants.Font.Style, GraphicsUnit.Point, Byte.MinValue)
                ElseIf i = 1 Then
                    lbl_eleves_suivants.Font = New Font(lbl_eleves_suivants.Font.FontFamily, 19.0, lbl_eleves_suivants.Font.Style, GraphicsUnit.Point, Byte.MinValue)
                Else
                    lbl_eleves_suivants.Font = New Font(lbl_eleves_suivants.Font.FontFamily, 14.0, lbl_eleves_suivants.Font.Style, GraphicsUnit.Point, Byte.MinValue)
                End If
                ' If frm_eleves_suivants is Nothing, this throws and ends in the Catch below.
                Me.frm_eleves_suivants.afficher_noms_eleves_suivants()
            End If
        Catch ex As Exception
            affiche_erreur(Cl_Commun.langue.get_texte("erreurChargementElevesPrepares"), ex.Message, "charger_eleves_suivants", Me.Name, True)
        End Try
    End Sub
    ''' <summary>
    ''' Ouvre la base de données élève, et lance la requête les concernant
    ''' </summary>
    ''' <param name="nom_fichier">Chemin complet de la base de données à ouvrir</param>
    ''' <param name="charger_donnees">True s'il faut charger les données de la base élève (par exemple la liste des élèves)</param>
    ''' <remarks></remarks>
    Public Overrides Sub ouvrir_base_eleve(ByVal nom_fichier As String, ByVal charger_donnees As Boolean)
        Try
            ' Every step below reads Cl_Commun.base_eleve, so the connection must be set first.
            Cl_Commun.base_eleve = Cl_Fonctions.ouvrir_connexion_access(nom_fichier)
            Cl_InfosApplication.repertoire_en_cours = Path.GetDirectoryName(nom_fichier)
            If charger_donnees Then
                ' This runs before the title and the class list are read from the database.
                Me.faire_evoluer_base_eleve()
                'Licence
                If Cl_Specifique.licence_appartient_groupe(Cl_Specifique.groupes.exp_edt_us) Then
                    btn_frere_soeur.Visible = True
                    btn_export_image92_ecole.Visible = True
                    btn_export_image92_labo.Visible = True
                    Dim ToolTip As New ToolTip()
                    ToolTip.SetToolTip(btn_export_image92_ecole, "Export alphanumérique sans classe, alphanumérique avec classe et numero gestion élève")
                    ToolTip.SetToolTip(btn_export_image92_labo, "Export classe-nom prénom")
                End If
                'FinLicence
                Me.remplir_informations_titre()
                ' The title is filled before the class list. Either one closes the database if it
                ' fails.
                Me.remplir_liste_classes()
                ' Adding classes or students is allowed only once the data has been loaded.
                btn_ajouter_classe.Enabled = True
                btn_ajouter_eleve.Enabled = True
            End If
        Catch ex As Exception
            affiche_erreur(Cl_Commun.langue.get_texte("erreurOuvertureBDDEleves"), ex.Message, "ouvrir_base_eleve", Me.Name, True)
        End Try
    End Sub
    ''' <summary>
    ''' Ferme la base de données élève, vide la liste déroulante des élèves
    ''' et réinitialise toutes les photos associées et les informations
    ''' dans le titre de la fenêtre
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub fermer_connexion_base_eleves()
        Try
            'Actions disponibles dans le menu "Eleves"
            mnu_eleve.Enabled = False
            mnu_photos.Enabled = False
            mnu_options_statistiques.Enabled = False
            btn_parcourir_photo_classe.Enabled = False
            'Informations élève sélectionné
            lbl_numero_eleve.Text = ""
            lbl_numero_photo.Text = ""
            lbl_nom.Text = ""
            lbl_prenom.Text = ""
            Me.supprimer_imgboxs_photos_eleve()
            lbl_eleves_suivants.Text = ""
            'Boutons de parcours d'élèves
            lst_classes.DataSource = Nothing
            lst_classes.Text = ""
            lst_eleves.DataSource = Nothing
            lst_eleves.Text = ""
            btn_ajouter_classe.Enabled = False
            btn_ajouter_eleve.Enabled = False
            btn_eleve_precedent.Enabled = False
            btn_eleve_suivant.Enabled = False
            btn_eleve_premier.Enabled = False
            btn_eleve_dernier.Enabled = False
            ' The connection is closed only once, because it is set to Nothing afterwards. Calling
            ' this a second time leaves the title and connection alone.
            If Cl_Commun.base_eleve IsNot Nothing Then
                Me.afficher_titre_par_defaut()
                Cl_Commun.base_eleve.Close()
                Cl_Commun.base_eleve = Nothing
                Cl_InfosApplication.repertoire_en_cours = Nothing
            End If
            btn_export_image92_ecole.Visible = False
            btn_export_image92_labo.Visible = False
            'Initialisation des classes listées comme étant traitées ou non
            classes_photos_commencees = New List(Of String)
            classes_photos_finies = New List(Of String)
        Catch ex As Exception
            affiche_erreur(Cl_Commun.langue.get_texte("erreurFermetureBDDEleves"), ex.Message, "fermer_connexion_base_eleves", Me.Name, True)
        End Try
    End Sub
    Private Sub fermer_et_afficher_connection_appareil()
        Try
            btn_appareil.Text = Cl_Commun.langue.get_texte("ActiverDetectionAppareil")
            ' The button goes back to its idle text and colour before the camera connection is
            ' closed.
            btn_appareil.BackColor = Cl_Commun.couleur_detection_default
            Me.fermer_connexion_appareil(False)
        Catch ex As Exception
            affiche_erreur(Cl_Commun.langue.get_texte("erreurFermetureConnectionAppareil"), ex.Message, "afficher_fermer_connection_appareil", Me.Name, True)
        End Try
    End Sub
    Private Sub afficher_erreur_connection_appareil()
        Try
            btn_appareil.BackColor = Cl_Commun.couleur_detection_erreur
            btn_appareil.Text = Cl_Commun.langue.get_texte("erreurDetectionBoitier")
            ' On a detection error the loading label is hidden and the button shows the error
            ' colour.
            lbl_chargement.Visible = False
        Catch ex As Exception
            affiche_erreur(Cl_Commun.langue.get_texte("erreurFermetureConnectionAppareil"), ex.Message, "afficher_erreur_connection_appareil", Me.Name, True)
        End Try
    End Sub
    ''' <summary>
    ''' Retourne l'objet de la commbox répertoriant les classes
    ''' </summary>
    ''' <returns>Contient l'objet de la combobox des classes</returns>
    ''' <remarks></remarks>
    Public Overrides Function get_objet_lst_classes() As ComboBox
        Return lst_classes
    End Function
    ''' <summary>
    ''' Retourne l'objet de la commbox répertoriant les élèves
    ''' </summary>
    ''' <returns>Contient l'objet de la combobox des élèves</returns>
    ''' <remarks></remarks>
    Public Overrides Function get_objet_lst_eleves() As ComboBox
        Return lst_eleves
    End Function

    ''' <summary>
    ''' Génère le fichier de configuration
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub generer_fichier_configuration()
        Cl_Configuration.generer_fichier_configuration()
    End Sub
    ''' <summary>
    ''' Rempli la liste des classes
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub remplir_liste_classes()
        Try
            If Cl_Commun.base_eleve Is Nothing Then
                affiche_information(Cl_Commun.langue.get_texte("aucuneBDDOuverte"), "remplir_liste_classes", Me.Name)
            Else
                Dim eleves As New Cl_Eleves
                Dim classes As List(Of String)
                Dim classe As String
                Dim data_table As DataTable
                data_table = New DataTable
                ' The DataSource is cleared before the table is rebuilt. It is bound again only
                ' after DisplayMember and ValueMember are set.
                lst_classes.DataSource = Nothing
                lst_classes.Text = ""
                data_table.Columns.Add(New DataColumn("Nom", GetType(String)))
                'on récupère toutes les classes
                classes = eleves.GetClasses(Cl_Commun.base_eleve, Nothing)
                'on boucle sur toutes les classes et on les ajoute les une a la suite des autres
                For Each classe In classes
                    data_table.Rows.Add(data_table.NewRow())
                    data_table.Rows(data_table.Rows.Count - 1).Item(0) = classe
                    ' A warning is shown for each class entry equal to Cl_Eleve.pas_de_classe.
                    If classe = Cl_Eleve.pas_de_classe Then
                        affiche_erreur(Cl_Commun.langue.get_texte("attentionElevesSansClasse"), "", "remplir_liste_classes", Me.Name, True)
                    End If
                Next
                lst_classes.DisplayMember = "Nom"
                lst_classes.ValueMember = "Nom"
                lst_classes.DataSource = data_table
                ' This must follow the binding above, because it reads lst_classes.DataSource as a
                ' DataTable.
                rechercher_classes_finies()
            End If
        Catch ex As Exception
            ' A failure while building the list closes the whole database.
            Me.fermer_connexion_base_eleves()
            affiche_erreur(Cl_Commun.langue.get_texte("erreurExtractionListeClasses"), ex.Message, "remplir_liste_classes", Me.Name, True)
        End Try
    End Sub
    ''' <summary>
    ''' Rechercher les classes pour lesquelles tous les élèves ont une photo
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub rechercher_classes_finies()
        Try
            'Réinitialisation de la liste des classes finies
            classes_photos_commencees = New List(Of String)
            classes_photos_finies = New List(Of String)
            'On regarde pour toutes les classe s'il manque la photo d'au moins un élève
            Dim donnees_classes As DataTable = lst_classes.DataSource
            Dim current_classe As DataRow
            For i = 0 To donnees_classes.Rows.Count - 1
                current_classe = donnees_classes.Rows(i)
                If current_classe IsNot Nothing Then
                    ' Each check loads the class's students again, so every class is read from the
                    ' database twice.
                    rechercher_classe_commencee(current_classe(0).ToString, False)
                    rechercher_classe_finie(current_classe(0).ToString, False)
                End If
            Next
            lst_classes.Refresh()
        Catch ex As Exception
            affiche_erreur(Cl_Commun.langue.get_texte("erreurRechercheClassesFinies"), ex.Message, "rechercher_classes_finies", Me.Name, True)
        End Try
    End Sub
    ''' <summary>
    ''' Indique si la classe passée en paramètre a au moins une photo de prise
    ''' </summary>
    ''' <param name="nom_classe">Nom de la classe à vérifier</param>
    ''' <param name="forcer_paint">True si on force le rafraichissement de la liste déroulante</param>
    ''' <remarks></remarks>
    Private Sub rechercher_classe_commencee(ByVal nom_classe As String, ByVal forcer_paint As Boolean)
        Try
            Dim eleves As New Cl_Eleves
            Dim classe_commencee As Boolean = False
            ' An empty class name leaves both lists and the drawing untouched.
            If Not String.IsNullOrEmpty(nom_classe) Then
                eleves.ChargerElevesClasse(nom_classe, Cl_Commun.base_eleve, Cl_Eleve.champ.aucun, Cl_Eleve.champ.aucun, Cl_Eleve.champ.aucun, Cl_Eleve.champ.aucun)
                For Each eleve As Cl_Eleve In eleves
                    ' A class counts as started as soon as one student has at least one student
                    ' photo. A class with no students is never started.
                    If eleve.get_nb_photos(Cl_Commun.TypePhoto.photo_eleve) >= 1 Then
                        classe_commencee = True
                        Exit For
                    End If
                Next

                If classe_commencee Then
                    ' The list switches to owner-draw once any class is started; it is never
                    ' switched back here.
                    If Not lst_classes.DrawMode = Windows.Forms.DrawMode.OwnerDrawVariable Then
                        lst_classes.DrawMode = Windows.Forms.DrawMode.OwnerDrawVariable
                    End If
                    ' The Contains checks keep the list free of duplicates. The Remove branch
                    ' takes a class out again when it no longer has photos.
                    If Not classes_photos_commencees.Contains(nom_classe) Then
                        classes_photos_commencees.Add(nom_classe)
                    End If
                Else
                    If classes_photos_commencees.Contains(nom_classe) Then
                        classes_photos_commencees.Remove(nom_classe)
                    End If
                End If
                If forcer_paint Then
                    ' This goes through Invoke so the refresh runs on the UI thread when the check
                    ' is called from another thread.
                    Me.Invoke(New delegate_type(AddressOf rafraichir_liste_classe))
                End If
            End If
        Catch ex As Exception
            affiche_erreur(Cl_Commun.langue.get_texte("erreurRechercheClasseFinie") & " : " & nom_classe, ex.Message, "rechercher_classe_commencee", Me.Name, True)
        End Try
    End Sub
    ''' <summary>
    ''' Indique si la classe passée en paramètre a toutes ses photos de prises
    ''' </summary>
    ''' <param name="nom_classe">Nom de la classe à vérifier</param>
    ''' <param name="forcer_paint">True si on force le rafraichissement de la liste déroulante</param>
    ''' <remarks></remarks>
    Private Sub rechercher_classe_finie(ByVal nom_classe As String, ByVal forcer_paint As Boolean)
        Try
            Dim eleves As New Cl_Eleves
            ' The flag starts True, so a class with no students at all counts as finished. One
            ' student with no student photo (zero or fewer) makes it unfinished.
            Dim classe_finie As Boolean = True
            If Not String.IsNullOrEmpty(nom_classe) Then
                eleves.ChargerElevesClasse(nom_classe, Cl_Commun.base_eleve, Cl_Eleve.champ.aucun, Cl_Eleve.champ.aucun, Cl_Eleve.champ.aucun, Cl_Eleve.champ.aucun)
                For Each eleve As Cl_Eleve In eleves
                    If eleve.get_nb_photos(Cl_Commun.TypePhoto.photo_eleve) <= 0 Then
                        classe_finie = False
                        Exit For
                    End If
                Next

                If classe_finie Then
                    If Not lst_classes.DrawMode = Windows.Forms.DrawMode.OwnerDrawVariable Then
                        lst_classes.DrawMode = Windows.Forms.DrawMode.OwnerDrawVariable
                    End If
                    ' This list follows the same rules: no duplicates, and a class is removed once
                    ' it is no longer finished.
                    If Not classes_photos_finies.Contains(nom_classe) Then
                        classes_photos_finies.Add(nom_classe)
                    End If
                Else
                    If classes_photos_finies.Contains(nom_classe) Then
                        classes_photos_finies.Remove(nom_classe)
                    End If
                End If
                If forcer_paint Then
                    Me.Invoke(New delegate_type(AddressOf rafraichir_liste_classe))
                End If
            End If
        Catch ex As Exception
            affiche_erreur(Cl_Commun.langue.get_texte("erreurRechercheClasseFinie") & " : " & nom_classe, ex.Message, "rechercher_classe_finie", Me.Name, True)
        End Try
    End Sub
    ''' <summary>
    ''' Redessine la liste de classes
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub rafraichir_liste_classe()
        Try
            lst_classes.Refresh()
        Catch ex As Exception
            affiche_erreur(Cl_Commun.langue.get_texte("erreurRechercheClasseFinie"), ex.Message, "rafraichir_liste_classe", Me.Name, True)
        End Try
    End Sub
    ''' <summary>
    ''' Retourne l'objet élève correspondant à l'élève sélectionné dans la liste des élèves
    ''' </summary>
    ''' <returns>Retourne l'objet élève correspondant à l'élève sélectionné dans la liste des élèves</returns>
    ''' <remarks></remarks>
    Private Function get_eleve_selectionne() As Cl_Eleve
        Try
            If Me.lst_eleves.SelectedIndex > -1 Then
                ' Any error returns Nothing, so callers treat a failure like having no selection.
                Dim eleve As Cl_Eleve = Me.lst_eleves.SelectedItem.row(3)
                Return eleve
            Else
                Return Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Affiche les photos d'un élève en rajoutant des ImgBox dans une Panel
    ''' </summary>
    ''' <param name="eleve">Elève dont on veut afficher les photos</param>
    ''' <remarks></remarks>
    Public Sub afficher_photos_eleve(ByVal eleve As Cl_Eleve)
        Try
            ' Photo numbers start at 1 and the loop stops at the first number whose file is
            ' missing. With files 1, 2 and 4 on disk, only 1 and 2 are shown.
            Dim i As Integer = 1
            Dim chemin_photo As String
            Dim continuer_affichage_photos As Boolean = True
            ' The photo boxes are created and laid out on the UI thread through Invoke; this
            ' method itself may be called from another thread.
            Me.Invoke(New delegate_type(AddressOf supprimer_imgboxs_photos_eleve))
            While continuer_affichage_photos
                chemin_photo = eleve.get_chemin_photo(Cl_Commun.TypePhoto.photo_eleve, i)
                If File.Exists(chemin_photo) Then
                    Me.Invoke(New delegate_type_afficher_photo(AddressOf Me.afficher_photo_eleve), chemin_photo)
                Else
                    continuer_affichage_photos = False
                End If
                i += 1
            End While
            ' Resizing happens only after every found photo has been added to the panel.
            Me.Invoke(New delegate_type_eleve(AddressOf redimensionner_positionner_photos_eleve), eleve)
            Me.Invoke(New delegate_type(AddressOf afficher_histogramme_changement_photo_eleve))
        Catch ex As Exception
            Logger.info(Me.Name, "afficher_photos_eleve", "ERREUR " & ex.Message, Logger.TypeLog.INFORMATION)
        End Try
    End Sub
    ''' <summary>
    ''' Affiche une photo de l'élève sélectionné
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub afficher_photo_eleve(ByVal chemin_photo As String)
        Try
            If File.Exists(chemin_photo) Then
                Logger.info(Me.Name, "afficher_photo", "affichage de " & chemin_photo, Logger.TypeLog.info)
                Dim infos_fichier As New FileInfo(chemin_photo)
                Dim taille_fichier_initial As Long = infos_fichier.Length
                Dim fichier_photo_pret As Boolean = False
                Dim nb_essais_max As Integer = 10
                Dim nb_essais As Integer = 0
                ' This waits until the file size matches the size read before the loop, checking
                ' every 50 ms, at most 10 times (about 0.5 s). After the tenth try the photo is
                ' loaded whatever its size. Because this method is reached through Invoke, the
                ' waits run on the UI thread.
                While Not fichier_photo_pret And nb_essais < nb_essais_max
                    Thread.Sleep(50)
                    infos_fichier = New FileInfo(chemin_photo)
                    If infos_fichier.Length = taille_fichier_initial Then
                        fichier_photo_pret = True
                    End If
                    nb_essais += 1
                End While

                'on ouvre le fichier en le copiant dans un flux de mémoire, pour ne pas verrouiller le fichier ensuite
                Dim flux_photo As New IO.MemoryStream(System.IO.File.ReadAllBytes(chemin_photo))
                'on crée un objet picturebox
                Dim img_scroll As New PictureBox
                ' The memory stream is not disposed: GDI+ needs the source stream for as long as
                ' the Image is used. Reading all bytes first also releases the file on disk.
                img_scroll.SizeMode = PictureBoxSizeMode.StretchImage
                'on chage le flux de l'image dans le gestionnaire de photos (propriétés à droite sous visaul studio)
                img_scroll.Image = System.Drawing.Image.FromStream(flux_photo, True, False)
                'On définit le curseur en forme de main
                img_scroll.Cursor = Cursors.Hand
                'on rajoute celon img dans le panel pour la display
                Me.pnl_photos_eleve.Controls.Add(img_scroll)
                'On rafraichit l'affichage
                Me.Invoke(New delegate_type(AddressOf img_scroll.Refresh))
            End If
            ' This is called on every call, even when the photo file does not exist.
            Me.selectionner_liste_eleves()
        Catch ex As Exception
            affiche_erreur(Cl_Commun.langue.get_texte("erreurAffichagePhotoEleve"), ex.Message, "afficher_photo", Me.Name, True)
        End Try
    End Sub
    ''' <summary>
    ''' Affiche la photo de classe d'un élève si celle ci existe
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub afficher_photo_classe()
        Try
            ' The class photo is cleared first so that a student without one does not show the
            ' previous student's photo.
            Me.vidage_photo_classe()

            If lst_eleves IsNot Nothing Then
                Dim eleve As Cl_Eleve = get_eleve_selectionne()
                If eleve IsNot Nothing Then
                    Dim chemin_photo_classe As String
                    'on récupère le chemin de la photo de classe
                    chemin_photo_classe = eleve.get_chemin_photo_classe(Cl_Commun.TypePhoto.photo_de_classe)

                    If File.Exists(chemin_photo_classe) Then
                        Logger.info(Me.Name, "afficher_photo", "affichage de " & chemin_photo_classe, Logger.TypeLog.info)
                        'on charge la photo de classe avec un flux de mémoire pour ne pas locker l'accès au fichier image
                        Dim flux_photo As New IO.MemoryStream(System.IO.File.ReadAllBytes(chemin_photo_classe))
                        'on charge le flux de l'image dans le gestionnaire de photos (propriétés à droite sous visual studio)
                        img_photo_classe.Image = System.Drawing.Image.FromStream(flux_photo, True, False)
                        Me.Invoke(New delegate_type(AddressOf img_photo_classe.Refresh))
                        ' Resizing must happen before the magnifier is placed below, because its
                        ' position uses the final bounds. For example, Left 10, Width 300 and a
                        ' 32-pixel magnifier give X = 278.
                        Me.Invoke(New delegate_type(AddressOf Me.redimensionner_photo_classe))
                        'On définit le curseur en forme de main
                        img_photo_classe.Cursor = Cursors.Hand
                        'On charge l'image de la loupe
                        Dim flux_loupe As New IO.MemoryStream(System.IO.File.ReadAllBytes(Application.StartupPath & Cl_Fonctions.repertoire_images & Cl_Commun.nom_img_loupe))
                        'on charge le flux de l'image dans le gestionnaire de photos (propriétés à droite sous visaul studio)
                        img_loupe_photo_classe.Image = System.Drawing.Image.FromStream(flux_loupe, True, False)
                        'on place l'image en bas a droite de img_photo_classe
                        img_loupe_photo_classe.Location = New Point(img_photo_classe.Left + img_photo_classe.Width - img_loupe_photo_classe.Width,
                                                                    img_photo_classe.Top + img_photo_classe.Height - img_loupe_photo_classe.Height)
                        'on affiche l'image de la loupe
                        img_loupe_photo_classe.Visible = True
                    End If

                End If
            End If
        Catch ex As Exception
            affiche_erreur(Cl_Commun.langue.get_texte("erreurAffichagePhotoClasse"), ex.Message, "afficher_photo_classe", Me.Name, True)
        End Try
    End Sub

End Class
