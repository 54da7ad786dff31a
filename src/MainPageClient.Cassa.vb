Imports WelneVel.scriviLog
Imports Newtonsoft.Json
Imports System.Drawing.Printing
Imports System.Net.WebRequestMethods
Imports System.IO
Imports System.Security.Cryptography
Imports File = System.IO.File
Imports Path = System.IO.Path
Imports Newtonsoft.Json.Linq
Imports System.IO.Ports
Imports System.Reflection.Emit
Imports System.Xml
Imports System.Text
Imports System.Data.SqlTypes
Imports System
Imports System.Net.Sockets
Imports Microsoft.AspNet.SignalR.Client
Imports ESCPOS_NET.Emitters
Imports ESCPOS_NET
Imports System.Net
Imports Microsoft.AspNet.SignalR.Client.Transports
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Security
Imports System.Windows.Forms
Imports Microsoft.AspNet.SignalR.Client.Http
Imports DymoSDK.Implementations
Imports System.Xml.Linq
Imports System.IO.Compression
Imports System.Drawing.Text
Imports System.Threading
Partial Public Class MainPageClient
    Inherits System.Windows.Forms.Form

    Public WithEvents stampanteSelezionata As System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' Closing the window is cancelled unless uscita is True. Instead, the form is sent to the tray
    ''' with a message and the value 1000.
    ''' </summary>
    Private Sub MainPageClient_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not uscita Then
            riduciSystemTray("Welnevel ancora attivo", 1000)
            e.Cancel = True
        End If
    End Sub

