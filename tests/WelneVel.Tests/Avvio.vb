' Start, tray, Info and Diagnostica, each as a user runs them.
<TestFixture, NonParallelizable>
Public Class Avvio

    <Test>
    Public Sub StartCreatesSettingsAndShowsEachPanel()
        ' Any running instance is ended before settings.ini is deleted, so the start below has to
        ' create the file with its defaults.
        Esci()
        File.Delete("settings.ini")
        Avvia()
        Assert.That(Ini("General", "server"), Iz.EqualTo("cloud.server.example"))
        Assert.That(Ini("General", "port"), Iz.EqualTo("80"))
        Assert.That(Ini("General", "key"), Iz.EqualTo("inserire key"))
        Assert.That(Ini("General", "log"), Iz.EqualTo("False"))
        Assert.That(Ui(Function() Finestra.Visible), "without an update server the window stays open")
        ' With no thermal printer configured, its Add button is offered and its Delete button is
        ' hidden.
        Assert.That(Ui(Function() Finestra.AddCassaButton.Visible AndAlso Finestra.AddZebraButton.Visible AndAlso Not Finestra.DeleteTermicaButton.Visible))

        ' Naming a thermal printer in [Interfaccia] replaces its Add button with the name label
        ' but leaves the POS Add button shown.
        Impostazioni("[Interfaccia]", "nometermica=Termica banco")
        Avvia()
        Assert.That(Ui(Function() Finestra.LabelNomeTermica.Text), Iz.EqualTo("Termica banco"))
        Assert.That(Ui(Function() Finestra.AddTermicaButton.Visible), Iz.False)
        Assert.That(Ui(Function() Finestra.AddPosButton.Visible), Iz.True)
    End Sub

    <Test>
    Public Sub CloseHidesToTrayIconOrApriRestoresEsciEnds()
        Impostazioni("[Interfaccia]", "nometermica=Termica banco")
        Avvia()
        ' An update server that answers only after the start: closing must not ask about it.
        Hub.ServiAggiornamento(443, "99-0-0", Nothing, Aggiornamento.Certificato())
        Try
            ' Close is queued with BeginInvoke so the test thread does not wait on it. Attendi
            ' then polls until the window is hidden in the tray.
            Finestra.BeginInvoke(New Action(Sub() Finestra.Close()))
            Attendi(Function() Not Ui(Function() Finestra.Visible), "the tray")
            ' NotifyIcon has no public way to raise a click, so its non-public OnMouseClick is
            ' invoked with a left click to simulate the tray icon.
            Ui(Sub() GetType(NotifyIcon).GetMethod("OnMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                   Invoke(Finestra.NotifyIcon1, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)}))
            Assert.That(Ui(Function() Finestra.Visible), Iz.True)
            Finestra.BeginInvoke(New Action(Sub() Finestra.Close()))
            Attendi(Function() Not Ui(Function() Finestra.Visible), "the tray")
            Ui(Sub() Finestra.apriToolStripMenuItem1.PerformClick())
            ' Reopening from the tray menu shows the configure and delete buttons for the thermal
            ' printer named in the settings.
            Assert.That(Ui(Function() Finestra.Visible AndAlso Finestra.ConfigTermicaButton.Visible AndAlso Finestra.DeleteTermicaButton.Visible), Iz.True)
            ' The check is by type name: no message box form opened, so the update that the server
            ' began offering after the start was never asked about.
            Assert.That(Ui(Function() Application.OpenForms.Cast(Of Form).Any(Function(x) x.GetType().Name = "MessageBoxForm")), Iz.False, "no update question")
            Ui(Sub() Finestra.EsciToolStripMenuItem1.PerformClick())
            ' Terminato must be signalled within 10 seconds once Esci is clicked.
            Assert.That(Terminato.WaitOne(10000), Iz.True)
        Finally
            Hub.Stop()
            AvviaHub()
        End Try
    End Sub

    <Test>
    Public Sub InfoShowsTheVersion()
        Impostazioni()
        Avvia()
        Ui(Sub() Finestra.InfoToolStripMenuItem.PerformClick())
        Assert.That(Ui(Function() Modulo(Of Info)().LabelVersion.Text), Iz.EqualTo("1.0.0"))
    End Sub

    <Test>
    Public Sub DiagnosticaTurnsTheDailyLogOnAndOff()
        Impostazioni()
        Avvia()
        ' The daily log is named from today's date in percTmp. It is deleted so that only lines
        ' from this test are checked.
        Dim log As String = Path.Combine(variabili.percTmp, "LOG" & Date.Now.ToString("yyyyMMdd") & ".txt")
        File.Delete(log)
        Ui(Sub() Finestra.DiagnosticaToolStripMenuItem.PerformClick())
        Dim d As Diagnostica = Modulo(Of Diagnostica)()
        Ui(Sub() d.CheckBoxAttLog.Checked = True)
        Ui(Sub() d.Button1.PerformClick())
        Assert.That(Ini("General", "log"), Iz.EqualTo("True"))
        ' The handler is called directly, without a printer, only to produce a log line while
        ' logging is on.
        Finestra.loginConfirmedTermica(1, "Termica log", 1, "D", "127.0.0.1", "9100")
        Assert.That(File.ReadAllText(log), Does.Contain("loginConfirmedTermica Termica log"))

        Ui(Sub() Finestra.DiagnosticaToolStripMenuItem.PerformClick())
        d = Modulo(Of Diagnostica)()
        ' Reopening Diagnostica must show the saved setting, so the checkbox comes back checked.
        Assert.That(Ui(Function() d.CheckBoxAttLog.Checked), Iz.True)
        Ui(Sub() d.CheckBoxAttLog.Checked = False)
        Ui(Sub() d.Button1.PerformClick())
        Assert.That(Ini("General", "log"), Iz.EqualTo("False"))
        Finestra.loginConfirmedTermica(1, "Termica senza log", 1, "D", "127.0.0.1", "9100")
        ' Once logging is off, the same call must append nothing to today's log.
        Assert.That(File.ReadAllText(log), Does.Not.Contain("Termica senza log"))
    End Sub
End Class
