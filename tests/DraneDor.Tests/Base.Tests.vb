Imports System.Reflection

''' <summary>
''' Base d'élèves : nouvelle base, ouverture et mise à jour du schéma, import de chaque format, transfert,
''' parcours des classes et élèves, statistiques ; le dialecte Jet du remplacement d'OleDb et les clés de tri
''' des chargements d'élèves.
''' </summary>
Public Class Base_Tests

#Region "Préparation"
    ''' <summary>
    ''' Resolved from the startup folder three levels up; GetFullPath folds the ".." segments so the
    ''' copies and reads below get a plain absolute path.
    ''' </summary>
    Private Shared ReadOnly donnees As String = Path.GetFullPath(Path.Combine(Application.StartupPath, "..", "..", "..", "donnees"))

    ''' <summary>
    ''' Every test that calls texte() must run this first: it replaces the shared configuration and
    ''' sets Cl_Commun.langue to French, which texte() and the programme's messages both read.
    ''' </summary>
    Private Shared Sub preparer()
        Outils.nouvelle_configuration()
        Cl_Commun.langue = New Cl_Langue("francais", Cl_Commun.infos_application.titre_application)
    End Sub

    ''' <summary>
    ''' Reads from whatever Cl_Commun.langue holds, so the text only matches the programme's
    ''' messages after preparer() has set French.
    ''' </summary>
    Private Shared Function texte(ByVal cle As String) As String
        Return Cl_Commun.langue.get_texte(cle)
    End Function

    ''' <summary>
    ''' Membre non public (contrôle du concepteur ou champ) d'une fenêtre
    ''' </summary>
    Private Shared Function membre(ByVal objet As Object, ByVal nom As String) As Object
        ' Public and NonPublic together, so designer controls (private fields) and properties are
        ' both reachable with the same call.
        Const drapeaux As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        Dim propriete As PropertyInfo = objet.GetType().GetProperty(nom, drapeaux)
        ' A property of that name is preferred; otherwise the field is read, and a name that is
        ' neither makes GetField return Nothing, so the call fails with a NullReferenceException.
        Return If(propriete IsNot Nothing, propriete.GetValue(objet), objet.GetType().GetField(nom, drapeaux).GetValue(objet))
    End Function

    Private Shared Sub appeler(ByVal objet As Object, ByVal methode As String, ParamArray ByVal parametres As Object())
        ' Only non-public instance methods are found; a public method name leaves GetMethod with
        ' Nothing. An exception inside the method comes back wrapped in a
        ' TargetInvocationException.
        objet.GetType().GetMethod(methode, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objet, parametres)
    End Sub

    ''' <summary>
    ''' Fichier > Nouveau / Importer : Form_importer, l'établissement saisi puis Enregistrer (cliqué après la
    ''' réponse, pour que les fenêtres qu'il ouvre soient vues à leur tour)
    ''' </summary>
    Private Shared Function importer(ByVal fichier As String, Optional ByRef textes As List(Of String) = Nothing) As DraneDor.Form_importer
        Dim fenetre As DraneDor.Form_importer = Nothing
        ' The form is built inside the lambda because its constructor already raises the import
        ' dialogs; executer_avec_dialogues answers them with saisir_etablissement and returns the
        ' texts it saw, handed back through the ByRef parameter.
        textes = Outils.executer_avec_dialogues(Sub() fenetre = New DraneDor.Form_importer(fichier, False, ""), AddressOf saisir_etablissement)
        Return fenetre
    End Function

    Private Shared Sub saisir_etablissement(ByVal dialogue As Form)
        Dim zones As List(Of TextBox) = dialogue.Controls.OfType(Of TextBox)().ToList()
        ' Only a dialog with exactly four text boxes is taken as the establishment entry; every
        ' other dialog (messages, confirmations) is simply closed.
        If zones.Count <> 4 Then
            dialogue.Close()
            Return
        End If
        ' Index 0 is the name and index 3 the code, in Controls order; the title check "- 0691234
        ' - Collège Test" in the first test depends on this pairing.
        zones(0).Text = "Collège Test"
        zones(3).Text = "0691234"
        ' Posting the click lets this handler return before Enregistrer runs.
        dialogue.BeginInvoke(New Action(AddressOf CType(dialogue.AcceptButton, Button).PerformClick))
    End Sub

    ''' <summary>
    ''' Fichier > Ouvrir : la première base de la liste du répertoire de travail
    ''' </summary>
    Private Shared Sub choisir_base(ByVal dialogue As Form)
        Dim liste As ListBox = dialogue.Controls.OfType(Of ListBox)().FirstOrDefault()
        ' Without a list box the dialog is not the base chooser and is closed; with an empty list,
        ' setting SelectedIndex to 0 would throw.
        If liste Is Nothing Then
            dialogue.Close()
            Return
        End If
        liste.SelectedIndex = 0
        dialogue.BeginInvoke(New Action(AddressOf CType(dialogue.AcceptButton, Button).PerformClick))
    End Sub

    Private Shared Function ouvrir(ByVal chemin As String) As DraneDor.Form_principale
        Dim frm As New DraneDor.Form_principale()
        ' Opening can raise dialogs, so it runs under executer_avec_dialogues even with no answer
        ' handler given.
        Outils.executer_avec_dialogues(Sub() frm.ouvrir_base_eleve(chemin, True))
        Return frm
    End Function

    ''' <summary>
    ''' Clic sur le bouton d'un Cl_Bouton (la fenêtre principale n'est pas affichée pendant les tests)
    ''' </summary>
    Private Shared Sub cliquer(ByVal bouton As Control)
        ' OnClick is protected, so it is reached by reflection on Button; the Cl_Bouton's first
        ' child must be that Button or Invoke fails on the target type.
        GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(bouton.Controls(0), {EventArgs.Empty})
    End Sub

    Private Shared Function valeur(ByVal requete As String) As Object
        Dim lecteur = Cl_Fonctions.ExecuterSQLRetour(Cl_Commun.base_eleve, requete, True)
        ' The result of Read is not checked: the query is expected to return at least one row, and
        ' only column 0 of the first row is kept.
        lecteur.Read()
        ' Assigning to the function name sets the return value; it is read before Close because
        ' the reader's values are gone afterwards.
        valeur = lecteur.Item(0)
        lecteur.Close()
    End Function

    Private Shared Function noms(ByVal eleves As Cl_Eleves) As String
        ' Comma-joined names in load order, so one string comparison checks a whole sort order.
        Return String.Join(",", eleves.Select(Function(e) e.nom))
    End Function
