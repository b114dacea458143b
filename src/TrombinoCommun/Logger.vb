Namespace Global.TrombinoCommun

    ''' <summary>
    ''' Journal de l'application. Rien n'est écrit tant que InitialiserFichier n'a pas été appelé
    ''' (argument /debug au démarrage).
    ''' </summary>
    Public Class Logger

        ''' <summary>
        ''' Niveaux de journal (Normal et INFO désignent le même niveau)
        ''' </summary>
        Public Enum TypeLog
            Normal = 0
            INFO = 0
            INFORMATION = 1
        End Enum

#Region "Declaration des variables"
        Private Shared chemin_log As String = ""
        Private Shared ReadOnly verrou As New Object
#End Region

#Region "Procedures et fonctions"
        ''' <summary>
        ''' Crée un nouveau fichier de journal dans le répertoire de la configuration
        ''' </summary>
        Public Shared Sub InitialiserFichier()
            chemin_log = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\" & Cl_Commun.infos_application.titre_application & "\debug.log"
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(chemin_log))
            IO.File.WriteAllText(chemin_log, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & Cl_Commun.infos_application.titre_application & " " & Cl_Commun.infos_application.version & vbCrLf)
        End Sub

        Public Shared Function getCheminLog() As String
            Return chemin_log
        End Function

        ''' <summary>
        ''' Ajoute une ligne au journal
        ''' </summary>
        Public Shared Sub info(ByVal nom_fenetre As String, ByVal nom_methode As String, ByVal message As String, Optional ByVal type_log As TypeLog = TypeLog.Normal)
            If chemin_log = "" Then
                Return
            End If
            SyncLock verrou
                IO.File.AppendAllText(chemin_log, Now.ToString("HH:mm:ss.fff") & " [" & type_log.ToString() & "] " & nom_fenetre & "." & nom_methode & " : " & message & vbCrLf)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Envoie le journal et le fichier de configuration à l'adresse de réception du support (un envoi par fichier).
        ''' Renvoie True si l'envoi a réussi, False s'il n'y a pas de journal ; une erreur réseau remonte à l'appelant.
        ''' </summary>
        Public Shared Function envoyerDebug(ByVal chemin_fichier_configuration As String) As Boolean
            If chemin_log = "" OrElse Not IO.File.Exists(chemin_log) Then
                Return False
            End If
            Using client As New System.Net.WebClient()
                For Each chemin As String In {chemin_log, chemin_fichier_configuration}
                    If IO.File.Exists(chemin) Then
                        client.UploadData(Cl_Commun.adresse_envoi_debug & "?fichier=" & Uri.EscapeDataString(chemin.Substring(chemin.LastIndexOfAny({"\"c, "/"c}) + 1)), IO.File.ReadAllBytes(chemin))
                    End If
                Next
            End Using
            Return True
        End Function
#End Region

    End Class

End Namespace
