' The Zebra label printer over TCP (the printer stand-in) and USB (a device file).
<TestFixture, NonParallelizable>
Public Class Zebra
    ''' <summary>
    ''' The label is sent as it stands, and the tests compare the received file with it exactly.
    ''' </summary>
    Private Const ZPL As String = "^XA^FO50,50^A0N,40,40^FDLDV 0001^FS^BY2^FO50,120^BCN,80,Y,N,N^FD123456789^FS^XZ"

    ''' <summary>
    ''' Writes the Zebra settings with the given key and any extra lines, then starts the program
    ''' and waits for the Zebra login.
    ''' </summary>
    Private Sub AvviaZebra(chiave As String, ParamArray righe As String())
        Impostazioni({"[Zebra]", "key=" & chiave, "[Interfaccia]", "nomezebra=Zebra"}.Concat(righe).ToArray())
        Avvia()
        Attendi(Function() Finestra.refresha_zebra, "the login")
    End Sub

    <Test>
    Public Sub TcpSetupTestsSavesAndPrintsTheZpl()
        Dim porta As Integer = PortaLibera()
        Dim file As String = Path.Combine(Cartella, "zebra" & porta & ".zpl")
        Dim stampante As New StampanteTcp(porta, file, False)
        stampante.Start()
        AvviaZebra("K-ZEBRA")
        ' A key with no USB address is expected to set communication type 1 at login.
        Assert.That(variabili.tipoComunicazioneZebra, Iz.EqualTo(1))

        Ui(Sub() Finestra.ConfigZebraButton.PerformClick())
        Dim f As ConfiguraZebra = Modulo(Of ConfiguraZebra)()
        Ui(Sub() f.TextBoxIp.Text = "127.0.0.1")
        ' A free port with no listener makes the test fail, so the port must stay at its
        ' placeholder.
        Ui(Sub() f.TextBoxPort.Text = PortaLibera().ToString())
        Clic(f.AddZebraButton)
        Assert.That(Messaggio(), Iz.EqualTo("Connessione non riuscita "))
        Attendi(Function() Ui(Function() f.IsDisposed), "the dialog to close")
        Assert.That(Ini("Zebra", "port"), Iz.EqualTo("inserire porta"))

        Ui(Sub() Finestra.ConfigZebraButton.PerformClick())
        f = Modulo(Of ConfiguraZebra)()
        Ui(Sub() f.TextBoxIp.Text = "127.0.0.1")
        Ui(Sub() f.TextBoxPort.Text = porta.ToString())
        Clic(f.AddZebraButton)
        Assert.That(Messaggio(), Iz.EqualTo("Parametri corretti, connessione riuscita"))
        Attendi(Function() Ini("Zebra", "port") = porta.ToString(), "the saved port")
        Assert.That(Ini("Zebra", "ip"), Iz.EqualTo("127.0.0.1"))

        Hub.Invia("stampaLDVZebra", "K-ZEBRA", ZPL)
        Attendi(Function() IO.File.Exists(file) AndAlso IO.File.ReadAllText(file) = ZPL, "the ZPL")
        stampante.Stop()
    End Sub

    <Test>
    Public Sub UsbSetupListsPrintersSavesTheAddressAndPrints()
        ' A descriptor file in zebra-usb with ADDRESS and MODEL lines is what the dialog must
        ' list, as ZD420. The address is a plain file in Cartella, so printing to it can be read
        ' back.
        Directory.CreateDirectory("zebra-usb")
        Dim dispositivo As String = Path.Combine(Cartella, "usb-zd420.prn")
        IO.File.WriteAllLines(Path.Combine("zebra-usb", "zd420"), {"ADDRESS=" & dispositivo, "MODEL=ZD420"})
        AvviaZebra("K-ZEBRA-USB")
        Ui(Sub() Finestra.ConfigZebraButton.PerformClick())
        Dim f As ConfiguraZebra = Modulo(Of ConfiguraZebra)()
        Assert.That(Ui(Function() f.ChooseZebraComboBox.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToList()), Iz.EqualTo({"ZD420"}))
        Ui(Sub() f.ChooseZebraComboBox.SelectedIndex = 0)
        Ui(Sub() f.AddZebraButton.PerformClick())
        ' Saving must store the descriptor's ADDRESS as the usbaddress.
        Assert.That(Ini("Zebra", "usbaddress"), Iz.EqualTo(dispositivo))

        Hub.Invia("stampaLDVZebra", "K-ZEBRA-USB", ZPL)
        Attendi(Function() IO.File.Exists(dispositivo) AndAlso IO.File.ReadAllText(dispositivo) = ZPL, "the ZPL on the USB device")
    End Sub

    <Test>
    Public Sub DeleteClearsTheZebra()
        ' The extra usbaddress line lets the test check that delete resets both the key and the
        ' USB address.
        AvviaZebra("K-ZEBRA", "[Zebra]", "usbaddress=/dev/null")
        Ui(Sub() Finestra.DeleteZebraButton.PerformClick())
        Assert.That(Ini("Zebra", "key"), Iz.EqualTo("inserire key"))
        Assert.That(Ini("Zebra", "usbaddress"), Iz.EqualTo("inserire usbaddress"))
        ' After delete, the Add button must become visible again.
        Attendi(Function() Ui(Function() Finestra.AddZebraButton.Visible), "the Add button")
    End Sub
End Class
