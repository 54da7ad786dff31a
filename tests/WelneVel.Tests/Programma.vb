' Test helpers: WelneVel's main window runs on its own UI thread as the program runs it, in a
' working folder holding settings.ini, with the hub stand-in listening on 127.0.0.1.
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading

<SetUpFixture>
Public Class Programma
    Public Shared Hub As HubServer
    Public Shared PortaHub As Integer
    Public Shared Cartella As String
    Public Shared Finestra As MainPageClient
    Private Shared _ui As Thread

    <OneTimeSetUp>
    Public Sub Prepara()
        Cartella = Path.Combine(Path.GetTempPath(), "welnevel-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Cartella)
        Directory.SetCurrentDirectory(Cartella)
        Dim dati As String = Path.Combine(TestContext.CurrentContext.TestDirectory, "dati")
        For Each f As String In Directory.GetFiles(dati, "*", SearchOption.AllDirectories)
            Dim dest As String = Path.Combine(Cartella, f.Substring(dati.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(dest))
            File.Copy(f, dest)
        Next
        PortaHub = PortaLibera()
        AvviaHub()
    End Sub

    <OneTimeTearDown>
    Public Sub Chiudi()
        Esci()
        Hub.Stop()
    End Sub

    Public Shared Sub AvviaHub()
        Hub = New HubServer(PortaHub, "devices.txt", Cartella)
        Hub.Start()
    End Sub

    Public Shared Function PortaLibera() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p As Integer = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    ''' <summary>Ends the program, then writes settings.ini: [General] pointing at the hub stand-in, then the given lines.</summary>
    Public Shared Sub Impostazioni(ParamArray righe As String())
        Esci()
        ' A login reply of the run just ended may still be writing the file.
        Attendi(Function()
                    Try
                        File.WriteAllLines("settings.ini", {"[General]", "server=127.0.0.1", "port=" & PortaHub}.Concat(righe))
                        Return True
                    Catch ex As IOException
                        Return False
                    End Try
                End Function, "settings.ini to be free", 5)
    End Sub

    Public Shared Function Ini(sezione As String, chiave As String) As String
        Return FileIniUtils.IniRead(Path.Combine(Cartella, "settings.ini"), sezione, chiave)
    End Function

    ''' <summary>Starts the program anew (the previous one ends, its hub connections stopped) and waits for its Load.</summary>
    ''' <remarks>All runs share one UI thread, as Mono posts every await continuation to the first one.</remarks>
    Public Shared Sub Avvia()
        Esci()
        Dim pronto As New ManualResetEvent(False)
        Terminato.Reset()
        _richiesta = pronto
        If _ui Is Nothing Then
            _ui = New Thread(AddressOf CicloUi) With {.IsBackground = True}
            _ui.SetApartmentState(ApartmentState.STA)
            _ui.Start()
        End If
        _nuovaEsecuzione.Set()
        Assert.That(pronto.WaitOne(60000), "the main window did not load")
        Ui(Sub() Application.DoEvents())
    End Sub

    Public Shared ReadOnly Terminato As New ManualResetEvent(True)
    Private Shared ReadOnly _nuovaEsecuzione As New AutoResetEvent(False)
    Private Shared _richiesta As ManualResetEvent

    Private Shared Sub CicloUi()
        While True
            _nuovaEsecuzione.WaitOne()
            Dim pronto As ManualResetEvent = _richiesta
            Finestra = Global.WelneVel.My.MyProject.Forms.MainPageClient
            AddHandler Finestra.Load, Sub() pronto.Set()
            Application.Run(Finestra)
            Terminato.Set()
        End While
    End Sub

    ''' <summary>Ends the program as Esci does, then stops the hub connections it opened, closing included.</summary>
    Public Shared Sub Esci()
        If Terminato.WaitOne(0) Then Return
        For Each f As Form In Ui(Function() Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot Finestra).ToList())
            Ui(Sub() f.Close())
        Next
        Ui(Sub() Finestra.EsciToolStripMenuItem.PerformClick())
        Assert.That(Terminato.WaitOne(20000), "the program did not end")
        For Each c In {Finestra.connectionCassa, Finestra.connectionTermica, Finestra.connectionDymo, Finestra.connectionPos, Finestra.connectionZebra}
            If c IsNot Nothing Then c.Stop(TimeSpan.FromSeconds(2))
        Next
    End Sub

    Public Shared Sub Ui(azione As Action)
        Finestra.Invoke(azione)
    End Sub

    Public Shared Function Ui(Of T)(funzione As Func(Of T)) As T
        Return CType(Finestra.Invoke(funzione), T)
    End Function

    ''' <summary>Clicks a button without waiting for its handler, which may show a message box.</summary>
    Public Shared Sub Clic(pulsante As Button)
        Finestra.BeginInvoke(New Action(Sub() pulsante.PerformClick()))
    End Sub

    Public Shared Sub Attendi(condizione As Func(Of Boolean), cosa As String, Optional secondi As Integer = 30)
        Dim fine As Date = Date.Now.AddSeconds(secondi)
        While Not condizione()
            If Date.Now > fine Then Assert.Fail("timed out waiting for " & cosa)
            Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>Waits for an open form of type T.</summary>
    Public Shared Function Modulo(Of T As Form)() As T
        Return CType(Modulo(GetType(T)), T)
    End Function

    ''' <summary>Waits for an open form of the given type.</summary>
    Public Shared Function Modulo(tipo As Type) As Form
        Dim f As Form = Nothing
        Attendi(Function()
                    f = Ui(Function() Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.GetType() Is tipo))
                    Return f IsNot Nothing
                End Function, tipo.Name)
        Return f
    End Function

    ''' <summary>Waits for a message box, answers it and returns its text.</summary>
    Public Shared Function Messaggio(Optional risposta As DialogResult = DialogResult.OK) As String
        Dim box As Form = Nothing
        Attendi(Function()
                    Try
                        box = Application.OpenForms.Cast(Of Form).ToList().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.IsHandleCreated)
                    Catch ex As InvalidOperationException
                    End Try
                    Return box IsNot Nothing
                End Function, "a message box")
        Dim testo As String = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
        box.Invoke(Sub() box.DialogResult = risposta)
        Return testo
    End Function

    ''' <summary>Raises a WinForms timer's Tick as its interval would.</summary>
    Public Shared Sub Scatta(timer As System.Windows.Forms.Timer)
        Ui(Sub() GetType(System.Windows.Forms.Timer).GetMethod("OnTick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(timer, {EventArgs.Empty}))
    End Sub
End Class