#Region "AGGIORNAMENTO WelneVel"


    ''' <summary>
    ''' On Yes, downloads the zip from server into app_path and extracts every entry over existing
    ''' files. It then starts setup.exe and kills the current process. app_path is joined by plain
    ''' concatenation, so it must end with a path separator.
    ''' </summary>
    Sub Update_WelneVel()
        Try
            Dim result As Integer = MessageBox.Show("E' presente un nuovo aggiornamento! Vuoi scaricarlo?", "WelneVel", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If (result = DialogResult.Yes) Then
                webclient.DownloadFile("https://" & server & "/dati/welnevel/win/welnevel_windows.zip", app_path & "welnevel_windows.zip")
                webclient.Dispose()
                Using archivio As ZipArchive = ZipFile.OpenRead(app_path & "welnevel_windows.zip")
                    ' Entries with an empty Name are directory entries and are skipped.
                    ' CreateDirectory builds each file's parent folders before extraction.
                    For Each voce As ZipArchiveEntry In archivio.Entries.Where(Function(v) v.Name <> "")
                        Directory.CreateDirectory(Path.GetDirectoryName(app_path & voce.FullName))
                        voce.ExtractToFile(app_path & voce.FullName, True)
                    Next
                End Using
                Process.Start(app_path & "setup.exe")
                Process.GetCurrentProcess().Kill()
                Me.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try

    End Sub

#End Region

#Region "TERMICA"


    ''' <summary>
    ''' Stores the access id that refreshaTermica later sends. The name is written to the ini file
    ''' only when non-empty, and Load reads it back into LabelNomeTermica.
    ''' </summary>
    Public Sub loginConfirmedTermica(IDAccesso As Integer, Etichetta As String, tipoPrinter As Integer, deviceID As String, indirizzoIp As String, port As String)
        idAccessoTermica = IDAccesso
        nomeTermica = Etichetta
        If Not nomeTermica = "" Then
            IniWrite(percorsoFileIni, "Interfaccia", "nometermica", nomeTermica, False)
        End If
        tipoPrinterTermica = tipoPrinter
        idDeviceTermica = deviceID
        If LogIni Then ScriviLogTx("loginConfirmedTermica " & nomeTermica)
    End Sub
    ''' <summary>
    ''' The JSON is deserialized into the shared doc field, which scegliDocumentoTermica and
    ''' PrintMyDocument read. The order is choose, connect to ipTermica:portTermica, print, then
    ''' disconnect. The cortesia variant below differs only in passing False to PrintMyDocument.
    ''' </summary>
    Public Sub stampaDocumentoTermica(documento As String)
        doc = JsonConvert.DeserializeObject(Of Documento)(documento)
        Dim strLogPrint = "Tipo documento:" & doc.tipoDocumento & " - numero documento:  " & doc.strNumero
        If LogIni Then ScriviLogTx("stampaDocumentoTermica:  " & strLogPrint)
        scegliDocumentoTermica(doc)
        networkConnectionTermica(ipTermica, portTermica)
        PrintMyDocument(True)
        networkDisconnectionTermica()
    End Sub
    Public Sub stampaDocumentoCortesiaTermica(documento As String)
        doc = JsonConvert.DeserializeObject(Of Documento)(documento)
        Dim strLogPrint = "Tipo documento:" & doc.tipoDocumento & " numero documento: " & doc.strNumero
        If LogIni Then ScriviLogTx("stampaDocumentoTermica CORTESIA:  " & strLogPrint)
        scegliDocumentoTermica(doc)
        networkConnectionTermica(ipTermica, portTermica)
        PrintMyDocument(False)
        networkDisconnectionTermica()
    End Sub
    ''' <summary>
    ''' Fills the shared ord field, which PrintMyOrder reads between connecting and disconnecting.
    ''' The log line reads ord.numero and ord.data.
    ''' </summary>
    Public Sub stampaOrdineTermica(ordine As String)
        ord = JsonConvert.DeserializeObject(Of ordineDortador)(ordine)
        Dim strLogPrint = "numero ordine: " & ord.numero & "- data: " & ord.data.ToShortDateString
        If LogIni Then ScriviLogTx("stampaOrdineTermica:  " & strLogPrint)
        networkConnectionTermica(ipTermica, portTermica)
        PrintMyOrder()
        networkDisconnectionTermica()
    End Sub
    ''' <summary>
    ''' Same connect, print, disconnect order, with the packing list held in the shared pck field.
    ''' </summary>
    Public Sub stampaPackingTermica(packinglist As String)
        pck = JsonConvert.DeserializeObject(Of packingListDortador)(packinglist)
        Dim strLogPrint = "Id destinatario:" & pck.IDDepDestinatario.ToString & " Titolo distinta: " & pck.titoloDistinta
        If LogIni Then ScriviLogTx("stampaPackingTermica :  " & strLogPrint)
        networkConnectionTermica(ipTermica, portTermica)
        PrintMyPacking()
        networkDisconnectionTermica()
    End Sub
    Public Sub stampaGiftCard(giftcard As String)

        ' The payload is a JSON array of strings, stored in list_card for PrintMyGiftCard.
        list_card = JsonConvert.DeserializeObject(Of String())(giftcard)
        If LogIni Then ScriviLogTx("stampaGiftCard")
        networkConnectionTermica(ipTermica, portTermica)
        PrintMyGiftCard()
        networkDisconnectionTermica()

    End Sub
    Public Sub loginErratoTermica(errore As String)
        strErroreTermica = errore
        If LogIni Then ScriviLogTx("loginErratoTermica - errore connessione dortador: " & strErroreTermica)
    End Sub
#End Region

#Region "CASSA"

    ''' <summary>
    ''' Stores IDAccesso, which refreshaCassa sends and printScontrino uses for its default file
    ''' names. tipoCom selects the transport used by printScontrino. tipoCa is saved to the ini file
    ''' as a protocol label that Load shows. A value matching none of the listed cases leaves that
    ''' ini key unchanged.
    ''' </summary>
    Public Sub loginConfirmed(IDAccessoConf As Integer, info As String, tipoCa As Integer, tipoCom As Integer)
        IDAccesso = IDAccessoConf
        nomeCassa = info
        tipoComunicazioneCassa = tipoCom

        If Not nomeCassa = "" Then
            IniWrite(percorsoFileIni, "Interfaccia", "nomecassa", nomeCassa, False)
        End If
        variabili.tipoCassa = tipoCa
        Select Case variabili.tipoCassa
            Case TipoCassa.OLIVETTI
                IniWrite(percorsoFileIni, "Interfaccia", "protocollocassa", "OLIVETTI", False)
            Case TipoCassa.DITRON
                IniWrite(percorsoFileIni, "Interfaccia", "protocollocassa", "DITRON", False)
            Case TipoCassa.RCH
                IniWrite(percorsoFileIni, "Interfaccia", "protocollocassa", "RCH", False)
            Case TipoCassa.WPOS
                IniWrite(percorsoFileIni, "Interfaccia", "protocollocassa", "WPOS", False)
            Case TipoCassa.EPSON
                IniWrite(percorsoFileIni, "Interfaccia", "protocollocassa", "ePOS", False)
        End Select
        If LogIni Then ScriviLogTx("loginConfirmedCassa tipoCassa=" & variabili.tipoCassa)
    End Sub

    ''' <summary>
    ''' Only stores the error text; unlike the other login-error handlers, it writes no log.
    ''' </summary>
    Public Sub loginErratoCassa(errore As String)
        strErroreCassa = errore
    End Sub
    ''' <summary>
    ''' Works in three phases: pick the command file path by tipoCassa, then write or send
    ''' strScontrino, then watch the result file for file-based transports. A negative idDocumento
    ''' means no result is reported to the server on the HTTP paths.
    ''' </summary>
    Public Sub printScontrino(strScontrino As String, idDocumento As Integer)
        If LogIni Then ScriviLogTx("printScontrino-Inizio")
        Dim pathWposStartFile As String = ""
        Dim nomefile As String = ""
        Select Case variabili.tipoCassa
            Case TipoCassa.WPOS
                ' Extensions are "00" followed by wposCom. For example, wposCom "1" gives
                ' SR_DATI.001 and SR_START.001, with the result expected as SR_OUT.001.
                pathWposStartFile = FileIO.FileSystem.CombinePath(wposPath, "SR_START." & "00" & wposCom)
                nomefile = FileIO.FileSystem.CombinePath(wposPath, "SR_DATI." & "00" & wposCom)

                wposFileRis = "SR_OUT." & "00" & wposCom
            Case TipoCassa.OLIVETTI
                ' Uses the configured name, or else "scontr_" plus IDAccesso plus ".txt". The
                ' result name is filled only when empty, so the first computed value is kept for
                ' later calls.
                If Not olivettiNomeFile = "" Then
                    nomefile = FileIO.FileSystem.CombinePath(olivettiPath, olivettiNomeFile)
                Else
                    nomefile = FileIO.FileSystem.CombinePath(olivettiPath, "scontr_" & IDAccesso & ".txt")
                End If
                If olivettiNomeFileRis = "" Then
                    olivettiNomeFileRis = Path.GetFileName(nomefile)
                End If
            Case TipoCassa.RCH
                If Not RCHNomeFile = "" Then
                    nomefile = FileIO.FileSystem.CombinePath(RCHPath, RCHNomeFile)
                Else
                    nomefile = FileIO.FileSystem.CombinePath(RCHPath, "scontr_" & IDAccesso & ".txt")
                End If
                If RCHNomeFileRis = "" Then
                    ' The result name is taken from the full path. For example,
                    ' C:\rch\scontr_7.txt becomes C:\rch\scontr_7.OK.
                    RCHNomeFileRis = Replace(nomefile, ".txt", ".OK")
                End If
            Case TipoCassa.DITRON
                ' A path is set only for WINECRCOM; with the API transport, nomefile stays empty.
                If tipoComunicazioneCassa = COMUNICAZIONE_DITRON_WINECRCOM Then
                    If Not ditronNomeFile = "" Then
                        nomefile = FileIO.FileSystem.CombinePath(ditronPath, ditronNomeFile)
                    Else
                        nomefile = FileIO.FileSystem.CombinePath(ditronPath, "scontr_" & IDAccesso & ".txt")
                    End If
                End If
        End Select

        If Not variabili.tipoCassa = TipoCassa.WPOS And Not variabili.tipoCassa = TipoCassa.RCH Then
            ' Types other than WPOS and RCH always get a .txt extension. For example, an
            ' olivettiNomeFile of "cmd" becomes "cmd.txt".
            If Not nomefile.EndsWith(".txt") Then
                nomefile = nomefile & ".txt"
            End If
            If Not pathWposStartFile.EndsWith(".txt") And Not pathWposStartFile = "" Then
                pathWposStartFile = pathWposStartFile & ".txt"
            End If
        End If
        ' OnCreatedFileDitron writes the last-receipt request into this same command file.
        nomefile1 = nomefile



        ' Any earlier file is removed first because the writers below open in append mode and
        ' would otherwise add to old content.
        If FileIO.FileSystem.FileExists(nomefile) Then
            FileIO.FileSystem.DeleteFile(nomefile)
        End If
        Dim objWriter As StreamWriter
        Try
            ' A writer is opened only for file transports. The RCH and DITRON API paths send over
            ' HTTP, and EPSON is handed to stampaScontrinoEpson. Case Else opens a UTF-8 file for
            ' any other type.
            Select Case variabili.tipoCassa
                Case TipoCassa.OLIVETTI, TipoCassa.WPOS
                    objWriter = New StreamWriter(nomefile, True)
                Case TipoCassa.RCH
                    If tipoComunicazioneCassa = COMUNICAZIONE_RCH_MULTIDRIVER_SERVER Then
                        objWriter = New StreamWriter(nomefile, True)
                    ElseIf tipoComunicazioneCassa = COMUNICAZIONE_RCH_API Then
                        Dim risposta = requestSoapRCH(ipCassaRCH, strScontrino)
                        If idDocumento >= 0 Then
                            Dim numerodocumento = FormattaNumeroScontrinoRCH(risposta)
                            inviaRisultatoDortador(idDocumento, numerodocumento)
                        End If
                    End If
                Case TipoCassa.DITRON
                    If tipoComunicazioneCassa = COMUNICAZIONE_DITRON_WINECRCOM Then
                        objWriter = New StreamWriter(nomefile, True)
                    ElseIf tipoComunicazioneCassa = COMUNICAZIONE_DITRON_API Then
                        If LogIni Then ScriviLogTx("MainPageClient.vb - printScontrino - COMUNICAZIONE_DITRON_API")
                        Dim info_codice_10 As String = "INFO CODICE=10" & vbLf

                        ' The line count is the number of vbLf-separated pieces minus one. For
                        ' example, "A" vbLf "B" vbLf "C" vbLf splits into four pieces, which gives
                        ' 3.
                        Dim strScontrinoArr As String() = strScontrino.Split(New String() {vbLf}, StringSplitOptions.None)
                        Dim numero_righe_scontrino As Integer = strScontrinoArr.Length - 1
                        If LogIni Then ScriviLogTx("MainPageClient.vb - printScontrino - numero_righe_scontrino -> " & numero_righe_scontrino)

                        Dim contatore_stampa_scontrino As Integer = 1
                        ' Waits synchronously on each HTTP call through .Result. The loop stops at
                        ' the first reply line without "OK". When the counter reaches the line
                        ' count on an OK line, INFO CODICE=10 is sent and the formatted number is
                        ' reported. With the 3-line example, a second line lacking OK ends the
                        ' loop and nothing is reported.
                        For Each line As String In APIRequestDitronAsync(ipCassaDitron, strScontrino).Result.Split(New String() {vbLf}, StringSplitOptions.None)
                            If line.Contains("OK") Then
                                If LogIni Then ScriviLogTx(contatore_stampa_scontrino & ". esito_riga -> " & line)
                            Else
                                If LogIni Then ScriviLogTx(contatore_stampa_scontrino & ". esito_riga -> " & line)
                                Exit For
                            End If
                            If idDocumento >= 0 Then
                                If numero_righe_scontrino = contatore_stampa_scontrino Then
                                    Dim risposta As String = APIRequestDitronAsync(ipCassaDitron, info_codice_10).Result
                                    Dim numerodocumento = FormattaNumeroScontrino(risposta)
                                    inviaRisultatoDortador(idDocumento, numerodocumento)
                                    If LogIni Then ScriviLogTx("MainPageClient.vb printScontrino inviaRisultatoDortador riuscito! ")
                                End If
                            End If
                            contatore_stampa_scontrino = contatore_stampa_scontrino + 1
                        Next
                    End If
                Case TipoCassa.EPSON
                    ' stampaScontrinoEpson is an Async Sub, so printScontrino continues without
                    ' waiting. That method sends the request and reports the answer itself.
                    stampaScontrinoEpson(strScontrino, idDocumento)
                Case Else
                    objWriter = New StreamWriter(nomefile, True, System.Text.Encoding.UTF8)
            End Select
            ' Write and Close are guarded by the same conditions that opened the writer, so
            ' objWriter is used only on paths that created it. Because they sit in separate Try
            ' blocks, a failed write still attempts the close.
            Try
                If Not variabili.tipoCassa = TipoCassa.EPSON Then
                    If variabili.tipoCassa = TipoCassa.DITRON Then
                        If tipoComunicazioneCassa = COMUNICAZIONE_DITRON_WINECRCOM Then
                            objWriter.WriteLine(strScontrino)
                        End If
                    ElseIf variabili.tipoCassa = TipoCassa.RCH Then
                        If tipoComunicazioneCassa = COMUNICAZIONE_RCH_MULTIDRIVER_SERVER Then
                            objWriter.WriteLine(strScontrino)
                        End If
                    Else
                        objWriter.WriteLine(strScontrino)
                    End If
                End If
            Catch exc As Exception
                MessageBox.Show(exc.ToString)
            End Try
            Try
                If Not variabili.tipoCassa = TipoCassa.EPSON Then
                    If variabili.tipoCassa = TipoCassa.DITRON Then
                        If tipoComunicazioneCassa = COMUNICAZIONE_DITRON_WINECRCOM Then
                            objWriter.Close()
                        End If
                    ElseIf variabili.tipoCassa = TipoCassa.RCH Then
                        If tipoComunicazioneCassa = COMUNICAZIONE_RCH_MULTIDRIVER_SERVER Then
                            objWriter.Close()
                        End If
                    Else
                        objWriter.Close()
                    End If

                End If
            Catch exc As Exception
                MessageBox.Show(exc.ToString)
            End Try
            ' The start file, holding wposKey, is written only after the data file has been
            ' closed.
            If variabili.tipoCassa = TipoCassa.WPOS Then
                Dim objWriter2 As StreamWriter
                objWriter2 = New StreamWriter(pathWposStartFile, True)
                Try
                    objWriter2.WriteLine(wposKey)
                Catch exc As Exception
                    MessageBox.Show(exc.ToString)
                End Try
                Try
                    objWriter2.Close()
                Catch exc As Exception
                    MessageBox.Show(exc.ToString)
                End Try
            End If

        Catch Exp As Exception
            ' The exception is recognised by its type name. The message shows the start file path
            ' when it is set, and otherwise the folder of nomefile.
            If Exp.GetType.ToString = "System.IO.DirectoryNotFoundException" Then
                MessageBox.Show("ATTENZIONE - Directory " & If(pathWposStartFile = "", Path.GetDirectoryName(nomefile), pathWposStartFile) & " non trovata oppure non si hanno i permessi necessari per accedervi.")
            Else
                MessageBox.Show(Exp.ToString)
            End If
        End Try

        ' Watching starts only for file transports, using the result folder, the result file name
        ' and idDocumento. The API and EPSON paths have already reported or handed off. This runs
        ' even if writing failed above.
        Select Case variabili.tipoCassa
            Case TipoCassa.OLIVETTI
                monitoraPercorso(olivettiPathRis, olivettiNomeFileRis, variabili.tipoCassa, idDocumento)
            Case TipoCassa.DITRON
                If tipoComunicazioneCassa = COMUNICAZIONE_DITRON_WINECRCOM Then
                    monitoraPercorso(ditronPathRis, ditronNomeFileRis, variabili.tipoCassa, idDocumento)
                End If
            Case TipoCassa.RCH
                If tipoComunicazioneCassa = COMUNICAZIONE_RCH_MULTIDRIVER_SERVER Then
                    monitoraPercorso(RCHPathRis, RCHNomeFileRis, variabili.tipoCassa, idDocumento)
                End If
            Case TipoCassa.WPOS
                monitoraPercorso(wposPathRis, wposFileRis, variabili.tipoCassa, idDocumento)
            Case TipoCassa.NONDEFINITO
            Case TipoCassa.EPSON
        End Select
    End Sub
    ''' <summary>
    ''' Posts xml_epson wrapped in a SOAP envelope to /cgi-bin/fpmate.cgi on ipCassaEpson, over
    ''' https when protocolloEpson is True. responseEpson is cleared first and filled at the end. If
    ''' the request throws, the field stays empty and the exception reaches the caller.
    ''' </summary>
    Public Sub requestSoapEpson(xml_epson As String, protocolloEpson As Boolean)
        Dim protocollo = "http"
        If protocolloEpson Then
            protocollo = "https"
        Else
            protocollo = "http"
        End If
        responseEpson = ""
        Dim httpWReq As HttpWebRequest = CType(WebRequest.Create(protocollo & "://" & ipCassaEpson & "/cgi-bin/fpmate.cgi"), HttpWebRequest)
        httpWReq.Method = "POST"
        httpWReq.ContentType = "text/xml; charset=utf-8"
        ' Accepts the server certificate only when there are no SSL policy errors.
        httpWReq.ServerCertificateValidationCallback = (Function(sender, certificate, chain, sslPolicyErrors) sslPolicyErrors = System.Net.Security.SslPolicyErrors.None)
        Dim soapEnvelopeString As String = "
            <soapenv:Envelope xmlns:soapenv=""http://schemas.xmlsoap.org/soap/envelope/"" xmlns:web=""http://www.example.com/"">
               <soapenv:Header/>
               <soapenv:Body>" & xml_epson & "  
               </soapenv:Body>
            </soapenv:Envelope>"
        Using streamWriter As New StreamWriter(httpWReq.GetRequestStream())
            streamWriter.WriteLine(soapEnvelopeString)
        End Using

        ' Ottiene la risposta dal server
        Dim response As WebResponse = httpWReq.GetResponse()

        ' Legge la risposta del server
        Using responseStream As New StreamReader(response.GetResponseStream())
            responseEpson = responseStream.ReadToEnd()
        End Using
        If LogIni Then ScriviLogTx("MainPageClient.vb - requestSoapEpson" + vbLf + "rispostaEPSON: " & responseEpson)
    End Sub
    ' MOD - RCH WS-FI
    Public Function requestSoapRCH(ip_cassaRCH As String, stringscontrino_rch As String)
        ' Builds a Service element with one cmd child per vbLf-separated line. For example, "A"
        ' vbLf "B" gives two cmd elements, and a trailing vbLf adds an empty one. The document is
        ' posted to /service.cgi on ip_cassaRCH, and the body is both stored in responseRCH and
        ' returned.
        Dim decl As XDeclaration
        decl = New XDeclaration("1.0", "UTF-8", "yes")

        Dim servizio As XElement
        servizio = New XElement("Service")
        Dim array_stringscontrino_rch = stringscontrino_rch.Split({vbLf}, StringSplitOptions.None)
        For Each stringa As String In array_stringscontrino_rch
            servizio.Add(New XElement("cmd", stringa))
        Next

        Dim documentoXml = New XDocument(decl, servizio)
        responseRCH = ""
        Dim httpWReq As HttpWebRequest = CType(WebRequest.Create("http://" & ip_cassaRCH & "/service.cgi"), HttpWebRequest)
        httpWReq.Method = "POST"
        httpWReq.ContentType = "text/xml; charset=utf-8"

        Using streamWriter As New StreamWriter(httpWReq.GetRequestStream())
            streamWriter.WriteLine(documentoXml)
        End Using

        ' Get the response from the server
        Dim response As WebResponse = httpWReq.GetResponse()

        ' Read the response stream and convert it to a string
        Using responseStream As New StreamReader(response.GetResponseStream())
            responseRCH = responseStream.ReadToEnd()
        End Using
        If LogIni Then ScriviLogTx("MainPageClient.vb - requestSoapRCH" + vbLf + "rispostaRCH: " + vbLf & responseRCH)
        Return responseRCH
    End Function
    ''' <summary>
    ''' Reads lastZ and lastDocF from the reply. It adds 1 to lastZ, so "12" becomes "13", passes
    ''' both through getStrLungaNDaString with 4 and 0, and joins them with "-". Any failure (bad
    ''' XML, a missing node, or a non-integer lastZ) is logged, sends -1 with the raw reply, and
    ''' returns "".
    ''' </summary>
    Public Function FormattaNumeroScontrinoRCH(risposta_rch)
        Dim xmlDoc = New XmlDocument
        Dim numeroscontrino As String = ""
        Try
            xmlDoc.LoadXml(risposta_rch)
            Dim zcount As String = xmlDoc.SelectSingleNode("/Service/Request/lastZ").InnerText
            Dim numberIntegrated As String = xmlDoc.SelectSingleNode("/Service/Request/lastDocF").InnerText

            Dim zcount_zeroFill As String = getStrLungaNDaString((Integer.Parse(zcount) + 1).ToString, 4, 0, False)
            Dim numberIntegrated_zeroFill As String = getStrLungaNDaString(numberIntegrated, 4, 0, False)

            numeroscontrino = zcount_zeroFill & "-" & numberIntegrated_zeroFill
        Catch ex As Exception
            scriviLog.ScriviLogTx("MainPageClient.vb - FormattaNumeroScontrinoRCH - catch " & ex.ToString)
            inviaRisultatoDortador(-1, risposta_rch)
        End Try

        Return numeroscontrino
    End Function

#End Region

#Region "DYMO"


    ''' <summary>
    ''' Stores the access id that refreshaDymo sends. The name is written to the ini file only when
    ''' non-empty, and Load reads it back into LabelNomeDymo.
    ''' </summary>
    Public Sub loginConfirmedDymo(IDAccesso As Integer, Etichetta As String, tipoPrinter As Integer, deviceID As String)
        idAccessoDymo = IDAccesso
        nomeDymo = Etichetta
        tipoPrinterDymo = tipoPrinter
        idDeviceDymo = deviceID
        If Not nomeDymo = "" Then
            IniWrite(percorsoFileIni, "Interfaccia", "nomedymo", nomeDymo, False)
        End If
        If LogIni Then ScriviLogTx("loginConfirmedDymo  " & nomeDymo)
    End Sub
    ''' <summary>
    ''' Keeps the error text and logs it when LogIni is set.
    ''' </summary>
    Public Sub loginErratoDymo(errore As String)
        strErroreDymo = errore
        If LogIni Then ScriviLogTx("loginErratoDymo - errore connessione dortador:" & strErroreDymo)
    End Sub
#End Region

    Public WithEvents printer As ImmediateNetworkPrinter
End Class
