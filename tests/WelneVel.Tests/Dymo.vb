' The Dymo label printer, printing into the printer folders of the DYMO SDK stand-in.
<TestFixture, NonParallelizable>
Public Class Dymo

    <SetUp>
    Public Sub Prepara()
        ' Each test starts with empty folders for both printers, with an "offline" file in the 450
        ' folder only.
        For Each stampante As String In {"LabelWriter 450", "LabelWriter 550"}
            If Directory.Exists(Path.Combine("dymo", stampante)) Then Directory.Delete(Path.Combine("dymo", stampante), True)
            Directory.CreateDirectory(Path.Combine("dymo", stampante))
        Next
        File.WriteAllText(Path.Combine("dymo", "LabelWriter 450", "offline"), "")
    End Sub

    <Test>
    Public Sub ConfiguraDymoListsPrintersAndKeepsTheChoice()
        Impostazioni("[Dymo]", "key=K-DYMO", "[Interfaccia]", "nomedymo=Dymo magazzino")
        Avvia()
        Ui(Sub() Finestra.ConfigDymoButton.PerformClick())
        Dim f As ConfiguraDymo = Modulo(Of ConfiguraDymo)()
        Assert.That(Ui(Function() f.ChooseDymoComboBox.Items.Cast(Of String).ToList()), Iz.EqualTo({"LabelWriter 450", "LabelWriter 550"}))
        ' With the 450 folder holding the offline file, the 550 is expected to be preselected.
        Assert.That(Ui(Function() f.ChooseDymoComboBox.Text), Iz.EqualTo("LabelWriter 550"))
        Ui(Sub() f.AddDymoButton.PerformClick())
        Assert.That(Ini("Dymo", "nome"), Iz.EqualTo("LabelWriter 550"))
        ' A new run must read the saved name back into variabili.
        Avvia()
        Assert.That(variabili.dymo_printer_name, Iz.EqualTo("LabelWriter 550"))
    End Sub

    ''' <summary>Logs the Dymo in, sends stampaEtichetteDymo with the six templates and these six row lists, and returns the labels printed.</summary>
    Private Shared Function Stampa(numero As Integer, ParamArray righe As String()) As List(Of Xml.Linq.XDocument)
        ' nome selects the 550 folder as the print target.
        Impostazioni("[Dymo]", "key=K-DYMO", "nome=LabelWriter 550")
        Avvia()
        Attendi(Function() Finestra.refresha_dymo, "the login")
        ' Labels are fetched over HTTP from the same port as the hub.
        Dim url As String = "http://127.0.0.1:" & PortaHub & "/etichette/"
        ' Six templates followed by the six given row lists, twelve names in all.
        Dim nomi = {"code128.dymo", "code128saldo.dymo", "ean8.dymo", "ean8saldo.dymo", "ean13.dymo", "ean13saldo.dymo"}.Concat(righe)
        ' The URL list is sent as one argument.
        Hub.Invia("stampaEtichetteDymo", "K-DYMO", New Object() {nomi.Select(Function(n) url & n).ToArray()})
        Dim cartella As String = Path.Combine("dymo", "LabelWriter 550")
        ' Waits for the expected number of label files, then pauses so the last one is fully
        ' written before it is loaded.
        Attendi(Function() Directory.GetFiles(cartella, "label*.xml").Length = numero, numero & " labels")
        Threading.Thread.Sleep(500)
        ' Sorted by file name, so labels are compared in print order.
        Dim etichette = Directory.GetFiles(cartella, "label*.xml").OrderBy(Function(x) x).Select(Function(x) Xml.Linq.XDocument.Load(x)).ToList()
        Assert.That(etichette.Count, Iz.EqualTo(numero))
        Return etichette
    End Function

    ''' <summary>
    ''' Finds the Name element with this value, then returns the first Text or String element under
    ''' its parent.
    ''' </summary>
    Private Shared Function Valore(e As Xml.Linq.XDocument, nome As String) As String
        Return e.Descendants("Name").First(Function(n) n.Value = nome).Parent.Descendants().First(Function(d) d.Name = "Text" OrElse d.Name = "String").Value
    End Function

    <Test>
    Public Sub LabelsFetchedByUrlPrintOnePerRow()
        ' Six row lists produce five labels.
        Dim etichette = Stampa(5, "code128.json", "code128saldo.json", "ean8.json", "ean8saldo.json", "ean13.json", "ean13saldo.json")
        Assert.That(etichette.Select(Function(e) Valore(e, "BARCODE")), Iz.EqualTo({"ART-001", "ART-002", "ART-003", "9638507", "800123456789"}))
        Assert.That(etichette.Select(Function(e) Valore(e, "TESTO1") & "/" & Valore(e, "TESTO2") & "/" & Valore(e, "TESTOPREZZO")),
                    Iz.EqualTo({"Maglia blu/Taglia M/15,25", "Cappello/Unica/12,20", "Sciarpa/Rossa/20,00", "Guanti/Neri/8,00", "Libro/Romanzo/18,00"}))
        Assert.That(Valore(etichette(2), "TESTOPREZZOSALDO"), Iz.EqualTo("9,90"))
        ' The third label carries the sale price 9,90 and the fourth has none.
        Assert.That(Valore(etichette(3), "TESTOPREZZOSALDO"), Iz.Empty)
        ' Only the offline file may be in the 450 folder, so nothing was printed there.
        Assert.That(Directory.GetFiles(Path.Combine("dymo", "LabelWriter 450")).Length, Iz.EqualTo(1))
    End Sub

    <Test>
    Public Sub SaldoRowWithNoAfterAPricedOnePrintsNoSalePrice()
        ' A priced ean8 row alternates with a saldo row, three times, and every saldo row must
        ' print an empty sale price.
        Dim etichette = Stampa(6, "ean8.json", "saldo.json", "ean8.json", "saldo.json", "ean8.json", "saldo.json")
        Assert.That(etichette.Select(Function(e) Valore(e, "TESTO1") & "/" & Valore(e, "TESTOPREZZOSALDO")),
                    Iz.EqualTo({"Sciarpa/9,90", "Guanti/", "Sciarpa/9,90", "Guanti/", "Sciarpa/9,90", "Guanti/"}))
    End Sub

    <Test>
    Public Sub DeleteClearsTheDymo()
        Impostazioni("[Dymo]", "key=K-DYMO", "nome=LabelWriter 550", "[Interfaccia]", "nomedymo=Dymo magazzino")
        Avvia()
        Attendi(Function() Finestra.refresha_dymo, "the login")
        Ui(Sub() Finestra.DeleteDymoButton.PerformClick())
        ' Delete writes both placeholders back.
        Assert.That(Ini("Dymo", "key"), Iz.EqualTo("inserire key"))
        Assert.That(Ini("Dymo", "nome"), Iz.EqualTo("inserire nome"))
        Attendi(Function() Ui(Function() Finestra.AddDymoButton.Visible), "the Add button")
    End Sub
End Class
