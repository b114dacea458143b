Imports WpdMtpLib

''' <summary>
''' Liste des périphériques MTP (appareils photo) branchés. La connexion au premier range sa
''' commande MTP dans Cl_Commun.wpd_command.
''' </summary>
Public Class Peripheriques

    ''' <summary>
    ''' Identifiants des périphériques branchés au moment de la détection
    ''' </summary>
    Private ReadOnly identifiants As String()

    Public Sub New()
        identifiants = New MtpCommand().GetDeviceIds()
    End Sub

    ''' <summary>
    ''' Se connecte au premier périphérique de la liste
    ''' </summary>
    ''' <returns>True si un périphérique a été connecté</returns>
    Public Function connecter() As Boolean
        If identifiants.Length = 0 Then Return False
        Cl_Commun.wpd_command = New MtpCommand()
        Cl_Commun.wpd_command.Open(identifiants(0))
        Return True
    End Function

    ''' <summary>
    ''' Indique si un périphérique MTP est connecté
    ''' </summary>
    Public Function APeripheriqueConnecte() As Boolean
        Return Cl_Commun.wpd_command IsNot Nothing AndAlso Cl_Commun.wpd_command.IsOpened()
    End Function

End Class
