''' <summary>
''' Recherche d'une mise à jour : rien pour l'instant (rempli par « Update notice, diagnostics to support, help »).
''' </summary>
Public Class Cl_MiseAJour

    Public Sub New(ByVal frm_principale As Form_principale)
    End Sub

End Class
