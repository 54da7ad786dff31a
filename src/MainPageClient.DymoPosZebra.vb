Imports System.IO
Imports System.Net.Sockets
Imports System.Threading.Thread
Imports Microsoft.VisualBasic.FileIO
Imports Newtonsoft.Json

Imports Microsoft.AspNet.SignalR.Client

Imports System.Security.Cryptography.X509Certificates
Imports System.Net
Imports System.Net.Security

Imports ESCPOS_NET
Imports DymoSDK.Implementations

Partial Public Class MainPageClient
    Inherits System.Windows.Forms.Form

#Region "dymo"

    ''' <summary>
    ''' Prints Dymo labels in six formats, in this order: Code 128, Code 128 with sale price, EAN-8,
    ''' EAN-8 with sale price, EAN-13 and EAN-13 with sale price. parametri must hold at least 12
    ''' URLs. Entries 0 to 5 return the label templates and entries 6 to 11 return the rows for the
    ''' matching format. For each format that has rows, the template is loaded once, the shared
    ''' label object fields are bound to it, and one label is printed for each row.
    ''' </summary>
    Sub stampaEtichetteDymo(parametri() As String)
        ' The six templates are stored in form fields rather than locals, so they stay set after
        ' this call even if a later request or parse fails.
        labelXml128 = funzioni.richiestaHTTP(parametri(0), "", "", "", Nothing, Nothing)
        labelXml128Saldo = funzioni.richiestaHTTP(parametri(1), "", "", "", Nothing, Nothing)
        labelXmlEan8 = funzioni.richiestaHTTP(parametri(2), "", "", "", Nothing, Nothing)
        labelXmlEan8Saldo = funzioni.richiestaHTTP(parametri(3), "", "", "", Nothing, Nothing)
        labelXmlEan13 = funzioni.richiestaHTTP(parametri(4), "", "", "", Nothing, Nothing)
        labelXmlEan13Saldo = funzioni.richiestaHTTP(parametri(5), "", "", "", Nothing, Nothing)

        ' Response 6 is used with template 0, response 7 with template 1, and so on up to 11 with
        ' 5. Each response is parsed below as a JSON array of rows.
        Dim resp_ch128 As String = funzioni.richiestaHTTP(parametri(6), "", "", "", Nothing, Nothing)
        Dim resp_ch128_saldo As String = funzioni.richiestaHTTP(parametri(7), "", "", "", Nothing, Nothing)
        Dim resp_ean8 As String = funzioni.richiestaHTTP(parametri(8), "", "", "", Nothing, Nothing)
        Dim resp_ean8_saldo As String = funzioni.richiestaHTTP(parametri(9), "", "", "", Nothing, Nothing)
        Dim resp_ean13 As String = funzioni.richiestaHTTP(parametri(10), "", "", "", Nothing, Nothing)

        Dim resp_ean13_saldo As String = funzioni.richiestaHTTP(parametri(11), "", "", "", Nothing, Nothing)
        ' etDymo rows feed the plain formats. etDymoSaldo rows also carry TESTOPREZZOSALDO for the
        ' sale-price formats. All six requests and parses finish before any label is printed.
        Dim lista_ch128 As List(Of etDymo) = JsonConvert.DeserializeObject(Of List(Of etDymo))(resp_ch128)
        Dim lista_ch128_saldo As List(Of etDymoSaldo) = JsonConvert.DeserializeObject(Of List(Of etDymoSaldo))(resp_ch128_saldo)
        Dim lista_EAN8 As List(Of etDymo) = JsonConvert.DeserializeObject(Of List(Of etDymo))(resp_ean8)
        Dim lista_EAN8_saldo As List(Of etDymoSaldo) = JsonConvert.DeserializeObject(Of List(Of etDymoSaldo))(resp_ean8_saldo)
        Dim lista_EAN13 As List(Of etDymo) = JsonConvert.DeserializeObject(Of List(Of etDymo))(resp_ean13)
        Dim lista_EAN13_saldo As List(Of etDymoSaldo) = JsonConvert.DeserializeObject(Of List(Of etDymoSaldo))(resp_ean13_saldo)

        ' An empty list skips its format completely, so that format's template is never loaded
        ' into dymoSDKLabel.
        If lista_ch128.Count > 0 Then

            ' The template has to be loaded before loadObjectsLabel runs, because the label object
            ' references are looked up in whatever label is currently loaded.
            dymoSDKLabel.LoadLabelFromXML(labelXml128)

            ' This rebinds the shared LabelObject fields to the objects of the template just
            ' loaded. Without it, the updates would address objects from the previous format's
            ' template.
            loadObjectsLabel(dymoSDKLabel)

            ' The counter only advances when logging is on, so it numbers the logged labels within
            ' this one format.
            Dim contatore_et_print As Integer = 0
            For Each row As etDymo In lista_ch128

                ' The same label instance is reused for every row. Each field is overwritten
                ' before the label is printed again.
                dymoSDKLabel.UpdateLabelObject(LabelObjectBarcode, row.BARCODE)
                ' The CODICE object is optional in the template and, when present, shows the
                ' barcode value as text. Only the two Code 128 sections fill it.
                If LabelObjectCodice IsNot Nothing Then
                    dymoSDKLabel.UpdateLabelObject(LabelObjectCodice, row.BARCODE)
                End If
                dymoSDKLabel.UpdateLabelObject(LabelObjectTesto1, row.TESTO1)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTesto2, row.TESTO2)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTestoPrezzo1, row.TESTOPREZZO)

                If LogIni Then    ' Se attivo scrive le impostazioni nel Log
                    contatore_et_print += 1
                    ScriviLogTx("stampaEtichetteDymo - FORMATO COD 128 etichetta n. " & contatore_et_print)
                End If
                ' printDymo already catches print exceptions itself. This extra Try logs anything
                ' else that escapes, whatever the LogIni setting.
                Try
                    printDymo(dymoSDKLabel, dymo_printer_name)
                Catch ex As Exception
                    ScriviLogTx("stampaEtichetteDymo - catch " & ex.ToString)
                End Try


            Next

        End If

        If lista_ch128_saldo.Count > 0 Then

            dymoSDKLabel.LoadLabelFromXML(labelXml128Saldo)

            loadObjectsLabel(dymoSDKLabel)

            Dim contatore_et_print As Integer = 0
            ' For each row, the fields are the same as in the plain Code 128 section, plus the
            ' sale price.
            For Each row As etDymoSaldo In lista_ch128_saldo

                dymoSDKLabel.UpdateLabelObject(LabelObjectBarcode, row.BARCODE)
                If LabelObjectCodice IsNot Nothing Then
                    dymoSDKLabel.UpdateLabelObject(LabelObjectCodice, row.BARCODE)
                End If
                dymoSDKLabel.UpdateLabelObject(LabelObjectTesto1, row.TESTO1)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTesto2, row.TESTO2)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTestoPrezzo1, row.TESTOPREZZO)
                ' "NO" means the row has no sale price. The field is then set to empty text, so a
                ' sale price from the previous row does not stay on the reused label.
                If row.TESTOPREZZOSALDO <> "NO" Then
                    dymoSDKLabel.UpdateLabelObject(LabelObjectTestoPrezzoSaldo, row.TESTOPREZZOSALDO)
                Else
                    dymoSDKLabel.UpdateLabelObject(LabelObjectTestoPrezzoSaldo, "")
                End If
                If LogIni Then    ' Se attivo scrive le impostazioni nel Log
                    contatore_et_print += 1
                    ScriviLogTx("stampaEtichetteDymo - 'FORMATO COD 128 SALDO etichetta n°: " & contatore_et_print)
                End If
                printDymo(dymoSDKLabel, dymo_printer_name)
            Next

        End If

        If lista_EAN8.Count > 0 Then

            dymoSDKLabel.LoadLabelFromXML(labelXmlEan8)

            loadObjectsLabel(dymoSDKLabel)

            Dim contatore_et_print As Integer = 0
            For Each row As etDymo In lista_EAN8
                ' Only the first 7 characters are sent to the barcode object. For example,
                ' "12345670" becomes "1234567". A shorter value passes unchanged, because
                ' Strings.Left returns the whole string.
                Dim codice_ean As String = Strings.Left(row.BARCODE.ToString, 7)

                dymoSDKLabel.UpdateLabelObject(LabelObjectBarcode, codice_ean)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTesto1, row.TESTO1)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTesto2, row.TESTO2)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTestoPrezzo1, row.TESTOPREZZO)

                If LogIni Then    ' Se attivo scrive le impostazioni nel Log
                    contatore_et_print += 1
                    ScriviLogTx("stampaEtichetteDymo - 'FORMATO COD EAN8 etichetta n°: " & contatore_et_print)
                End If
                printDymo(dymoSDKLabel, dymo_printer_name)

            Next

        End If

        If lista_EAN8_saldo.Count > 0 Then

            dymoSDKLabel.LoadLabelFromXML(labelXmlEan8Saldo)

            loadObjectsLabel(dymoSDKLabel)

            Dim contatore_et_print As Integer = 0
            For Each row As etDymoSaldo In lista_EAN8_saldo
                ' This trims to 7 characters the same way as the plain EAN-8 section.
                Dim codice_ean As String = Strings.Left(row.BARCODE.ToString, 7)

                dymoSDKLabel.UpdateLabelObject(LabelObjectBarcode, codice_ean)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTesto1, row.TESTO1)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTesto2, row.TESTO2)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTestoPrezzo1, row.TESTOPREZZO)
                If row.TESTOPREZZOSALDO <> "NO" Then
                    dymoSDKLabel.UpdateLabelObject(LabelObjectTestoPrezzoSaldo, row.TESTOPREZZOSALDO)
                Else
                    dymoSDKLabel.UpdateLabelObject(LabelObjectTestoPrezzoSaldo, "")
                End If
                If LogIni Then    ' Se attivo scrive le impostazioni nel Log
                    contatore_et_print += 1
                    ScriviLogTx("stampaEtichetteDymo - 'FORMATO COD EAN8 SALDO etichetta n°: " & contatore_et_print)
                End If
                printDymo(dymoSDKLabel, dymo_printer_name)

            Next

        End If

        If lista_EAN13.Count > 0 Then

            dymoSDKLabel.LoadLabelFromXML(labelXmlEan13)

            loadObjectsLabel(dymoSDKLabel)

            Dim contatore_et_print As Integer = 0
            For Each row As etDymo In lista_EAN13
                ' Only the first 12 characters are kept. For example, "8001234567890" becomes
                ' "800123456789", and a shorter value passes whole.
                Dim codice_ean As String = Strings.Left(row.BARCODE.ToString, 12)

                dymoSDKLabel.UpdateLabelObject(LabelObjectBarcode, codice_ean)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTesto1, row.TESTO1)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTesto2, row.TESTO2)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTestoPrezzo1, row.TESTOPREZZO)

                If LogIni Then    ' Se attivo scrive le impostazioni nel Log
                    contatore_et_print += 1
                    ScriviLogTx("stampaEtichetteDymo - 'FORMATO COD EAN13 etichetta n°: " & contatore_et_print)
                End If
                printDymo(dymoSDKLabel, dymo_printer_name)

            Next

        End If

        If lista_EAN13_saldo.Count > 0 Then

            dymoSDKLabel.LoadLabelFromXML(labelXmlEan13Saldo)

            loadObjectsLabel(dymoSDKLabel)
            Dim contatore_et_print As Integer = 0
            For Each row As etDymoSaldo In lista_EAN13_saldo
                ' This trims to 12 characters the same way as the plain EAN-13 section.
                Dim codice_ean As String = Strings.Left(row.BARCODE.ToString, 12)

                dymoSDKLabel.UpdateLabelObject(LabelObjectBarcode, codice_ean)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTesto1, row.TESTO1)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTesto2, row.TESTO2)
                dymoSDKLabel.UpdateLabelObject(LabelObjectTestoPrezzo1, row.TESTOPREZZO)
                If row.TESTOPREZZOSALDO <> "NO" Then
                    dymoSDKLabel.UpdateLabelObject(LabelObjectTestoPrezzoSaldo, row.TESTOPREZZOSALDO)
                Else
                    dymoSDKLabel.UpdateLabelObject(LabelObjectTestoPrezzoSaldo, "")
                End If
                If LogIni Then    ' Se attivo scrive le impostazioni nel Log
                    contatore_et_print += 1
                    ScriviLogTx("stampaEtichetteDymo - 'FORMATO COD EAN13 SALDO - etichetta n°: " & contatore_et_print)
                End If
                printDymo(dymoSDKLabel, dymo_printer_name)

            Next

        End If
    End Sub
#End Region

#Region "POS"
    ''' <summary>
    ''' Stores the POS access id, name and terminal type from a confirmed login. The name is written
    ''' to Interfaccia/nomepos, which TimerInterfaccia_Tick reads to decide which POS buttons to
    ''' show.
    ''' </summary>
    Sub loginConfirmedPos(IDAccesso As Integer, Etichetta As String, tipoPrinter As Integer)

        '=== Conferma login, avvio stampante
        idAccessoPos = IDAccesso
        nomePos = Etichetta

        ' An empty label leaves the name already saved in the ini unchanged, while nomePos in
        ' memory becomes empty.
        If nomePos <> "" Then
            IniWrite(percorsoFileIni, "Interfaccia", "nomepos", nomePos, False)
        End If
        tipoTerminalPos = tipoPrinter

        If LogIni Then    ' Se attivo scrive le impostazioni nel Log
            ScriviLogTx("loginConfirmedPos " & nomePos)
        End If

    End Sub

    ''' <summary>
    ''' Keeps the error text in strErrorePos. It is written to the log only when LogIni is on.
    ''' </summary>
    Sub loginErratoPos(ByVal errore As String)
        '=== Mostra lerrore del login
        strErrorePos = errore
        If LogIni Then    ' Se attivo scrive le impostazioni nel Log
            ScriviLogTx("loginErratoPos - errore connessione dortador: " & strErrorePos)
        End If

    End Sub

    ''' <summary>
    ''' Connects to ipPos and portPos, sends the closure with two eight-zero arguments, then
    ''' disconnects. No connection is held between calls, so each call pays for a new connect.
    ''' </summary>
    Sub chiusuraPos()

        funzioniPOS.Connect(ipPos, portPos)
        ClosurePOS("00000000", "00000000")
        Disconnect()

    End Sub

    ''' <summary>
    ''' Follows the same connect, command, disconnect order as chiusuraPos, but requests the totals
    ''' instead.
    ''' </summary>
    Sub totaliPos()

        funzioniPOS.Connect(ipPos, portPos)
        TotalsPOS("00000000", "00000000")
        Disconnect()

    End Sub

#End Region

#Region "stampanteZebra"
    ' === Procedure stampante zebra
    '================
    Sub loginConfirmedZebra(IDAccesso As Integer, Etichetta As String, tipoPrinter As Integer, tipoComunicazionePrinter As Integer)

        '=== Conferma login, avvio stampante
        idAccessoZebra = IDAccesso
        nomeZebra = Etichetta
        ' This value picks the branch in stampaLDVZebra. Any value other than the USB or TCP
        ' constant makes that method send nothing.
        tipoComunicazioneZebra = tipoComunicazionePrinter   ' COMUNICAZIONE_ZEBRA_USB = 2     COMUNICAZIONE_ZEBRA_TCP = 1

        ' As with the POS, an empty label keeps the name that is already saved in the ini.
        If nomeZebra <> "" Then
            IniWrite(percorsoFileIni, "Interfaccia", "nomezebra", nomeZebra, False)
        End If
        tipoPrinterZebra = tipoPrinter
        If LogIni Then    ' Se attivo scrive le impostazioni nel Log
            ScriviLogTx("loginConfirmedZebra " & nomeZebra)
        End If

    End Sub
    '
    Sub loginErratoZebra(ByVal errore As String)
        '=== Mostra lerrore del login
        strErroreZebra = errore
        If LogIni Then    ' Se attivo scrive le impostazioni nel Log
            ScriviLogTx("loginErratoZebra - errore connessione dortador: " & strErroreZebra)
        End If

    End Sub
    '
    Sub stampaLDVZebra(zpl As String)
        ' The whole ZPL text goes into the log, so a large label produces a long log entry.
        If LogIni Then    ' Se attivo scrive le impostazioni nel Log
            ScriviLogTx("stampaLDVZebra:  " & zpl)
        End If
        ' USB mode uses usbaddressZebra, and TCP mode uses ipZebra and portZebra. Each call opens
        ' its own connection and closes it after sending.
        If tipoComunicazioneZebra = COMUNICAZIONE_ZEBRA_USB Then
            Dim connection As Zebra.Sdk.Comm.UsbConnection = Nothing
            Try
                connection = New Zebra.Sdk.Comm.UsbConnection(usbaddressZebra)
                connection.Open()
                Dim printerObj As Zebra.Sdk.Printer.ZebraPrinter
                ' Start with a call to the ZebraPrinterFactory to create the printer
                printerObj = Zebra.Sdk.Printer.ZebraPrinterFactory.GetInstance(Zebra.Sdk.Printer.PrinterLanguage.ZPL, connection)
                ' The cast to ToolsUtil exposes SendCommand, which passes the ZPL string to the
                ' printer as it is.
                Dim printer = CType(printerObj, Zebra.Sdk.Printer.ToolsUtil)
                printer.SendCommand(zpl)
                connection.Close()
                connection = Nothing
            Catch ex As Exception
                ScriviLogTx("stampaLDVZebra - COMUNICAZIONE_ZEBRA_USB - catch -> " & ex.ToString)
                ' On failure, the connection is closed only if it was created. The exception is
                ' logged whatever the LogIni setting.
                If connection IsNot Nothing Then connection.Close()
            End Try
        ElseIf tipoComunicazioneZebra = COMUNICAZIONE_ZEBRA_TCP Then
            Dim connection As Zebra.Sdk.Comm.TcpConnection = Nothing
            Try
                ' portZebra is passed on as it is stored, and the same open, send, close order is
                ' used as in the USB branch.
                connection = New Zebra.Sdk.Comm.TcpConnection(ipZebra, portZebra)
                connection.Open()
                Dim printerObj As Zebra.Sdk.Printer.ZebraPrinter
                ' Start with a call to the ZebraPrinterFactory to create the printer
                printerObj = Zebra.Sdk.Printer.ZebraPrinterFactory.GetInstance(Zebra.Sdk.Printer.PrinterLanguage.ZPL, connection)
                Dim printer = CType(printerObj, Zebra.Sdk.Printer.ToolsUtil)
                printer.SendCommand(zpl)
                connection.Close()
                connection = Nothing
            Catch ex As Exception
                ScriviLogTx("stampaLDVZebra - COMUNICAZIONE_ZEBRA_TCP - catch -> " & ex.ToString)
                If connection IsNot Nothing Then connection.Close()
            End Try
        End If

    End Sub
#End Region

#Region "cassa"

    ''' <summary>
    ''' Detaches the fiscal register. It stops its hub connection and timer, resets the key, resets
    ''' the ini section of the current model, clears the type and names, and asks for one panel
    ''' refresh.
    ''' </summary>
    Sub CancellaCassa()

        If connectionCassa IsNot Nothing Then connectionCassa.Stop()
        TimerCassa.Stop()
        myHubCassa = Nothing
        strErroreCassa = ""
        ' === azzero key. Parte client non associato
        IniWrite(percorsoFileIni, "General", "key", "inserire key", False)
        ' The key is read back so key_cassa holds exactly the placeholder that is now in the file.
        key_cassa = IniRead(percorsoFileIni, "General", "key", "", False)

        ' Only the section of the model currently set is reset. When no model is set, this part is
        ' skipped and only the common reset below runs.
        If tipoCassa <> TipoCassa.NONDEFINITO Then

            Select Case tipoCassa

                Case TipoCassa.OLIVETTI
                    IniWrite(percorsoFileIni, "Olivetti", "path", Application.StartupPath, False)
                    IniWrite(percorsoFileIni, "Olivetti", "nomefile", "", False)
                    IniWrite(percorsoFileIni, "Olivetti", "nomefileRis", "", False)
                    olivettiNomeFile = ""
                    olivettiNomeFileRis = ""

                Case TipoCassa.DITRON
                    IniWrite(percorsoFileIni, "Ditron", "path", Application.StartupPath, False)
                    IniWrite(percorsoFileIni, "Ditron", "nomefile", "", False)
                    IniWrite(percorsoFileIni, "Ditron", "nomefileRis", "", False)
                    IniWrite(percorsoFileIni, "Ditron", "ip", "inserire ip", False)
                    ipCassaDitron = "inserire ip"
                    ditronNomeFile = ""

                Case TipoCassa.WPOS
                    IniWrite(percorsoFileIni, "WPOS", "path", Application.StartupPath, False)
                    IniWrite(percorsoFileIni, "WPOS", "chiaveWpos", "", False)
                    IniWrite(percorsoFileIni, "WPOS", "com", "1", False)

                    wposPathRis = Application.StartupPath
                    wposKey = ""
                    ' wposCom is read back from the file and becomes "1", the value just written.
                    wposCom = IniRead(percorsoFileIni, "WPOS", "com", "", False)
                Case TipoCassa.RCH
                    IniWrite(percorsoFileIni, "RCH", "path", Application.StartupPath, False)
                    IniWrite(percorsoFileIni, "RCH", "nomefile", "scontrino.txt", False)
                    IniWrite(percorsoFileIni, "RCH", "ip", "inserire ip", False)
                    ipCassaRCH = "inserire ip"
                    ' The RCH result file name is set in memory to scontrino.OK, but it is not
                    ' written to the ini.
                    RCHNomeFile = "scontrino.txt"
                    RCHNomeFileRis = "scontrino.OK"

                Case TipoCassa.EPSON
                    IniWrite(percorsoFileIni, "Epson", "ip", "inserire ip", False)
                    IniWrite(percorsoFileIni, "Epson", "protocollo", "False", False)
                    ipCassaEpson = "inserire ip"
                    protocolloEpson = False
                ' An unknown model only shows a message. The common reset below still runs, so the
                ' type is cleared anyway.
                Case Else
                    MessageBox.Show("Cassa sconosciuta")
            End Select

        End If

        tipoCassa = TipoCassa.NONDEFINITO
        nomeCassa = ""
        IniWrite(percorsoFileIni, "Interfaccia", "nomecassa", "", False)
        ' LabelProtocolloFiscale shows this text on the next TimerInterfaccia_Tick pass.
        IniWrite(percorsoFileIni, "Interfaccia", "protocollocassa", "[non assegnato]", False)
        refresha_cassa = False
        refresha_interfaccia = True
        ' A short interval gives a quick panel pass. TimerInterfaccia_Tick stops the timer once
        ' the refresh is done.
        TimerInterfaccia.Interval = 100
        TimerInterfaccia.Start()
    End Sub

    ''' <summary>
    ''' Posts a SOAP printer status query to /cgi-bin/fpmate.cgi on the given host and returns the
    ''' raw response text. There is no Try here, so network and HTTP errors reach the caller.
    ''' protocolloEpson set to True selects https.
    ''' </summary>
    Shared Function GetStatusEpson(ipEpson As String, protocolloEpson As Boolean) As String
        Dim respData As String = ""
        Dim protocollo As String = "http"
        If protocolloEpson Then
            protocollo = "https"
        Else
            protocollo = "http"
        End If
        ' POST Status request operator request with envelope

        Dim xmlEnvelope As String

        xmlEnvelope = "
            <soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:web=""http://www.example.com/"">
                                                                                                                     <soapenv:Header/>
                                                                                                                     <soapenv:Body>
                                                                                                                         <printerCommand>
                                                                                                                             <queryPrinterStatus operator="""" statusType=""""/>
                                                                                                                         </printerCommand>
                                                                                                                     </soapenv:Body>
                                                                                                                 </soapenv:Envelope>"
        Dim request As HttpWebRequest = CType(WebRequest.Create(protocollo & "://" & ipEpson & "/cgi-bin/fpmate.cgi"), HttpWebRequest)
        request.Method = "POST"        ' The Method of the request
        request.ContentType = "text/xml; charset=utf-8"
        ' The callback returns True only when sslPolicyErrors is None. A certificate with any
        ' policy error fails the request.
        request.ServerCertificateValidationCallback = Function(sender, certificate, chain, sslPolicyErrors) sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
        ' Write the request body
        Using requestStream As Stream = request.GetRequestStream()
            ' Disposing the writer flushes the envelope into the request stream. The body must be
            ' complete before GetResponse is called.
            Using writer As New StreamWriter(requestStream)
                writer.WriteLine(xmlEnvelope)
            End Using
        End Using
        ' GetResponse throws a WebException for HTTP error statuses, so respData is only returned
        ' for a successful reply.
        Dim response As WebResponse = request.GetResponse()
        Using readerStream As StreamReader = New StreamReader(response.GetResponseStream())
            respData = readerStream.ReadToEnd()
        End Using
        Return respData
    End Function

    ''' <summary>
    ''' Watches the register's result file for one document. The single shared watcher is replaced
    ''' by a new one on percorso, filtered to nomefile. The document id is stored in the field for
    ''' that model, and the model's handler is attached; the handler later sends that id with the
    ''' receipt number.
    ''' </summary>
    Function monitoraPercorso(percorso As String, nomefile As String, tipocassa As Integer, iddocumento As Integer) As String
        ' === Legge il numero di scontrino di una determinata cassa

        If LogIni Then    ' Se attivo scrive le impostazioni nel Log
            ScriviLogTx("monitoraPercorso - inizio - percorso = " & percorso & " - nomefile = " & nomefile)
        End If

        ' Disposing the previous watcher stops its events, so only the most recent document is
        ' being watched.
        If watcher IsNot Nothing Then watcher.Dispose()
        watcher = New FileSystemWatcher
        watcher.Path = percorso


        ' For Ditron, the old result file is deleted first, so that the new result raises a
        ' Created event. The FileName filter is needed for creation events, while the other models
        ' react to LastWrite changes.
        If tipocassa = CASSA_DITRON Then
            ' Se è ditron bisogna eliminare il file_esito prima di tutto.
            Dim file_esito_da_eliminare As String = Microsoft.VisualBasic.FileIO.FileSystem.CombinePath(percorso, nomefile)

            If System.IO.File.Exists(file_esito_da_eliminare) Then
                Try
                    System.IO.File.Delete(file_esito_da_eliminare)
                    If LogIni Then    ' Se attivo scrive le impostazioni nel Log
                        ScriviLogTx("monitoraPercorso - file_esito eliminato con successo!")
                    End If

                Catch ex As Exception
                    If LogIni Then    ' Se attivo scrive le impostazioni nel Log
                        ScriviLogTx("monitoraPercorso - Errore durante l'eliminazione del file: " & ex.Message)
                    End If

                End Try
            Else
                If LogIni Then    ' Se attivo scrive le impostazioni nel Log
                    ScriviLogTx("monitoraPercorso - file_esito inesistente")
                End If

            End If
            watcher.NotifyFilter = NotifyFilters.FileName Or NotifyFilters.LastWrite
        Else
            watcher.NotifyFilter = NotifyFilters.LastWrite
        End If

        watcher.EnableRaisingEvents = True
        ' The filter limits events to nomefile, so changes to other files in percorso raise
        ' nothing.
        watcher.Filter = nomefile


        ' An Epson value or any other type gets a watcher with no handler attached, so its events
        ' do nothing.
        Select Case tipocassa

            Case CASSA_OLIVETTI
                lastIdDocumentoOlivetti = iddocumento
                AddHandler watcher.Changed, New FileSystemEventHandler(AddressOf OnChangedFileOlivetti)

            Case CASSA_DITRON
                lastIdDocumentoDitron = iddocumento
                AddHandler watcher.Created, New FileSystemEventHandler(AddressOf OnCreatedFileDitron)

            Case CASSA_RCH
                lastIdDocumentoRCH = iddocumento
                AddHandler watcher.Changed, New FileSystemEventHandler(AddressOf OnChangedFileRCH)

            Case CASSA_WPOS
                lastIdDocumentoWPOS = iddocumento
                AddHandler watcher.Changed, New FileSystemEventHandler(AddressOf OnChangedFileWpos)

        End Select

    End Function

    '== Olivetti file_esito.txt
    ' Define the event handlers.
    Private Sub OnChangedFileOlivetti(ByVal sender As Object, ByVal e As FileSystemEventArgs)

        If LogIni Then    ' Se attivo scrive le impostazioni nel Log
            ScriviLogTx("OnChangedFileOlivetti - inizio" & e.ChangeType)
        End If

        ' A further change event of a result already sent finds the watcher stopped; an empty or
        ' half-written file fails to split and the watcher waits for the next change.
        If Not TryCast(sender, FileSystemWatcher).EnableRaisingEvents Then Exit Sub
        Try
            ' The file's first line is split at ": " and the second part goes to Sformatta. For
            ' example, a first line "N: 0012" yields "0012" before formatting. A line without ": "
            ' throws, so the watcher stays on.
            Dim valore_num_scontrino As String = Sformatta(Split(Split(leggiRisultatoOlivetti(), vbCrLf)(0), ": ")(1), False, False, False)
            TryCast(sender, FileSystemWatcher).EnableRaisingEvents = False
            ScriviLogTx("OnChangedFileOlivetti - valore_num_scontrino=" & valore_num_scontrino)
            ScriviLogTx("OnChangedFileOlivetti - fine")

            ' This sends the id stored by monitoraPercorso, not anything read from the file.
            inviaRisultatoDortador(lastIdDocumentoOlivetti, valore_num_scontrino)
        Catch ex As Exception
            ScriviLogTx("OnChangedFileOlivetti - catch " & ex.ToString)
        End Try

    End Sub


    '== Ditron file_esito.txt
    ' Define the event handlers.

    Private Sub OnCreatedFileDitron(ByVal sender As Object, ByVal e As FileSystemEventArgs)

        Dim path_percorso_file_esito_ditron As String = ""    ' inizializzata meglio qua
        Dim risultatoDitron As String = ""    'inizializzata meglio qua

        If LogIni Then    ' Se attivo scrive le impostazioni nel Log
            ScriviLogTx($"OnCreatedFileDitron - inizio:   {e.FullPath} {e.ChangeType}")
        End If

        ' The result file is read from ditronPathRis. An empty text means the receipt succeeded,
        ' and any text is logged as the error reply.
        risultatoDitron = leggiRisultatoDitron(ditronPathRis, ditronNomeFileRis)
        ' == 06-10-21 Gestione Errori scontrino
        If risultatoDitron.Length = 0 Then
            If LogIni Then    ' Se attivo scrive le impostazioni nel Log
                ScriviLogTx("OnCreatedFileDitron - scontrino e' andato a buon fine!")
            End If
            ' nomefile1 is the file that receives the follow-up request for the last receipt
            ' number.
            path_percorso_file_esito_ditron = nomefile1

            ' The request joins ditronPath and the file name with "/". For example, ditronPath
            ' "C:\D" and file "u.txt" give FILE='C:\D/u.txt'.
            Dim info_codice_10 = "INFO CODICE=10, FILE='" & ditronPath & "/" & nomeFileUltimoScontrinoDitron & "'"

            ' This blocks the watcher's event thread for one second before the request file is
            ' written.
            Task.Delay(1000).Wait()    ' Sembra risolvere problemi, richiamare al più presto il file ditron appena creato.

            ' A negative lastIdDocumentoDitron skips the follow-up, so no receipt number is sent
            ' for that document.
            If lastIdDocumentoDitron >= 0 Then    'scrive il file da leggere da parte di Ditron

                WriteToFile(path_percorso_file_esito_ditron, info_codice_10)
                If LogIni Then    ' Se attivo scrive le impostazioni nel Log
                    ScriviLogTx("OnCreatedFileDitron - WriteToFile completato - file generato in questo path => " & path_percorso_file_esito_ditron)
                End If
                ' The second watcher has no Filter and listens for LastWrite, so a write to any
                ' file in ditronPath triggers OnChangedUltimoScontrinoDitron.
                If watcher_ultimoscontrino IsNot Nothing Then watcher_ultimoscontrino.Dispose()
                watcher_ultimoscontrino = New FileSystemWatcher
                watcher_ultimoscontrino.Path = ditronPath
                watcher_ultimoscontrino.NotifyFilter = NotifyFilters.LastWrite
                watcher_ultimoscontrino.EnableRaisingEvents = True
                AddHandler watcher_ultimoscontrino.Changed, New FileSystemEventHandler(AddressOf OnChangedUltimoScontrinoDitron)

            End If
        Else
            ' == Errori 06-10-21
            If LogIni Then    ' Se attivo scrive le impostazioni nel Log
                ScriviLogTx("OnCreatedFileDitron - risposta errori scontrino da ditron: " & risultatoDitron)
            End If

        End If
        ' The creation watcher is stopped in both branches. After an error reply, that document is
        ' no longer monitored.
        TryCast(sender, FileSystemWatcher).EnableRaisingEvents = False

    End Sub

    Public Sub OnChangedUltimoScontrinoDitron(ByVal sender As Object, ByVal e As FileSystemEventArgs)

        If LogIni Then    ' Se attivo scrive le impostazioni nel Log
            ScriviLogTx("OnChangedUltimoScontrinoDitron - inizio")
        End If

        ' Reads the file named in the request written by OnCreatedFileDitron, from the same
        ' ditronPath folder.
        Dim testoFileEsitoUltimoScontrino = leggiRisultatoDitron(ditronPath, nomeFileUltimoScontrinoDitron)

        Dim valore_num_scontrino = FormattaNumeroScontrino(testoFileEsitoUltimoScontrino)


        ' The watcher is stopped before sending, so later writes in the folder do not send the
        ' same document again.
        TryCast(sender, FileSystemWatcher).EnableRaisingEvents = False
        inviaRisultatoDortador(lastIdDocumentoDitron, valore_num_scontrino)


        If LogIni Then    ' Se attivo scrive le impostazioni nel Log
            ScriviLogTx("OnChangedUltimoScontrinoDitron - inviaRisultatoDortador effettuato")
        End If
    End Sub

    ''' <summary>
    ''' Joins the first two groups of 4 characters with "-". For example, "00120034" gives
    ''' "0012-0034", and any characters after the eighth are ignored. Input shorter than 8
    ''' characters throws ArgumentOutOfRangeException.
    ''' </summary>
    Function FormattaNumeroScontrino(numscontrino As String)
        Dim progressivo = numscontrino.Substring(0, 4)
        Dim numero_scontrino = numscontrino.Substring(4, 4)
        Return progressivo + "-" + numero_scontrino
    End Function


#End Region


End Class
