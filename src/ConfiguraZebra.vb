' Configures how the program reaches a Zebra printer, over TCP or USB as chosen by
' variabili.tipoComunicazioneZebra. On load, only the controls for the active mode stay visible:
' TCP fills the IP and port boxes from the shared settings, and USB fills the combobox with the
' printers found by discovery. The button applies the choice to variabili and to the ini file at
' variabili.percorsoFileIni, which hold the state shared with the rest of the program. TCP is
' saved only after a test connection succeeds, while USB saves the selected printer's address.
Imports Zebra.Sdk.Comm
Imports Zebra.Sdk.Printer.Discovery


Public Class ConfiguraZebra

    'classe e proprietà standard per contenere gli elementi della combobox
    Public Class ComboboxItem

        Public Property Text As String
        Public Property Value As Object
        ''' <summary>
        ''' The combobox shows Text, the printer model, while Value keeps the discovery address that
        ''' the button later saves.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class


    Private Sub ConfiguraZebra_Load(sender As Object, e As EventArgs) Handles Me.Load


        ' Only the TCP and USB values are handled; any other value leaves every control visible
        ' and empty.
        If variabili.tipoComunicazioneZebra = COMUNICAZIONE_ZEBRA_TCP Then
            'Configurazione IP
            LabelUsb.Hide()
            ChooseZebraComboBox.Hide()
            TextBoxIp.Text = variabili.ipZebra
            TextBoxPort.Text = variabili.portZebra

        ElseIf variabili.tipoComunicazioneZebra = COMUNICAZIONE_ZEBRA_USB Then

            'Configurazione USB
            LabelIP.Hide()
            LabelPort.Hide()
            TextBoxIp.Hide()
            TextBoxPort.Hide()

            Try
                ' Only ConnectionException is caught and logged here, and the completion log below
                ' runs even when discovery failed.
                For Each printer As DiscoveredUsbPrinter In UsbDiscoverer.GetZebraUsbPrinters(New ZebraPrinterFilter())


                    'aggiunge le stampanti in collegamento usb alla combobox'
                    Dim address = printer.DiscoveryDataMap("ADDRESS")
                    Dim model = printer.DiscoveryDataMap("MODEL")

                    Dim oComboboxItem As New ComboboxItem()
                    oComboboxItem.Text = model
                    ' The ADDRESS entry, not the model, is what identifies the printer when it is
                    ' saved.
                    oComboboxItem.Value = address

                    ChooseZebraComboBox.Items.Add(oComboboxItem)


                Next

            Catch e2 As ConnectionException
                If variabili.LogIni Then scriviLog.ScriviLogTx(String.Format("ConfiguraZebra.vb -  Error discovering local printers: {0}", e2.Message))
            End Try

            If variabili.LogIni Then scriviLog.ScriviLogTx("ConfiguraZebra.vb - Done discovering local printers.")

        End If

    End Sub

    Private Sub AddZebraButton_Click(sender As Object, e As EventArgs) Handles AddZebraButton.Click


        If variabili.tipoComunicazioneZebra = COMUNICAZIONE_ZEBRA_TCP Then

            ' This stays False unless Open succeeds and the connection then reports Connected.
            Dim connesso As Boolean = False

            'TCP connection
            variabili.ipZebra = TextBoxIp.Text
            ' The typed values go into the shared settings before the test, so a failed attempt
            ' logs exactly what was tried.
            variabili.portZebra = TextBoxPort.Text

            Dim zebraTcp As TcpConnection

            Try
                zebraTcp = New TcpConnection(variabili.ipZebra, variabili.portZebra)

                'Open connection
                zebraTcp.Open()

                connesso = zebraTcp.Connected

            Catch exConn As Exception
                connesso = False
                If variabili.LogIni Then scriviLog.ScriviLogTx("AddZebraButton_Click - Connessione zebra non riuscita - ip: " & variabili.ipZebra & " - porta: " & variabili.portZebra & " Eccezione:" & exConn.ToString)
                ' After a failure, the shared settings are reset to prompt text and the ini file
                ' is left unchanged.
                variabili.ipZebra = "inserire ip"
                variabili.portZebra = "inserire porta"
                MessageBox.Show("Connessione non riuscita ")
            End Try


            If connesso = True Then
                'Close connection
                zebraTcp.Close()
                zebraTcp = Nothing
                MessageBox.Show("Parametri corretti, connessione riuscita")

                If variabili.LogIni Then scriviLog.ScriviLogTx("AddZebraButton_Click - Connessione Zebra - Parametri corretti, connessione riuscita")

                'registro nel file ini il nuovo ip e la porta
                Try
                    ' The ini file is written only after a successful test connection.
                    FileIniUtils.IniWrite(variabili.percorsoFileIni, "Zebra", "ip", variabili.ipZebra, False)
                    FileIniUtils.IniWrite(variabili.percorsoFileIni, "Zebra", "port", variabili.portZebra, False)
                Catch ex As Exception
                    scriviLog.ScriviLogTx(" ButtonConnect_Click - termica - errore scrittura nel file ini - " & ex.ToString)
                End Try


            End If

            ' The form closes whether or not the test connected.
            Me.Close()


        ElseIf variabili.tipoComunicazioneZebra = COMUNICAZIONE_ZEBRA_USB Then
            ' With no printer selected, the form stays open so the user can choose one.
            If ChooseZebraComboBox.SelectedItem Is Nothing Then Exit Sub
            Dim usbaddressdes As String = CType(ChooseZebraComboBox.SelectedItem, ConfiguraZebra.ComboboxItem).Value.ToString()
            'scrivo se non ho già la descrizione della usb
            If variabili.usbaddressZebra <> usbaddressdes Then
                If variabili.key_zebra <> "inserire key" Then

                    variabili.usbaddressZebra = CType(ChooseZebraComboBox.SelectedItem, ConfiguraZebra.ComboboxItem).Value.ToString()
                    If variabili.LogIni Then scriviLog.ScriviLogTx("AddZebraButton_Click - zebra aggiunta ->" & variabili.usbaddressZebra)
                    'registro nel file ini il nuovo indirizzo usb
                    FileIniUtils.IniWrite(variabili.percorsoFileIni, "Zebra", "usbaddress", variabili.usbaddressZebra, False)
                End If
            End If
            Me.Close()

        End If


    End Sub


End Class
