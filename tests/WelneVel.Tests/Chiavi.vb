' Key setup, login, delete and the 60 s refresh of each device type against the hub stand-in.
<TestFixture, NonParallelizable>
Public Class Chiavi

    ''' <summary>
    ''' Searches nested controls; Single() throws if the name is absent or matches more than one
    ''' control.
    ''' </summary>
    Private Shared Function Controllo(f As Form, nome As String) As Control
        Return f.Controls.Find(nome, True).Single()
    End Function

    ''' <summary>Add button, key typed in the Impostazioni form, Save; returns that form.</summary>
    Public Shared Function AggiungiChiave(tipo As String, chiave As String) As Form
        ' Names are built from tipo, for example "AddCassaButton".
        Ui(Sub() CType(Controllo(Finestra, "Add" & tipo & "Button"), Button).PerformClick())
        ' Looks up the settings form by name in the program's assembly, ignoring case and throwing
        ' if the type is absent, for example WelneVel.ImpostazioniDymo.
        Dim impostazioni As Type = GetType(MainPageClient).Assembly.GetType("WelneVel.Impostazioni" & tipo, True, True)
        Dim f As Form = Modulo(impostazioni)
        Ui(Sub() Controllo(f, "EntryKey").Text = chiave)
        Ui(Sub() CType(Controllo(f, "SaveButton"), Button).PerformClick())
        ' Returns the form so a caller can read its loading label, as
        ' UnknownKeyShowsTheHubErrorAndNoDevice does.
        Return f
    End Function

    ''' <summary>Closes every window but the main one, as the user does after the setup.</summary>
    Public Shared Sub ChiudiModuli()
        ' The list is built on the UI thread and copied with ToList before any form is closed, so
        ' OpenForms is not changed while it is enumerated.
        For Each f As Form In Ui(Function() Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot Finestra).ToList())
            Ui(Sub() f.Close())
        Next
        ' Lets the close messages be processed before the test goes on.
        Ui(Sub() Application.DoEvents())
    End Sub

    ''' <summary>
    ''' tipo builds the control, form and hub call names; sezione is the ini section holding the key
    ''' (the register uses General); seguente is the form that must open after Save.
    ''' </summary>
    <TestCase("Cassa", "General", "K-CASSA", "Cassa Olivetti", GetType(ImpostazioniOlivetti))>
    <TestCase("Termica", "Termica", "K-TERMICA", "Termica banco", GetType(ConfiguraTermica))>
    <TestCase("Dymo", "Dymo", "K-DYMO", "Dymo magazzino", GetType(ConfiguraDymo))>
    <TestCase("Pos", "Pos", "K-POS", "POS cassa 1", GetType(ConfiguraPos))>
    <TestCase("Zebra", "Zebra", "K-ZEBRA", "Zebra spedizioni", GetType(ConfiguraZebra))>
    Public Sub KeySetupLogsInShowsTheDeviceAndDeleteClearsIt(tipo As String, sezione As String, chiave As String, nome As String, seguente As Type)
        Impostazioni()
        Avvia()
        AggiungiChiave(tipo, chiave)
        ' Waits for the device's configuration form, which shows that Save went on past the login.
        Modulo(seguente)
        Assert.That(Ini(sezione, "key"), Iz.EqualTo(chiave))
        Assert.That(Ini("Interfaccia", "nome" & tipo.ToLower()), Iz.EqualTo(nome))
        ' The first argument of the latest login call must be the key that was typed.
        Assert.That(Hub.Chiamate("login" & tipo).Last()(0).ToString(), Iz.EqualTo(chiave))
        ChiudiModuli()
        Attendi(Function() Ui(Function() Controllo(Finestra, "LabelNome" & tipo).Text = nome AndAlso Controllo(Finestra, "Delete" & tipo & "Button").Visible), "the panel")
        If tipo = "Cassa" Then Assert.That(Ini("Interfaccia", "protocollocassa"), Iz.EqualTo("OLIVETTI"))

        Ui(Sub() CType(Controllo(Finestra, "Delete" & tipo & "Button"), Button).PerformClick())
        Attendi(Function() Ui(Function() Controllo(Finestra, "Add" & tipo & "Button").Visible), "the Add button")
        ' Delete writes the placeholder back and empties the display name.
        Assert.That(Ini(sezione, "key"), Iz.EqualTo("inserire key"))
        Assert.That(Ini("Interfaccia", "nome" & tipo.ToLower()), Iz.Empty)
        ' No connection or timer is left to log in with the placeholder key or run the old key's commands.
        Dim timer = CType(GetType(MainPageClient).GetProperty("Timer" & tipo, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Finestra), System.Windows.Forms.Timer)
        Assert.That(Ui(Function() timer.Enabled), Iz.False)
        ' Late-bound read of the connectionX member; its connection must be Disconnected.
        Assert.That(CallByName(Finestra, "connection" & tipo, CallType.Get).State, Iz.EqualTo(Microsoft.AspNet.SignalR.Client.ConnectionState.Disconnected))
        Dim accessi As Integer = Hub.Chiamate("login" & tipo).Count
        AggiungiChiave(tipo, chiave)
        Modulo(seguente)
        ' Re-adding the key must log in exactly once more and turn the timer back on.
        Assert.That(Hub.Chiamate("login" & tipo).Count, Iz.EqualTo(accessi + 1))
        Assert.That(Ui(Function() timer.Enabled), Iz.True)
        ChiudiModuli()
        ' A fresh run must rebuild the panel from the saved settings.ini.
        Avvia()
        Attendi(Function() Ui(Function() Controllo(Finestra, "Delete" & tipo & "Button").Visible AndAlso Controllo(Finestra, "LabelNome" & tipo).Text = nome), "the panel after a new start")
    End Sub

    <Test>
    Public Sub UnknownKeyShowsTheHubErrorAndNoDevice()
        Impostazioni()
        Avvia()
        Dim f As Form = AggiungiChiave("Dymo", "K-SCONOSCIUTA")
        ' The hub's rejection must appear in the form's loading label, and nothing may be saved.
        Attendi(Function() Ui(Function() Controllo(f, "LabelCaricamento").Text).Contains("non valida"), "the error")
        Assert.That(Ini("Dymo", "key"), Iz.EqualTo("inserire key"))
        Assert.That(Ini("Interfaccia", "nomedymo"), Iz.Empty)
        ChiudiModuli()
    End Sub

    <Test>
    Public Sub TimersRefreshAndLogInAgainAfterTheHubRestarts()
        ' key=K-CASSA lands in [General]; the POS key goes in its own section.
        Impostazioni("key=K-CASSA", "[Pos]", "key=K-POS")
        Avvia()
        Attendi(Function() Finestra.refresha_cassa AndAlso Finestra.refresha_pos, "the logins")
        Scatta(Finestra.TimerCassa)
        Scatta(Finestra.TimerPos)
        Attendi(Function() Hub.Chiamate("refreshCassa").Count > 0 AndAlso Hub.Chiamate("refreshPos").Count > 0, "refresh*")
        ' Compact JSON of the arguments of the last refreshCassa call.
        Assert.That(Hub.Chiamate("refreshCassa").Last().ToString(Newtonsoft.Json.Formatting.None), Iz.EqualTo("[""K-CASSA"",11]"))

        ' AvviaHub makes a new server on the same port, so its recorded calls start empty.
        Hub.Stop()
        Threading.Thread.Sleep(500)
        AvviaHub()
        ' Each poll forces both timer ticks and gives them a second; up to 90 s are allowed for
        ' the reconnection.
        Attendi(Function()
                    Scatta(Finestra.TimerCassa)
                    Scatta(Finestra.TimerPos)
                    Threading.Thread.Sleep(1000)
                    Return Hub.Chiamate("loginCassa").Count > 0 AndAlso Hub.Chiamate("loginPos").Count > 0
                End Function, "the logins on the new hub", 90)
    End Sub
End Class
