' Implements the main window's menu actions (photo export and asynchronous import, photo number
' generation, configuration, statistics, help, about) and the navigation, loading and creation of
' classes and students, plus camera detection. Most actions first check that Cl_Commun.base_eleve
' is open and then read or write the eleves table through Cl_Fonctions SQL helpers. Choosing a
' class runs charger_classe, which binds lst_eleves to a DataTable; choosing a student runs
' charger_eleve, which fills the labels and photos. While lbl_chargement is visible, navigation
' and loading do nothing. Camera detection starts background threads whose references are kept in
' shared Cl_Commun fields.
Imports System.Collections.Generic
Imports System.Data.OleDb

Imports TrombinoCommun
Imports Microsoft.VisualBasic

''' <summary>
''' Form_principale
''' </summary>
Partial Public Class Form_principale
    Inherits TrombinoCommun.Form_principale

#Region "methodes privees"

#Region "menu"

    ''' <summary>
    ''' Exporter les photos
    ''' </summary>
    Private Sub exporter_photos()
        Try
            ' Exporting needs an open student database, so without one the user only gets an
            ' information message and no window opens.
            If Cl_Commun.base_eleve Is Nothing Then
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "exporter_photos", MyBase.Name)
            Else
                ' The export dialog receives this form as its owner and the shared application
                ' information object; ShowDialog blocks until it closes.
                Dim MyExport As New TrombinoCommun.Form_exporter_photos(Me, Cl_Commun.infos_application)
                MyExport.ShowDialog()
            End If
        Catch ex As Exception
            'erreur en ouvrant la fenetre
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurOuvertureFenetre") & " """ & Cl_Commun.langue.get_texte("titreExporter") & """. " & Cl_Commun.langue.get_texte("veuillezRecommencer"), ex.Message, "exporter_photos", MyBase.Name)
        End Try

    End Sub

    ''' <summary>
    ''' ouvre la fenetre d'import asynchrone
    ''' </summary>
    Private Sub importer_photos_asynchrone()
        Try
            ' Same guard as the export: the import window opens only when a student database is
            ' open.
            If Cl_Commun.base_eleve Is Nothing Then
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "exporter_photos", MyBase.Name)
            Else
                Dim myImportAsynchrone As Form_importer_asynchrone
                myImportAsynchrone = New Form_importer_asynchrone(Me)
                myImportAsynchrone.ShowDialog()
            End If
        Catch ex As Exception
            'erreur en ouvrant la fenetre
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurOuvertureFenetre") & " """ & Cl_Commun.langue.get_texte("titreImportAsynchrone") & """. " & Cl_Commun.langue.get_texte("veuillezRecommencer"), ex.Message, "importer_photos_asynchrone", MyBase.Name)
        End Try
    End Sub

    ''' <summary>
    ''' génère les numéros des photos sur appareil
    ''' </summary>
    Private Sub generer_numeros_photo()
        Try

            ' Fields used later: liste_eleves holds every student to renumber, nb_eleves is how
            ' many already have a photo number, compteur is the running number, and req_continuer
            ' decides whether the update runs.
            Dim liste_eleves As New Cl_Eleves
            Dim req As String
            Dim dr As OleDbDataReader
            Dim mon_eleve As Cl_Eleve
            Dim nb_eleves As Integer = 0
            Dim compteur As Integer = 0
            Dim req_continuer As Boolean = True

            Logger.info(MyBase.Name, "generer_numeros_photo", "début")

            'récupère le nombre d'elèves ayant déjà un numéro photo
            req = "SELECT count(*) as nb_eleves FROM eleves WHERE numero_photo <> '';"
            dr = Cl_Fonctions.ExecuterSQLRetour(Cl_Commun.base_eleve, req)

            ' COUNT(*) always returns one row, so Read succeeds; nb_eleves stays 0 if the value
            ' cannot be read.
            If dr.Read Then
                nb_eleves = Integer.Parse(dr.Item("nb_eleves").ToString())
            End If
            ' The reader is closed before any further command is run on the same database.
            dr.Close()

            'si on a des numéros photo déjà attribués, on demande si les écraser ou pas
            If nb_eleves > 0 Then

                Dim freponse As Form_MsgBox
                freponse = New TrombinoCommun.Form_MsgBox(Cl_Commun.langue.get_texte("genererNumerosDejaExistants"),
                        Cl_Commun.langue.get_texte("genererNumerosDejaExistantsTitre"),
                        Cl_Commun.langue.get_texte("genererNumerosEcraser"),
                        Cl_Commun.langue.get_texte("genererNumerosAnnuler"))

                ' The first button is the "overwrite" choice; any other answer leaves
                ' req_continuer False and nothing is written.
                If freponse.boutonClick = Form_MsgBox.bouton1 Then
                    req_continuer = True
                Else
                    req_continuer = False
                End If

            End If

            If req_continuer Then
                'initialisation du liste avec tous les élèves
                liste_eleves.ChargerElevesClasses(New List(Of String), Cl_Commun.base_eleve, Cl_Eleve.champ.statut, Cl_Eleve.champ.classe, Cl_Eleve.champ.nom)

                'on met à jour les num photo
                For Each mon_eleve In liste_eleves
                    ' Numbering restarts at 1 on every run and overwrites every loaded student,
                    ' not only those without a number: the first student gets 1, the third gets 3.
                    compteur += 1
                    ' num_auto is the row key, so each UPDATE changes exactly the row of the
                    ' current student; one statement is sent per student.
                    req = "UPDATE eleves SET numero_photo = " & compteur & " WHERE num_auto = " & mon_eleve.num_auto & ";"

                    Cl_Fonctions.ExecuterSQL(Cl_Commun.base_eleve, req)
                Next


                ' The success message is shown only after the loop has finished without an
                ' exception.
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("genererNumerosPhotosOk"), "generer_numeros_photo", MyBase.Name)

            End If

        Catch ex As Exception
            'erreur lors de la connection à la base de données
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurOuvertureFenetre") & " """ & Cl_Commun.langue.get_texte("menuPhotosGenererNumeros").Replace("&", "") & """. " & Cl_Commun.langue.get_texte("veuillezRecommencer"), ex.Message, "generer_numeros_photo", MyBase.Name)
        End Try




    End Sub


    ''' <summary>
    ''' ouverture de la fenêtre OPTIONS>Configuration
    ''' </summary>
    Private Sub ouvrir_configuration()
        Try
            Dim MyConfig As New Form_configuration(Me)
            MyConfig.ShowDialog()
        Catch ex As Exception
            ' The menu label is reused in the error text, with the "&" access-key marker and the
            ' trailing "..." removed so they do not appear in the message.
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurOuvertureFenetre") & " """ & Cl_Commun.langue.get_texte("menuOptionsConfiguration").Replace("&", "").Replace("...", "") & """. " & Cl_Commun.langue.get_texte("veuillezRecommencer"), ex.Message, "ouvrir_configuration", MyBase.Name)
        End Try

    End Sub

    ''' <summary>
    ''' ouverture de la fenêtre Outils>Statistiques
    ''' </summary>
    Private Sub ouvrir_statistiques()
        Try
            ' Statistics need an open student database; without one only an information message is
            ' shown.
            If Cl_Commun.base_eleve Is Nothing Then
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "", "ouvrir_statistiques")
            Else
                Dim mystats As New Form_stats
                mystats.ShowDialog()
            End If
        Catch ex As Exception
            'erreur en ouvrant la fenetre
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurOuvertureFenetre") & " """ & Cl_Commun.langue.get_texte("titreStatistiques") & """. " & Cl_Commun.langue.get_texte("veuillezRecommencer"), ex.Message, "ouvrir_statistiques", MyBase.Name)
        End Try
    End Sub

    ''' <summary>
    ''' ouverture de l'aide AIDE>Aide
    ''' </summary>
    Private Sub ouvrir_aide()
        Try
            ' Opens the help file whose path is held in Cl_Commun.aide_trombino, with this form as
            ' the parent window.
            Help.ShowHelp(Me, Cl_Commun.aide_trombino)
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurOuvertureFenetre") & " """ & Cl_Commun.langue.get_texte("menuAide").Replace("&", "") & """. " & Cl_Commun.langue.get_texte("veuillezRecommencer"), ex.Message, "ouvrir_aide", MyBase.Name)
        End Try

    End Sub

    ''' <summary>
    ''' ouverture de la fenêtre AIDE>A propos de...
    ''' </summary>
    Private Sub ouvrir_a_propos_de()

        Try
            Dim myAProposDe As New TrombinoCommun.Form_a_propos_de
            myAProposDe.ShowDialog()
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurOuvertureFenetre") & " """ & Cl_Commun.langue.get_texte("titreAProposDe") & """. " & Cl_Commun.langue.get_texte("veuillezRecommencer"), ex.Message, "ouvrir_a_propos_de", MyBase.Name)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' selectionner l'élève précédent dans la liste élèves
    ''' </summary>
    Private Sub selectionner_eleve_precedent()
        Try
            ' Ignored while the loading label is visible. At index 0, or -1 when nothing is
            ' selected, the selection does not move.
            If Not lbl_chargement.Visible Then If lst_eleves.SelectedIndex > 0 Then lst_eleves.SelectedIndex = lst_eleves.SelectedIndex - 1
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurPositionnementPrecedentEleve"), ex.Message, "selectionner_eleve_precedent", MyBase.Name)
        End Try
    End Sub

    ''' <summary>
    ''' selectionner l'élève suivant dans la liste élèves
    ''' </summary>
    Private Sub selectionner_eleve_suivant()
        Try
            ' With 5 items, index 4 stays as it is; with an empty list Count - 1 is -1, so the
            ' test fails and nothing happens.
            If Not lbl_chargement.Visible Then If lst_eleves.SelectedIndex < lst_eleves.Items.Count - 1 Then lst_eleves.SelectedIndex = lst_eleves.SelectedIndex + 1
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurPositionnementSuivantEleve"), ex.Message, "selectionner_eleve_suivant", MyBase.Name)
        End Try
    End Sub

    ''' <summary>
    ''' selectionner le premier élève dans la liste élèves
    ''' </summary>
    Private Sub selectionner_eleve_premier()
        Try
            ' Only moves when the current index is above 0, so an empty list or a list with no
            ' selection is left alone.
            If Not lbl_chargement.Visible Then If lst_eleves.SelectedIndex > 0 Then lst_eleves.SelectedIndex = 0
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurPositionnementPremierEleve"), ex.Message, "selectionner_eleve_premier", MyBase.Name)
        End Try
    End Sub

    ''' <summary>
    ''' selectionner le dernier élève dans la liste élèves
    ''' </summary>
    Private Sub selectionner_eleve_dernier()
        Try
            ' Jumps to the last index, Count - 1, unless the selection is already there; an empty
            ' list is left alone.
            If Not lbl_chargement.Visible Then If lst_eleves.SelectedIndex < lst_eleves.Items.Count - 1 Then lst_eleves.SelectedIndex = lst_eleves.Items.Count - 1
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurPositionnementDernierEleve"), ex.Message, "selectionner_eleve_dernier", MyBase.Name)
        End Try
    End Sub


    ''' <summary>
    ''' ajout d'une nouvelle classe
    ''' </summary>
    Private Sub ajouter_classe()
        Try
            Dim nomClasse As String
            ' InputBox returns an empty string when the user cancels, so cancel and an empty entry
            ' are handled the same way.
            nomClasse = InputBox(Cl_Commun.langue.get_texte("saisieNouvelleClasse"), Cl_Commun.langue.get_texte("titreAjoutClasse"))

            If (String.IsNullOrEmpty(nomClasse)) Then
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("erreurNomNouvelleClasse"), String.Empty, "ajouter_classe")
            ElseIf String.IsNullOrEmpty(nomClasse.Trim()) Then
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("erreurNomNouvelleClasse"), String.Empty, "ajouter_classe")
            Else

                'vérification si classe déjà existante
                Dim req As String
                Dim dr As OleDbDataReader
                Dim nb_classes As Integer

                ' Each quote is doubled so that it stays inside the SQL literal: "l'atelier"
                ' becomes 'l''atelier'.
                req = "SELECT COUNT(*) as nb_classes FROM eleves WHERE classe = '" & nomClasse.Replace("'", "''") & "';"

                dr = Cl_Fonctions.ExecuterSQLRetour(Cl_Commun.base_eleve, req)

                ' A class exists only through the students that carry its name, so a count of 0
                ' means the name is free.
                If dr.Read Then
                    nb_classes = Integer.Parse(dr.Item("nb_classes").ToString())
                    ' The reader is closed before Inserer writes to the same database.
                    dr.Close()
                    If nb_classes = 0 Then
                        ' A class cannot exist with no student in it, so a placeholder student is
                        ' created: its last name is the capitalised translation of "eleve" and its
                        ' first name is "01".
                        Dim eleve As Cl_Eleve = New Cl_Eleve
                        eleve.nom = Cl_Fonctions.premiere_lettre_majuscule(Cl_Commun.langue.get_texte("eleve"))
                        eleve.prenom = "01"
                        eleve.numero = Cl_Fonctions.generer_numero_eleve()
                        eleve.classe = nomClasse
                        eleve.Inserer()

                        ' The class list is rebuilt from the database before the new class is
                        ' selected by its text; without this refresh the new name would not be
                        ' found in the list.
                        remplir_liste_classes()

                        lst_classes.Text = eleve.classe
                    Else
                        ' A duplicate name only shows an error; nothing is inserted.
                        Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("RenommerClasseDejaExistanteTitre"), String.Empty, "ajouter_classe", MyBase.Name)
                    End If

                End If

            End If

        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurAjoutClasse"), ex.Message, "ajouter_classe", MyBase.Name)
        End Try
    End Sub

    ''' <summary>
    ''' ajout d'un élève directement dans la liste des élèves
    ''' </summary>
    Private Sub ajouter_eleve_direct()
        Try
            Dim myEleve As New Cl_Eleve
            'type : on récupère le type d'élève selon la classe sélectionnée
            If lst_classes.SelectedValue = Cl_Fonctions.premiere_lettre_majuscule(Cl_Commun.langue.get_texte("personnels")) Then
                myEleve.nom = Cl_Fonctions.premiere_lettre_majuscule(Cl_Commun.langue.get_texte("personnel"))
            ElseIf lst_classes.SelectedValue = Cl_Fonctions.premiere_lettre_majuscule(Cl_Commun.langue.get_texte("enseignants")) Then
                myEleve.nom = Cl_Fonctions.premiere_lettre_majuscule(Cl_Commun.langue.get_texte("enseignant"))
            ElseIf lst_classes.SelectedValue = Cl_Fonctions.premiere_lettre_majuscule(Cl_Commun.langue.get_texte("fratries")) Then
                myEleve.nom = Cl_Fonctions.premiere_lettre_majuscule(Cl_Commun.langue.get_texte("fratrie"))
            Else
                myEleve.nom = Cl_Fonctions.premiere_lettre_majuscule(Cl_Commun.langue.get_texte("eleve"))
            End If
            ' The first name is a numbered placeholder that the shared student list computes from
            ' the class and the generic last name.
            myEleve.prenom = Cl_Eleves.get_prochain_numero_eleve_generique(lst_classes.SelectedValue, myEleve.nom)
            myEleve.numero = Cl_Fonctions.generer_numero_eleve()
            myEleve.classe = lst_classes.SelectedValue
            myEleve.Inserer()

            ' The class is reloaded so that the new student appears in the bound list before it is
            ' selected.
            charger_classe()

            Dim max_num_auto As String
            Dim req As String
            Dim dr As OleDbDataReader

            ' lst_eleves uses num_auto as its value member, so selecting the highest num_auto
            ' selects the new student whenever its key is the largest in the table.
            req = "SELECT MAX(num_auto) as max_num FROM eleves;"
            dr = Cl_Fonctions.ExecuterSQLRetour(Cl_Commun.base_eleve, req)

            If dr.Read Then
                max_num_auto = dr.Item("max_num").ToString()
                ' CLng turns the text read from the reader into the Long type of the bound Id
                ' column, so the value matches that column.
                lst_eleves.SelectedValue = CLng(max_num_auto)
            End If

            dr.Close()

        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurAjoutEleve"), ex.Message, "ajouter_eleve_direct", MyBase.Name)
        End Try

    End Sub

    ''' <summary>
    ''' charger les élèves de la classe sélectionnée
    ''' </summary>
    Private Sub charger_classe()
        Try

            ' With no database open, only an information message is shown and the lists keep their
            ' state.
            If Cl_Commun.base_eleve Is Nothing Then
                Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("aucuneBDDOuverte"), "charger_classe", MyBase.Name)
            Else

                ' Nothing is reloaded while the loading label is visible, so the list is not
                ' rebound in the middle of a load.
                If Not lbl_chargement.Visible Then

                    Dim dt As New DataTable
                    Dim liste_eleves As New Cl_Eleves
                    Dim mon_eleve As Cl_Eleve
                    Dim index As Integer

                    'on vide le lst_eleves
                    lst_eleves.DataSource = Nothing
                    lst_eleves.Text = ""

                    'on vide la photo de classe
                    vidage_photo_classe()

                    ' Students are loaded only when a class is actually selected; otherwise the
                    ' list and the class photo stay empty.
                    If lst_classes.SelectedIndex > -1 And lst_classes.SelectedValue IsNot Nothing Then

                        Logger.info(MyBase.Name, "charger_classe", "chargement de la classe à l'index " & lst_classes.SelectedIndex.ToString())

                        ' Column 0 (Id) holds num_auto and serves as the value member, column 1 is
                        ' the displayed text, column 2 the student number and column 3 keeps the
                        ' Cl_Eleve object itself.
                        dt.Columns.Add(New DataColumn("Id", GetType(Long)))
                        dt.Columns.Add(New DataColumn("Nom_Prenom", GetType(String)))
                        dt.Columns.Add(New DataColumn("Numero", GetType(String)))
                        dt.Columns.Add(New DataColumn("Eleve", GetType(Cl_Eleve)))


                        'récupère tous les élèves dans la combobox
                        liste_eleves.ChargerElevesClasse(lst_classes.SelectedValue.ToString(), Cl_Commun.base_eleve, Cl_Eleve.champ.classe, Cl_Eleve.champ.nom)

                        'charge les élèves dans la liste
                        For Each mon_eleve In liste_eleves

                            dt.Rows.Add(dt.NewRow())
                            index = dt.Rows.Count - 1
                            dt.Rows(index).Item(0) = mon_eleve.num_auto
                            ' The display text is the last name, the particle in brackets if there
                            ' is one, the first name, and a sibling tag: last name N, particle P,
                            ' first name F and sibling flag set give "N (P) F (frère/soeur)".
                            dt.Rows(index).Item(1) = mon_eleve.nom & IIf(Not String.IsNullOrEmpty(mon_eleve.particule), " (" & mon_eleve.particule & ")", String.Empty) & " " & mon_eleve.prenom & IIf(mon_eleve.est_frere_soeur, " (frère/soeur)", String.Empty)
                            'le numéro d'élève est opiotnnel, donc on check si pas rempli alors en générique
                            If (mon_eleve.numero = "") Then
                                ' Without a student number, a placeholder built from the
                                ' translated "no number" text and num_auto is stored instead, for
                                ' example "[<text> 42]" for num_auto 42.
                                dt.Rows(index).Item(2) = "[" & Cl_Commun.langue.get_texte("pasDeNumero") & " " & mon_eleve.num_auto.ToString() & "]"
                            Else
                                dt.Rows(index).Item(2) = mon_eleve.numero
                            End If
                            dt.Rows(index).Item(3) = mon_eleve


                        Next

                        ' The display and value members are set before DataSource, so the binding
                        ' uses the right columns as soon as the rows appear.
                        lst_eleves.DisplayMember = "Nom_Prenom"
                        lst_eleves.ValueMember = "Id"
                        lst_eleves.DataSource = dt

                        ' The class photo is shown again only after the list has been bound,
                        ' because it was cleared before the reload.
                        afficher_photo_classe()
                    End If


                End If

            End If

        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurChargementClasse"), ex.Message, "charger_classe", MyBase.Name)
        End Try
    End Sub

    ''' <summary>
    ''' charger les informations et photos de l'élève sélectionné
    ''' </summary>
    Private Sub charger_eleve()
        Try
            If Not lbl_chargement.Visible Then

                ' The labels are cleared first, so no data from the previous student remains when
                ' nothing is selected.
                lbl_numero_eleve.Text = ""
                lbl_numero_photo.Text = ""
                lbl_nom.Text = ""
                lbl_prenom.Text = ""


                If lst_eleves.SelectedIndex > -1 Then

                    Logger.info(MyBase.Name, "charger_eleve", "chargement de l'élève à l'index " & lst_eleves.SelectedIndex.ToString())
                    ' The previous/next buttons and the following students are updated before the
                    ' selected student's details are filled in.
                    activer_boutons_eleve_precedent_suivant()
                    charger_eleves_suivants()

                    'chargement de l'élève sélectionné
                    Dim mon_eleve As Cl_Eleve
                    mon_eleve = get_eleve_selectionne()

                    lbl_numero_eleve.Text = mon_eleve.numero
                    lbl_nom.Text = mon_eleve.nom & IIf(Not String.IsNullOrEmpty(mon_eleve.particule), " (" & mon_eleve.particule & ")", String.Empty)
                    lbl_prenom.Text = mon_eleve.prenom
                    lbl_numero_photo.Text = mon_eleve.numero_photo

                    'taille de police nom/prénom
                    redimensionner_taille_police_nomprenom()

                    'affichage des photos
                    afficher_photos_eleve(mon_eleve)

                    'on supprime les photos de lélève
                    mon_eleve.supprimer_photos(Cl_Commun.TypePhoto.MINIATURE)

                    'check si frere/soeur
                    afficher_frere_soeur(mon_eleve)

                    'focus de la liste eleve
                    selectionner_liste_eleves()

                End If
            End If
        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurChargementEleve"), ex.Message, "charger_eleve", MyBase.Name)
        End Try
    End Sub

    ''' <summary>
    ''' pré-détection de l'appareil
    ''' </summary>
    Private Sub pre_detecter_appareil()

        Logger.info(MyBase.Name, "pre_detecter_appareil", "debut")

        Try

            'si boitier déjà connecté
            Dim deja_detection As Boolean = False
            ' If a camera handle already exists, the connection is closed first and no new
            ' detection starts during this call.
            If Not Cl_Commun.handle_appareil_photo Is Nothing Then
                fermer_et_afficher_connection_appareil()
                deja_detection = True
            End If
            ' Any stored folder path is cleared in every case, so the checks below see no path.
            If Cl_Commun.chemin_appareil_photo <> "" Then
                Cl_Commun.chemin_appareil_photo = ""
            End If

            If Not deja_detection Then

                ' The detection thread is started only when neither a handle nor a path is set, so
                ' two pre-detection threads are not started by one call.
                If Cl_Commun.handle_appareil_photo Is Nothing _
                        And Cl_Commun.chemin_appareil_photo = "" Then


                    'on lance la détection dans un thread
                    btn_appareil.Text = Cl_Commun.langue.get_texte("detectionEnCours") & "..."
                    ' The button is left in the "detection in progress" text and colour; nothing
                    ' in this method sets it back.
                    btn_appareil.BackColor = Cl_Commun.couleur_detection_en_cours
                    Logger.info(MyBase.Name, "pre_detecter_appareil", "lance thread")
                    ' The thread reference is kept in a shared Cl_Commun field, so other code can
                    ' reach the running pre-detection.
                    Cl_Commun.thread_pre_detection_appareil = New Threading.Thread(AddressOf pre_detecter_appareil_thread)
                    Cl_Commun.thread_pre_detection_appareil.Start()

                End If

            End If

        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurDetectionBoitierUSB"), ex.Message, "pre_detecter_appareil", MyBase.Name)
        End Try

        Logger.info(MyBase.Name, "pre_detecter_appareil", "fin")

    End Sub

    ''' <summary>
    ''' détecter automatiquement l'appareil
    ''' </summary>
    Private Sub detecter_appareil()

        Logger.info(MyBase.Name, "detecter_appareil", "debut")

        Try

            ' Detection is offered only when there is no camera handle, no folder path and no
            ' connected peripheral in listePeripheriques; if any of these is present, the Else
            ' branch closes the connection instead.
            If Cl_Commun.handle_appareil_photo Is Nothing _
                    And Cl_Commun.chemin_appareil_photo = "" _
                    And Not Me.listePeripheriques.APeripheriqueConnecte() Then

                'Ici si on a pas trouvé avec la détection automatique

                'on lance la détection dans un thread
                btn_appareil.Text = Cl_Commun.langue.get_texte("detectionEnCours") & "..."
                btn_appareil.BackColor = Cl_Commun.couleur_detection_en_cours

                'on propose à l'utilisateur ce qu'il veut faire
                Dim mybox As TrombinoCommun.Form_MsgBox
                mybox = New Form_MsgBox(Cl_Commun.langue.get_texte("utiliserDetectionAutomatique") & " " & Cl_Commun.infos_application.titre_application & " " & Cl_Commun.langue.get_texte("enComplementBoitier"),
                                      Cl_Commun.langue.get_texte("detection"),
                                      Cl_Commun.langue.get_texte("automatique"),
                                      Cl_Commun.langue.get_texte("complement"))

                ' The first button starts automatic detection on a background thread, with its
                ' reference kept in Cl_Commun; the second opens the complement dialog on this
                ' thread.
                If mybox.boutonClick = Form_MsgBox.bouton1 Then

                    'on lance la detection automatique pour cet appareil
                    Logger.info(MyBase.Name, "detecter_appareil", "lance thread automatique")
                    Cl_Commun.thread_detection_appareil = New Threading.Thread(AddressOf detecter_appareil_thread)
                    Cl_Commun.thread_detection_appareil.Start()
                    Logger.info(MyBase.Name, "detecter_appareil", "fin")

                ElseIf mybox.boutonClick = Form_MsgBox.bouton2 Then

                    'le boitier ne prend pas en charge la detection automatique
                    'on lance le dialogue de complement
                    Logger.info(MyBase.Name, "detecter_appareil", "lance complément")
                    detecter_appareil_complement()


                Else

                    'aucune option selectionnée
                    Cl_Fonctions.affiche_information(Cl_Commun.langue.get_texte("aucuneOptionSelectionnee"), "detecter_appareil", MyBase.Name)

                    'dans tous les cas, on remet le bouton à l'état "pas de boitier"
                    btn_appareil.BackColor = Cl_Commun.couleur_detection_erreur
                    btn_appareil.Text = Cl_Commun.langue.get_texte("erreurDetectionBoitier")
                End If

            Else
                Logger.info(MyBase.Name, "detecter_appareil", "lance fermer_et_afficher_connection_appareil")
                'on est arrivé ici soit car l'utilisateur a cliqué sur le bouton déconnection
                '                 OU     on ouvre l'appli et on est verrouillé sur l'appareil
                '                        on clique sur le bouton "détection auto" mais à ce moment ci l'utilisateur a défini le dossier contenant les photos
                '                        et donc la première condition ne passe plus
                'ce sera donc ce dernier cas que l'on traite à la fin
                fermer_et_afficher_connection_appareil()


            End If

            'on selectionne la liste
            selectionner_liste_eleves()

        Catch ex As Exception
            Cl_Fonctions.affiche_erreur(Cl_Commun.langue.get_texte("erreurDetectionBoitierUSB"), ex.Message, "detecter_appareil", MyBase.Name)
        End Try

    End Sub

#End Region

End Class
