' The thermal ESC/POS printer, printing to the printer stand-in.
<TestFixture, NonParallelizable>
Public Class Termica
    Private _stampante As StampanteTcp
    Private _porta As Integer
    Private _file As String

    <SetUp>
    Public Sub Prepara()
        _porta = PortaLibera()
        _file = Path.Combine(Cartella, "termica" & _porta)
        _stampante = New StampanteTcp(_porta, _file, True)
        _stampante.Start()
        Impostazioni("[Termica]", "key=K-TERMICA", "ip=127.0.0.1", "port=" & _porta, "[Interfaccia]", "nometermica=Termica banco")
        Avvia()
        Attendi(Function() Finestra.refresha_termica AndAlso variabili.tipoPrinterTermica = 1, "the login")
    End Sub

    <TearDown>
    Public Sub Chiudi()
        _stampante.Stop()
    End Sub

    ''' <summary>
    ''' Polls the printout file until it contains every expected fragment, then returns the whole
    ''' text. A missing file counts as no text, so polling simply goes on. The failure text includes
    ''' the last content read, so a timeout shows what was actually printed.
    ''' </summary>
    Private Function Stampato(ParamArray attesi As String()) As String
        Dim testo As String = ""
        Attendi(Function()
                    testo = If(File.Exists(_file & ".txt"), File.ReadAllText(_file & ".txt"), "")
                    Return attesi.All(Function(a) testo.Contains(a))
                End Function, "the printout: " & String.Join(" | ", attesi) & vbLf & testo)
        Return testo
    End Function

    <Test>
    Public Sub ConfiguraTermicaTestPrintSavesOrReportsTheFailure()
        Dim altra As Integer = PortaLibera()
        Dim seconda As New StampanteTcp(altra, _file & "b", True)
        seconda.Start()
        Ui(Sub() Finestra.ConfigTermicaButton.PerformClick())
        Dim f As ConfiguraTermica = Modulo(Of ConfiguraTermica)()
        Ui(Sub() f.TextBoxPort.Text = altra.ToString())
        Clic(f.ButtonConnect)
        Assert.That(Messaggio(), Iz.EqualTo("Parametri corretti, connessione riuscita"))
        Attendi(Function() Ini("Termica", "port") = altra.ToString(), "the saved port")
        Attendi(Function() File.Exists(_file & "b.txt") AndAlso File.ReadAllText(_file & "b.txt").Contains("CONNESSIONE RIUSCITA"), "the test print")
        seconda.Stop()

        Ui(Sub() Finestra.ConfigTermicaButton.PerformClick())
        f = Modulo(Of ConfiguraTermica)()
        ' A fresh free port has no listener, so the check fails. The expected message ends with a
        ' space.
        Ui(Sub() f.TextBoxPort.Text = PortaLibera().ToString())
        Clic(f.ButtonConnect)
        Assert.That(Messaggio(), Iz.EqualTo("Connessione non riuscita "))
        Attendi(Function() Ui(Function() f.IsDisposed), "the dialog to close")

        ' The failed attempt must leave the port saved by the successful one.
        Assert.That(Ini("Termica", "port"), Iz.EqualTo(altra.ToString()))
    End Sub

    <Test>
    Public Sub ReceiptAndInvoicePrintLinesPricesAndTotals()
        ' [CUT] marks the end of a printout, so the checks run only on a complete document. The
        ' VAT summary line shows taxable 34.000 and tax 7.480, and 34.00 + 7.48 gives the 41.48
        ' total. The quantities 2 + 1 give the total quantity of 3.
        Hub.Invia("stampaDocumentoTermica", "K-TERMICA", File.ReadAllText("scontrino.json"))
        Dim testo As String = Stampato("[CUT]")
        StringAssert.Contains("Negozio Rossi", testo)
        StringAssert.Contains("Vendita al banco n. 0005", testo)
        StringAssert.Contains("A1  2x  Maglia blu" & vbLf & "25.00 22%", testo)
        StringAssert.Contains("B2  1x  Cappello" & vbLf & "9.00 22%", testo)
        StringAssert.Contains("TOTALE COMPLESSIVO                         41.48", testo)
        StringAssert.Contains("DI CUI IVA                                  7.48", testo)
        StringAssert.Contains("Totale quantità 3", testo)
        StringAssert.Contains("22%       34.000                           7.480", testo)
        StringAssert.Contains("Tot. Punti 120", testo)
        StringAssert.DoesNotContain("Contanti", testo)

        ' Deleting the file stops the [CUT] of the receipt from satisfying the wait for the
        ' invoice.
        File.Delete(_file & ".txt")
        Hub.Invia("stampaDocumentoTermica", "K-TERMICA", File.ReadAllText("fattura.json"))
        testo = Stampato("[CUT]")
        StringAssert.Contains("Fattura n.F-0021", testo)
        StringAssert.Contains("Mario Bianchi", testo)
        StringAssert.Contains("CODICE  QT  DESCRIZIONE               PREZZO IVA", testo)
        StringAssert.Contains("A1  2x  Maglia blu" & vbLf & "15.25 22%", testo)
        ' The discount prints as its own row, with a negative price, under the item it reduces.
        StringAssert.Contains("C3  2x  Sciarpa" & vbLf & "9.00 22%" & vbLf & "Sconto" & vbLf & "-1.00 22%", testo)
        StringAssert.Contains("E0  1x  Libro" & vbLf & "8.00 N2", testo)
        StringAssert.Contains("TOTALE COMPLESSIVO                         38.50", testo)
        StringAssert.Contains("Bonifico                                   38.50", testo)
        StringAssert.Contains("MOD.PAGAMENTO     SCADENZA     PAGATO    IMPORTO", testo)
        ' The 20.00 installment prints only once, and the residual 18.50 equals 38.50 less 20.00.
        Assert.That(Text.RegularExpressions.Regex.Matches(testo, "SI +20\.00").Count, Iz.EqualTo(1), "an installment without a payment mode prints no line")
        StringAssert.Contains("Residuo da concordare                      18.50", testo)
        StringAssert.Contains("Banca Uno  IT60X0542811101000000123456", testo)
        StringAssert.Contains("N2: Esente art. 74", testo)
        StringAssert.DoesNotContain("Vendita al banco", testo)
    End Sub

    <Test>
    Public Sub CourtesyOrderPackingAndGiftCardPrintTheirItems()
        Hub.Invia("stampaDocumentoCortesiaTermica", "K-TERMICA", File.ReadAllText("scontrino.json"))
        ' The courtesy copy is awaited on its heading, barcode and cut. It keeps the item rows but
        ' no prices or totals.
        Dim testo As String = Stampato("Scontrino Cortesia:", "[BARCODE 73 {B0000123]", "[CUT]")
        StringAssert.Contains("A1  2x  Maglia blu", testo)
        StringAssert.Contains("Grazie e arrivederci", testo)
        StringAssert.DoesNotContain("25.00", testo)
        StringAssert.DoesNotContain("TOTALE COMPLESSIVO", testo)

        File.Delete(_file & ".txt")
        ' The order total of 30.50 includes 5.50 VAT, since 30.50 / 1.22 = 25.00 and 30.50 − 25.00
        ' = 5.50.
        Hub.Invia("stampaOrdineTermica", "K-TERMICA", File.ReadAllText("ordine.json"))
        testo = Stampato("[CUT]")
        StringAssert.Contains("Ordine n.0012 del 15/12/2026", testo)
        StringAssert.Contains("A1  2x Maglia blu " & vbLf & "30.50 22%", testo)
        StringAssert.Contains("TOTALE COMPLESSIVO                         30.50", testo)
        StringAssert.Contains("DI CUI IVA                                  5.50", testo)
        StringAssert.Contains("Acconto pagato", testo)

        File.Delete(_file & ".txt")
        Hub.Invia("stampaPackingTermica", "K-TERMICA", File.ReadAllText("packing.json"))
        testo = Stampato("[CUT]")
        StringAssert.Contains("Distinta 7", testo)
        ' The packing list shows fractional quantities, such as 1.5, and a total quantity of 3.50.
        StringAssert.Contains(" 1.5x        B2    Nastro", testo)
        StringAssert.Contains("QUANTITA COMPLESSIVA                        3.50", testo)

        File.Delete(_file & ".txt")
        Hub.Invia("stampaGiftCard", "K-TERMICA", File.ReadAllText("giftcard.json"))
        testo = Stampato("[CUT]")
        StringAssert.Contains("GIFT CARD", testo)
        StringAssert.Contains("Valore 50,00 €", testo)
        StringAssert.Contains("[BARCODE 67 8001234567890]", testo)
    End Sub

    <Test>
    Public Sub EachPrintoutHasOnlyItsOwnRecipientAndPayments()
        ' The order is printed first, with a deposit and a contact, so that the receipt printed
        ' next proves that neither carries over between documents.
        Hub.Invia("stampaOrdineTermica", "K-TERMICA", File.ReadAllText("ordine.json"))
        Stampato("Acconto pagato", "Mario Bianchi", "[CUT]")
        File.Delete(_file & ".txt")
        Hub.Invia("stampaDocumentoTermica", "K-TERMICA", File.ReadAllText("scontrino.json"))
        Dim testo As String = Stampato("Vendita al banco n. 0005", "[CUT]")
        StringAssert.DoesNotContain("Acconto", testo)
        StringAssert.DoesNotContain("Mario Bianchi", testo)

        File.Delete(_file & ".txt")
        Hub.Invia("stampaDocumentoTermica", "K-TERMICA", File.ReadAllText("fattura.json"))
        ' The invoice prints its contact and destination block. The order that follows, stripped
        ' of its contact, must show neither.
        Stampato("Mario Bianchi", "Magazzino Nord", "[CUT]")
        File.Delete(_file & ".txt")
        ' An order without contact, whose payment row is longer than the 48 columns.
        Hub.Invia("stampaOrdineTermica", "K-TERMICA", File.ReadAllText("ordine.json").Replace("""strContatto"":""Mario Bianchi"",", "").Replace("""Acconto""", """Saldo alla consegna della merce"""))
        ' The long payment label must stay on one line with its mode, separated by two spaces.
        testo = Stampato("Saldo alla consegna della merce  Contanti", "[CUT]")
        StringAssert.DoesNotContain("Mario Bianchi", testo)
        StringAssert.DoesNotContain("Magazzino Nord", testo)
    End Sub

    <Test>
    Public Sub GoodGiftCardAfterABadOnePrintsOnlyItsOwnText()
        ' The program's log for today, in percTmp, is where the failed gift card is expected to be
        ' reported.
        Dim log As String = Path.Combine(variabili.percTmp, "LOG" & Date.Now.ToString("yyyyMMdd") & ".txt")
        ' This gift card array cannot be printed, and the failure is logged. The valid card sent
        ' next must not contain any of its text.
        Hub.Invia("stampaGiftCard", "K-TERMICA", "[""CARTA ERRATA"",""FEED|due""]")
        Attendi(Function() File.Exists(log) AndAlso File.ReadAllText(log).Contains("PrintMyGiftCard - catch"), "the logged failure")
        Hub.Invia("stampaGiftCard", "K-TERMICA", File.ReadAllText("giftcard.json"))
        StringAssert.DoesNotContain("CARTA ERRATA", Stampato("GIFT CARD", "[CUT]"))
    End Sub

    <Test>
    Public Sub DeleteClearsThePrinter()
        ' Deleting must clear the printer object and reset both ini values to their placeholders.
        Ui(Sub() Finestra.DeleteTermicaButton.PerformClick())
        Assert.That(Finestra.printer, Iz.Null)
        Assert.That(Ini("Termica", "ip"), Iz.EqualTo("inserire ip"))
        Assert.That(Ini("Termica", "port"), Iz.EqualTo("inserire porta"))
    End Sub
End Class
