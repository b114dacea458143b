' Stand-in for WpdMtpLib (MTP over Windows Portable Devices), which does not exist here.
' The stand-in camera is plugged in while the folder named by the environment variable
' DRANEDOR_APPAREIL exists; its pictures are the image files in that folder. Once the camera is
' opened, each image file that appears there is a shutter release: MtpEvent is raised with
' ObjectAdded (&H4002) and the handle of the new object. Execute answers GetDeviceInfo,
' GetObjectInfo and GetObject from that folder.
Imports System.IO

Namespace Global.WpdMtpLib

    Public Enum MtpOperationCode As UShort
        GetDeviceInfo = &H1001
        GetObjectInfo = &H1008
        GetObject = &H1009
    End Enum

    Public Enum MtpResponseCode As UShort
        OK = &H2001
        GeneralError = &H2002
        InvalidObjectHandle = &H2009
    End Enum

    Public Class MtpResponse
        Public ReadOnly Property ResponseCode As MtpResponseCode
        Public ReadOnly Property Data As Byte()

        Public Sub New(ByVal code As MtpResponseCode, ByVal donnees As Byte())
            ResponseCode = code
            Data = donnees
        End Sub
    End Class

    Public Class ObjectInfo
        Public ReadOnly Property ObjectFormat As UShort

        ''' <summary>
        ''' Lit le jeu de données ObjectInfo : le format suit le StorageID (4 octets)
        ''' </summary>
        Public Sub New(ByVal data As Byte())
            ObjectFormat = BitConverter.ToUInt16(data, 4)
        End Sub
    End Class

    Public Class MtpCommand

        Public Event MtpEvent As Action(Of UShort, Object)

        Public Const variable_dossier As String = "DRANEDOR_APPAREIL"

        ''' <summary>
        ''' Formats d'objet MTP des images de l'appareil, selon l'extension du fichier
        ''' </summary>
        Private Shared ReadOnly formats As New Dictionary(Of String, UShort) From {
            {".jpg", &H3801}, {".jpeg", &H3801}, {".bmp", &H3804}, {".gif", &H3807}, {".png", &H380B}, {".tif", &H380D}, {".tiff", &H380D}}

        Private dossier As String = Nothing
        Private surveillance As Threading.Thread
        ''' <summary>
        ''' Objets de l'appareil : le handle d'un objet est sa position dans la liste + 1
        ''' </summary>
        Private ReadOnly objets As New List(Of String)

        Public Function GetDeviceIds() As String()
            Dim chemin As String = Environment.GetEnvironmentVariable(variable_dossier)
            If chemin <> "" AndAlso Directory.Exists(chemin) Then Return New String() {chemin}
            Return New String() {}
        End Function

        Public Sub Open(ByVal deviceId As String)
            If dossier IsNot Nothing Then Return
            dossier = deviceId
            SyncLock objets
                objets.Clear()
                objets.AddRange(images(deviceId))
            End SyncLock
            surveillance = New Threading.Thread(AddressOf surveiller) With {.IsBackground = True}
            surveillance.Start(deviceId)
        End Sub

        Public Function IsOpened() As Boolean
            Return dossier IsNot Nothing
        End Function

        Public Sub Close()
            dossier = Nothing
            surveillance = Nothing
        End Sub

        Public Function Execute(ByVal code As MtpOperationCode, ByVal param As UInteger(), Optional ByVal data As Byte() = Nothing) As MtpResponse
            If dossier Is Nothing OrElse Not Directory.Exists(dossier) Then Return New MtpResponse(MtpResponseCode.GeneralError, Nothing)
            Using flux As New MemoryStream(), ecrivain As New BinaryWriter(flux)
                If code = MtpOperationCode.GetDeviceInfo Then
                    'StandardVersion, VendorExtensionID, VendorExtensionVersion, VendorExtensionDesc, FunctionalMode, OperationsSupported
                    ecrivain.Write(CUShort(100)) : ecrivain.Write(0UI) : ecrivain.Write(0US) : ecrivain.Write(CByte(0)) : ecrivain.Write(0US)
                    ecrivain.Write(3UI)
                    For Each operation As MtpOperationCode In {MtpOperationCode.GetDeviceInfo, MtpOperationCode.GetObjectInfo, MtpOperationCode.GetObject}
                        ecrivain.Write(CUShort(operation))
                    Next
                    Return New MtpResponse(MtpResponseCode.OK, flux.ToArray())
                End If
                Dim fichier As String = Nothing
                SyncLock objets
                    If param IsNot Nothing AndAlso param(0) >= 1 AndAlso param(0) <= objets.Count Then fichier = objets(CInt(param(0)) - 1)
                End SyncLock
                If fichier Is Nothing OrElse Not File.Exists(fichier) Then Return New MtpResponse(MtpResponseCode.InvalidObjectHandle, Nothing)
                If code = MtpOperationCode.GetObject Then Return New MtpResponse(MtpResponseCode.OK, File.ReadAllBytes(fichier))
                'ObjectInfo : StorageID, ObjectFormat, ProtectionStatus, ObjectCompressedSize, 40 octets de champs à 0, Filename, DateCreated, DateModified, Keywords
                ecrivain.Write(&H10001UI) : ecrivain.Write(formats(Path.GetExtension(fichier).ToLower())) : ecrivain.Write(0US)
                ecrivain.Write(CUInt(New FileInfo(fichier).Length)) : ecrivain.Write(New Byte(39) {})
                Dim nom As String = Path.GetFileName(fichier) & ChrW(0)
                ecrivain.Write(CByte(nom.Length)) : ecrivain.Write(Text.Encoding.Unicode.GetBytes(nom))
                ecrivain.Write(New Byte(2) {})
                Return New MtpResponse(MtpResponseCode.OK, flux.ToArray())
            End Using
        End Function

        Private Shared Function images(ByVal chemin As String) As List(Of String)
            Dim fichiers As New List(Of String)
            If Directory.Exists(chemin) Then
                fichiers.AddRange(Directory.GetFiles(chemin).Where(Function(f) formats.ContainsKey(Path.GetExtension(f).ToLower())).OrderBy(Function(f) f))
            End If
            Return fichiers
        End Function

        ''' <summary>
        ''' Tant que l'appareil est ouvert : une nouvelle image dont la taille n'a pas changé depuis le
        ''' passage précédent est un déclenchement (ObjectAdded)
        ''' </summary>
        Private Sub surveiller(ByVal chemin As Object)
            Dim tailles As New Dictionary(Of String, Long)
            While surveillance Is Threading.Thread.CurrentThread
                For Each fichier As String In images(CStr(chemin))
                    Dim handle As UInteger = 0
                    SyncLock objets
                        If Not objets.Contains(fichier) Then
                            Dim taille As Long = New FileInfo(fichier).Length
                            If taille > 0 AndAlso tailles.ContainsKey(fichier) AndAlso tailles(fichier) = taille Then
                                objets.Add(fichier)
                                handle = CUInt(objets.Count)
                            End If
                            tailles(fichier) = taille
                        End If
                    End SyncLock
                    If handle > 0 Then RaiseEvent MtpEvent(&H4002US, handle)
                Next
                Threading.Thread.Sleep(250)
            End While
        End Sub

    End Class

End Namespace
