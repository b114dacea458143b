''' <summary>
''' Tient lieu du serveur web de l'éditeur, injoignable ici : le site de DraneDor, l'adresse qui donne la
''' dernière version (Cl_MiseAJour) et celle qui reçoit les journaux de diagnostic (Logger.envoyerDebug).
''' N'écoute que sur 127.0.0.1. Usage : mono serveur.exe port derniere_version dossier_reception
'''   GET  /version               => la dernière version donnée en argument (texte)
'''   POST /debug?fichier=nom     => le corps est enregistré dans dossier_reception
'''   GET  autre chemin           => page du site annonçant la dernière version
''' </summary>
Module Serveur

    Sub Main(ByVal args As String())
        Dim port As String = args(0)
        Dim derniere_version As String = args(1)
        Dim dossier_reception As String = IO.Path.GetFullPath(args(2))
        IO.Directory.CreateDirectory(dossier_reception)

        Dim ecouteur As New Net.HttpListener()
        ecouteur.Prefixes.Add("http://127.0.0.1:" & port & "/")
        ecouteur.Start()
        Console.WriteLine("serveur : http://127.0.0.1:" & port & "/ version " & derniere_version & ", réception dans " & dossier_reception)

        Do
            Dim contexte As Net.HttpListenerContext = ecouteur.GetContext()
            Dim reponse As String
            Try
                Dim chemin As String = contexte.Request.Url.AbsolutePath
                If chemin = "/version" Then
                    reponse = derniere_version
                ElseIf chemin = "/debug" AndAlso contexte.Request.HttpMethod = "POST" Then
                    'le nom est réduit à un nom de fichier : rien n'est écrit hors du dossier de réception
                    Dim nom_fichier As String = Now.ToString("yyyyMMdd-HHmmss") & "_" & IO.Path.GetFileName(contexte.Request.QueryString("fichier"))
                    Using fichier As IO.FileStream = IO.File.Create(IO.Path.Combine(dossier_reception, nom_fichier))
                        contexte.Request.InputStream.CopyTo(fichier)
                    End Using
                    reponse = "OK"
                    Console.WriteLine("reçu : " & nom_fichier)
                Else
                    contexte.Response.ContentType = "text/html; charset=utf-8"
                    reponse = "<html><body><h1>DraneDor</h1><p>Dernière version : " & derniere_version & "</p></body></html>"
                End If
            Catch ex As Exception
                contexte.Response.StatusCode = 500
                reponse = ex.Message
            End Try
            Dim octets As Byte() = Text.Encoding.UTF8.GetBytes(reponse)
            contexte.Response.OutputStream.Write(octets, 0, octets.Length)
            contexte.Response.Close()
        Loop
    End Sub

End Module
