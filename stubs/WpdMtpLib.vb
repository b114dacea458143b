' Stand-in for WpdMtpLib (MTP over Windows Portable Devices), which does not exist here.
' Filled by "Camera: connect, tethered capture (MTP and WIA), watched folder, auto-advance".
Namespace Global.WpdMtpLib

    Public Enum MtpOperationCode As UShort
        GetDeviceInfo = &H1001
        GetObjectInfo = &H1008
        GetObject = &H1009
    End Enum

    Public Enum MtpResponseCode As UShort
        OK = &H2001
    End Enum

    Public Class MtpResponse
        Public ReadOnly Property ResponseCode As MtpResponseCode
        Public ReadOnly Property Data As Byte()
    End Class

    Public Class ObjectInfo
        Public ReadOnly Property ObjectFormat As UShort

        Public Sub New(ByVal data As Byte())
            Throw New NotImplementedException("Camera: connect, tethered capture (MTP and WIA), watched folder, auto-advance")
        End Sub
    End Class

    Public Class MtpCommand
        Public Function Execute(ByVal code As MtpOperationCode, ByVal param As UInteger(), Optional ByVal data As Byte() = Nothing) As MtpResponse
            Throw New NotImplementedException("Camera: connect, tethered capture (MTP and WIA), watched folder, auto-advance")
        End Function
    End Class

End Namespace
