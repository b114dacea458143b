Public Class Peripheriques

    Public Function APreipheriqueConnecte() As Boolean
        Throw New NotImplementedException("Camera: connect, tethered capture (MTP and WIA), watched folder, auto-advance")
    End Function

End Class
