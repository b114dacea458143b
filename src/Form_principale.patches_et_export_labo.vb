' Adds maintenance and helper routines to the shared main form. They cover a photo and database
' export for a lab, importing a class photo for the selected student, laying out the name labels,
' duplicating a student as a sibling entry, navigation button state and the window title. At
' startup, appliquer_patches_ouverture reads the command line and moves licence values from HKLM
' to HKCU in the registry. faire_evoluer_base_eleve first adds any missing columns to the student
' database through appliquer_patches_chargement_bdd_eleve, then renames photo files into the "-1"
' naming. Shared state lives in TrombinoCommun.Cl_Commun (base_eleve, repertoire_photos, langue)
' and in form controls such as lst_eleves. All methods except the two patch routines report
' exceptions through affiche_erreur; those two swallow them.
Imports System.Data.OleDb
Imports System.Management
Imports System.IO
Imports System.ServiceProcess
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging

Partial Public Class Form_principale
    Inherits TrombinoCommun.Form_principale

    ''' <summary>
    ''' Builds the lab export in a folder the user picks, and nothing is exported if that dialog is
    ''' cancelled. The steps are: ask about name particles if any student has one, export photos
    ''' named by a template into "&lt;code&gt;-EXPORT-LABO", then copy the .mdb files and the photos
    ''' folder into "&lt;code&gt;-COPIE-TROMBINO". For example, code "0123" gives
    ''' "...\0123-EXPORT-LABO", and an empty or unreadable code gives "...\EXPORT-LABO".
    ''' </summary>
    Private Sub exporter_photos_image92_labo()
        Try
            Dim code_ecole As String
            code_ecole = String.Empty
            Dim faut_traiter_particules As Boolean
            faut_traiter_particules = False
            Dim option_particule_avant As Boolean = False
            Dim option_particule_apres As Boolean = False

            Dim eleves_classe As TrombinoCommun.Cl_Eleves
            eleves_classe = New TrombinoCommun.Cl_Eleves()
            ' This collection is used only for the particule check below; the export itself works
            ' from the export form's own student selection.
            eleves_classe.ChargerElevesClasses(New List(Of String), TrombinoCommun.Cl_Commun.base_eleve, TrombinoCommun.Cl_Eleve.champ.statut, TrombinoCommun.Cl_Eleve.champ.classe, TrombinoCommun.Cl_Eleve.champ.AUCUN, TrombinoCommun.Cl_Eleve.champ.AUCUN)
            Dim eleve As TrombinoCommun.Cl_Eleve
            ' The loop stops at the first student with a non-empty particule, so the question is
            ' asked at most once per export.
            For Each eleve In eleves_classe
                If Not String.IsNullOrEmpty(eleve.particule) Then
                    faut_traiter_particules = True
                    Exit For
                End If
            Next
            If faut_traiter_particules Then
                Dim f_particule As TrombinoCommun.Form_MsgBox
                f_particule = New TrombinoCommun.Form_MsgBox("Certains élèves ont des noms à particule. Où souhaitez-vous placer la particule ?", "Particules", "Avant le nom de famille", "Après le nom de famille", "Ne pas utiliser la particule")
                ' bouton1 places the particule before the name and bouton2 after it. Any other
                ' outcome, including the third choice, leaves both flags False, so the particule
                ' is left out of the exported names.
                If f_particule.boutonClick = TrombinoCommun.Form_MsgBox.bouton1 Then
                    option_particule_avant = True
                ElseIf f_particule.boutonClick = TrombinoCommun.Form_MsgBox.bouton2 Then
                    option_particule_apres = True
                End If
            End If
            dlg_repertoire_photos.Description = "Sélectionnez le répertoire où copier l'export pour le labo"
            If dlg_repertoire_photos.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim repertoire As String = dlg_repertoire_photos.SelectedPath

                ' A new export form is created on each run and prepared in this order before
                ' exporter_photos_format is called on it.
                frm_export_permanent = New TrombinoCommun.Form_exporter_photos(Me, TrombinoCommun.Cl_Commun.infos_application)


                frm_export_permanent.charger_formulaire()
                frm_export_permanent.cocher_tous_les_eleves()
                frm_export_permanent.active_coche_toutes_les_classes(False)


                ' This is a shared Control setting, so it turns the cross-thread check off for
                ' every control in the process until it is set back below, also when the export fails.
                CheckForIllegalCrossThreadCalls = False
                Try
                Try
                    Dim reader As OleDbDataReader
                    Dim sql As String = "SELECT * FROM infos_etablissement;"
                    ' Only the first row of infos_etablissement is used. Its code becomes the
                    ' folder prefix only when the row has at least five columns and a non-empty
                    ' code. Any failure here is swallowed, so code_ecole stays empty and the
                    ' export still runs.
                    reader = TrombinoCommun.Cl_Fonctions.ExecuterSQLRetour(TrombinoCommun.Cl_Commun.base_eleve, sql, False)
                    If reader.Read Then
                        If reader.FieldCount >= 5 Then
                            If Not String.IsNullOrEmpty(reader.Item("code").ToString) Then
                                code_ecole = reader.Item("code").ToString & "-"
                            End If
                        End If
                    End If
                    reader.Close()
                Catch ex As Exception

                End Try
                ' With option_particule_avant the template becomes
                ' "[est_frere_soeur][classe]-[particule] [Nom] [Prenom]". With neither option it
                ' becomes "[est_frere_soeur][classe]-[Nom] [Prenom]".
                frm_export_permanent.exporter_photos_format("[est_frere_soeur][classe]-" & IIf(option_particule_avant, "[particule] ", String.Empty) & "[Nom] " & IIf(option_particule_apres, "[particule] ", String.Empty) & "[Prenom]", repertoire & "\" & code_ecole & "EXPORT-LABO", True, "", "", False, True)
                Dim path_base_eleve_labo As String
                ' The copy folder and its photos subfolder are created if missing. Because the
                ' paths are joined by plain concatenation, the subfolder nests inside the copy
                ' folder only if repertoire_photos begins with a path separator.
                path_base_eleve_labo = repertoire & "\" & code_ecole & "COPIE-TROMBINO"
                If Not Directory.Exists(path_base_eleve_labo) Then Directory.CreateDirectory(path_base_eleve_labo)
                If Not Directory.Exists(path_base_eleve_labo & TrombinoCommun.Cl_Commun.repertoire_photos) Then Directory.CreateDirectory(path_base_eleve_labo & TrombinoCommun.Cl_Commun.repertoire_photos)
                Dim di As New IO.DirectoryInfo(TrombinoCommun.Cl_InfosApplication.repertoire_en_cours)
                Dim aryFi As IO.FileSystemInfo() = di.GetFileSystemInfos()
                Dim fsi As FileSystemInfo
                ' Only top-level files whose extension is .mdb in any letter case are copied,
                ' overwriting earlier copies. Subfolders and other file types are ignored.
                For Each fsi In aryFi
                    If TypeOf fsi Is System.IO.FileInfo Then
                        Dim fi As IO.FileInfo
                        fi = fsi
                        If fi.Extension.ToUpper = ".MDB" Then
                            Dim destFile As String = System.IO.Path.Combine(path_base_eleve_labo, fi.Name)
                            System.IO.File.Copy(fi.FullName, destFile, True)
                        End If
                    End If
                Next

                di = New IO.DirectoryInfo(TrombinoCommun.Cl_InfosApplication.repertoire_en_cours & TrombinoCommun.Cl_Commun.repertoire_photos)
                aryFi = di.GetFileSystemInfos()
                ' Every file directly in the photos folder is copied flat with overwrite.
                ' Subdirectories are skipped, not walked.
                For Each fsi In aryFi
                    Dim destFile As String = System.IO.Path.Combine(path_base_eleve_labo & TrombinoCommun.Cl_Commun.repertoire_photos, fsi.Name)
                    If TypeOf fsi Is System.IO.FileInfo Then System.IO.File.Copy(fsi.FullName, destFile, True)
                Next
                Finally
                ' The flag is restored even when the export or a copy throws. The exception then
                ' reaches the outer Catch, so the completion message appears only on success.
                Windows.Forms.Control.CheckForIllegalCrossThreadCalls = True
                End Try
                TrombinoCommun.Cl_Fonctions.affiche_information("Exportation terminée", "exporter_photos_image92_labo", Me.Name)

            End If

        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur("Erreur d'exportation des photos pour le labo", ex.Message, "exporter_photos_image92_labo", Me.Name, True)
        End Try
    End Sub


    ''' <summary>
    ''' Needs an open student database and a selected list item; otherwise it shows a message and
    ''' stops. The chosen image is copied to both the full-size and the reduced class-photo paths,
    ''' each copy is reprocessed with its own quality setting, and the photo is then redisplayed.
    ''' </summary>
    Private Sub parcourir_photo_classe()
        Try
            If TrombinoCommun.Cl_Commun.base_eleve Is Nothing Then
                TrombinoCommun.Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("aucuneBDDEleveSelectionnee"), "", "parcourir_photo_classe")
            ElseIf lst_eleves.SelectedItem Is Nothing Then
                TrombinoCommun.Cl_Fonctions.affiche_information(TrombinoCommun.Cl_Commun.langue.get_texte("aucuneEleveSelectionneModification"), "", "parcourir_photo_classe")
            Else
                dlg_selectionner_photo_classe.Filter = "Images JPG (*.jpg;*.jpeg)|*.jpg;*.jpeg|Images GIF (*.gif)|*.gif|Images PNG (*.png)|*.png|Images BMP (*.bmp)|*.bmp"
                dlg_selectionner_photo_classe.Title = TrombinoCommun.Cl_Commun.langue.get_texte("titrePhotoClasse")
                ' The dialog starts on the desktop only when that folder exists; otherwise it
                ' keeps its default location.
                If System.IO.Directory.Exists(Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)) Then
                    dlg_selectionner_photo_classe.InitialDirectory = Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop)
                End If
                If dlg_selectionner_photo_classe.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    TrombinoCommun.Logger.info(Me.Name, "parcourir_photo_classe", "fichier selectionné=" & dlg_selectionner_photo_classe.FileName, TrombinoCommun.Logger.TypeLog.INFO)
                    Dim eleve As TrombinoCommun.Cl_Eleve
                    eleve = get_eleve_selectionne()
                    ' vidage_photo_classe is called before the existing files at these paths are
                    ' deleted and replaced.
                    vidage_photo_classe()
                    Dim chemin As String
                    chemin = eleve.get_chemin_photo_classe(TrombinoCommun.Cl_Commun.TypePhoto.photo)
                    Dim f As IO.FileInfo = New IO.FileInfo(chemin)
                    ' Creating the target folder first keeps the copy from failing when a class
                    ' has no photo folder yet.
                    If Not f.Directory.Exists Then
                        f.Directory.Create()
                    End If
                    ' File.Copy without the overwrite flag throws if the destination exists, so
                    ' any previous file is deleted first. The reduced copy below follows the same
                    ' pattern.
                    If System.IO.File.Exists(chemin) Then System.IO.File.Delete(chemin)
                    System.IO.File.Copy(dlg_selectionner_photo_classe.FileName, chemin)
                    modifier_photo(chemin, 0, TrombinoCommun.Cl_Commun.qualite_photo, "")
                    chemin = eleve.get_chemin_photo_classe(TrombinoCommun.Cl_Commun.TypePhoto.photo_reduit)
                    If System.IO.File.Exists(chemin) Then System.IO.File.Delete(chemin)
                    System.IO.File.Copy(dlg_selectionner_photo_classe.FileName, chemin)
                    modifier_photo(chemin, 0, TrombinoCommun.Cl_Commun.qualite_photo_reduit, "")
                    afficher_photo_classe()
                End If
            End If
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurParcourirPhotoClasse"), ex.Message, "parcourir_photo_classe", Me.Name, True)
        End Try
    End Sub


    ''' <summary>
    ''' Label heights scale with the window height. For example, Me.Height 800 gives 800 ×
    ''' 0.0675422138836773 ≈ 54.03, stored as 54. With lbl_nom.Top 10 and a gap of 5, lbl_prenom.Top
    ''' becomes 10+54+5 = 69 and lbl_numero_eleve.Top becomes 69+54+2×5 = 133.
    ''' </summary>
    Private Sub redimensionner_labels_nomprenom()
        Try
            Dim TAILLE_EN_POURCENTAGE_NOM_PRENOM_EN_FONCTION_DE_LA_HAUTEUR_DE_LA_FENETRE As Double = 0.0675422138836773
            Dim TAILLE_EN_POURCENTAGE_NOM_PRENOM_EN_FONCTION_DE_LA_POLICE_EN_POINT As Double = 0.37237237237237236
            lbl_nom.Height = Me.Height * TAILLE_EN_POURCENTAGE_NOM_PRENOM_EN_FONCTION_DE_LA_HAUTEUR_DE_LA_FENETRE
            lbl_prenom.Top = lbl_nom.Top + lbl_nom.Height + TrombinoCommun.Cl_Commun.espace_entre_labels_nom_prenom
            lbl_prenom.Height = lbl_nom.Height
            lbl_numero_eleve.Top = lbl_prenom.Top + lbl_prenom.Height + 2 * TrombinoCommun.Cl_Commun.espace_entre_labels_nom_prenom
            ' Each title label is kept on the same row as the value label it names.
            lbl_titre_numero_eleve.Top = lbl_numero_eleve.Top
            lbl_numero_photo.Top = lbl_numero_eleve.Top + lbl_numero_eleve.Height + TrombinoCommun.Cl_Commun.espace_entre_labels_nom_prenom
            lbl_titre_numero_photo.Top = lbl_numero_photo.Top
            ' The font resize is called last, once every label height and position is set.
            redimensionner_taille_police_nomprenom()
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurRedimensionNomPrenom"), ex.Message, "redimensionner_labels_nomprenom", Me.Name, True)
        End Try
    End Sub


    ''' <summary>
    ''' Toggles a sibling entry. If the selected student is already a sibling, it is deleted through
    ''' supprimer_eleve. Otherwise a copy is inserted, the class is reloaded and the row just after
    ''' the original is selected. Nothing happens when no student is selected.
    ''' </summary>
    Private Sub creer_frere_soeur()
        Try
            Dim eleve As TrombinoCommun.Cl_Eleve
            eleve = get_eleve_selectionne()
            If eleve IsNot Nothing Then
                Dim item_selectionne As Integer
                item_selectionne = lst_eleves.SelectedIndex
                If eleve.est_frere_soeur Then
                    supprimer_eleve()
                Else
                    Dim eleveBDD As TrombinoCommun.Cl_Eleve
                    ' Every field is copied from the selected student, including numero_photo, so
                    ' both entries share a photo number. The exceptions are the leading 0, the
                    ' student number, which comes from generer_numero_eleve, and the literal True
                    ' passed after classe.
                    eleveBDD = New TrombinoCommun.Cl_Eleve(0, TrombinoCommun.Cl_Fonctions.generer_numero_eleve(Nothing), eleve.numero_ine, eleve.numero_photo, eleve.nom, eleve.particule, eleve.prenom, eleve.classe, True, eleve.sexe_garcon, eleve.date_naissance, eleve.lieu_naissance, eleve.langue1, eleve.langue2, eleve.option1, eleve.option2, eleve.etablissement_origine, eleve.ville_origine, eleve.formation_origine, eleve.nom_responsable_legal, eleve.prenom_responsable_legal, eleve.csp_responsable_legal, eleve.adresse1_responsable_legal, eleve.adresse2_responsable_legal, eleve.code_postal_responsable_legal, eleve.ville_responsable_legal, eleve.tel_domicile_responsable_legal, eleve.tel_travail_responsable_legal, eleve.tel_portable_responsable_legal, eleve.regime, eleve.redouble)
                    eleveBDD.Inserer(Nothing)
                    charger_classe()
                    ' Inserting one row grows the list by one, so index+1 stays within range after
                    ' the reload.
                    lst_eleves.SelectedIndex = item_selectionne + 1
                End If
            End If
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur("Erreur", ex.Message, "creer_frere_soeur", Me.Name, True)
        End Try
    End Sub

    Private Sub afficher_eleves_suivants_nouvelle_fenetre()
        Try
            ' A single frm_eleves_suivants instance is reused: if it is already visible it only
            ' gets focus, otherwise it is shown.
            If frm_eleves_suivants.Visible Then
                frm_eleves_suivants.Focus()
                Exit Sub
            End If
            frm_eleves_suivants.Show()
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAfficherElevesSuivantsNouvelleFenetre"), ex.Message, "afficher_eleves_suivants_nouvelle_fenetre", Me.Name, True)
        End Try
    End Sub

    Private Sub afficher_raccourcis_clavier()
        Try
            Dim raccourcis As Form_raccourcis_clavier
            raccourcis = New Form_raccourcis_clavier()
            ' A new shortcuts window is created on each call and shown modally, so this method
            ' returns only when it closes.
            raccourcis.ShowDialog()
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAfficherFenetreRaccourcisClavier"), ex.Message, "afficher_raccourcis_clavier", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the command line for "/debug" and moves licence values from HKLM to HKCU. Debug mode
    ''' is switched on only at the end, so an exception during the registry work skips it, and the
    ''' empty Catch hides that exception.
    ''' </summary>
    Private Sub appliquer_patches_ouverture()
        Try
            Dim mode_debug As Boolean = False
            For Each de_arg As String In Environment.GetCommandLineArgs()
                Select Case de_arg
                    Case "/debug"
                        mode_debug = True
                End Select
            Next

            Dim nom_licence As String = ""
            Dim nom_licence_cu As String = ""
            Dim chaine_unique As String = ""
            Dim cle_activation As String = ""
            Dim version_logiciel_encodee As String = ""

            ' When ReadValueStr reports failure the value is forced to "". The HKLM migration runs
            ' only while HKCU has no licence name, so after one that copied a name, later starts
            ' skip it.
            If Not TrombinoCommun.Cl_BaseDeRegistre.ReadValueStr(TrombinoCommun.Cl_BaseDeRegistre.HKeyCurrentUser, TrombinoCommun.Cl_Commun.repertoire_bdr & TrombinoCommun.Cl_Commun.infos_application.titre_application.Replace(" ", ""),
                             TrombinoCommun.Cl_Commun.bdr_nom_licence, nom_licence_cu) Then nom_licence_cu = ""

            If nom_licence_cu = "" Then
                TrombinoCommun.Logger.info(Me.Name, "appliquer_patch", "base de registre", TrombinoCommun.Logger.TypeLog.INFO)
                If Not TrombinoCommun.Cl_BaseDeRegistre.ReadValueStr(TrombinoCommun.Cl_BaseDeRegistre.HKeyLocalMachine, TrombinoCommun.Cl_Commun.repertoire_bdr & TrombinoCommun.Cl_Commun.infos_application.titre_application.Replace(" ", ""),
                 TrombinoCommun.Cl_Commun.bdr_nom_licence, nom_licence) Then nom_licence = ""

                If Not TrombinoCommun.Cl_BaseDeRegistre.ReadValueStr(TrombinoCommun.Cl_BaseDeRegistre.HKeyLocalMachine, TrombinoCommun.Cl_Commun.repertoire_bdr & TrombinoCommun.Cl_Commun.infos_application.titre_application.Replace(" ", ""),
                 TrombinoCommun.Cl_Commun.bdr_chaine_unique, chaine_unique) Then chaine_unique = ""
                If Not TrombinoCommun.Cl_BaseDeRegistre.ReadValueStr(TrombinoCommun.Cl_BaseDeRegistre.HKeyLocalMachine, TrombinoCommun.Cl_Commun.repertoire_bdr & TrombinoCommun.Cl_Commun.infos_application.titre_application.Replace(" ", ""),
                 TrombinoCommun.Cl_Commun.bdr_cle_activation, cle_activation) Then cle_activation = ""
                If Not TrombinoCommun.Cl_BaseDeRegistre.ReadValueStr(TrombinoCommun.Cl_BaseDeRegistre.HKeyLocalMachine, TrombinoCommun.Cl_Commun.repertoire_bdr & TrombinoCommun.Cl_Commun.infos_application.titre_application.Replace(" ", ""),
                 TrombinoCommun.Cl_Commun.bdr_version_logiciel_encodee, version_logiciel_encodee) Then version_logiciel_encodee = ""

                ' Each value is written to HKCU before it is deleted from HKLM, so a failure
                ' between the two calls leaves it in HKLM rather than losing it. The same order is
                ' kept for the other three values.
                If Not nom_licence = "" Then
                    TrombinoCommun.Cl_BaseDeRegistre.WriteValue(TrombinoCommun.Cl_BaseDeRegistre.HKeyCurrentUser, TrombinoCommun.Cl_Commun.repertoire_bdr & TrombinoCommun.Cl_Commun.infos_application.titre_application.Replace(" ", ""),
                     TrombinoCommun.Cl_Commun.bdr_nom_licence, nom_licence)
                    TrombinoCommun.Cl_BaseDeRegistre.DeleteValue(TrombinoCommun.Cl_BaseDeRegistre.HKeyLocalMachine, TrombinoCommun.Cl_Commun.repertoire_bdr & TrombinoCommun.Cl_Commun.infos_application.titre_application.Replace(" ", ""),
                     TrombinoCommun.Cl_Commun.bdr_nom_licence)
                End If
                If Not chaine_unique = "" Then
                    TrombinoCommun.Cl_BaseDeRegistre.WriteValue(TrombinoCommun.Cl_BaseDeRegistre.HKeyCurrentUser, TrombinoCommun.Cl_Commun.repertoire_bdr & TrombinoCommun.Cl_Commun.infos_application.titre_application.Replace(" ", ""),
                     TrombinoCommun.Cl_Commun.bdr_chaine_unique, chaine_unique)
                    TrombinoCommun.Cl_BaseDeRegistre.DeleteValue(TrombinoCommun.Cl_BaseDeRegistre.HKeyLocalMachine, TrombinoCommun.Cl_Commun.repertoire_bdr & TrombinoCommun.Cl_Commun.infos_application.titre_application.Replace(" ", ""),
                     TrombinoCommun.Cl_Commun.bdr_chaine_unique)
                End If
                If Not cle_activation = "" Then
                    TrombinoCommun.Cl_BaseDeRegistre.WriteValue(TrombinoCommun.Cl_BaseDeRegistre.HKeyCurrentUser, TrombinoCommun.Cl_Commun.repertoire_bdr & TrombinoCommun.Cl_Commun.infos_application.titre_application.Replace(" ", ""),
                     TrombinoCommun.Cl_Commun.bdr_cle_activation, cle_activation)
                    TrombinoCommun.Cl_BaseDeRegistre.DeleteValue(TrombinoCommun.Cl_BaseDeRegistre.HKeyLocalMachine, TrombinoCommun.Cl_Commun.repertoire_bdr & TrombinoCommun.Cl_Commun.infos_application.titre_application.Replace(" ", ""),
                     TrombinoCommun.Cl_Commun.bdr_cle_activation)
                End If
                If Not version_logiciel_encodee = "" Then
                    TrombinoCommun.Cl_BaseDeRegistre.WriteValue(TrombinoCommun.Cl_BaseDeRegistre.HKeyCurrentUser, TrombinoCommun.Cl_Commun.repertoire_bdr & TrombinoCommun.Cl_Commun.infos_application.titre_application.Replace(" ", ""),
                     TrombinoCommun.Cl_Commun.bdr_version_logiciel_encodee, version_logiciel_encodee)
                    TrombinoCommun.Cl_BaseDeRegistre.DeleteValue(TrombinoCommun.Cl_BaseDeRegistre.HKeyLocalMachine, TrombinoCommun.Cl_Commun.repertoire_bdr & TrombinoCommun.Cl_Commun.infos_application.titre_application.Replace(" ", ""),
                     TrombinoCommun.Cl_Commun.bdr_version_logiciel_encodee)
                End If
                ' The whole HKLM subkey is removed once at least one of the four values was found
                ' and copied. The key path is repertoire_bdr plus the title with spaces removed,
                ' e.g. "DraneDor" gives "DraneDor".
                If Not nom_licence = "" Or Not chaine_unique = "" Or Not cle_activation = "" Or Not version_logiciel_encodee = "" Then
                    TrombinoCommun.Cl_BaseDeRegistre.DeleteSubKey(TrombinoCommun.Cl_BaseDeRegistre.HKeyLocalMachine, TrombinoCommun.Cl_Commun.repertoire_bdr & TrombinoCommun.Cl_Commun.infos_application.titre_application.Replace(" ", ""))
                End If
            End If

            ' Setting mode_debug before InitialiserFichier means the log file is prepared with
            ' debug mode already on.
            If mode_debug Then
                TrombinoCommun.Cl_Commun.mode_debug = True
                TrombinoCommun.Logger.InitialiserFichier()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Probes each expected column with a SELECT. If the query throws for any reason, the column is
    ''' treated as missing and added with ALTER TABLE. If an ALTER fails, its exception escapes to
    ''' the outer empty Catch, so the remaining probes are skipped. Nothing runs when no student
    ''' database is open.
    ''' </summary>
    Private Sub appliquer_patches_chargement_bdd_eleve()
        Try
            If TrombinoCommun.Cl_Commun.base_eleve IsNot Nothing Then
                Dim sql As String
                Dim reader As OleDbDataReader
                Try
                    sql = "SELECT numero_photo FROM eleves;"
                    reader = TrombinoCommun.Cl_Fonctions.ExecuterSQLRetour(TrombinoCommun.Cl_Commun.base_eleve, sql, True)
                    ' The row itself is ignored; only whether the query throws matters, so an
                    ' empty table still counts as having the column.
                    If reader.Read Then
                    End If
                    reader.Close()
                Catch ex As Exception
                    TrombinoCommun.Logger.info(Me.Name, "appliquer_patch", "ALTER TABLE numero_photo", TrombinoCommun.Logger.TypeLog.INFO)
                    sql = "ALTER TABLE eleves ADD numero_photo MEMO;"
                    TrombinoCommun.Cl_Fonctions.ExecuterSQL(TrombinoCommun.Cl_Commun.base_eleve, sql)
                End Try

                Try
                    sql = "SELECT particule FROM eleves;"
                    reader = TrombinoCommun.Cl_Fonctions.ExecuterSQLRetour(TrombinoCommun.Cl_Commun.base_eleve, sql, True)
                    If reader.Read Then
                    End If
                    reader.Close()
                Catch ex As Exception
                    TrombinoCommun.Logger.info(Me.Name, "appliquer_patch", "ALTER TABLE particule", TrombinoCommun.Logger.TypeLog.INFO)
                    sql = "ALTER TABLE eleves ADD particule MEMO;"
                    TrombinoCommun.Cl_Fonctions.ExecuterSQL(TrombinoCommun.Cl_Commun.base_eleve, sql)
                End Try

                Try
                    sql = "SELECT est_frere_soeur FROM eleves;"
                    reader = TrombinoCommun.Cl_Fonctions.ExecuterSQLRetour(TrombinoCommun.Cl_Commun.base_eleve, sql, True)
                    If reader.Read Then
                    End If
                    reader.Close()
                Catch ex As Exception
                    TrombinoCommun.Logger.info(Me.Name, "appliquer_patch", "ALTER TABLE est_frere_soeur", TrombinoCommun.Logger.TypeLog.INFO)
                    ' est_frere_soeur is added as YESNO, unlike the three text columns, which are
                    ' added as MEMO.
                    sql = "ALTER TABLE eleves ADD est_frere_soeur YESNO;"
                    TrombinoCommun.Cl_Fonctions.ExecuterSQL(TrombinoCommun.Cl_Commun.base_eleve, sql)
                End Try

                Try
                    sql = "SELECT code FROM infos_etablissement;"
                    reader = TrombinoCommun.Cl_Fonctions.ExecuterSQLRetour(TrombinoCommun.Cl_Commun.base_eleve, sql, True)
                    If reader.Read Then
                    End If
                    reader.Close()
                Catch ex As Exception
                    TrombinoCommun.Logger.info(Me.Name, "appliquer_patch", "ALTER TABLE code", TrombinoCommun.Logger.TypeLog.INFO)
                    sql = "ALTER TABLE infos_etablissement ADD code MEMO;"
                    TrombinoCommun.Cl_Fonctions.ExecuterSQL(TrombinoCommun.Cl_Commun.base_eleve, sql)
                End Try

            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Applies the schema patches first, then brings photo names up to date. A photo counts as not
    ''' yet renamed when its full path is not in the list filtered by "*-*". Each such photo gets
    ''' "-1" inserted before its type suffix and extension.
    ''' </summary>
    Public Sub faire_evoluer_base_eleve()
        Try
            TrombinoCommun.Logger.info(Me.Name, "faire_evoluer_base_eleve", "debut", TrombinoCommun.Logger.TypeLog.INFO)
            appliquer_patches_chargement_bdd_eleve()
            Dim liste_photos As ArrayList
            liste_photos = TrombinoCommun.Cl_Fonctions.get_fichiers_images_dans_repertoire(TrombinoCommun.Cl_InfosApplication.repertoire_en_cours & TrombinoCommun.Cl_Commun.repertoire_photos, False)
            Dim liste_photos_renommees As ArrayList
            liste_photos_renommees = TrombinoCommun.Cl_Fonctions.get_fichiers_images_dans_repertoire_filtre(TrombinoCommun.Cl_InfosApplication.repertoire_en_cours & TrombinoCommun.Cl_Commun.repertoire_photos, "*-*", False)
            ' Fewer filtered files than total files means some names lack a hyphen. When the
            ' counts are equal the rename pass is skipped.
            If liste_photos_renommees.Count < liste_photos.Count Then
                Dim photos_concernes As ArrayList
                photos_concernes = New ArrayList
                For Each photo_a_renommer As IO.FileInfo In liste_photos
                    If liste_photos_renommees.IndexOf(photo_a_renommer.FullName) < 0 Then
                        photos_concernes.Add(photo_a_renommer)
                    End If

                Next
                For Each photo As IO.FileInfo In photos_concernes
                    Dim nouveau_nom As String
                    If photo.FullName.Contains(TrombinoCommun.Cl_Fonctions.get_nom_type_photo(TrombinoCommun.Cl_Commun.TypePhoto.photo_reduit)) Then
                        ' With S from get_nom_type_photo(photo_reduit) and extension E, "123SE"
                        ' becomes "123-1SE". If the target already exists, the old file is deleted
                        ' so the existing renamed file is kept.
                        nouveau_nom = photo.FullName.Replace(TrombinoCommun.Cl_Fonctions.get_nom_type_photo(TrombinoCommun.Cl_Commun.TypePhoto.photo_reduit) & TrombinoCommun.Cl_Commun.extension_photos, "-1" & TrombinoCommun.Cl_Fonctions.get_nom_type_photo(TrombinoCommun.Cl_Commun.TypePhoto.photo_reduit) & TrombinoCommun.Cl_Commun.extension_photos)
                        If Not System.IO.File.Exists(nouveau_nom) Then
                            photo.MoveTo(nouveau_nom)
                        Else
                            photo.Delete()
                        End If
                    Else
                        ' With P from get_nom_type_photo(photo), "123E" becomes "123-1PE",
                        ' following the same keep-existing rule.
                        nouveau_nom = photo.FullName.Replace(TrombinoCommun.Cl_Commun.extension_photos, "-1" & TrombinoCommun.Cl_Fonctions.get_nom_type_photo(TrombinoCommun.Cl_Commun.TypePhoto.photo) & TrombinoCommun.Cl_Commun.extension_photos)
                        If Not System.IO.File.Exists(nouveau_nom) Then
                            photo.MoveTo(nouveau_nom)
                        Else
                            photo.Delete()
                        End If
                    End If
                Next
            End If
            TrombinoCommun.Logger.info(Me.Name, "faire_evoluer_base_eleve", "fin", TrombinoCommun.Logger.TypeLog.INFO)
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurEvolutionBaseEleve"), ex.Message, "faire_evoluer_base_eleve", Me.Name, True)
        End Try
    End Sub


    ''' <summary>
    ''' Index -1 (no selection) or 0 disables previous and first. An index at or past Count-1
    ''' disables next and last, so an empty list, where -1 ≥ -1, disables all four. Each pair is
    ''' enabled together only when its first button is currently disabled. For example, with 5
    ''' items, index 4 disables next and last, and index 2 enables all four.
    ''' </summary>
    Private Sub activer_boutons_eleve_precedent_suivant()
        Try
            If lst_eleves.SelectedIndex <= 0 Then
                btn_eleve_precedent.Enabled = False
                btn_eleve_premier.Enabled = False
            ElseIf Not btn_eleve_precedent.Enabled Then
                btn_eleve_precedent.Enabled = True
                btn_eleve_premier.Enabled = True
            End If
            If lst_eleves.SelectedIndex >= lst_eleves.Items.Count - 1 Then
                btn_eleve_suivant.Enabled = False
                btn_eleve_dernier.Enabled = False
            ElseIf Not btn_eleve_suivant.Enabled Then
                btn_eleve_suivant.Enabled = True
                btn_eleve_dernier.Enabled = True
            End If
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurActivationBoutonsPrecedentSuivant"), ex.Message, "activer_boutons_precedent_suivant", Me.Name, True)
        End Try
    End Sub

    ''' <summary>
    ''' The demo build appends titre_version_demo to the application title; other builds show the
    ''' title alone.
    ''' </summary>
    Private Sub afficher_titre_par_defaut()
        Try
            If Not TrombinoCommun.Cl_Commun.infos_application.compile_version_demo Then
                Me.Text = TrombinoCommun.Cl_Commun.infos_application.titre_application
            Else
                Me.Text = TrombinoCommun.Cl_Commun.infos_application.titre_application & TrombinoCommun.Cl_Commun.titre_version_demo
            End If
        Catch ex As Exception
            TrombinoCommun.Cl_Fonctions.affiche_erreur(TrombinoCommun.Cl_Commun.langue.get_texte("erreurAffichageTitreDefaut"), ex.Message, "rempli_liste_classes", Me.Name, True)
        End Try
    End Sub

End Class
