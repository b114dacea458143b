' Tests the startup configuration. Building Cl_Configuration reads or writes the ini file at the
' path that Outils.nouvelle_configuration returns, and fills the shared Cl_Commun settings and the
' active language. Form_configuration is driven through its controls, found by name, and through
' its private enregistrer_configuration, called by reflection inside
' Outils.executer_avec_dialogues. That call returns the texts of the dialogs it shows. Cl_Commun
' values are shared fields, so each test first calls nouvelle_configuration and reads them right
' after building Cl_Configuration.
Imports System.Reflection

''' <summary>
''' Démarrage et configuration : le fichier ini, la langue et la fenêtre de configuration
''' </summary>
Public Class Configuration_Tests

    <Fact>
    Public Sub premier_lancement_ecrit_ini_et_charge_francais()
        ' Only the constructor runs, so the file found next must have been written by a first
        ' launch with its default keys.
        Dim chemin As String = Outils.nouvelle_configuration()
        Dim config As New DraneDor.Cl_Configuration()
        Assert.True(File.Exists(chemin))
        Assert.Contains("QUALITE_PHOTO=", File.ReadAllText(chemin))
        ' The ampersand that marks the menu's access key is removed, so "&Fichier" equals
        ' "Fichier" and shows that French loads by default.
        Assert.Equal("Fichier", Cl_Commun.langue.get_texte("menuFichier").Replace("&", ""))
    End Sub

    <Fact>
    Public Sub second_lancement_relit_ini_et_garde_defaut_hors_limites()
        Dim chemin As String = Outils.nouvelle_configuration()
        ' The ini below sets 99 for this setting, and the test expects that out-of-range value to
        ' be ignored so that the 2 set here stays.
        Cl_Commun.temps_defilement_auto = 2
        ' IMPRESSION_PORTRAIT=0 must read as False, and LANGUE=francais must give non-empty texts.
        File.WriteAllLines(chemin, {"QUALITE_PHOTO=80", "NB_PHOTOS_PAR_ELEVE=3", "IMPRESSION_PORTRAIT=0", "TEMPS_DEFILEMENT_AUTO=99", "LANGUE=francais"})
        Dim config As New DraneDor.Cl_Configuration()
        Assert.Equal(80, DraneDor.Cl_Commun.qualite_photo)
        Assert.Equal(3, DraneDor.Cl_Commun.nb_photos_par_eleve)
        Assert.False(DraneDor.Cl_Commun.impression_portrait)
        Assert.Equal(2, DraneDor.Cl_Commun.temps_defilement_auto)
        Assert.NotEqual("", Cl_Commun.langue.get_texte("menuFichier"))
    End Sub

    <Fact>
    Public Sub enregistrer_configuration_atteint_fenetre_principale_et_survit_au_redemarrage()
        Dim chemin As String = Outils.nouvelle_configuration()
        Dim config As New DraneDor.Cl_Configuration()
        Directory.CreateDirectory(Cl_Commun.repertoire_travail)
        Dim fenetre As New DraneDor.Form_configuration(New DraneDor.Form_principale())
        ' The form is shown through the dialog runner so that any message raised while it loads is
        ' handled there.
        Outils.executer_avec_dialogues(Sub() fenetre.Show())
        controle(Of TrackBar)(fenetre, "bar_qualite").Value = 80
        controle(Of NumericUpDown)(fenetre, "lst_nb_photos_par_eleve").Value = 3
        controle(Of CheckBox)(fenetre, "coch_imprime_portrait").Checked = False
        Outils.executer_avec_dialogues(Sub() enregistrer(fenetre))
        Assert.Equal(80, DraneDor.Cl_Commun.qualite_photo)
        ' Both values are overwritten so that the next construction can only bring back 80 and
        ' False by reading them from the ini.
        DraneDor.Cl_Commun.qualite_photo = 100
        DraneDor.Cl_Commun.impression_portrait = True
        config = New DraneDor.Cl_Configuration()
        Assert.Equal(80, DraneDor.Cl_Commun.qualite_photo)
        Assert.Equal(3, DraneDor.Cl_Commun.nb_photos_par_eleve)
        Assert.False(DraneDor.Cl_Commun.impression_portrait)
    End Sub

    <Fact>
    Public Sub repertoire_travail_vide_refuse_avec_message()
        Outils.nouvelle_configuration()
        Dim config As New DraneDor.Cl_Configuration()
        Dim fenetre As New DraneDor.Form_configuration(New DraneDor.Form_principale())
        Outils.executer_avec_dialogues(Sub() fenetre.Show())
        controle(Of TextBox)(fenetre, "txt_repertoire_travail").Text = ""
        ' The returned texts must include the language's selectionnerRepertoireTravail message,
        ' and the window must stay open after the refusal.
        Dim textes = Outils.executer_avec_dialogues(Sub() enregistrer(fenetre))
        Assert.Contains(textes, Function(t) t.Contains(Cl_Commun.langue.get_texte("selectionnerRepertoireTravail")))
        Assert.True(fenetre.Visible)
    End Sub

    Private Shared Function controle(Of T As Control)(ByVal fenetre As Form, ByVal nom As String) As T
        ' Find with True also searches nested containers. Index 0 throws if no control has that
        ' name, and DirectCast throws if the control has another type.
        Return DirectCast(fenetre.Controls.Find(nom, True)(0), T)
    End Function

    Private Shared Sub enregistrer(ByVal fenetre As Form)
        ' enregistrer_configuration is a private instance method, hence the NonPublic and Instance
        ' flags. Invoke wraps any exception it throws in a TargetInvocationException.
        fenetre.GetType().GetMethod("enregistrer_configuration", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fenetre, Nothing)
    End Sub

End Class
