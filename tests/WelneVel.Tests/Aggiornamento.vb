' The update check at start, against the hub stand-in's HTTPS update server on port 443.
Imports System.Diagnostics
Imports System.IO.Compression

<TestFixture, NonParallelizable>
Public Class Aggiornamento
    Private _zip As String

    <SetUp>
    Public Sub Prepara()
        ' The package is rebuilt before each test. The old zip is deleted first because
        ' ZipArchiveMode.Create does not open an existing file. The package holds the Setup stub
        ' as setup.exe and a leggimi.txt whose text "versione 9" later shows that extraction
        ' happened.
        _zip = Path.Combine(Cartella, "welnevel_windows.zip")
        File.Delete(_zip)
        Using z As ZipArchive = ZipFile.Open(_zip, ZipArchiveMode.Create)
            z.CreateEntryFromFile(Path.Combine(TestContext.CurrentContext.TestDirectory, "Setup.exe"), "setup.exe")
            Using w As New StreamWriter(z.CreateEntry("leggimi.txt").Open())
                w.Write("versione 9")
            End Using
        End Using
    End Sub

    Public Shared Function Certificato() As Security.Cryptography.X509Certificates.X509Certificate2
        Return New Security.Cryptography.X509Certificates.X509Certificate2(Path.Combine(Cartella, "hub.pfx"), "")
    End Function

    <Test>
    Public Sub NoUpdateOrAnsweredNoDownloadsNothingAndGoesToTheTray()
        ' The server announces 1-0-0, matching the program's 1.0.0. No question is asked, so the
        ' start ends with the window hidden in the tray and the announced version recorded.
        Hub.ServiAggiornamento(443, "1-0-0", _zip, Certificato())
        Try
            Impostazioni()
            Avvia()
            Attendi(Function() Not Ui(Function() Finestra.Visible), "the tray")
            Assert.That(variabili.update_version, Iz.EqualTo("1-0-0"))

            Hub.ServiAggiornamento(443, "99-0-0", _zip, Certificato())
            Esci()
            Impostazioni()
            ' The start runs on its own thread because the update question blocks it until the
            ' test thread answers No through Messaggio.
            Dim avvio As New Threading.Thread(AddressOf Avvia)
            avvio.Start()
            Assert.That(Messaggio(DialogResult.No), Does.StartWith("E' presente un nuovo aggiornamento"))
            avvio.Join()
            Attendi(Function() Not Ui(Function() Finestra.Visible), "the tray")
            ' Answering No must leave no downloaded package in app_path.
            Assert.That(File.Exists(Finestra.app_path & "welnevel_windows.zip"), Iz.False)
        Finally
            ' The hub is restarted even when an assertion fails, so later tests find the normal
            ' hub instead of the update server.
            Hub.Stop()
            AvviaHub()
        End Try
    End Sub

    <Test>
    Public Sub NewerVersionDownloadsExtractsAndStartsSetup()
        Hub.ServiAggiornamento(443, "99-0-0", _zip, Certificato())
        Dim appPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "WelneVel", "WelneVel", "1.0.0")
        Directory.CreateDirectory(appPath)
        ' The older leggimi.txt and the removal of any stale setup-started.txt make both final
        ' checks prove work done during this run.
        File.WriteAllText(Path.Combine(appPath, "leggimi.txt"), "versione 1")
        File.Delete(Path.Combine(appPath, "setup-started.txt"))
        Dim lavoro As String = Path.Combine(Cartella, "aggiornamento")
        Directory.CreateDirectory(lavoro)
        File.WriteAllLines(Path.Combine(lavoro, "settings.ini"), {"[General]", "server=127.0.0.1", "port=" & PortaHub})
        ' The real program runs as a separate Mono process because it ends after starting setup.
        ' MONO_IOMAP=all lets Mono resolve its Windows-style paths.
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(TestContext.CurrentContext.TestDirectory, "WelneVel.exe") & """") With {
            .WorkingDirectory = lavoro, .UseShellExecute = False}
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Try
            Using programma As Process = Process.Start(info)
                Dim finestra As String = ""
                Attendi(Function()
                            ' The test polls xdotool until a visible window titled exactly
                            ' WelneVel, the update question, appears, waiting at most 60.
                            Dim x As Process = Process.Start(New ProcessStartInfo("xdotool", "search --onlyvisible --name ^WelneVel$") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                            finestra = x.StandardOutput.ReadToEnd().Trim()
                            x.WaitForExit()
                            Return finestra <> ""
                        End Function, "the update question", 60)
                ' xdotool can list several window ids, one per line, and the last one is used.
                ' Pressing Return accepts the update.
                Process.Start("xdotool", "windowfocus --sync " & finestra.Split(CChar(vbLf)).Last() & " key Return").WaitForExit()
                Assert.That(programma.WaitForExit(60000), Iz.True, "the program ends after starting setup")
            End Using
            ' The Setup stub writes setup-started.txt beside itself, so finding it in appPath
            ' shows setup.exe was extracted there and run.
            Attendi(Function() File.Exists(Path.Combine(appPath, "setup-started.txt")), "setup.exe to start")
            Assert.That(File.ReadAllText(Path.Combine(appPath, "leggimi.txt")), Iz.EqualTo("versione 9"))
        Finally
            Hub.Stop()
            AvviaHub()
        End Try
    End Sub
End Class
