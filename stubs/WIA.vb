' Stand-in for the WIA Automation library (wiaaut.dll, COM), which does not exist here.
' The stand-in WIA camera is plugged in while the folder named by the environment variable
' DRANEDOR_APPAREIL_WIA exists; its items are the image files in that folder (the item ID is the
' file name). Once wiaEventItemCreated is registered for it, each image file that appears there is
' a shutter release: OnEvent is raised with the new item's ID, on the thread that registered the
' event (as COM does on the thread of the DeviceManager).
Imports System.IO

Namespace Global.WIA

    Public NotInheritable Class EventID
        Public Const wiaEventItemCreated As String = "{4C8F4EF5-E14F-11D2-B326-00C04F68CE61}"
    End Class

    Public Class DeviceManager

        Public Event OnEvent(ByVal EventID As String, ByVal DeviceID As String, ByVal ItemID As String)

        Public Const variable_dossier As String = "DRANEDOR_APPAREIL_WIA"

        Private Shared ReadOnly extensions As String() = {".jpg", ".jpeg", ".bmp", ".gif", ".png", ".tif", ".tiff"}

        ''' <summary>
        ''' Appareils branchés (l'identifiant d'un appareil est son dossier)
        ''' </summary>
        Public ReadOnly Property DeviceInfos As List(Of DeviceInfo)
            Get
                Dim liste As New List(Of DeviceInfo)
                Dim chemin As String = Environment.GetEnvironmentVariable(variable_dossier)
                If chemin <> "" AndAlso Directory.Exists(chemin) Then liste.Add(New DeviceInfo(chemin))
                Return liste
            End Get
        End Property

        Private surveillance As Threading.Thread

        Public Sub RegisterEvent(ByVal EventID As String, Optional ByVal DeviceID As String = "*")
            Dim contexte As Threading.SynchronizationContext = Threading.SynchronizationContext.Current
            surveillance = New Threading.Thread(Sub() surveiller(DeviceID, contexte)) With {.IsBackground = True}
            surveillance.Start()
        End Sub

        Public Sub UnregisterEvent(ByVal EventID As String, Optional ByVal DeviceID As String = "*")
            surveillance = Nothing
        End Sub

        Private Shared Function images(ByVal chemin As String) As List(Of String)
            If Not Directory.Exists(chemin) Then Return New List(Of String)
            Return Directory.GetFiles(chemin).Where(Function(f) extensions.Contains(Path.GetExtension(f).ToLower())).ToList()
        End Function

        ''' <summary>
        ''' Tant que l'événement est enregistré : une nouvelle image dont la taille n'a pas changé
        ''' depuis le passage précédent est un élément créé
        ''' </summary>
        Private Sub surveiller(ByVal chemin As String, ByVal contexte As Threading.SynchronizationContext)
            Dim connues As List(Of String) = images(chemin)
            Dim tailles As New Dictionary(Of String, Long)
            While surveillance Is Threading.Thread.CurrentThread
                For Each fichier As String In images(chemin).Except(connues)
                    Dim taille As Long = New FileInfo(fichier).Length
                    If taille > 0 AndAlso tailles.ContainsKey(fichier) AndAlso tailles(fichier) = taille Then
                        connues.Add(fichier)
                        Dim element As String = Path.GetFileName(fichier)
                        If contexte Is Nothing Then
                            RaiseEvent OnEvent(EventID.wiaEventItemCreated, chemin, element)
                        Else
                            contexte.Post(Sub(etat) RaiseEvent OnEvent(EventID.wiaEventItemCreated, chemin, element), Nothing)
                        End If
                    End If
                    tailles(fichier) = taille
                Next
                Threading.Thread.Sleep(250)
            End While
        End Sub

    End Class

    Public Class DeviceInfo
        Public ReadOnly Property DeviceID As String

        Public Sub New(ByVal identifiant As String)
            DeviceID = identifiant
        End Sub

        Public Function Connect() As Device
            Return New Device(DeviceID)
        End Function
    End Class

    Public Class Device
        Public ReadOnly Property DeviceID As String

        Public Sub New(ByVal identifiant As String)
            DeviceID = identifiant
        End Sub

        Public Function GetItem(ByVal ItemID As String) As Item
            Return New Item(Path.Combine(DeviceID, ItemID))
        End Function
    End Class

    Public Class Item
        Private ReadOnly chemin As String

        Public Sub New(ByVal chemin_fichier As String)
            chemin = chemin_fichier
        End Sub

        ''' <summary>
        ''' Transfère l'image de l'appareil (telle quelle, quel que soit le format demandé)
        ''' </summary>
        Public Function Transfer(Optional ByVal FormatID As String = "{00000000-0000-0000-0000-000000000000}") As Object
            Return New ImageFile(File.ReadAllBytes(chemin))
        End Function
    End Class

    Public Class ImageFile
        Private ReadOnly donnees As Byte()

        Public Sub New(ByVal octets As Byte())
            donnees = octets
        End Sub

        ''' <summary>
        ''' Enregistre l'image ; comme WIA, refuse d'écraser un fichier existant
        ''' </summary>
        Public Sub SaveFile(ByVal Filename As String)
            If File.Exists(Filename) Then Throw New IOException("File already exists: " & Filename)
            File.WriteAllBytes(Filename, donnees)
        End Sub
    End Class

End Namespace
