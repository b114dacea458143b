''' <summary>
''' Groupes de licence (L1-L8) : la version de démonstration n'en accorde aucun ; les travaux des groupes
''' sont appelés derrière la vérification.
''' </summary>
Public Class Licence_Tests

    <Fact>
    Public Sub demo_n_accorde_aucun_groupe()
        Cl_Commun.infos_application = New DraneDor.Cl_Commun
        Assert.True(Cl_Commun.infos_application.est_demo)
        For Each groupe As Cl_Specifique.groupes In [Enum].GetValues(GetType(Cl_Specifique.groupes))
            Assert.False(Cl_Specifique.licence_appartient_groupe(groupe))
        Next
    End Sub

End Class
