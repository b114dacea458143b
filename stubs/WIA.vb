' Stand-in for the WIA Automation library (wiaaut.dll, COM), which does not exist here.
' Filled by "Camera: connect, tethered capture (MTP and WIA), watched folder, auto-advance".
Namespace Global.WIA

    Public Class DeviceManager
    End Class

    Public Class Device
    End Class

    Public Class Item
        Public Function Transfer(Optional ByVal FormatID As String = "{00000000-0000-0000-0000-000000000000}") As Object
            Throw New NotImplementedException("Camera: connect, tethered capture (MTP and WIA), watched folder, auto-advance")
        End Function
    End Class

    Public Class ImageFile
        Public Sub SaveFile(ByVal Filename As String)
            Throw New NotImplementedException("Camera: connect, tethered capture (MTP and WIA), watched folder, auto-advance")
        End Sub
    End Class

End Namespace
