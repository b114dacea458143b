' Connects the main window's events (loading, key presses, closing, resizing, menu items,
' navigation and action buttons, list selections and owner-drawn list items) to the routines that
' do the work, so almost every handler is a one-line forwarder. Loading builds the shared objects
' in a fixed order inside a single Try, so one failure stops all the steps after it. The File-menu
' paths that replace the pupil database close the current connection and then open the base that
' Form_importer reports, but only when its import succeeded. The add, modify and delete paths for
' pupils first check that a base is open and a pupil is selected, and report problems through
' affiche_information or affiche_erreur with texts from langue. Quitting closes the database and
' the device connection, sends debug information when the program was started with /debug, and
' then ends the process.
Imports System.ComponentModel
Imports WIA
Imports TrombinoCommun
Imports TrombinoCommun.Cl_Commun
Imports TrombinoCommun.Cl_Fonctions

Partial Public Class Form_principale
    Inherits TrombinoCommun.Form_principale

#Region "charger_formulaire"

    ''' <summary>
    ''' Runs once when the base form raises Load; all of the setup happens in charger_formulaire.
    ''' </summary>
    Private Sub Form_principale_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        charger_formulaire()
    End Sub

    ''' <summary>
    ''' Méthode permettant de charger le formulaire.
    ''' Il faut l'appeler dans Form_principale_Load
    ''' </summary>
    Private Sub charger_formulaire()
        ' One Try covers the whole load, so an exception at any step skips every later step,
        ' including the creation of frm_eleves_suivants and frm_histogramme, and goes straight to
        ' the error report.
        Try
            ' Created first because Form_licence, a few lines below, receives this instance.
            infos_application = New Cl_Commun

            'déclaration de la classe de détection de l'appareil
            wiaManager = New WIA.DeviceManager()

            Dim config As New Cl_Configuration()

            'affichage des informations de licence
            Dim frm_licence As New Form_licence(infos_application)

            'lectures des libellés
            charger_libelles()

            ' The title and the menu are set up after charger_libelles, keeping the order labels,
            ' then title, then menu.
            afficher_titre_par_defaut()

            charger_menu()

            'affectation de la base de données d'aide
            Me.hlp_aide.HelpNamespace = aide_trombino

            ' With KeyPreview on, the form's KeyDown runs before the focused control's own
            ' handler, so the shortcuts in Form_principale_KeyDown work even when a list or a
            ' button has focus.
            Me.KeyPreview = True

            remplir_bouton_defilement_auto()

            ' These navigation and add buttons are custom controls whose clicks arrive through
            ' evenement_click (handled further down), and each one gets initialiser called once
            ' here.
            btn_eleve_precedent.initialiser()
            btn_eleve_suivant.initialiser()
            btn_eleve_premier.initialiser()
            btn_eleve_dernier.initialiser()

            btn_ajouter_classe.initialiser()
            btn_ajouter_eleve.initialiser()

            ' The hand cursor marks this plain button as clickable, like the custom buttons above.
            btn_eleves_suivants_nouvelle_fenetre.Cursor = Cursors.Hand

            ' Reading the image throws when the file is missing. The check leaves the button
            ' without an image instead of aborting the whole load.
            If System.IO.File.Exists(Application.StartupPath & repertoire_images & nom_img_nouvelle_fenetre) Then
                ' The file is read fully into memory and the image is built from a MemoryStream,
                ' so the Image does not keep the file on disk open as Image.FromFile would. The
                ' path is plain concatenation, so repertoire_images has to carry its own
                ' separators.
                btn_eleves_suivants_nouvelle_fenetre.Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(Application.StartupPath & repertoire_images & nom_img_nouvelle_fenetre)))
            End If

            ' Called after the four navigation buttons have been initialised, so their enabled
            ' state is set on ready controls.
            activer_boutons_eleve_precedent_suivant()

            ' The delete and absent buttons both get init_image_bouton with an empty second
            ' argument.
            init_image_bouton(btn_supprimer, "")
            init_image_bouton(btn_absent, "")

            btn_parcourir_photo_classe.initialiser()

            'creation des bulles d'aide
            creer_bulles_aide()

            'affiche le bandeau de mise à jour
            afficher_mise_a_jour(False)

            'vérifie s'il y a une mise à jour disponible
            Dim mise_a_jour As New Cl_MiseAJour(Me)

            'applique les éventuels patches au démarrage de l'application
            appliquer_patches_ouverture()

            'Liste des boitiers à utiliser en complément des boitiers reconnus par WIA
            Cl_Commun.boitiers_complement.Add("Canon 40D")
            ' Model names added to the shared Cl_Commun.boitiers_complement list, next to the
            ' devices WIA recognises. They are added before charger_formulaire_specifique and the
            ' secondary forms are built.
            Cl_Commun.boitiers_complement.Add("Canon 30D")

            'on charge les informations liées aux applications dérivés de DraneDor 
            charger_formulaire_specifique()

            'formulaire des élèves suivants
            frm_eleves_suivants = New Form_eleves_suivants(Me)

            'formulaire de l'histogramme
            frm_histogramme = New Form_histogramme(Me)

        Catch ex As Exception
            ' The localized message is followed by ex.Message as detail, with the method and form
            ' names as context and True as the last flag.
            affiche_erreur(langue.get_texte("erreurChargementApplication"), ex.Message, "charger_formulaire", Me.Name, True)
        End Try
    End Sub

#End Region

#Region "touches_raccourci"

    ''' <summary>
    ''' Gère les raccourcis clavier de l'application
    '''     haut/bas : sélectionner la classe précédente / suivante
    '''     gauche/droit/page prec/pag suivante : l'élève précédent/suivant
    ''' </summary>
    Private Sub Form_principale_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Because KeyPreview is on, this sees every key press first, before lst_eleves_KeyDown.
        touches_raccourci(e)
    End Sub

#End Region

#Region "quitter"

    ''' <summary>
    ''' quitter either ends the process or, if it fails, returns, and e.Cancel is never set here, so
    ''' this handler never cancels the close itself.
    ''' </summary>
    Private Sub Form_principale_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        quitter()
    End Sub

#End Region

#Region "redimensionner_formulaire"

    ''' <summary>
    ''' Only with a pupil selected (index above -1) are the pupil's photos and the class photo laid
    ''' out again for the new size. With no selection a size change does nothing here, while
    ''' Form_principale_Resize still runs.
    ''' </summary>
    Private Sub Form_principale_SizeChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        If lst_eleves.SelectedIndex > -1 Then
            Dim eleve = get_eleve_selectionne()
            afficher_photos_eleve(eleve)
            redimensionner_photo_classe()
        End If
    End Sub

#End Region

#Region "données"

#Region "onglet fichier"

    ''' <summary>
    ''' Menu Fichier/Nouveau => création d'une base de données vierge
    ''' </summary>
    Private Sub mnu_fichier_nouveau_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_fichier_nouveau.Click
        ' Forwards to creer_nouvelle_bdd_eleves.
        creer_nouvelle_bdd_eleves()
    End Sub

    ''' <summary>
    ''' Création d'une nouvelle base de données vierge
    ''' </summary>
    Private Sub creer_nouvelle_bdd_eleves()
        ' The current base is closed before the import form opens and is not reopened when the
        ' import fails or is cancelled, so after a cancel no base stays open.
        Try
            'on ferme la base de données en cours
            fermer_connexion_base_eleves()

            'on crée une nouvelle base de données
            Dim importer As New Form_importer(String.Empty, False, "")
            ' An empty file name asks Form_importer for a blank base. Only when it reports success
            ' is the base named in nom_nouvelle_base opened.
            If importer.est_importation_ok() Then
                ouvrir_base_eleve(importer.nom_nouvelle_base, True)
            End If
        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurCreerBDDEleves"), ex.Message, "creer_nouvelle_bdd_eleves", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Menu Fichier/Ouvrir => ouvrir une base de données
    ''' </summary>
    Private Sub mnu_fichier_ouvrir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_fichier_ouvrir.Click
        ' Passes True explicitly, the same as the default.
        ouvrir_fichier(True)
    End Sub

    ''' <summary>
    ''' Ouverture d'un fichier
    ''' </summary>
    Private Sub ouvrir_fichier(Optional ByVal charger_donnees As Boolean = True)
        Try
            ' Form_ouvrir is shown modally and receives this form. If anything throws, the
            ' connection is closed before the error is shown, so a failed open leaves no base half
            ' open.
            Dim frm_ouvrir As New Form_ouvrir(Me)
            frm_ouvrir.ShowDialog()
        Catch ex As Exception
            fermer_connexion_base_eleves()
            affiche_erreur(langue.get_texte("erreurOuvertureBDDEleves"), ex.Message, "ouvrir_fichier", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Menu Fichier/Importer => import d'une base de données
    ''' </summary>
    Private Sub mnu_fichier_importer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_fichier_importer.Click
        importer_fichier()
    End Sub

    ''' <summary>
    ''' Import du fichier choisi par l'utilisateur
    ''' </summary>
    Private Sub importer_fichier()
        Try
            ' In a dialog filter the text before the bar is what the user sees and the part after
            ' it lists the patterns, separated by semicolons, so all six extensions show together
            ' in one entry.
            dlg_importer.Filter = langue.get_texte("fichiersReconnusParTrombino") & " (*.xls,*.xlsx,*.csv,*.txt,*.dbf,*.ods)|*.xls;*.xlsx;*.csv;*.txt;*.dbf;*.ods"
            dlg_importer.Title = langue.get_texte("ImporterBDDEleves")
            dlg_importer.InitialDirectory = 0

            ' Unlike creer_nouvelle_bdd_eleves, nothing is closed until the user confirms a file
            ' with OK, so a cancel leaves the current base open.
            If dlg_importer.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' The chosen path is logged before anything else changes.
                Logger.info(Me.Name, "importer_fichier", "fichier selectionné=" & dlg_importer.FileName, Logger.TypeLog.Normal)

                'on ferme la base de données en cours
                fermer_connexion_base_eleves()

                'on crée une nouvelle base de données
                Dim importer As New Form_importer(dlg_importer.FileName, False, "")
                ' As in creer_nouvelle_bdd_eleves, the new base is opened only when the import
                ' succeeded; otherwise the old one is already closed.
                If importer.est_importation_ok() Then
                    ouvrir_base_eleve(importer.nom_nouvelle_base, True)
                End If
            End If

        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurOuvertureImportationBDDEleve"), ex.Message, "importer_fichier", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Menu Fichier/Transférer => import d'une base de données via un appareil externe
    ''' </summary>
    Private Sub mnu_fichier_transferer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_fichier_transferer.Click
        ' Forwards to ouvrir_transferer.
        ouvrir_transferer()
    End Sub

    ''' <summary>
    ''' Menu Fichier/Envoyer => export de la base de données vers un appareil externe
    ''' </summary>
    Private Sub mnu_fichier_envoyer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Menu Fichier/Quitter => quitte le logiciel
    ''' </summary>
    Private Sub mnu_fichier_quitter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_fichier_quitter.Click
        ' Uses the same path as closing the window.
        quitter()
    End Sub

    ''' <summary>
    ''' quitte le logiciel
    ''' </summary>
    Private Sub quitter()
        ' Connections are closed before the optional debug step, and the End statement after the
        ' loop stops the process at once, so nothing in the caller runs afterwards.
        Try
            'avant de quitter, on ferme les connexions
            fermer_connexion_base_eleves()
            fermer_connexion_appareil(False)

            'ajout destinée aux developpeurs pour recuperer les logs
            For Each arg As String In Environment.GetCommandLineArgs()
                ' The match is exact and case-sensitive. The executable path, the first entry, is
                ' scanned too, and passing /debug twice runs gerer_envoi_infos_debug twice.
                If arg = "/debug" Then
                    gerer_envoi_infos_debug()
                End If
            Next

            End
        Catch ex As Exception
            ' Reached only when closing or sending debug data throws. End is then skipped, so
            ' quitting from the menu leaves the application running.
            affiche_erreur(langue.get_texte("erreurFermetureApplication"), ex.Message, "quitter", Me.Name, True)
        End Try

    End Sub

#End Region

#Region "onglet 'Eleve'"

    ''' <summary>
    ''' Menu 'Eleve'/'Ajouter' => ajouter un élève
    ''' </summary>
    Private Sub mnu_eleve_ajouter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_eleve_ajouter.Click
        ' Forwards to ajouter_eleve.
        ajouter_eleve()
    End Sub

    ''' <summary>
    ''' Ajouter un élève
    ''' </summary>
    Private Sub ajouter_eleve()
        Try
            ' Without an open base the user only gets an information message and no dialog opens.
            If base_eleve Is Nothing Then
                affiche_information(langue.get_texte("aucuneBDDEleveSelectionnee"), "", "ajouter_eleve")
            Else
                ' Form_ajouter is modal and receives this form.
                Dim formAjouter = New Form_ajouter(Me)
                formAjouter.ShowDialog()
            End If
        Catch ex As Exception
            ' Builds the message as the error text, then the window title in double quotes and a
            ' full stop, then the retry text.
            affiche_erreur(langue.get_texte("erreurOuvertureFenetre") & " """ & langue.get_texte("titreajouterEleve") & """. " & langue.get_texte("veuillezRecommencer"), ex.Message, "ajouter_eleve", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Menu 'Eleve'/'Modifier' => modifier un élève
    ''' </summary>
    Private Sub mnu_eleve_modifier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_eleve_modifier.Click
        modifier_eleve()
    End Sub

    ''' <summary>
    ''' Modifier un élève
    ''' </summary>
    Private Sub modifier_eleve()
        ' Two guards in order: an open base, then a selected pupil. Either one missing gives an
        ' information message and no dialog.
        Try
            If base_eleve Is Nothing Then
                affiche_information(langue.get_texte("aucuneBDDEleveSelectionnee"), "", "modifier_eleve")
            ElseIf lst_eleves.SelectedItem Is Nothing Then
                affiche_information(langue.get_texte("aucuneEleveSelectionneModification"), "", "modifier_eleve")
            Else
                ' The pupil is read only after both guards have passed.
                Dim eleve = get_eleve_selectionne()
                Dim formModifier = New Form_modifier(eleve, Me)
                formModifier.ShowDialog()
            End If
        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurOuvertureFenetre") & " """ & langue.get_texte("titreModifierEleve") & """. " & langue.get_texte("veuillezRecommencer"), ex.Message, "modifier_eleve", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Modifier une classe pour tous les élèves de la classe
    ''' </summary>
    Private Sub mnu_eleve_modifier_classe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_eleve_modifier_classe.Click
        modifier_classe()
    End Sub

    ''' <summary>
    ''' The selected pupil is used only to find the class name. Form_renommer receives that name and
    ''' works on the whole class.
    ''' </summary>
    Private Sub modifier_classe()
        Try
            If base_eleve Is Nothing Then
                affiche_information(langue.get_texte("aucuneBDDEleveSelectionnee"), "", "modifier_eleve")
            ElseIf lst_eleves.SelectedItem Is Nothing Then
                affiche_information(langue.get_texte("aucuneEleveSelectionneModification"), "", "modifier_eleve")
            Else
                Dim eleve = get_eleve_selectionne()
                ' Only eleve.classe is passed on, not the pupil itself.
                Dim formRenommer = New Form_renommer(eleve.classe, Me)
                formRenommer.ShowDialog()
            End If
        Catch ex As Exception
            affiche_erreur(langue.get_texte("erreurOuvertureFenetre") & " """ & langue.get_texte("titreRenommerClasse") & """. " & langue.get_texte("veuillezRecommencer"), ex.Message, "modifier_classe", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Menu 'Eleve'/'Homonymes' => liste les élèves homonymes
    ''' </summary>
    Private Sub mnu_eleve_homonymes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_eleve_homonymes.Click
        ' Forwards to lister_eleves_homonymes.
        lister_eleves_homonymes()
    End Sub

    ''' <summary>
    ''' Menu 'Eleve'/'Supprimer' => suppression de l'élève
    ''' </summary>
    Private Sub mnu_eleve_supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_eleve_supprimer.Click
        supprimer_eleve()
    End Sub

    ''' <summary>
    ''' Suppression d'un élève avec demande de confirmation
    ''' </summary>
    Private Sub supprimer_eleve()
        ' Same two guards as modifier_eleve, with a message specific to deletion.
        Try
            If base_eleve Is Nothing Then
                affiche_information(langue.get_texte("aucuneBDDEleveSelectionnee"), "", "supprimer_eleve")
            ElseIf lst_eleves.SelectedItem Is Nothing Then
                affiche_information(langue.get_texte("aucuneEleveSelectionneSuppression"), "", "supprimer_eleve")
            Else

                Dim reponse As Integer
                Dim requete As String

                Dim eleve = get_eleve_selectionne()
                ' If no pupil object comes back despite a selection, nothing happens and no
                ' message is shown.
                If Not eleve Is Nothing Then

                    ' The prompt lists last name and first name, then parentheses that hold the
                    ' sibling note only for sibling entries. For other pupils it reads, for
                    ' example, "NOM PRENOM () ?".
                    reponse = MsgBox(langue.get_texte("surSupprimerEleve") & " " & eleve.nom & " " & eleve.prenom & " (" & IIf(eleve.est_frere_soeur, "de type Frère/Soeur", String.Empty) & ") ?", MsgBoxStyle.YesNo, langue.get_texte("confirmationDeSuppression"))
                    ' Only a Yes answer deletes; No leaves the pupil and its photos untouched.
                    If reponse = MsgBoxResult.Yes Then

                        ' The list index is logged before the deletion changes it.
                        Logger.info(Me.Name, "supprimer_eleve", "eleve index=" & lst_eleves.SelectedIndex.ToString(), Logger.TypeLog.Normal)

                        'suppression du photos de l'élève
                        supprimer_toutes_photos_eleve(False)

                        'suppression de la table d'élève
                        Dim index_a_selectionner As Integer
                        ' The photos are removed before the row, so if the DELETE then fails, the
                        ' photos are already gone. The key is the numeric num_auto turned into
                        ' text and put into the statement.
                        requete = "DELETE FROM eleves WHERE num_auto = " & CStr(eleve.num_auto) & ";"
                        ExecuterSQL(TrombinoCommun.Cl_Commun.base_eleve, requete)

                        ' A count of 1 means the deleted pupil was the only one in the class. The
                        ' class list is rebuilt and the previous class is selected, for example
                        ' index 3 becomes 2 and index 0 stays 0.
                        If lst_eleves.Items.Count = 1 Then
                            index_a_selectionner = lst_classes.SelectedIndex - 1
                            If index_a_selectionner < 0 Then
                                index_a_selectionner = 0
                            End If

                            remplir_liste_classes()

                            ' Checked against the rebuilt list, so an empty list gets no
                            ' selection. Setting SelectedIndex raises
                            ' lst_classes_SelectedIndexChanged, which loads that class.
                            If index_a_selectionner < lst_classes.Items.Count Then
                                lst_classes.SelectedIndex = index_a_selectionner
                            End If
                        Else
                            ' Otherwise the previous pupil is chosen, for example deleting index 5
                            ' selects 4, and deleting index 0 selects the new first pupil at 0.
                            index_a_selectionner = lst_eleves.SelectedIndex - 1
                            If index_a_selectionner < 0 Then
                                index_a_selectionner = 0
                            End If

                            ' The class is reloaded first so the list no longer holds the deleted
                            ' pupil before the index is checked against its count.
                            charger_classe()

                            ' Setting the index raises lst_eleves_SelectedIndexChanged, which
                            ' loads that pupil.
                            If index_a_selectionner < lst_eleves.Items.Count Then
                                lst_eleves.SelectedIndex = index_a_selectionner
                            End If
                        End If

                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure in the steps above lands here, including a failed DELETE after the
            ' photos were already removed.
            affiche_erreur(langue.get_texte("erreurSuppressionEleve"), ex.Message, "supprimer_eleve", Me.Name, True)
        End Try
    End Sub

#End Region

#End Region

#Region "impression de liste"

#Region "mnu_eleve_exporter_Click"

    ''' <summary>
    ''' Menu Eleve/exporter => ouverture de la fenetre d'option d'export
    ''' </summary>
    Private Sub mnu_eleve_exporter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_eleve_exporter.Click
        ' Forwards to exporter_liste_eleves.
        exporter_liste_eleves()
    End Sub

#End Region

#End Region

#Region "recherche d'élève"

    ''' <summary>
    ''' Menu 'Eleve'/'Rechercher Eleve' => rechercher un élève
    ''' </summary>
    Private Sub mnu_eleve_rechercher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_eleve_rechercher.Click
        ' Forwards to rechercher_eleve.
        rechercher_eleve()
    End Sub

#End Region

#Region "impression : liste de classe et étiquettes de photo"

    ''' <summary>
    ''' Menu 'Eleve'/'Informations Etablissement' => Informations Etablissement
    ''' </summary>
    Private Sub mnu_eleve_etablissement_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_eleve_etablissement.Click
        ' Forwards to ouvrir_informations_etablissement.
        ouvrir_informations_etablissement()
    End Sub

    ''' <summary>
    ''' Menu 'Eleve'/'Imprimer'
    ''' </summary>
    Private Sub mnu_eleve_imprimer_trombino_tous_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_eleve_imprimer_trombino_tous.Click
        ' This and the next four print handlers each forward to their own routine and take no
        ' argument.
        imprimer_trombinoscope_global()
    End Sub

    ''' <summary>
    ''' Menu 'Eleve'/'Imprimer'
    ''' </summary>
    Private Sub mnu_eleve_imprimer_trombino_classes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_eleve_imprimer_trombino_classes.Click
        imprimer_trombinoscope_classes()
    End Sub

    ''' <summary>
    ''' Menu 'Eleve'/'Imprimer'
    ''' </summary>
    Private Sub mnu_eleve_imprimer_trombino_classe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_eleve_imprimer_trombino_classe.Click
        imprimer_trombinoscope_classe()
    End Sub

    ''' <summary>
    ''' Menu 'Eleve'/'Imprimer'
    ''' </summary>
    Private Sub mnu_eleve_imprimer_classe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_eleve_imprimer_classe.Click
        imprimer_liste_classe()
    End Sub

    ''' <summary>
    ''' Menu 'Eleve'/'Imprimer'
    ''' </summary>
    Private Sub mnu_eleve_imprimer_classes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_eleve_imprimer_classes.Click
        imprimer_liste_classes()
    End Sub

#End Region

#Region "onglet 'Photos'"

    ''' <summary>
    ''' Menu 'Photos'/'Générer des numéros de photos'
    ''' </summary>
    Private Sub mnu_photos_generer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_photos_generer.Click
        ' Forwards to generer_numeros_photo.
        generer_numeros_photo()
    End Sub

    ''' <summary>
    ''' Menu 'Photos'/'Importer le contenu d'un répertoire'
    ''' </summary>
    Private Sub mnu_photos_import_asynchrone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_photos_import_asynchrone.Click
        ' Forwards to importer_photos_asynchrone.
        importer_photos_asynchrone()
    End Sub

    ''' <summary>
    ''' Menu 'Photos'/'Exporter les photos'
    ''' </summary>
    Private Sub mnu_photos_exporter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_photos_exporter.Click
        exporter_photos()
    End Sub

#End Region

#Region "onglet 'Options'"

    ''' <summary>
    ''' Menu 'Options'/'Configuration' => param de l'application
    ''' </summary>
    Private Sub mnu_options_configuration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_options_configuration.Click
        ' Forwards to ouvrir_configuration.
        ouvrir_configuration()
    End Sub

    ''' <summary>
    ''' Menu 'Options'/'Statistiques' => statistiques de l'application
    ''' </summary>
    Private Sub mnu_options_statistiques_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_options_statistiques.Click
        ouvrir_statistiques()
    End Sub

#End Region

#Region "onglet 'Aide'"

    Private Sub mnu_aide_aide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_aide_aide.Click
        ' Forwards to ouvrir_aide; hlp_aide had its HelpNamespace set during loading.
        ouvrir_aide()
    End Sub

    ''' <summary>
    ''' Menu 'Aide'/'A propos de' => affiche les informations de l'éditeur
    ''' </summary>
    Private Sub mnu_aide_a_propos_de_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_aide_a_propos_de.Click
        ouvrir_a_propos_de()
    End Sub

    ''' <summary>
    ''' Menu 'Aide'/'Raccourcis'
    ''' </summary>
    Private Sub mnu_aide_raccourcis_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnu_aide_raccourcis.Click
        afficher_raccourcis_clavier()
    End Sub

#End Region

#Region "btn_eleve_precedent et btn_eleve_suivant"

    ''' <summary>
    ''' The navigation buttons raise the custom evenement_click event, not the standard Click.
    ''' </summary>
    Private Sub btn_eleve_precedent_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_eleve_precedent.evenement_click
        selectionner_eleve_precedent()
    End Sub

    Private Sub btn_eleve_suivant_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_eleve_suivant.evenement_click
        selectionner_eleve_suivant()
    End Sub

    Private Sub btn_eleve_premier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_eleve_premier.evenement_click
        selectionner_eleve_premier()
    End Sub

    Private Sub btn_eleve_dernier_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_eleve_dernier.evenement_click
        selectionner_eleve_dernier()
    End Sub

#End Region

#Region "données"

    ''' <summary>
    ''' Adding a class or a pupil from these buttons goes through ajouter_classe and
    ''' ajouter_eleve_direct, not through the ajouter_eleve dialog path used by the menu.
    ''' </summary>
    Private Sub btn_ajouter_classe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ajouter_classe.evenement_click
        ajouter_classe()
    End Sub

    Private Sub btn_ajouter_eleve_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_ajouter_eleve.evenement_click
        ajouter_eleve_direct()
    End Sub

#Region "lst_classes_SelectedIndexChanged => charge les élèves d'une classe"

    ''' <summary>
    ''' Runs on user clicks and also whenever code sets lst_classes.SelectedIndex, as
    ''' supprimer_eleve does after a class becomes empty.
    ''' </summary>
    Private Sub lst_classes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_classes.SelectedIndexChanged
        charger_classe()
    End Sub

#End Region

#Region "sélection d'élèves"

    ''' <summary>
    ''' Also raised by code that changes lst_eleves.SelectedIndex, such as the reselection after a
    ''' deletion.
    ''' </summary>
    Private Sub lst_eleves_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lst_eleves.SelectedIndexChanged
        charger_eleve()
    End Sub

    Private Sub lst_eleves_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lst_eleves.KeyDown
        ' With KeyPreview on, touches_raccourci on the form has already seen this key. Both
        ' handlers act on it unless the first one marks it as handled.
        touches_raccourci_lst_eleves(e)
    End Sub

#End Region

#End Region

#Region "appareil"

    Private Sub btn_appareil_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_appareil.Click
        ' Forwards to pre_detecter_appareil.
        pre_detecter_appareil()
    End Sub

    Private Sub btn_mode_auto_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_mode_auto.Click
        activer_mode_auto()
    End Sub

    ''' <summary>
    ''' Supprimer la photo de l'élève du dossier et de la base de données
    ''' </summary>
    Private Sub btn_supprimer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_supprimer.Click
        ' Called with True here, while supprimer_eleve passes False when it removes a pupil's
        ' photos before deleting the pupil.
        supprimer_toutes_photos_eleve(True)
    End Sub

    Private Sub btn_absent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_absent.Click
        ' Forwards to placer_photo_eleve_absent.
        placer_photo_eleve_absent()
    End Sub


#End Region

#Region "Mise à jour"

    Private Sub lbl_mise_a_jour_disponible1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lbl_mise_a_jour_disponible1.Click
        ' Forwards to ouvrir_site_mise_a_jour.
        ouvrir_site_mise_a_jour()
    End Sub

#End Region

#Region "surligner le fond des classes traitées"

    Private Sub lst_classes_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lst_classes.DrawItem
        ' DrawItem is raised only for an owner-drawn list. e carries the item index and bounds
        ' that surligner_classes_finies uses to paint the item.
        surligner_classes_finies(e)
    End Sub

    Private Sub lst_eleves_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles lst_eleves.DrawItem
        ' Same mechanism for the pupil list, painted by surligner_eleves_finis.
        surligner_eleves_finis(e)
    End Sub

#End Region

#Region "photo de classe"

    Private Sub btn_parcourir_photo_classe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_parcourir_photo_classe.evenement_click
        ' Forwards to parcourir_photo_classe.
        parcourir_photo_classe()
    End Sub

    Private Sub img_photo_classe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles img_photo_classe.Click
        ' Clicking the class photo and clicking the magnifier open the same zoom view.
        afficher_photo_classe_zoom()
    End Sub

    Private Sub img_loupe_photo_classe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles img_loupe_photo_classe.Click
        afficher_photo_classe_zoom()
    End Sub

    Private Sub Form_principale_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' A size change raises both Resize and SizeChanged. This handler lays out the name labels
        ' every time, while the SizeChanged handler acts only when a pupil is selected.
        redimensionner_labels_nomprenom()
    End Sub

#End Region

#Region "export avec taille spécifique"

    Private Sub btn_export_image92_ecole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_export_image92_ecole.Click
        ' Forwards to exporter_photos_image92_ecole.
        exporter_photos_image92_ecole()
    End Sub

    Private Sub btn_export_image92_labo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_export_image92_labo.Click
        ' Forwards to exporter_photos_image92_labo.
        exporter_photos_image92_labo()
    End Sub

#End Region

#Region "frère ou soeur"

    Private Sub btn_frere_soeur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_frere_soeur.Click
        ' Forwards to creer_frere_soeur.
        creer_frere_soeur()
    End Sub

#End Region

#Region "liste eleve suivant nouvelle fenetre"

    Private Sub btn_eleves_suivants_nouvelle_fenetre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_eleves_suivants_nouvelle_fenetre.Click
        ' Forwards to afficher_eleves_suivants_nouvelle_fenetre; frm_eleves_suivants is created at
        ' the very end of loading, so a load that failed earlier leaves it unset.
        afficher_eleves_suivants_nouvelle_fenetre()
    End Sub

#End Region

End Class
