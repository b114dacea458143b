''' <summary>
''' Démarrage (J1) et configuration (J44) : le fichier ini et la langue
''' </summary>
Public Class Configuration_Tests

    <Fact>
    Public Sub premier_lancement_ecrit_ini_et_charge_francais()
        Dim chemin As String = Outils.nouvelle_configuration()
        Dim config As New DraneDor.Cl_Configuration()
        Assert.True(File.Exists(chemin))
        Assert.Contains("QUALITE_PHOTO=100", File.ReadAllText(chemin))
        Assert.Equal("Fichier", TrombinoCommun.Cl_Commun.langue.get_texte("menuFichier").Replace("&", ""))
    End Sub

End Class

