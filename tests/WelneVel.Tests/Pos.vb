' The card-payment POS terminal, against the terminal stand-in.
<TestFixture, NonParallelizable>
Public Class Pos
    ''' <summary>
    ''' A new terminal on a free port for each test.
    ''' </summary>
    Private _terminale As TerminalePos
    Private _porta As Integer

    <SetUp>
    Public Sub Prepara()
        ' PortaLibera frees the port before returning it, so the terminal can bind to it.
        _porta = PortaLibera()
        _terminale = New TerminalePos(_porta)
        _terminale.Start()
        ' Points the program at the terminal and waits for the POS login.
        Impostazioni("[Pos]", "key=K-POS", "ip=127.0.0.1", "port=" & _porta, "[Interfaccia]", "nomepos=POS cassa 1")
        Avvia()
        Attendi(Function() Finestra.refresha_pos, "the login")
    End Sub

    <TearDown>
    Public Sub Chiudi()
        _terminale.Stop()
    End Sub

    <Test>
    Public Sub ConfiguraPosTestsTheConnection()
        Ui(Sub() Finestra.ConfigPosButton.PerformClick())
        Dim f As ConfiguraPos = Modulo(Of ConfiguraPos)()
        ' A second free port with nothing listening on it, so the connection test fails.
        Dim porta As String = PortaLibera().ToString()
        Ui(Sub() f.TextBoxPort.Text = porta)
        Clic(f.ButtonConnect)
        Assert.That(Messaggio(), Iz.EqualTo("Connessione non riuscita"))
        Attendi(Function() Ui(Function() f.IsDisposed), "the dialog to close")
        ' A failed test must close the dialog without saving the port.
        Assert.That(Ini("Pos", "port"), Iz.EqualTo(_porta.ToString()))

        Ui(Sub() Finestra.ConfigPosButton.PerformClick())
        f = Modulo(Of ConfiguraPos)()
        Ui(Sub() f.TextBoxIp.Text = "127.0.0.1")
        Ui(Sub() f.TextBoxPort.Text = _porta.ToString())
        Clic(f.ButtonConnect)
        Assert.That(Messaggio(), Iz.EqualTo("Connessione riuscita"))
        Attendi(Function() Ui(Function() f.IsDisposed), "the dialog to close")
        Assert.That(Ini("Pos", "ip"), Iz.EqualTo("127.0.0.1"))
    End Sub

    <Test>
    Public Sub PaymentSendsTheAmountAndReportsThisPaymentsResult()
        ' Arguments: account, POS, user, amount 12.5 and description.
        Hub.Invia("pagamentoPos", "K-POS", "ACC1", "POS1", "U1", 12.5, "Vendita {1}")
        Attendi(Function() Hub.Chiamate("riceviPagamentoPos").Count = 1, "riceviPagamentoPos")
        Dim r = Hub.Chiamate("riceviPagamentoPos").Last()
        ' Skipping the first character, the request must contain the amount 12.5 as 1250 cents,
        ' zero-padded, then the description padded to 168 characters, and end with ChrW(3).
        Assert.That(_terminale.Richieste.Last().Substring(1), Does.StartWith("000000000P000000000000000001250" & "Vendita {1}".PadRight(168) & "00000000" & ChrW(3)))
        ' The first three arguments are echoed back unchanged.
        Assert.That(r(0).ToString() & r(1).ToString() & r(2).ToString(), Iz.EqualTo("ACC1POS1U1"))
        Assert.That(r(3).ToString(), Iz.EqualTo("Transazione approvata"))
        Dim risposta = Newtonsoft.Json.Linq.JObject.Parse(r(4).ToString())
        Assert.That(risposta("stanNumber").ToString(), Iz.EqualTo("000001"))
        Assert.That(risposta("transactionType").ToString(), Iz.EqualTo("chip card"))

        ' An amount of 2000 is refused, and the terminal total stays at the 1250 cents of the
        ' approved payment.
        Hub.Invia("pagamentoPos", "K-POS", "ACC1", "POS1", "U1", 2000, "Vendita")
        Attendi(Function() Hub.Chiamate("riceviPagamentoPos").Count = 2, "the second riceviPagamentoPos")
        r = Hub.Chiamate("riceviPagamentoPos").Last()
        Assert.That(r(3).ToString(), Iz.EqualTo("Transazione negata"))
        Assert.That(r(4).ToString(), Does.Not.Contain("stanNumber"":""0"))
        Assert.That(_terminale.TotaleCentesimi, Iz.EqualTo(1250))
    End Sub

    <Test>
    Public Sub StatusTotalsAndClosureAreTheTerminalsAnswers()
        Hub.Invia("pagamentoPos", "K-POS", "ACC1", "POS1", "U1", 7.3, "Vendita")
        Attendi(Function() Hub.Chiamate("riceviPagamentoPos").Count > 0, "the payment")
        Hub.Invia("statusPos", "K-POS", "ACC1", "POS1")
        Attendi(Function() Hub.Chiamate("riceviStatoPos").Count > 0, "riceviStatoPos")
        Assert.That(Hub.Chiamate("riceviStatoPos").Last()(2).ToString(), Iz.EqualTo("terminal running"))

        Hub.Invia("totaliPos", "K-POS")
        ' Three requests (payment, status, totals) and a closed client mean the totals exchange is
        ' over.
        Attendi(Function() _terminale.Richieste.Count = 3 AndAlso funzioniPOS.client Is Nothing, "the totals")
        Assert.That(funzioniPOS.totals_result, Iz.EqualTo("Operazione effettuata"))
        ' Compared with (7.3).ToString(), so the expected text uses the current culture's decimal
        ' separator.
        Assert.That(funzioniPOS.totals_total, Iz.EqualTo((7.3).ToString()))
        Hub.Invia("chiusuraPos", "K-POS")
        Attendi(Function() _terminale.Richieste.Count = 4 AndAlso funzioniPOS.client Is Nothing, "the closure")
        Assert.That(funzioniPOS.closure_total, Iz.EqualTo((7.3).ToString()))
        ' The closure must bring the terminal total back to zero.
        Assert.That(_terminale.TotaleCentesimi, Iz.EqualTo(0))
    End Sub

    <Test>
    Public Sub UnansweredPaymentAndStatusReportEmptyResultsAndTheProgramGoesOn()
        ' The hub is shared across tests, so counts are taken relative to the calls already
        ' recorded.
        Dim pagamenti As Integer = Hub.Chiamate("riceviPagamentoPos").Count, stati As Integer = Hub.Chiamate("riceviStatoPos").Count
        Hub.Invia("pagamentoPos", "K-POS", "ACC1", "POS1", "U1", 12.5, "Vendita")
        Attendi(Function() Hub.Chiamate("riceviPagamentoPos").Count = pagamenti + 1, "the approved payment")
        Hub.Invia("statusPos", "K-POS", "ACC1", "POS1")
        Attendi(Function() Hub.Chiamate("riceviStatoPos").Count = stati + 1, "the status")
        _terminale.Stop()

        Hub.Invia("pagamentoPos", "K-POS", "ACC1", "POS1", "U1", 3, "Vendita")
        Attendi(Function() Hub.Chiamate("riceviPagamentoPos").Count = pagamenti + 2, "the unanswered payment")
        Dim r = Hub.Chiamate("riceviPagamentoPos").Last()
        ' With the terminal stopped, the payment is still answered, but with an empty result and
        ' without the first payment's STAN.
        Assert.That(r(3).ToString(), Iz.Empty)
        Assert.That(r(4).ToString(), Does.Not.Contain("000001"))
        ' The stream is reset to Nothing so the status request starts with no stream.
        funzioniPOS.stream = Nothing ' as in a new process, where no connection has succeeded yet
        Hub.Invia("statusPos", "K-POS", "ACC1", "POS1")
        Attendi(Function() Hub.Chiamate("riceviStatoPos").Count = stati + 2, "the unanswered status")
        Assert.That(Hub.Chiamate("riceviStatoPos").Last()(2).ToString(), Iz.Empty)

        _terminale.Start()
        Hub.Invia("pagamentoPos", "K-POS", "ACC1", "POS1", "U1", 4, "Vendita")
        Attendi(Function() Hub.Chiamate("riceviPagamentoPos").Count = pagamenti + 3, "the payment once the terminal answers")
        r = Hub.Chiamate("riceviPagamentoPos").Last()
        Assert.That(r(3).ToString(), Iz.EqualTo("Transazione approvata"))
        ' Once the terminal answers again, the STAN continues at 000002.
        Assert.That(Newtonsoft.Json.Linq.JObject.Parse(r(4).ToString())("stanNumber").ToString(), Iz.EqualTo("000002"))
    End Sub

    <Test>
    Public Sub StatusClosesTheTerminalConnectionWhenTheHubIsDown()
        ' The hub connection is stopped and statusPos is called directly on the UI thread.
        Finestra.connectionPos.Stop()
        Ui(Sub() Finestra.statusPos("ACC1", "POS1"))
        Attendi(Function() _terminale.Richieste.Count = 1 AndAlso funzioniPOS.client Is Nothing, "the terminal connection to close")
        ' The terminal must receive one request and see its connection closed, while the program
        ' keeps running.
        Assert.That(Terminato.WaitOne(0), Iz.False, "the program ended")
    End Sub

    <Test>
    Public Sub DeleteClearsThePos()
        Ui(Sub() Finestra.DeletePosButton.PerformClick())
        ' Delete writes the key and IP placeholders back.
        Assert.That(Ini("Pos", "key"), Iz.EqualTo("inserire key"))
        Assert.That(Ini("Pos", "ip"), Iz.EqualTo("inserire ip"))
        Attendi(Function() Ui(Function() Finestra.AddPosButton.Visible), "the Add button")
    End Sub
End Class
