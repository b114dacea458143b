' Tests the student-record features from end to end. Each test builds a new database with four
' people in three classes and opens Form_principale or a dialog on it. It then acts through public
' methods, named controls or private methods called by reflection, and reads the database back
' with SQL. Dialogs go through Outils.executer_avec_dialogues, which returns their texts and can
' take a responder that clicks a button (Outils.cliquer) or fills in a window. The assertions
' check both the stored rows and the class and student selected in the main window afterwards.
' Several columns are joined with || or group_concat so that one string comparison covers them.
Imports System.Reflection

''' <summary>
''' Fiches des élèves : rechercher, ajouter, ajout rapide, ajouter une classe, modifier, renommer une classe,
''' supprimer, exporter la liste, établissement, numéros de photos
''' </summary>
Public Class Fiches_Tests

#Region "Préparation"
    ''' <summary>
    ''' Base neuve ouverte : 6A (Dupont Jean, Durand Marie), 5B (Bernard Luc), Personnels (Moreau Zoé)
    ''' </summary>
    Private Shared Function nouvelle_base() As String
        ' These four values come back in Form_etablissement's text boxes in the establishment
        ' test.
        Dim chemin As String = Outils.nouvelle_base("Collège Test", "Lyon", "2025-2026", "0691234")
        ' The insertion order sets num_auto: Dupont, Durand, Bernard, Moreau. The photo-number
        ' test lists results in that order.
        For Each ligne As String In {"Dupont;Jean;6A", "Durand;Marie;6A", "Bernard;Luc;5B", "Moreau;Zoé;Personnels"}
            Dim t As String() = ligne.Split(";"c)
            ' Call New ... .Inserer() runs Inserer on a new object without keeping it in a
            ' variable.
            Call New Cl_Eleve With {.nom = t(0), .prenom = t(1), .classe = t(2), .numero = Cl_Fonctions.generer_numero_eleve()}.Inserer()
        Next
        Return chemin
    End Function

    ''' <summary>
    ''' Fenêtre principale sur la base ouverte, ses listes remplies
    ''' </summary>
    Private Shared Function fenetre_principale() As DraneDor.Form_principale
        Dim frm As New DraneDor.Form_principale()
        Outils.executer_avec_dialogues(Sub() frm.remplir_liste_classes())
        Return frm
    End Function

    Private Shared Sub choisir_classe(ByVal frm As DraneDor.Form_principale, ByVal classe As String)
        ' Classes are chosen by name, which is the class list's SelectedValue, as the search test
        ' also asserts.
        Outils.executer_avec_dialogues(Sub() frm.get_objet_lst_classes().SelectedValue = classe)
    End Sub

    Private Shared Function appeler(ByVal objet As Object, ByVal methode As String, Optional ByVal repondre As Action(Of Form) = Nothing) As List(Of String)
        ' The private method is found by name and called with no arguments. repondre is passed on
        ' so that dialogs opened during the call can be answered.
        Return Outils.executer_avec_dialogues(Sub() objet.GetType().GetMethod(methode, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(objet, Nothing), repondre)
    End Function

    Private Shared Function valeur(ByVal requete As String) As String
        Dim lecteur = Cl_Fonctions.ExecuterSQLRetour(Cl_Commun.base_eleve, requete, True)
        lecteur.Read()
        ' Gives the first column of the first row as text. Convert.ToString turns a DBNull into an
        ' empty string. The value is assigned to the function name, and the reader is closed
        ' before returning.
        valeur = Convert.ToString(lecteur.Item(0))
        lecteur.Close()
    End Function

    Private Shared Function texte(ByVal cle As String) As String
        Return Cl_Commun.langue.get_texte(cle)
    End Function
#End Region

    <Fact>
    Public Sub rechercher_trouve_par_partie_du_nom_et_selectionne_dans_la_fenetre_principale()
        nouvelle_base()
        Dim frm As DraneDor.Form_principale = fenetre_principale()
        Dim recherche As New Form_rechercher(frm)
        ' "DUR" matches Durand but not Dupont, so the search is on part of the surname regardless
        ' of case.
        recherche.rechercher("DUR")
        Assert.Equal({"Durand"}, recherche.eleves_trouves.Select(Function(e) e.nom).ToArray())
        Outils.executer_avec_dialogues(Sub() recherche.selectionner_eleve(recherche.eleves_trouves(0)))
        Assert.Equal("6A", frm.get_objet_lst_classes().SelectedValue)
        Assert.Equal(recherche.eleves_trouves(0).num_auto, frm.get_objet_lst_eleves().SelectedValue)
        recherche = New Form_rechercher(frm)
        ' Two words, first name then part of the surname, must match only Dupont Jean.
        recherche.rechercher("jean dup")
        Assert.Single(recherche.eleves_trouves)
        ' Typing into the first text box and then calling afficher_resultats checks that the
        ' search reads that box. It must give exactly one message, the no-result text, and an
        ' empty list.
        recherche.Controls.OfType(Of TextBox)().First().Text = "xyz"
        Dim textes As List(Of String) = appeler(recherche, "afficher_resultats")
        Assert.Single(textes)
        Assert.Contains(texte("aucunEleveTrouve"), textes(0))
        Assert.Empty(recherche.eleves_trouves)
    End Sub

    <Fact>
    Public Sub ajouter_insere_l_eleve_dans_sa_classe_et_refuse_un_nom_vide()
        nouvelle_base()
        Dim frm As DraneDor.Form_principale = fenetre_principale()
        Dim ajout As New DraneDor.Form_ajouter(frm)
        ' From the way the boxes are used, their order is surname, first name, number.
        Dim saisies As TextBox() = ajout.Controls.OfType(Of TextBox)().ToArray()
        saisies(1).Text = "Emile"
        saisies(2).Text = "123"
        ajout.Controls.OfType(Of ComboBox)().First().Text = "4C"
        ' The surname is still empty, so adding must fail with the saisirNomFamille message and
        ' leave class 4C with no students.
        Dim textes As List(Of String) = Outils.executer_avec_dialogues(Sub() Assert.False(ajout.ajouter_eleve()))
        Assert.Contains(texte("saisirNomFamille"), textes(0))
        Assert.Equal("0", valeur("SELECT COUNT(*) FROM eleves WHERE classe = '4C';"))
        saisies(0).Text = " Zola "
        Outils.executer_avec_dialogues(Sub() Assert.True(ajout.ajouter_eleve()))
        ' " Zola " is stored as "Zola", so the surname is trimmed. The main window then switches
        ' to the new class and selects the student as "surname first-name".
        Assert.Equal("Zola|Emile|123", valeur("SELECT nom || '|' || prenom || '|' || numero FROM eleves WHERE classe = '4C';"))
        Assert.Equal("4C", frm.get_objet_lst_classes().Text)
        Assert.Equal("Zola Emile", frm.get_objet_lst_eleves().Text)
    End Sub

    <Fact>
    Public Sub numero_deja_porte_refuse_a_l_ajout()
        nouvelle_base()
        Dim ajout As New DraneDor.Form_ajouter(fenetre_principale())
        Dim saisies As TextBox() = ajout.Controls.OfType(Of TextBox)().ToArray()
        saisies(0).Text = "Zola"
        saisies(1).Text = "Emile"
        ' The number already held by Dupont is reused, so the add must be refused and the count
        ' stay at 4.
        saisies(2).Text = valeur("SELECT numero FROM eleves WHERE nom = 'Dupont';")
        ajout.Controls.OfType(Of ComboBox)().First().Text = "6A"
        Outils.executer_avec_dialogues(Sub() Assert.False(ajout.ajouter_eleve()))
        Assert.Equal("4", valeur("SELECT COUNT(*) FROM eleves;"))
    End Sub

    <Fact>
    Public Sub ajout_rapide_donne_le_nom_generique_de_la_classe_numerote_et_le_selectionne()
        nouvelle_base()
        Dim frm As DraneDor.Form_principale = fenetre_principale()
        choisir_classe(frm, "6A")
        appeler(frm, "ajouter_eleve_direct")
        appeler(frm, "ajouter_eleve_direct")
        Dim generique As String = Cl_Fonctions.premiere_lettre_majuscule(texte("eleve"))
        ' Two quick adds in 6A give the capitalised generic word as surname and first names 01 and
        ' 02. The latest one is selected.
        Assert.Equal("01,02", valeur("SELECT group_concat(prenom) FROM (SELECT prenom FROM eleves WHERE classe = '6A' AND nom = '" & generique & "' ORDER BY prenom);"))
        Assert.Equal(generique & " 02", frm.get_objet_lst_eleves().Text)
        choisir_classe(frm, "Personnels")
        appeler(frm, "ajouter_eleve_direct")
        ' In Personnels the generic word is the "personnel" text, and numbering starts again at 01
        ' in that class.
        Assert.Equal(Cl_Fonctions.premiere_lettre_majuscule(texte("personnel")) & " 01", frm.get_objet_lst_eleves().Text)
    End Sub

    <Fact>
    Public Sub ajouter_une_classe_cree_un_eleve_provisoire_et_refuse_une_classe_existante()
        nouvelle_base()
        Dim frm As DraneDor.Form_principale = fenetre_principale()
        Dim nom_classe As String = "3D"
        ' A window with a text box gets the class name and OK. Any other window, such as a
        ' message, is closed. nom_classe is captured, so changing it later changes what is typed.
        Dim saisir As Action(Of Form) = Sub(fenetre As Form)
                                            If fenetre.Controls.OfType(Of TextBox)().Any() Then
                                                fenetre.Controls.OfType(Of TextBox)().First().Text = nom_classe
                                                Outils.cliquer("OK")(fenetre)
                                            Else
                                                fenetre.Close()
                                            End If
                                        End Sub
        appeler(frm, "ajouter_classe", saisir)
        Assert.Equal("3D", frm.get_objet_lst_classes().Text)
        ' A new class is created with one provisional student, named with the generic word and
        ' first name 01.
        Assert.Equal(Cl_Fonctions.premiere_lettre_majuscule(texte("eleve")) & "|01", valeur("SELECT nom || '|' || prenom FROM eleves WHERE classe = '3D';"))
        nom_classe = "6A"
        Dim textes As List(Of String) = appeler(frm, "ajouter_classe", saisir)
        Assert.Contains(textes, Function(t) t.Contains(texte("RenommerClasseDejaExistanteTitre")))
        ' Adding 6A again must show the already-exists title and leave its two students alone.
        Assert.Equal("2", valeur("SELECT COUNT(*) FROM eleves WHERE classe = '6A';"))
    End Sub

    <Fact>
    Public Sub modifier_enregistre_nom_classe_et_date_et_refuse_une_date_mal_formee()
        nouvelle_base()
        Dim frm As DraneDor.Form_principale = fenetre_principale()
        choisir_classe(frm, "6A")
        ' SelectedItem is a data row whose column 3 holds the Cl_Eleve object passed to
        ' Form_modifier.
        Dim eleve As Cl_Eleve = frm.get_objet_lst_eleves().SelectedItem.Row(3)
        Dim fenetre As New DraneDor.Form_modifier(eleve, frm)
        Outils.executer_avec_dialogues(Sub() fenetre.Show())
        ' The class list holds each existing class once, sorted.
        Assert.Equal({"5B", "6A", "Personnels"}, CType(fenetre.Controls.Find("lst_classes", True)(0), ComboBox).Items.Cast(Of Object)().Select(Function(ligne) CStr(ligne(0))))
        fenetre.Controls.Find("txt_nom", True)(0).Text = "Dupond"
        fenetre.Controls.Find("lst_classes", True)(0).Text = "5B"
        fenetre.Controls.Find("txt_date_naissance", True)(0).Text = "2010-05-12"
        ' A date written as "2010-05-12" is rejected, and nothing is saved: Dupont is still in 6A.
        Dim textes As List(Of String) = appeler(fenetre, "modifier_eleve")
        Assert.Contains(texte("erreurFormatDateDeNaissance"), textes(0))
        Assert.Equal("6A", valeur("SELECT classe FROM eleves WHERE nom = 'Dupont';"))
        fenetre.Controls.Find("txt_date_naissance", True)(0).Text = "12/05/2010"
        appeler(fenetre, "modifier_eleve")
        ' With "12/05/2010" the new surname, class and date are all saved together, and the main
        ' window follows the student to 5B.
        Assert.Equal("5B|12/05/2010", valeur("SELECT classe || '|' || date_naissance FROM eleves WHERE nom = 'Dupond';"))
        Assert.Equal("5B", frm.get_objet_lst_classes().Text)
        Assert.Equal("Dupond Jean", frm.get_objet_lst_eleves().Text)
        'le numéro d'un autre élève demande s'il faut écraser sa fiche ; Annuler garde les deux numéros
        fenetre = New DraneDor.Form_modifier(frm.get_objet_lst_eleves().SelectedItem.Row(3), frm)
        Outils.executer_avec_dialogues(Sub() fenetre.Show())
        fenetre.Controls.Find("txt_numero", True)(0).Text = valeur("SELECT numero FROM eleves WHERE nom = 'Bernard';")
        textes = appeler(fenetre, "modifier_eleve", Outils.cliquer(texte("genererNumerosAnnuler")))
        Assert.Contains(texte("numeroElevesDejaExistant"), textes(0))
        ' Cancelling must leave Bernard's number on a single student.
        Assert.Equal("1", valeur("SELECT COUNT(*) FROM eleves WHERE numero = (SELECT numero FROM eleves WHERE nom = 'Bernard');"))
    End Sub

    <Fact>
    Public Sub renommer_une_classe_deplace_ses_eleves_et_fusionne_sur_accord()
        nouvelle_base()
        Dim frm As DraneDor.Form_principale = fenetre_principale()
        Dim renommer = Function(ancienne As String, nouvelle As String, reponse As String) As List(Of String)
                           Dim fenetre As New DraneDor.Form_renommer(ancienne, frm)
                           Outils.executer_avec_dialogues(Sub() fenetre.Show())
                           fenetre.Controls.Find("txt_nom_classe", True)(0).Text = nouvelle
                           Return appeler(fenetre, "renommer_classe", Outils.cliquer(reponse))
                       End Function
        ' An empty answer is passed because no question is expected when the target class does not
        ' exist. Both 6A students move to 6B.
        renommer("6A", "6B", "")
        Assert.Equal("2", valeur("SELECT COUNT(*) FROM eleves WHERE classe = '6B';"))
        ' Renaming to the existing 5B asks first. Answering no leaves 6B as it was.
        Dim textes As List(Of String) = renommer("6B", "5B", texte("valeurNon"))
        Assert.Contains(texte("RenommerClasseDejaExistante"), textes(0))
        Assert.Equal("2", valeur("SELECT COUNT(*) FROM eleves WHERE classe = '6B';"))
        renommer("6B", "5B", texte("valeurOui"))
        ' Answering yes merges the classes: 2 moved plus Bernard gives 3 in 5B.
        Assert.Equal("3", valeur("SELECT COUNT(*) FROM eleves WHERE classe = '5B';"))
        Assert.Equal("5B", frm.get_objet_lst_classes().Text)
    End Sub

    <Fact>
    Public Sub supprimer_efface_l_eleve_apres_confirmation_et_selectionne_le_precedent()
        nouvelle_base()
        Dim frm As DraneDor.Form_principale = fenetre_principale()
        choisir_classe(frm, "6A")
        ' Index 1 in 6A is Durand, since the students are listed Dupont then Durand.
        Outils.executer_avec_dialogues(Sub() frm.get_objet_lst_eleves().SelectedIndex = 1)
        appeler(frm, "supprimer_eleve", Outils.cliquer("No"))
        Assert.Equal("2", valeur("SELECT COUNT(*) FROM eleves WHERE classe = '6A';"))
        appeler(frm, "supprimer_eleve", Outils.cliquer("Yes"))
        Assert.Equal("0", valeur("SELECT COUNT(*) FROM eleves WHERE nom = 'Durand';"))
        ' After Durand is deleted, the previous entry, Dupont Jean, is selected.
        Assert.Equal("Dupont Jean", frm.get_objet_lst_eleves().Text)
    End Sub

    <Fact>
    Public Sub exporter_ecrit_tous_les_eleves_par_classe_avec_le_separateur()
        nouvelle_base()
        Cl_Commun.separateur_csv = ";"
        ' This surname holds both the separator and quotes, so the export has to quote it and
        ' double its quotes.
        Call New Cl_Eleve With {.nom = "Martin; dit ""Jo""", .prenom = "Paul", .classe = "5B", .numero = "9"}.Inserer()
        Dim fichier As String = Path.Combine(Outils.nouveau_repertoire(), "liste.csv")
        Call New Form_exporter_eleves(fenetre_principale(), Cl_Commun.infos_application).exporter(fichier)
        Dim lignes As String() = File.ReadAllLines(fichier)
        Assert.Equal("nom;prenom;classe;numero;numero_photo", lignes(0))
        ' The class is taken as the third field from the end of each line, because the quoted
        ' surname's ";" would shift fields counted from the start. The rows come out grouped by
        ' class in sorted order.
        Assert.Equal({"5B", "5B", "6A", "6A", "Personnels"}, lignes.Skip(1).Select(Function(l) l.Split(";"c).Reverse().Skip(2).First()).ToArray())
        ' Martin comes after Bernard within 5B. The trailing ";" is the empty numero_photo.
        Assert.Equal("""Martin; dit """"Jo"""""";Paul;5B;9;", lignes(2))
    End Sub

    <Fact>
    Public Sub etablissement_enregistre_nom_et_annee()
        nouvelle_base()
        Dim fenetre As New Form_etablissement()
        Dim saisies As TextBox() = fenetre.Controls.OfType(Of TextBox)().ToArray()
        ' The text boxes are, in order, name, town, school year and code, loaded from
        ' infos_etablissement.
        Assert.Equal({"Collège Test", "Lyon", "2025-2026", "0691234"}, saisies.Select(Function(t) t.Text).ToArray())
        saisies(0).Text = "Lycée Hugo"
        saisies(2).Text = "2026-2027"
        fenetre.enregistrer_informations()
        Assert.Equal("Lycée Hugo|Lyon|2026-2027", valeur("SELECT libelle || '|' || ville || '|' || annee_scolaire FROM infos_etablissement;"))
        ' A new form must reread the saved name from the database.
        Assert.Equal("Lycée Hugo", New Form_etablissement().Controls.OfType(Of TextBox)().First().Text)
    End Sub

    <Fact>
    Public Sub numeros_de_photos_par_classe_et_ecrases_seulement_sur_accord()
        nouvelle_base()
        Dim frm As DraneDor.Form_principale = fenetre_principale()
        appeler(frm, "generer_numeros_photo")
        Dim numeros As String = "SELECT group_concat(nom || '=' || numero_photo) FROM (SELECT nom, numero_photo FROM eleves ORDER BY num_auto);"
        ' Numbers go by class, then by surname: 5B Bernard 1, 6A Dupont 2 and Durand 3, Personnels
        ' Moreau 4.
        Assert.Equal("Dupont=2,Durand=3,Bernard=1,Moreau=4", valeur(numeros))
        Call New Cl_Eleve With {.nom = "Abel", .prenom = "Eve", .classe = "6A", .numero = "9"}.Inserer()
        appeler(frm, "generer_numeros_photo", Outils.cliquer(texte("genererNumerosAnnuler")))
        ' Abel has no photo number yet. Cancelling keeps every existing number and leaves Abel's
        ' empty.
        Assert.Equal("Dupont=2,Durand=3,Bernard=1,Moreau=4,Abel=", valeur(numeros))
        appeler(frm, "generer_numeros_photo", Outils.cliquer(texte("genererNumerosEcraser")))
        ' Overwriting renumbers everyone: Abel, sorted first in 6A, takes 2 and pushes Dupont,
        ' Durand and Moreau up by one.
        Assert.Equal("Dupont=3,Durand=4,Bernard=1,Moreau=5,Abel=2", valeur(numeros))
    End Sub

End Class
