Imports System.Diagnostics
Imports System.Reflection

''' <summary>
''' Avis de mise à jour, envoi du diagnostic au support et aide, avec le serveur de
''' remplacement (stubs/serveur) lancé sur un port libre de 127.0.0.1.
''' </summary>
Public Class MiseAJour_Tests

    ''' <summary>
    ''' Le serveur de remplacement, arrêté à la fin du test
    ''' </summary>
    Private Class Serveur
        Implements IDisposable
        ''' <summary>
        ''' Field initializers run before the constructor body, so the port and address are fixed
        ''' before the process starts.
        ''' </summary>
        Public ReadOnly adresse As String = "http://127.0.0.1:" & port_libre() & "/"
        Public ReadOnly dossier_reception As String = Outils.nouveau_repertoire()
        Private ReadOnly processus As Process

        Public Sub New(ByVal derniere_version As String)
            ' Runs serveur.exe under mono with the port, the version to announce and the receiving
            ' folder; paths are quoted so spaces survive.
            processus = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "serveur.exe") & """ " & New Uri(adresse).Port & " " & derniere_version & " """ & dossier_reception & """") With {.UseShellExecute = False})
            ' While the stub is starting, reponse gives Nothing, so attendre keeps polling until
            ' /version returns the expected text or 10 s pass.
            Assert.True(attendre(Function() reponse(adresse & "version") = derniere_version))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The stub is killed, not asked to stop.
            processus.Kill()
        End Sub
    End Class

    Private Shared Function port_libre() As Integer
        ' Port 0 lets the system choose a free loopback port; it is read and released right away,
        ' so the tests without a server find nothing listening there.
        Dim ecouteur As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        ecouteur.Start()
        Dim port As Integer = CType(ecouteur.LocalEndpoint, Net.IPEndPoint).Port
        ecouteur.Stop()
        Return port
    End Function

    Private Shared Function reponse(ByVal adresse As String) As String
        Try
            Using client As New Net.WebClient()
                Return client.DownloadString(adresse)
            End Using
        Catch ex As Net.WebException
            ' A refused connection or an HTTP error gives Nothing instead of throwing, so the
            ' polling can go on.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Fait tourner les messages de la fenêtre jusqu'à ce que la condition soit vraie (10 s au plus)
    ''' </summary>
    Private Shared Function attendre(ByVal condition As Func(Of Boolean), Optional ByVal millisecondes As Integer = 10000) As Boolean
        Dim chrono As Stopwatch = Stopwatch.StartNew()
        Do Until condition()
            If chrono.ElapsedMilliseconds > millisecondes Then
                Return False
            End If
            ' DoEvents lets the form's timers and callbacks run on this thread; with a 50 ms
            ' pause, 10000 ms gives about 200 checks.
            Application.DoEvents()
            Threading.Thread.Sleep(50)
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Démarre la fenêtre principale comme le programme (la fenêtre de licence est fermée) avec l'adresse de
    ''' mise à jour donnée. La fenêtre est ensuite cachée, jamais fermée : sa fermeture termine le processus.
    ''' </summary>
    Private Shared Function demarrer(ByVal adresse_mise_a_jour As String) As Control
        ' Fresh configuration first, then automatic updates turned on with the given address,
        ' before the form is built.
        Outils.nouvelle_configuration()
        Cl_Commun.mise_a_jour_auto = True
        Cl_Commun.adresse_mise_a_jour = adresse_mise_a_jour
        Dim fenetre As New DraneDor.Form_principale()
        Outils.executer_avec_dialogues(Sub() fenetre.Show())
        Return fenetre.Controls.Find("lbl_mise_a_jour_disponible1", True)(0)
    End Function

    <Fact>
    Public Sub demarrage_annonce_la_version_plus_recente_du_serveur()
        Using serveur As New Serveur("4.1")
            ' The stub announces 4.1, which is newer than the application's version according to
            ' the comparison test.
            Dim bandeau As Control = demarrer(serveur.adresse & "version")
            Assert.True(attendre(Function() bandeau.Visible))
            ' Hides the form instead of closing it, since closing would end the process.
            bandeau.FindForm().Hide()
        End Using
    End Sub

    <Fact>
    Public Sub demarrage_sans_serveur_laisse_le_bandeau_cache()
        Dim bandeau As Control = demarrer("http://127.0.0.1:" & port_libre() & "/version")
        ' With nothing listening, the banner must still be hidden after 2 s, so attendre returns
        ' False.
        Assert.False(attendre(Function() bandeau.Visible, 2000))
        bandeau.FindForm().Hide()
    End Sub

    <Fact>
    Public Sub comparaison_des_versions_par_nombres()
        Cl_Commun.infos_application = New DraneDor.Cl_Commun
        ' Versions are compared number by number: 10.0 is newer though it sorts before 4.0 as
        ' text, 4.0.0 equals 4.0 because a trailing zero adds nothing, and 3.12 is older because 3
        ' is less than 4.
        Assert.True(DraneDor.Cl_MiseAJour.est_version_plus_recente("4.0.1"))
        Assert.True(DraneDor.Cl_MiseAJour.est_version_plus_recente("10.0"))
        Assert.False(DraneDor.Cl_MiseAJour.est_version_plus_recente("4.0"))
        Assert.False(DraneDor.Cl_MiseAJour.est_version_plus_recente("4.0.0"))
        Assert.False(DraneDor.Cl_MiseAJour.est_version_plus_recente("3.12"))
    End Sub

    <Fact>
    Public Sub envoi_automatique_du_diagnostic_arrive_au_serveur()
        Using serveur As New Serveur("4.0")
            Dim chemin_ini As String = Outils.nouvelle_configuration()
            Dim config As New DraneDor.Cl_Configuration()
            ' The log file is started and given one line, so there is content to send.
            Logger.InitialiserFichier()
            Logger.info("Test", "envoi", "ligne du journal")
            Cl_Commun.adresse_envoi_debug = serveur.adresse & "debug"
            Dim fenetre As New DraneDor.Form_principale()
            ' Invokes the private send method; the dialog answer clicks the button whose text is
            ' the automatic-send label from the language file.
            Outils.executer_avec_dialogues(Sub() fenetre.GetType().GetMethod("gerer_envoi_infos_debug", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fenetre, Nothing),
                                           Sub(boite) boite.Controls.OfType(Of Button)().First(Function(b) b.Text = Cl_Commun.langue.get_texte("typeEnvoiSupportAuto")).PerformClick())
            Dim recus As String() = Directory.GetFiles(serveur.dossier_reception)
            ' The stub saves each upload with a suffix; the log and the configuration file must
            ' arrive with their contents unchanged.
            Assert.Equal(File.ReadAllText(Logger.getCheminLog()), File.ReadAllText(recus.Single(Function(f) f.EndsWith("_debug.log"))))
            Assert.Equal(File.ReadAllText(chemin_ini), File.ReadAllText(recus.Single(Function(f) f.EndsWith("_" & DraneDor.Cl_Commun.nom_fichier_configuration))))
        End Using
    End Sub

    <Fact>
    Public Sub envoi_sans_serveur_signale_l_echec()
        Outils.nouvelle_configuration()
        Logger.InitialiserFichier()
        Cl_Commun.adresse_envoi_debug = "http://127.0.0.1:" & port_libre() & "/debug"
        ' With nothing listening, envoyerDebug lets the WebException reach its caller.
        Assert.Throws(Of Net.WebException)(Sub() Logger.envoyerDebug(Cl_Commun.chemin_fichier_configuration))
    End Sub

    <Fact>
    Public Sub f1_ouvre_la_page_d_aide_dans_la_visionneuse()
        Dim repertoire As String = Outils.nouveau_repertoire()
        Dim visionneuse As String = Path.Combine(repertoire, "visionneuse.sh")
        Dim page_ouverte As String = Path.Combine(repertoire, "page.txt")
        File.WriteAllText(visionneuse, "#!/bin/sh" & vbLf & "echo ""$1"" > """ & page_ouverte & """" & vbLf)
        ' The script needs the execute bit before it can be run as the viewer.
        Process.Start("chmod", "+x """ & visionneuse & """").WaitForExit()
        ' The previous value of MONO_HELP_VIEWER is kept so that Finally can restore it.
        Dim visionneuse_avant As String = Environment.GetEnvironmentVariable("MONO_HELP_VIEWER")
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", visionneuse)
        Try
            Outils.nouvelle_configuration()
            Dim config As New DraneDor.Cl_Configuration()
            Dim fenetre As New DraneDor.Form_principale()
            Dim touche As New KeyEventArgs(Keys.F1)
            ' Calls the shortcut handler directly with F1; Handled must then be set by it.
            fenetre.GetType().GetMethod("touches_raccourci", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(fenetre, {touche})
            Assert.True(touche.Handled)
            Assert.True(attendre(Function() File.Exists(page_ouverte) AndAlso File.ReadAllText(page_ouverte).Trim() <> ""))
            ' page.txt holds the path of the opened help page, so that file is read in turn to
            ' find its heading.
            Assert.Contains("<h1>Aide de DraneDor</h1>", File.ReadAllText(File.ReadAllText(page_ouverte).Trim()))
        Finally
            ' Restores the variable even when an assertion fails; a previous value of Nothing
            ' removes it.
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", visionneuse_avant)
        End Try
    End Sub

End Class