#End Region

    <Fact>
    Public Sub nouvelle_base_ouverte_avec_l_etablissement()
        preparer()
        ' An empty file name makes the import create an empty base from the establishment details
        ' alone.
        Dim fenetre As DraneDor.Form_importer = importer(String.Empty)
        Assert.True(fenetre.est_importation_ok())
        ' The base lands in a folder named after the establishment, under the working directory,
        ' with the same name plus .mdb.
        Assert.Equal(Cl_Commun.repertoire_travail & "Collège Test\Collège Test.mdb", fenetre.nom_nouvelle_base)
        Assert.True(Directory.Exists(Cl_Commun.repertoire_travail & "Collège Test" & Cl_Commun.repertoire_photos))
        Dim frm As DraneDor.Form_principale = ouvrir(fenetre.nom_nouvelle_base)
        Assert.EndsWith(" - 0691234 - Collège Test", frm.Text)
        Assert.True(membre(frm, "mnu_eleve").Enabled)
        Assert.True(membre(frm, "mnu_photos").Enabled)
        Assert.True(membre(frm, "mnu_options_statistiques").Enabled)
        ' A base with no student has no class to list.
        Assert.Equal(0, frm.get_objet_lst_classes().Items.Count)
        Outils.executer_avec_dialogues(Sub() frm.fermer_connexion_base_eleves())
        ' Closing must clear the shared connection, which the next test would otherwise find still
        ' set.
        Assert.Null(Cl_Commun.base_eleve)
    End Sub

    <Fact>
    Public Sub base_ancienne_ouverte_et_mise_a_jour()
        preparer()
        Dim chemin As String = Cl_Commun.repertoire_travail & "Ancienne\Ancienne.mdb"
        Directory.CreateDirectory(Path.GetDirectoryName(chemin))
        ' An empty file with the .mdb name is what ouvrir_connexion_access opens; the two tables
        ' below carry only the early columns, without code, particule, numero_photo or
        ' est_frere_soeur.
        Mono.Data.Sqlite.SqliteConnection.CreateFile(chemin)
        Dim connexion = Cl_Fonctions.ouvrir_connexion_access(chemin)
        Cl_Fonctions.ExecuterSQL(connexion, "CREATE TABLE eleves (num_auto COUNTER PRIMARY KEY, numero TEXT(50), nom TEXT(255), prenom TEXT(255), classe TEXT(255));")
        Cl_Fonctions.ExecuterSQL(connexion, "CREATE TABLE infos_etablissement (id COUNTER PRIMARY KEY, libelle TEXT(255), ville TEXT(255), annee_scolaire TEXT(50));")
        Cl_Fonctions.ExecuterSQL(connexion, "INSERT INTO infos_etablissement (libelle, ville, annee_scolaire) VALUES ('Ecole Ancienne', 'Metz', '2010-2011');")
        Cl_Fonctions.ExecuterSQL(connexion, "INSERT INTO eleves (numero, nom, prenom, classe) VALUES ('001', 'Arnaud', 'Paul', 'CM1');")
        connexion.Close()
        Dim frm As New DraneDor.Form_principale()
        ' Going through Form_ouvrir runs the schema update on open; choisir_base takes the first
        ' entry, which must be this base.
        Outils.executer_avec_dialogues(Sub() Call New DraneDor.Form_ouvrir(frm).ShowDialog(), AddressOf choisir_base)
        ' No code is stored, so the title ends with the name alone, unlike " - 0691234 - Collège
        ' Test" for a new base.
        Assert.EndsWith(" - Ecole Ancienne", frm.Text)
        Assert.Equal("CM1", frm.get_objet_lst_classes().Text)
        ' The added Oui/Non column reads False on the row that existed before the update.
        Assert.Equal(False, valeur("SELECT est_frere_soeur FROM eleves;"))
        ' particule and numero_photo now exist, and the old row has NULL in both.
        Assert.IsType(Of DBNull)(valeur("SELECT particule FROM eleves WHERE numero_photo IS NULL;"))
        ' The new code column accepts and returns text.
        Cl_Fonctions.ExecuterSQL(Cl_Commun.base_eleve, "UPDATE infos_etablissement SET code = '0671234';")
        Assert.Equal("0671234", valeur("SELECT code FROM infos_etablissement;"))
        Outils.executer_avec_dialogues(Sub() frm.fermer_connexion_base_eleves())
    End Sub

    <Theory>
    <InlineData("eleves.csv")>
    <InlineData("eleves.txt")>
    <InlineData("eleves.xlsx")>
    <InlineData("eleves.ods")>
    <InlineData("eleves.dbf")>
    Public Sub import_de_chaque_format(ByVal nom_fichier As String)
        preparer()
        Dim fichier As String = Path.Combine(Outils.nouveau_repertoire(), nom_fichier)
        ' The .txt case copies the .csv data under another extension, so the format is chosen by
        ' extension while the content stays the same.
        File.Copy(Path.Combine(donnees, nom_fichier.Replace(".txt", ".csv")), fichier)
        ' Set before the import, since the csv and txt readers split on it.
        Cl_Commun.separateur_csv = ";"
        Dim fenetre As DraneDor.Form_importer = importer(fichier)
        Assert.True(fenetre.est_importation_ok())
        Cl_Commun.base_eleve = Cl_Fonctions.ouvrir_connexion_access(fenetre.nom_nouvelle_base)
        Dim eleves As New Cl_Eleves
        ' Classes come back sorted, whatever their order in the file.
        Assert.Equal({"5B", "6A"}, eleves.GetClasses(Cl_Commun.base_eleve, Nothing))
        eleves.ChargerElevesClasse("6A", Cl_Commun.base_eleve, Cl_Eleve.champ.nom, Cl_Eleve.champ.prenom)
        ' Sorted by nom then prénom, with É ranked as E, so Élie falls between Dupont and Martin.
        Assert.Equal("Dupont,Élie,Martin", noms(eleves))
        ' Léa's numero keeps its leading zeros and the birth date comes back as dd/MM/yyyy text in
        ' every format.
        Assert.Equal({"Léa", "0012", "03/05/2014"}, {eleves(0).prenom, eleves(0).numero, eleves(0).date_naissance})
        ' Élie's numero must be exactly 14 digits.
        Assert.Matches("^\d{14}$", eleves(1).numero)
        eleves.ChargerElevesClasse("5B", Cl_Commun.base_eleve, Cl_Eleve.champ.nom, Cl_Eleve.champ.prenom)
        ' A prénom containing the separator itself comes back whole in all five formats.
        Assert.Equal("Jean; Paul", eleves(1).prenom)
        Cl_Commun.base_eleve.Close()
        ' Cleared after closing so later tests do not find a closed connection still set.
        Cl_Commun.base_eleve = Nothing
    End Sub

    <Fact>
    Public Sub fichier_sans_eleve_ou_colonnes_inconnues_sans_base()
        preparer()
        Dim repertoire As String = Outils.nouveau_repertoire()
        ' A header followed by a row of empty values: the header is recognised but no student is
        ' read.
        File.WriteAllText(Path.Combine(repertoire, "vide.csv"), "nom;prenom;classe" & vbLf & ";;" & vbLf)
        ' No header line, so the first row is read as column names, none of which are known.
        File.WriteAllText(Path.Combine(repertoire, "inconnu.csv"), "Dupont;Léa;6A" & vbLf & "Martin;Hugo;6A" & vbLf)
        Dim textes As List(Of String) = Nothing
        Assert.False(importer(Path.Combine(repertoire, "vide.csv"), textes).est_importation_ok())
        ' Each failure produces exactly one message and no establishment dialog.
        Assert.Single(textes)
        Assert.Contains(texte("importAucunEleve"), textes(0))
        Assert.False(importer(Path.Combine(repertoire, "inconnu.csv"), textes).est_importation_ok())
        Assert.Single(textes)
        ' The message is the opening error, a blank line, then the unknown-columns reason.
        Assert.Contains(texte("erreurOuvertureImportationBDDEleve") & vbCrLf & vbCrLf & texte("importColonnesInconnues"), textes(0))
        ' Neither failure may leave a base folder behind in the working directory.
        Assert.Empty(Directory.GetDirectories(Cl_Commun.repertoire_travail))
    End Sub

    <Fact>
    Public Sub parcours_des_classes_et_eleves_et_fenetre_des_suivants()
        preparer()
        Dim frm As DraneDor.Form_principale = ouvrir(importer(Path.Combine(donnees, "eleves.csv")).nom_nouvelle_base)
        ' Selecting 6A loads its students and selects the first one, which can raise dialogs.
        Outils.executer_avec_dialogues(Sub() frm.get_objet_lst_classes().SelectedValue = "6A")
        Dim lst_eleves As ComboBox = frm.get_objet_lst_eleves()
        Assert.Equal(3, lst_eleves.Items.Count)
        Assert.Equal({"Dupont", "Léa", "0012"}, {membre(frm, "lbl_nom").Text, membre(frm, "lbl_prenom").Text, membre(frm, "lbl_numero_eleve").Text})
        ' The following students are listed as "nom, prénom".
        Assert.Contains("Élie, Zoé", membre(frm, "lbl_eleves_suivants").Text)
        'fenêtre des élèves suivants, qui suit la sélection
        Dim suivants As New DraneDor.Form_eleves_suivants(frm)
        ' The main window keeps this field; setting it makes it update this instance instead of
        ' making its own.
        frm.GetType().GetField("frm_eleves_suivants", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, suivants)
        Outils.executer_avec_dialogues(Sub() appeler(frm, "afficher_eleves_suivants_nouvelle_fenetre"))
        Assert.True(suivants.Visible)
        Dim boutons As String() = {"btn_eleve_premier", "btn_eleve_precedent", "btn_eleve_suivant", "btn_eleve_dernier"}
        Dim actifs = Function() boutons.Select(Function(b) CType(membre(frm, b), Control).Enabled).ToArray()
        ' On the first student, first and previous are disabled.
        Assert.Equal({False, False, True, True}, actifs())
        ' PageDown moves one student forward, as the next button does.
        Outils.executer_avec_dialogues(Sub() appeler(frm, "touches_raccourci", New KeyEventArgs(Keys.PageDown)))
        Assert.Equal("Élie", membre(frm, "lbl_nom").Text)
        ' The separate window follows the new selection.
        Assert.StartsWith("Martin, Hugo", membre(suivants, "lbl_eleves_suivants").Text)
        Outils.executer_avec_dialogues(Sub() cliquer(membre(frm, "btn_eleve_dernier")))
        Assert.Equal("Martin", membre(frm, "lbl_nom").Text)
        ' On the last student only first and previous stay enabled.
        Assert.Equal({True, True, False, False}, actifs())
        ' After the last student there is no one left to list, so the label is empty.
        Assert.Equal("", membre(suivants, "lbl_eleves_suivants").Text)
        Outils.executer_avec_dialogues(Sub() appeler(frm, "touches_raccourci", New KeyEventArgs(Keys.PageUp)))
        ' PageUp then first: both must reach Dupont again.
        Outils.executer_avec_dialogues(Sub() cliquer(membre(frm, "btn_eleve_premier")))
        Assert.Equal("Dupont", membre(frm, "lbl_nom").Text)
        suivants.Close()
        Outils.executer_avec_dialogues(Sub() frm.fermer_connexion_base_eleves())
    End Sub

    ''' <summary>
    ''' Shared because the dialog handlers only receive the form; set before each transfer.
    ''' </summary>
    Private Shared destination_transfert As String

    Private Shared Sub preparer_transfert(ByVal dialogue As Form)
        membre(dialogue, "txt_repertoire").Text = destination_transfert
        ' Only the normal photos box is ticked here.
        membre(dialogue, "coch_photos_normales").Checked = True
    End Sub

    Private Shared Sub lancer_transfert(ByVal dialogue As Form)
        If TypeOf dialogue Is DraneDor.Form_transferer Then
            preparer_transfert(dialogue)
            ' The private transferer starts the copy; any other dialog, such as the end message,
            ' is closed.
            appeler(dialogue, "transferer")
        Else
            dialogue.Close()
        End If
    End Sub

    <Fact>
    Public Sub transfert_copie_la_base_et_les_photos_puis_refuse_une_destination_existante()
        preparer()
        Dim frm As DraneDor.Form_principale = ouvrir(importer(Path.Combine(donnees, "eleves.csv")).nom_nouvelle_base)
        For Each suffixe As String In {"_normale", "_reduite"}
            ' Two files for student 0012, normal and reduced, in the open base's photos folder.
            File.WriteAllText(Cl_InfosApplication.repertoire_en_cours & Cl_Commun.repertoire_photos & "0012-1" & suffixe & Cl_Commun.extension_photos, "photo")
        Next
        destination_transfert = Outils.nouveau_repertoire()
        'le transfert sur son fil : le message de fin est affiché sur celui de la fenêtre
        Dim textes As List(Of String) = Outils.executer_avec_dialogues(Sub() Call New DraneDor.Form_transferer().ShowDialog(), AddressOf lancer_transfert)
        ' The end message is the second text collected.
        Assert.Contains(texte("transfertTermine"), textes(1))
        Dim copie As String = Path.Combine(destination_transfert, "Collège Test")
        ' The copy is made in a folder named after the establishment inside the destination.
        Assert.True(File.Exists(Path.Combine(copie, "Collège Test.mdb")))
        ' Both files written above end up in the copy's photos folder.
        Assert.Equal(2, Directory.GetFiles(Path.Combine(copie, "photos")).Length)
        'une destination qui existe déjà est refusée
        Dim transfert As New DraneDor.Form_transferer()
        ' Reading Handle creates the window handle that calls back to the form's thread need,
        ' although the form is never shown.
        Dim poignee As IntPtr = transfert.Handle
        preparer_transfert(transfert)
        ' Same destination as before, which now holds "Collège Test", so the thread refuses with a
        ' single message and copies nothing.
        textes = Outils.executer_avec_dialogues(Sub() appeler(transfert, "transferer_thread"))
        Assert.Contains(texte("existeDejaRepertoireNonExistant"), textes.Single())
        transfert.Dispose()
        'sans nom d'établissement, le nom par défaut ; la fenêtre fermée pendant la copie, la copie s'achève
        Cl_Fonctions.ExecuterSQL(Cl_Commun.base_eleve, "UPDATE infos_etablissement SET libelle = NULL;")
        For i As Integer = 1 To 200
            ' New Byte(20000) holds 20001 bytes; 200 such files keep the copy running after its
            ' window is closed.
            File.WriteAllBytes(Cl_InfosApplication.repertoire_en_cours & Cl_Commun.repertoire_photos & i & "-1_normale" & Cl_Commun.extension_photos, New Byte(20000) {})
        Next
        Dim fenetre_principale As New Form With {.ShowInTaskbar = False}
        ' Shown for the length of the copy and closed once the copy is over.
        fenetre_principale.Show()
        Dim copie_finie As Boolean = False
        textes = Outils.executer_avec_dialogues(Sub()
                                                    Call New DraneDor.Form_transferer().ShowDialog()
                                                    ' Messages are pumped for up to 20 s so the copy
                                                    ' thread can report back on this thread.
                                                    Dim fin As Date = Now.AddSeconds(20)
                                                    While Now < fin
                                                        ' Once the end message has been seen, the wait is
                                                        ' cut to at most one more second; the check only
                                                        ' ever shortens the deadline.
                                                        If copie_finie AndAlso fin > Now.AddSeconds(1) Then fin = Now.AddSeconds(1)
                                                        Application.DoEvents()
                                                        Threading.Thread.Sleep(20)
                                                    End While
                                                End Sub, Sub(dialogue As Form)
                                                             ' The transfer form is filled, started and closed at
                                                             ' once, so the copy continues without its window;
                                                             ' any other dialog is taken as the end message.
                                                             If TypeOf dialogue Is DraneDor.Form_transferer Then
                                                                 lancer_transfert(dialogue)
                                                                 dialogue.Close()
                                                             Else
                                                                 copie_finie = True
                                                                 dialogue.Close()
                                                             End If
                                                         End Sub)
        fenetre_principale.Close()
        Assert.Contains(texte("transfertTermine"), textes.Last())
        ' 202 = the 200 files just written plus the two photos of student 0012.
        Assert.Equal(202, Directory.GetFiles(Path.Combine(destination_transfert, Cl_Fonctions.enlever_caracteres_speciaux(texte("etablissementScolaire")), "photos")).Length)
        Outils.executer_avec_dialogues(Sub() frm.fermer_connexion_base_eleves())
    End Sub

    <Fact>
    Public Sub statistiques_etablissement_classes_eleves()
        preparer()
        Dim frm As DraneDor.Form_principale = ouvrir(importer(Path.Combine(donnees, "eleves.csv")).nom_nouvelle_base)
        Dim lus As String() = Nothing
        Outils.executer_avec_dialogues(Sub() Call New DraneDor.Form_stats().ShowDialog(),
                                       Sub(dialogue As Form)
                                           ' The labels are read while the dialog is open, then it
                                           ' is closed so ShowDialog returns.
                                           lus = {membre(dialogue, "lbl_structure").Text, membre(dialogue, "lbl_nb_classes").Text, membre(dialogue, "lbl_nb_eleves").Text}
                                           dialogue.Close()
                                       End Sub)
        ' Name, 2 classes (5B and 6A) and 6 students from eleves.csv.
        Assert.Equal({"Collège Test", "2", "6"}, lus)
        Outils.executer_avec_dialogues(Sub() frm.fermer_connexion_base_eleves())
    End Sub

    <Fact>
    Public Sub dialecte_jet_du_remplacement_d_oledb()
        ' Built directly, without preparer(), so no dialog text is needed.
        Outils.nouvelle_base("Collège", "Lyon", "2025-2026", "0671234")
        For Each ligne As String In {"Zoé;6A", "élodie;6a", "Eric;5B", "adam;"}
            Dim t As String() = ligne.Split(";"c)
            ' adam has an empty class and is the only student flagged as brother or sister.
            Call New Cl_Eleve With {.nom = t(0), .classe = t(1), .est_frere_soeur = t(0) = "adam"}.Inserer()
        Next
        'TOP n, CStr(), UNION et chaîne "" : les requêtes du programme telles quelles
        Assert.Equal("Toutes", valeur("SELECT ""Toutes"" as classe FROM (SELECT TOP 1 classe as laclasse FROM eleves) ORDER BY laclasse;"))
        ' 3 distinct values: 6A and 6a count once, plus 5B and adam's missing class.
        Assert.Equal(3L, valeur("SELECT COUNT(*) as nombre_classes FROM (SELECT DISTINCT CStr(classe) FROM eleves);"))
        ' adam's missing class is stored as NULL, so the union supplies "" and it sorts first.
        Assert.Equal("", valeur("SELECT DISTINCT classe FROM eleves WHERE classe IS NOT NULL UNION SELECT DISTINCT """" FROM eleves WHERE classe IS NULL ORDER BY classe;"))
        'textes comparés sans la casse, lettres accentuées rangées avec leur lettre
        Assert.Equal(2L, valeur("SELECT COUNT(*) as nb_classes FROM eleves WHERE classe = '6A';"))
        Dim eleves As New Cl_Eleves
        eleves.ChargerElevesClasses(New List(Of String), Cl_Commun.base_eleve, Cl_Eleve.champ.nom, Cl_Eleve.champ.AUCUN, Cl_Eleve.champ.AUCUN)
        ' Case is ignored and é ranks with e: adam, élodie (l before r), Eric, Zoé.
        Assert.Equal("adam,élodie,Eric,Zoé", noms(eleves))
        'Mémo garde les zéros, Oui/Non se relit en booléen, NuméroAuto ne reprend pas un numéro supprimé
        Assert.Equal("0671234", valeur("SELECT code FROM infos_etablissement;"))
        ' 'ADAM' finds adam regardless of case, and the flag reads back as True.
        Assert.Equal(True, valeur("SELECT est_frere_soeur FROM eleves WHERE nom = 'ADAM';"))
        ' The four inserts got num_auto 1 to 4; deleting 4, the last one, must not free it.
        Cl_Fonctions.ExecuterSQL(Cl_Commun.base_eleve, "DELETE FROM eleves WHERE num_auto = 4;")
        Dim nouvel_eleve As New Cl_Eleve With {.nom = "Bob"}
        nouvel_eleve.Inserer()
        ' The next insert takes 5, not the deleted 4.
        Assert.Equal(5L, nouvel_eleve.num_auto)
        Cl_Commun.base_eleve.Close()
        Cl_Commun.base_eleve = Nothing
    End Sub

    <Fact>
    Public Sub cles_de_tri_et_classes_des_chargements()
        Outils.nouvelle_base("Collège", "Lyon", "2025-2026", "")
        For Each ligne As String In {"Petit;Luc;6A", "Martin;Anne;5B", "Martin;Anne;6A", "Eleve;01;6A", "Eleve;02;6A", "Sans;Classe;"}
            Dim t As String() = ligne.Split(";"c)
            Call New Cl_Eleve With {.nom = t(0), .prenom = t(1), .classe = t(2)}.Inserer()
        Next
        Dim eleves As New Cl_Eleves
        ' Students without a class appear as Cl_Eleve.pas_de_classe, placed before 5B and 6A.
        Assert.Equal({Cl_Eleve.pas_de_classe, "5B", "6A"}, eleves.GetClasses(Cl_Commun.base_eleve, Nothing))
        'liste vide : toutes les classes ; classe puis nom ; un champ sans colonne ne trie pas
        eleves.ChargerElevesClasses(New List(Of String), Cl_Commun.base_eleve, Cl_Eleve.champ.classe, Cl_Eleve.champ.nom, Cl_Eleve.champ.prenom)
        ' Sans (no class) first, then 5B Martin, then 6A by nom and prénom: Eleve 01, Eleve 02,
        ' Martin, Petit.
        Assert.Equal("Sans,Martin,Eleve,Eleve,Martin,Petit", noms(eleves))
        eleves.ChargerElevesClasses(New List(Of String) From {"6A", Cl_Eleve.pas_de_classe}, Cl_Commun.base_eleve, Cl_Eleve.champ.plage_matin, Cl_Eleve.champ.prenom, Cl_Eleve.champ.AUCUN)
        ' 6A plus the classless student; plage_matin has no column so it does not sort, leaving
        ' prénom order: 01, 02, Anne, Classe, Luc.
        Assert.Equal("Eleve,Eleve,Martin,Sans,Petit", noms(eleves))
        eleves.ChargerElevesHomonymes(Cl_Commun.base_eleve, Cl_Eleve.champ.nom, Cl_Eleve.champ.prenom, Cl_Eleve.champ.classe, Cl_Eleve.champ.AUCUN)
        ' Only Martin Anne shares both nom and prénom, so the two Martins come back, sorted by
        ' class; Eleve 01 and 02 differ by prénom.
        Assert.Equal({"5B", "6A"}, eleves.Select(Function(e) e.classe))
        ' Eleve 01 and 02 exist in 6A, so the next generic number is 03, kept to two digits.
        Assert.Equal("03", Cl_Eleves.get_prochain_numero_eleve_generique("6A", "Eleve"))
        Cl_Commun.base_eleve.Close()
        Cl_Commun.base_eleve = Nothing
    End Sub

End Class
