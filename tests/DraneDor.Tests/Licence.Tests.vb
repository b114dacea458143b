Imports System.Reflection

''' <summary>
''' Groupes de licence : la version de démonstration n'en accorde aucun ; les travaux des groupes
''' sont appelés derrière la vérification, par les méthodes du programme que le contrôle garde.
''' </summary>
Public Class Licence_Tests

#Region "Préparation"
    ''' <summary>
    ''' Covers private and public instance members, so the tests can reach the forms' private
    ''' methods, fields and properties through reflection.
    ''' </summary>
    Private Const drapeaux As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ''' <summary>
    ''' Elèves de la base de test : 3A (DURAND Alice INE1, MARTIN Bruno), 4B (BERNARD Hugo)
    ''' </summary>
    Private Shared Function eleves_base() As IEnumerable(Of Cl_Eleve)
        ' Each line is class|number|name|first name|INE; the trailing bar gives an empty fifth
        ' field, so only DURAND has an INE, and every student gets the same two towns.
        Return From ligne In {"3A|1001|DURAND|Alice|INE1", "3A|1002|MARTIN|Bruno|", "4B|2001|BERNARD|Hugo|"} Let champs = ligne.Split("|"c)
               Select New Cl_Eleve With {.classe = champs(0), .numero = champs(1), .nom = champs(2), .prenom = champs(3), .numero_ine = champs(4), .ville_origine = "Origine", .ville_responsable_legal = "Strasbourg"}
    End Function

    ''' <summary>
    ''' Photo index de l'élève (normale et réduite), octets distincts par index
    ''' </summary>
    Private Shared Sub ecrire_photo(ByVal eleve As Cl_Eleve, ByVal index As Integer)
        For Each type_photo As Cl_Commun.TypePhoto In {Cl_Commun.TypePhoto.grand, Cl_Commun.TypePhoto.reduit}
            ' Writes the index and the photo type as the file's two bytes, so a copy can be traced
            ' back to its source, e.g. reading {1, reduit} proves the reduced photo 1 was used.
            File.WriteAllBytes(eleve.get_chemin_photo(type_photo, index), {CByte(index), CByte(type_photo)})
        Next
    End Sub

    Private Shared Function appeler(ByVal objet As Object, ByVal methode As String, Optional ByVal repondre As Action(Of Form) = Nothing, Optional ByVal parametres As Object() = Nothing) As List(Of String)
        ' The method is always looked up on Form_principale, whatever objet is; with parametres
        ' Nothing it is invoked with no arguments, and its exceptions come back wrapped by Invoke.
        Return Outils.executer_avec_dialogues(Sub() GetType(DraneDor.Form_principale).GetMethod(methode, drapeaux).Invoke(objet, parametres), repondre)
    End Function

    ''' <summary>
    ''' Export du groupe : la fenêtre de dossier est validée sur dossier, les autres fermées
    ''' </summary>
    Private Shared Function exporter(ByVal fenetre As DraneDor.Form_principale, ByVal methode As String, ByVal dossier As String) As List(Of String)
        ' Presets the folder dialog's path through its private property, so the export writes into
        ' dossier when the dialog is validated.
        DirectCast(GetType(DraneDor.Form_principale).GetProperty("dlg_repertoire_photos", drapeaux).GetValue(fenetre), FolderBrowserDialog).SelectedPath = dossier
        ' A modal that contains a TreeView is taken to be the folder picker and validated with OK;
        ' every other modal is closed.
        Return appeler(fenetre, methode, Sub(f As Form) If Outils.tous_controles(f).OfType(Of TreeView)().Any() Then Outils.cliquer("OK")(f) Else f.Close())
    End Function

    Private Shared Function champ_export(ByVal fenetre As DraneDor.Form_principale) As FieldInfo
        ' The private field read here is Nothing unless a permanent export form has been stored,
        ' as in export_permanent.
        Return GetType(DraneDor.Form_principale).GetField("frm_export_permanent", drapeaux)
    End Function

    ''' <summary>
    ''' La fenêtre d'export permanent telle que charger_formulaire_specifique la prépare
    ''' </summary>
    Private Shared Function export_permanent(ByVal fenetre As DraneDor.Form_principale) As Form_exporter_photos
        ' Repeats the set-up steps in order: load, tick the current student, enable all classes,
        ' then store the form in the field so the program's guarded paths find it.
        Dim frm As New Form_exporter_photos(fenetre, Cl_Commun.infos_application)
        frm.charger_formulaire()
        frm.cocher_eleve_en_cours()
        frm.active_coche_toutes_les_classes(True)
        champ_export(fenetre).SetValue(fenetre, frm)
        Return frm
    End Function

    ''' <summary>
    ''' L'appel des blocs gardés pour l'élève et la classe sélectionnés
    ''' </summary>
    Private Shared Sub exporter_permanent(ByVal fenetre As DraneDor.Form_principale, ByVal frm As Form_exporter_photos)
        ' The selected list values are turned into strings, so a list with no selection throws
        ' here; the export targets the permanent export folder under the current base folder.
        frm.exporter_photos_format(DraneDor.Cl_Commun.format_export_permanent, Cl_InfosApplication.repertoire_en_cours & Cl_InfosApplication.repertoire_photos_export_permanent, True, fenetre.get_objet_lst_eleves().SelectedValue.ToString(), fenetre.get_objet_lst_classes().SelectedValue.ToString(), DraneDor.Cl_Commun.creer_sous_repertoire_export_permanent, True)
    End Sub

    Private Shared Function exporte(ByVal classe As String, ByVal nom As String) As String
        ' Expected file of a permanent export, e.g. ("3A", "MARTIN Bruno-2") gives <base
        ' folder>/export_permanent/3A/MARTIN Bruno-2.jpg.
        Return Path.Combine(Cl_InfosApplication.repertoire_en_cours, "export_permanent", classe, nom & ".jpg")
    End Function

    Private Shared Sub fermer(ByVal fenetre As DraneDor.Form_principale)
        ' Closes the database connection, then only hides the window, as MiseAJour_Tests does
        ' because closing it ends the process.
        fenetre.fermer_connexion_base_eleves()
        fenetre.Hide()
    End Sub
#End Region

    <Fact>
    Public Sub demo_n_accorde_aucun_groupe()
        ' A fresh Cl_Commun is in demo mode, so no group may be granted.
        Cl_Commun.infos_application = New DraneDor.Cl_Commun
        Assert.True(Cl_Commun.infos_application.est_demo)
        ' Checks every value of the groups enum, so a group added later is covered too.
        For Each groupe As Cl_Specifique.groupes In [Enum].GetValues(GetType(Cl_Specifique.groupes))
            Assert.False(Cl_Specifique.licence_appartient_groupe(groupe))
        Next
    End Sub

    <Fact>
    Public Sub demo_sans_bouton_ni_chemin_de_groupe()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        ' The three group buttons must stay hidden in demo mode.
        For Each nom As String In {"btn_frere_soeur", "btn_export_image92_ecole", "btn_export_image92_labo"}
            Assert.False(fenetre.Controls.Find(nom, True)(0).Visible)
        Next
        Assert.Null(champ_export(fenetre).GetValue(fenetre))
        Dim eleve As Cl_Eleve = Outils.selectionner(fenetre, "3A", 0)
        ecrire_photo(eleve, 1)
        ' Index -1 gives the nominative photo path; the file is created so the test can check it
        ' is neither moved nor deleted.
        Dim nominative As String = eleve.get_chemin_photo_nominative(-1)
        Cl_Fonctions.creer_repertoire(eleve.repertoire_photo_nominative)
        File.WriteAllBytes(nominative, {1})
        ' Sans frm_export_permanent, un chemin de groupe lèverait une erreur affichée
        Dim textes As List(Of String) = appeler(fenetre, "placer_photo_eleve_absent")
        ' Runs the removal of all photos with its argument set to False, still with every dialog
        ' captured.
        textes.AddRange(appeler(fenetre, "supprimer_toutes_photos_eleve", Nothing, {False}))
        Dim modifier As New DraneDor.Form_modifier(eleve, fenetre)
        Outils.executer_avec_dialogues(Sub() modifier.Show())
        modifier.Controls.Find("txt_nom", True)(0).Text = "DUPONT"
        ' Saves the change of name to DUPONT by invoking the private modifier_eleve method.
        textes.AddRange(Outils.executer_avec_dialogues(Sub() GetType(DraneDor.Form_modifier).GetMethod("modifier_eleve", drapeaux).Invoke(modifier, Nothing)))
        ' No modal appeared during the three actions, so none of them showed an error.
        Assert.Empty(textes)
        Assert.False(Directory.Exists(Path.Combine(Cl_InfosApplication.repertoire_en_cours, "export_permanent")))
        Assert.True(File.Exists(nominative))
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub frere_soeur_copie_puis_suppression()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim eleve As Cl_Eleve = Outils.selectionner(fenetre, "3A", 0)
        ' Forces the button visible, since demo mode hides it.
        fenetre.Controls.Find("btn_frere_soeur", True)(0).Visible = True
        ' First call adds a copy of the student to the class, so the list grows from 2 to 3.
        appeler(fenetre, "creer_frere_soeur")
        Assert.Equal(3, fenetre.get_objet_lst_eleves().Items.Count)
        ' row(3) holds the Cl_Eleve of the selected entry, and the new copy is the one selected.
        Dim copie As Cl_Eleve = DirectCast(fenetre.get_objet_lst_eleves().SelectedItem.row(3), Cl_Eleve)
        Assert.True(copie.est_frere_soeur)
        ' The copy keeps name, first name, INE and guardian town but gets its own number.
        Assert.Equal("DURAND Alice INE1 Strasbourg", copie.nom & " " & copie.prenom & " " & copie.numero_ine & " " & copie.ville_responsable_legal)
        Assert.NotEqual(eleve.numero, copie.numero)
        Assert.Equal(Color.GreenYellow, fenetre.Controls.Find("btn_frere_soeur", True)(0).BackColor)
        ' Second call with the answer Yes removes the copy, bringing the list back to 2.
        appeler(fenetre, "creer_frere_soeur", Outils.cliquer("Yes"))
        Assert.Equal(2, fenetre.get_objet_lst_eleves().Items.Count)
        Assert.DoesNotContain(fenetre.get_objet_lst_eleves().Items.Cast(Of Object)(), Function(e) DirectCast(e.row(3), Cl_Eleve).est_frere_soeur)
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub export_ecole_alphabetique_par_classe_et_ine()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        ' Only the first student of each class gets a photo, so MARTIN, who has none, must not
        ' appear in the export.
        ecrire_photo(Outils.selectionner(fenetre, "3A", 0), 1)
        ecrire_photo(Outils.selectionner(fenetre, "4B", 0), 1)
        Dim dossier As String = Outils.nouveau_repertoire()
        Dim textes As List(Of String) = exporter(fenetre, "exporter_photos_image92_ecole", dossier)
        Assert.Contains("Exportation terminée", String.Join(" ", textes))
        ' Five files: the alphabetical and per-class copies for the two students with photos, plus
        ' an INE-named copy only for DURAND, the only one with an INE; the ordinal sort fixes the
        ' order, and the expected paths use '/', as on a platform where that is the separator.
        Assert.Equal({"0671234-EXPORT-ALPHABETIQUE/BERNARD Hugo.jpg", "0671234-EXPORT-ALPHABETIQUE/DURAND Alice.jpg",
                      "0671234-EXPORT-PAR-CLASSE/3A/DURAND Alice.jpg", "0671234-EXPORT-PAR-CLASSE/4B/BERNARD Hugo.jpg",
                      "0671234-NUMERO-GESTION-ELEVE/INE1.jpg"},
                     Directory.GetFiles(dossier, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(dossier.Length + 1)).OrderBy(Function(f) f, StringComparer.Ordinal))
        ' The INE copy is built from the reduced photo, not the normal one.
        Assert.Equal({CByte(1), CByte(Cl_Commun.TypePhoto.reduit)}, File.ReadAllBytes(Path.Combine(dossier, "0671234-NUMERO-GESTION-ELEVE", "INE1.jpg")))
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub export_labo_et_copie_du_trombino()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim eleve As Cl_Eleve = Outils.selectionner(fenetre, "3A", 0)
        ecrire_photo(eleve, 1)
        ' Two photos give two lab files: the first has no suffix and the second is suffixed -2.
        ecrire_photo(eleve, 2)
        Dim dossier As String = Outils.nouveau_repertoire()
        Assert.Contains("Exportation terminée", String.Join(" ", exporter(fenetre, "exporter_photos_image92_labo", dossier)))
        Assert.Equal({"3A-DURAND Alice-2.jpg", "3A-DURAND Alice.jpg"}, Directory.GetFiles(Path.Combine(dossier, "0671234-EXPORT-LABO")).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal))
        Dim copie As String = Path.Combine(dossier, "0671234-COPIE-TROMBINO")
        Assert.True(File.Exists(Path.Combine(copie, "eleves.mdb")))
        ' The copied photos folder holds 4 files: 2 photos, each in the normal and reduced type.
        Assert.Equal(4, Directory.GetFiles(Path.Combine(copie, "photos")).Length)
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub nouvelle_photo_exportee_dans_l_export_permanent()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        ' Index 1 in 3A, sorted by name, is MARTIN Bruno.
        Dim eleve As Cl_Eleve = Outils.selectionner(fenetre, "3A", 1)
        Dim frm As Form_exporter_photos = export_permanent(fenetre)
        ecrire_photo(eleve, 1)
        ' Exports after each new photo, so photo 1 is exported twice.
        exporter_permanent(fenetre, frm)
        ecrire_photo(eleve, 2)
        exporter_permanent(fenetre, frm)
        ' The second export adds photo 2 under the -2 suffix, from the normal photo.
        Assert.Equal({CByte(2), CByte(Cl_Commun.TypePhoto.grand)}, File.ReadAllBytes(exporte("3A", "MARTIN Bruno-2")))
        Assert.True(File.Exists(exporte("3A", "MARTIN Bruno")))
        ' Exactly two files exist, so exporting photo 1 again does not create a second copy.
        Assert.Equal(2, Directory.GetFiles(Path.Combine(Cl_InfosApplication.repertoire_en_cours, "export_permanent"), "*", SearchOption.AllDirectories).Length)
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub absent_exporte_dans_l_export_permanent()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Outils.selectionner(fenetre, "4B", 0)
        Dim frm As Form_exporter_photos = export_permanent(fenetre)
        appeler(fenetre, "placer_photo_eleve_absent")
        exporter_permanent(fenetre, frm)
        ' The exported file must have the same bytes as the shared absent-student picture.
        Assert.Equal(File.ReadAllBytes(DraneDor.Cl_Commun.photo_eleve_absent), File.ReadAllBytes(exporte("4B", "BERNARD Hugo")))
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub suppression_des_photos_repercutee_dans_l_export()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim eleve As Cl_Eleve = Outils.selectionner(fenetre, "3A", 0)
        Dim frm As Form_exporter_photos = export_permanent(fenetre)
        ' Three photos are exported as "DURAND Alice", "-2" and "-3".
        For i As Integer = 1 To 3
            ecrire_photo(eleve, i)
        Next
        exporter_permanent(fenetre, frm)
        ' Une photo, puis toutes : photos 1 à nb_photos
        frm.supprimer_photos_draratro(eleve, 2)
        ' Deletes photo 2 in the program as well; afterwards the -2 export is gone but -3 is kept,
        ' so export files are not renumbered.
        appeler(fenetre, "supprimer_photo_eleve_delegate", Nothing, {2, False})
        Assert.False(File.Exists(exporte("3A", "DURAND Alice-2")))
        Assert.True(File.Exists(exporte("3A", "DURAND Alice-3")))
        ' The bound is read once, after the deletion; with fewer photos left than three, the -3
        ' export is never removed, as the assertions below show.
        For i As Integer = 1 To eleve.get_nb_photos(Cl_Commun.TypePhoto.ELEVE)
            frm.supprimer_photos_draratro(eleve, i)
        Next
        Assert.False(File.Exists(exporte("3A", "DURAND Alice")))
        Assert.True(File.Exists(exporte("3A", "DURAND Alice-3")))
        fermer(fenetre)
    End Sub

    <Fact>
    Public Sub modification_deplace_la_photo_nominative()
        Dim fenetre As DraneDor.Form_principale = Outils.ouvrir_principale(eleves_base())
        Dim eleve As Cl_Eleve = Outils.selectionner(fenetre, "3A", 1)
        ' The nominative path is taken before the change, while the student is still MARTIN in 3A.
        Dim ancienne As String = eleve.get_chemin_photo_nominative(-1)
        Cl_Fonctions.creer_repertoire(eleve.repertoire_photo_nominative)
        File.WriteAllBytes(ancienne, {7})
        Dim modifier As New DraneDor.Form_modifier(eleve, fenetre)
        Outils.executer_avec_dialogues(Sub() modifier.Show())
        modifier.Controls.Find("txt_nom", True)(0).Text = "MARTINEZ"
        modifier.Controls.Find("lst_classes", True)(0).Text = "4B"
        ' Saves the new name and class through the private modifier_eleve method.
        Outils.executer_avec_dialogues(Sub() GetType(DraneDor.Form_modifier).GetMethod("modifier_eleve", drapeaux).Invoke(modifier, Nothing))
        ' Le bloc gardé de modifier_eleve : l'élève d'avant et l'élève enregistré
        Dim modifie As New Cl_Eleve
        ' Reloads the student from the base by number 1002, so the path reflects the saved name
        ' and class.
        modifie.Charger("1002", Cl_Commun.base_eleve)
        Dim nouvelle As String = modifie.get_chemin_photo_nominative(-1)
        ' Only the backslashes of the loaded path are turned into '/' before comparing, e.g.
        ' giving nominatives/4B/MARTINEZ Bruno.jpg under the base folder.
        Assert.Equal(Path.Combine(Cl_InfosApplication.repertoire_en_cours, "nominatives", "4B", "MARTINEZ Bruno.jpg"), nouvelle.Replace("\", "/"))
        ' Copies to the new place and then deletes the old file, only when the old file exists and
        ' the path has changed.
        If File.Exists(ancienne) And ancienne <> nouvelle Then
            If Directory.Exists(modifie.repertoire_photo_nominative) = False Then Directory.CreateDirectory(modifie.repertoire_photo_nominative)
            File.Copy(ancienne, nouvelle)
            File.Delete(ancienne)
        End If
        Assert.Equal({CByte(7)}, File.ReadAllBytes(nouvelle))
        Assert.False(File.Exists(ancienne))
        fermer(fenetre)
    End Sub

End Class
