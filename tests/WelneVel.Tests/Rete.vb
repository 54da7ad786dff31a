' The cash registers over the network (Ditron API, RCH API, Epson), against the register stand-ins.
<TestFixture, NonParallelizable>
Public Class Rete
    Private _casse As CasseRete

    Private Sub AvviaCasse()
        _casse = New CasseRete(80, 443, New Security.Cryptography.X509Certificates.X509Certificate2(Path.Combine(Cartella, "hub.pfx"), ""))
        _casse.Start()
    End Sub

    ''' <summary>
    ''' Runs after every test, including a failing one, so that the ports are released before the
    ''' next fixture. Clearing the field keeps a later test from stopping the same instance a second
    ''' time.
    ''' </summary>
    <TearDown>
    Public Sub Chiudi()
        If _casse IsNot Nothing Then _casse.Stop()
        _casse = Nothing
    End Sub

    ''' <summary>
    ''' Writes the settings with the given key and extra ini lines, then restarts the program and
    ''' waits for its login. It then presses the register settings button and returns the form of
    ''' type T that opens.
    ''' </summary>
    Private Shared Function Dialogo(Of T As Form)(chiave As String, ParamArray righe As String()) As T
        Impostazioni({"key=" & chiave, "[Interfaccia]", "nomecassa=Cassa"}.Concat(righe).ToArray())
        ' Resetting the type lets the wait below tell a fresh login apart from a value left over
        ' from the previous start.
        variabili.tipoCassa = TipoCassa.NONDEFINITO ' as in a new process
        Avvia()
        Attendi(Function() Finestra.refresha_cassa AndAlso variabili.tipoCassa <> TipoCassa.NONDEFINITO, "the login")
        Ui(Sub() Finestra.ConfigCassaButton.PerformClick())
        Return Modulo(Of T)()
    End Function

    ''' <summary>Fills the dialog's IP, saves, and returns the message shown.</summary>
    Private Shared Function Prova(f As Form, pulsante As String, Optional messaggio As Boolean = True) As String
        Ui(Sub() f.Controls.Find("TextBoxIp", True).Single().Text = "127.0.0.1")
        Clic(CType(f.Controls.Find(pulsante, True).Single(), Button))
        Dim testo As String = If(messaggio, Programma.Messaggio(), "")
        ' Waiting for the form to be disposed makes the following Ini checks read the settings
        ' only after the dialog has finished.
        Attendi(Function() Ui(Function() f.IsDisposed), "the dialog to close")
        Return testo
    End Function

    ''' <summary>
    ''' Polls the calls recorded by Hub for metodo until one has idDocumento as its second element,
    ''' then returns that call's third element as text.
    ''' </summary>
    Private Shared Function Risultato(metodo As String, idDocumento As Integer) As String
        Dim r As Newtonsoft.Json.Linq.JArray = Nothing
        Attendi(Function()
                    ' LastOrDefault picks the newest matching call, so a repeated id yields its
                    ' latest result.
                    r = Hub.Chiamate(metodo).LastOrDefault(Function(x) CInt(x(1)) = idDocumento)
                    Return r IsNot Nothing
                End Function, metodo & " for " & idDocumento)
        Return r(2).ToString()
    End Function

    <Test>
    Public Sub DitronApiTestsTheConnectionAndReportsEachReceipt()
        Assert.That(Prova(Dialogo(Of ImpostazioniDitron)("K-DITRON-API"), "btnSalva"), Iz.EqualTo("Connessione non riuscita"))
        Assert.That(Ini("Ditron", "ip"), Iz.EqualTo("inserire ip"))
        AvviaCasse()
        Prova(Dialogo(Of ImpostazioniDitron)("K-DITRON-API"), "btnSalva", False)
        Assert.That(Ini("Ditron", "ip"), Iz.EqualTo("127.0.0.1"))

        ' The same receipt text is sent twice under ids 6001 and 6002, and the replies must number
        ' it consecutively, 0012-0001 then 0012-0002.
        Dim scontrino As String = "VEND REP=1, PREZZO=15.25, DES='Maglia blu'" & vbLf & "CHIUS T=1" & vbLf
        Hub.Invia("printScontrino", "K-DITRON-API", scontrino, 6001)
        Assert.That(Risultato("salvaRisultatoScontrino", 6001), Iz.EqualTo("0012-0001"))
        Hub.Invia("printScontrino", "K-DITRON-API", scontrino, 6002)
        Assert.That(Risultato("salvaRisultatoScontrino", 6002), Iz.EqualTo("0012-0002"))

        Hub.Invia("printScontrino", "K-DITRON-API", "VEND REP=1, PREZZO=1.00, DES='X'" & vbLf & "ZZZ" & vbLf & "CHIUS T=1" & vbLf, 6003)
        Attendi(Function() _casse.Ricevuti.Count >= 4, "the bad receipt")
        Threading.Thread.Sleep(2000)
        Assert.That(Hub.Chiamate("salvaRisultatoScontrino").Where(Function(x) CInt(x(1)) = 6003), Iz.Empty)
    End Sub

    <Test>
    Public Sub RchApiTestsTheConnectionAndReportsEachReceipt()
        Assert.That(Prova(Dialogo(Of ImpostazioniRCH)("K-RCH-API"), "btnSalva"), Iz.EqualTo("Connessione non riuscita"))
        AvviaCasse()
        Prova(Dialogo(Of ImpostazioniRCH)("K-RCH-API"), "btnSalva", False)
        Assert.That(Ini("RCH", "ip"), Iz.EqualTo("127.0.0.1"))

        ' The RCH receipts use their own command syntax, and their replies must also be numbered
        ' consecutively, 0013-0001 then 0013-0002.
        Hub.Invia("printScontrino", "K-RCH-API", "=R1/$1525/(Maglia blu)" & vbLf & "=T1" & vbLf, 7001)
        Assert.That(Risultato("salvaRisultatoScontrino", 7001), Iz.EqualTo("0013-0001"))
        Hub.Invia("printScontrino", "K-RCH-API", "=R1/$1220/(Cappello)" & vbLf & "=T1" & vbLf, 7002)
        Assert.That(Risultato("salvaRisultatoScontrino", 7002), Iz.EqualTo("0013-0002"))
    End Sub

    <Test>
    Public Sub EpsonTestsTheConnectionAndAnswersEveryCommand()
        ' The POS ip is preset in the settings so that the failed check further down can show that
        ' this address stays untouched.
        Dim f As ImpostazioniEpson = Dialogo(Of ImpostazioniEpson)("K-EPSON", "[Pos]", "ip=127.0.0.1")
        ' The protocol box is ticked before a failing test, so the assertion that follows shows
        ' that a failed connection leaves the protocol flag off.
        Ui(Sub() f.CheckBoxProtocollo.Checked = True)
        Assert.That(Prova(f, "ButtonConnect"), Iz.EqualTo("Connessione non riuscita"))
        Assert.That(variabili.protocolloEpson, Iz.False, "the protocol of a failed test")
        Ui(Sub() Finestra.ConfigCassaButton.PerformClick())
        f = Modulo(Of ImpostazioniEpson)()
        ' A name under the reserved .invalid domain never resolves, which produces the second
        ' failure message, the one that asks to check the ip.
        Ui(Sub() f.TextBoxIp.Text = "cassa.invalid")
        Clic(f.ButtonConnect)
        Assert.That(Messaggio(), Iz.EqualTo("Connessione non riuscita, controllare indirizzo ip"))
        Assert.That(variabili.ipPos, Iz.EqualTo("127.0.0.1"), "the POS address")
        AvviaCasse()
        f = Dialogo(Of ImpostazioniEpson)("K-EPSON")
        Ui(Sub() f.CheckBoxProtocollo.Checked = True)
        Assert.That(Prova(f, "ButtonConnect"), Iz.EqualTo("Parametri corretti, connessione riuscita"))
        Assert.That(Ini("Epson", "ip") & " " & Ini("Epson", "protocollo"), Iz.EqualTo("127.0.0.1 True"))

        ' Two items at 15.25 make the 30.50 payment. The replies must show receipt numbers 1 and
        ' then 2, and the amount written with a decimal comma, 30,50.
        Dim scontrino As String = "<printerFiscalReceipt><beginFiscalReceipt operator=""1"" /><printRecItem operator=""1"" description=""Maglia blu"" quantity=""2"" unitPrice=""15.25"" department=""1"" />" &
            "<printRecTotal operator=""1"" payment=""30.50"" paymentType=""0"" /><endFiscalReceipt operator=""1"" /></printerFiscalReceipt>"
        Hub.Invia("printScontrino", "K-EPSON", scontrino, 8001)
        Assert.That(Risultato("salvarisultatoScontrinoEpson", 8001), Does.Contain("<fiscalReceiptNumber>1</fiscalReceiptNumber>").And.Contain("<fiscalReceiptAmount>30,50</fiscalReceiptAmount>"))
        Hub.Invia("printScontrino", "K-EPSON", scontrino, 8002)
        Assert.That(Risultato("salvarisultatoScontrinoEpson", 8002), Does.Contain("<fiscalReceiptNumber>2</fiscalReceiptNumber>"))

        ' getStato carries no document id, so its reply is read straight from the first element of
        ' the last salvaStatusEpson call instead of through Risultato.
        Hub.Invia("getStato", "K-EPSON", "")
        Attendi(Function() Hub.Chiamate("salvaStatusEpson").Count > 0, "salvaStatusEpson")
        Assert.That(Hub.Chiamate("salvaStatusEpson").Last()(1).ToString(), Does.Contain("success=""true""").And.Contain("<fpStatus>00110</fpStatus>"))
        Hub.Invia("richiestaAnnullo", "K-EPSON", "<printerFiscalReceipt><printRecMessage operator=""1"" messageType=""4"" message=""VOID 0013 0002 15122026 99MEY012345"" /></printerFiscalReceipt>", 8002)
        Assert.That(Risultato("salvaRisultatoAnnullo", 8002), Does.Contain("success=""true"""))
        ' A return that holds only beginFiscalReceipt, with no items, must be answered as a
        ' failure with EPTR_REC_EMPTY.
        Hub.Invia("richiestaReso", "K-EPSON", "<printerFiscalReceipt><beginFiscalReceipt operator=""1"" /></printerFiscalReceipt>", 8001)
        Assert.That(Risultato("salvaRisultatoReso", 8001), Does.Contain("success=""false""").And.Contain("EPTR_REC_EMPTY"))
    End Sub
End Class
