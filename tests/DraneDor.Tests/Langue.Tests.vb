Imports System.Text.RegularExpressions

''' <summary>
''' Textes de l'interface (francais.lng), avis de démonstration, raccourcis clavier, à propos
''' </summary>
Public Class Langue_Tests

    ''' <summary>
    ''' Builds the shared application info first, because the Cl_Langue constructor is given its
    ''' application title; the language file is then loaded under the name "francais", and every
    ''' test that reads texts calls this first.
    ''' </summary>
    Private Shared Sub charger_francais()
        Cl_Commun.infos_application = New DraneDor.Cl_Commun
        Cl_Commun.langue = New Cl_Langue("francais", Cl_Commun.infos_application.titre_application)
    End Sub

    <Fact>
    Public Sub avis_demonstration_au_demarrage()
        charger_francais()
        ' Building the licence form and disposing it at once is enough: any dialog it opens while
        ' being built is caught, closed and recorded as "title | control texts" by
        ' executer_avec_dialogues.
        Dim textes As List(Of String) = Outils.executer_avec_dialogues(Sub() Call New DraneDor.Form_licence(Cl_Commun.infos_application).Dispose())
        Assert.Single(textes)
        Assert.StartsWith("DraneDor - Version de démonstration | ", textes(0))
        Assert.Contains("limitée à 5 photos", textes(0))
        Assert.Contains(vbCrLf, textes(0))
        Assert.DoesNotContain("[", textes(0))
    End Sub

    <Fact>
    Public Sub raccourcis_clavier_listes_sans_marques_de_menu()
        charger_francais()
        Dim fenetre As New DraneDor.Form_raccourcis_clavier()
        ' Show runs under executer_avec_dialogues so that any modal window opened while the form
        ' loads is closed instead of blocking the test thread.
        Outils.executer_avec_dialogues(Sub() fenetre.Show())
        ' Find searches nested controls too, and (0) takes the first match; the lookup throws if
        ' no control has this name.
        Dim liste As String = fenetre.Controls.Find("lbl_raccourcis", True)(0).Text
        fenetre.Close()
        Assert.Contains("Ctrl+O : Ouvrir une base d'élèves" & Environment.NewLine, liste)
        Assert.Contains("F8 : Élève absent", liste)
        Assert.Contains("Ctrl+T : Trombinoscope de la classe sélectionnée", liste)
        Assert.DoesNotContain("&", liste)
        Assert.DoesNotContain("...", liste)
    End Sub

    <Fact>
    Public Sub a_propos_montre_produit_version_et_demo()
        charger_francais()
        Dim fenetre As New Form_a_propos_de()
        ' Only the form's direct controls are read, not nested ones, so these texts must sit on
        ' the form itself.
        Dim textes As List(Of String) = fenetre.Controls.Cast(Of Control)().Select(Function(c) c.Text).ToList()
        Assert.Equal("DraneDor - À propos", fenetre.Text)
        Assert.Contains("DraneDor 4.0", textes)
        Assert.Contains("Version de démonstration", textes)
        Assert.Equal(DialogResult.OK, fenetre.AcceptButton.DialogResult)
    End Sub

    <Fact>
    Public Sub chaque_cle_appelee_par_le_programme_a_un_texte()
        charger_francais()
        ' Climbs five folder levels from the test binary folder to the src folder, so the test
        ' depends on that build layout.
        Dim sources As String = Path.GetFullPath(Path.Combine(Application.StartupPath, "..", "..", "..", "..", "..", "src"))
        Dim cles As New HashSet(Of String)
        For Each fichier As String In Directory.GetFiles(sources, "*.vb", SearchOption.AllDirectories)
            ' Captures only literal keys in calls such as x.get_texte("menuFichier"), which yields
            ' menuFichier; keys built from variables or concatenation are not collected.
            For Each m As Match In Regex.Matches(File.ReadAllText(fichier), "\.(?:get_texte|texte)\(""([^""]+)""\)")
                cles.Add(m.Groups(1).Value)
            Next
        Next
        Assert.True(cles.Count > 360)
        ' A key counts as untranslated when get_texte returns the empty string, which is its
        ' result for an unknown key, as the last test checks.
        Assert.Empty(cles.Where(Function(cle) Cl_Commun.langue.get_texte(cle) = ""))
    End Sub

    <Fact>
    Public Sub cle_ou_fichier_absent_donne_vide_et_textes_non_rognes()
        ' A language name with no file behind it gives empty texts rather than an exception.
        Assert.Equal("", New Cl_Langue("absente", "DraneDor").get_texte("menuFichier"))
        charger_francais()
        Assert.Equal("", Cl_Commun.langue.get_texte("cleAbsente"))
        ' The leading space must survive loading, so values are not trimmed.
        Assert.StartsWith(" photos", Cl_Commun.langue.get_texte("choixPhotoIndexTropPetitFin"))
        Assert.Equal("Fichiers reconnus par DraneDor", Cl_Commun.langue.get_texte("fichiersReconnusParTrombino"))
    End Sub

End Class
