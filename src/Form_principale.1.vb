Imports TrombinoCommun

Partial Public Class Form_principale
    Inherits TrombinoCommun.Form_principale

#Region "appareil photo"

    ''' <summary>
    ''' Ferme la connexion à l'appareil photo (rien pour l'instant : rempli par « Camera: connect, tethered capture (MTP and WIA), watched folder, auto-advance »)
    ''' </summary>
    Private Sub fermer_connexion_appareil(ByVal afficher_etat As Boolean)
    End Sub

    Private Sub pre_detecter_appareil_delegate()
        Throw New NotImplementedException("Camera: connect, tethered capture (MTP and WIA), watched folder, auto-advance")
    End Sub

    Private Sub detecter_appareil_delegate()
        Throw New NotImplementedException("Camera: connect, tethered capture (MTP and WIA), watched folder, auto-advance")
    End Sub

#End Region

End Class
