' Handles the results of two file-watched receipt drivers, prints text pages and sets up or clears
' an ESC/POS printer connection. Each watcher handler reads a driver's result text, extracts a
' receipt number and passes it to inviaRisultatoDortador with the last document id sent to that
' driver. The print handler consumes the shared aText field page by page. CancellaTermica resets
' the printer fields and their ini entries and then wakes TimerInterfaccia to refresh the
' interface.
Imports System.Drawing.Printing
Imports ESCPOS_NET


Partial Public Class MainPageClient
    Inherits System.Windows.Forms.Form

    Private Sub OnChangedFileRCH(sender As Object, e As IO.FileSystemEventArgs)
        ' A further change event of a result already sent finds the watcher stopped.
        If Not TryCast(sender, IO.FileSystemWatcher).EnableRaisingEvents Then Exit Sub
        If LogIni = True Then
            ScriviLogTx("OnChangedFileRCH - inizio")
        End If
        ' leggiRisultatoRCH runs outside the Try, so only the parsing below is guarded by the
        ' catch.
        Dim risultato As String = leggiRisultatoRCH()
        Try
            Dim arr() As String = Split(risultato, "=")
            Dim valore_num_scontrino As String = arr(1)
            If LogIni = True Then
                ScriviLogTx("arr(1)= " & arr(1))
            End If

            ' This keeps the first four characters between the first and second "=". For example,
            ' "X=0123;Y" gives "0123". An empty or half-written file fails here and the watcher
            ' waits for the next change.
            Dim num_scontrino As String = valore_num_scontrino.Substring(0, 4) 'il numero scontrino è solitamente di 4 digit
            ' The watcher is stopped only after the substring has succeeded, so an incomplete file
            ' leaves it running for the next change event.
            TryCast(sender, IO.FileSystemWatcher).EnableRaisingEvents = False
            ScriviLogTx("OnChangedFileRCH - num_scontrino= " & num_scontrino)
            ScriviLogTx("OnChangedFileRCH - fine")
            'ricerca se contiene ZREP=
            If risultato.Contains("ZREP") = True Then
                ' arr(2) is the text between the second and third "=". For "X=0123;ZREP=0042;",
                ' arr(1) is "0123;ZREP", giving "0123", and arr(2) is "0042;", giving arr_znum(0)
                ' = "0042". The number sent is getStrLungaNDaString("0042", 4, "0", False) joined
                ' to "0123" by "-".
                Dim arr_znum() As String = Split(arr(2), ";")
                If LogIni = True Then
                    ScriviLogTx("arr_znum(0)= " & arr_znum(0))
                End If
                Dim num_scontrino_completo As String = getStrLungaNDaString(arr_znum(0), 4, "0", False) & "-" & num_scontrino
                ScriviLogTx("OnChangedFileRCH - num_scontrino_completo= " & num_scontrino_completo)

                inviaRisultatoDortador(lastIdDocumentoRCH, num_scontrino_completo)
                ' Leaving here stops the short number from also being sent for the same result.
                Exit Sub
            End If
            inviaRisultatoDortador(lastIdDocumentoRCH, num_scontrino)
        Catch ex As Exception
            ScriviLogTx("OnChangedFileRCH - catch " & ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the RCH handler, this one stops the watcher before parsing, so each enabling of the
    ''' watcher handles one change event whether or not a number is found.
    ''' </summary>
    Private Sub OnChangedFileWpos(sender As Object, e As IO.FileSystemEventArgs)
        If LogIni = True Then
            ScriviLogTx("OnChangedFileWpos - inizio")
        End If

        Dim risultato As String = leggiRisultatoWPOS()
        TryCast(sender, IO.FileSystemWatcher).EnableRaisingEvents = False
        Try
            ' Only the second line is parsed, and a result with fewer than two lines sends
            ' nothing.
            Dim arr_main() As String = Split(risultato, vbCrLf)
            If arr_main.Length >= 2 Then
                ' A single-space split keeps an empty token for each extra space, which shifts the
                ' index used below. With tokens "SCONTR. N. 1 DEL 0045,X", arr(4) is "0045,X" and
                ' the number sent is "0045".
                Dim arr() As String = Split(arr_main(1), " ")
                If arr.Contains("SCONTR.") = True Then
                    Dim arr_scontrino() As String = Split(arr(4), ",")
                    Dim valore_num_scontrino As String = arr_scontrino(0)
                    ScriviLogTx("OnChangedFileWpos - valore_num_scontrino=" & valore_num_scontrino)
                    ScriviLogTx("OnChangedFileWpos - fine")

                    inviaRisultatoDortador(lastIdDocumentoWPOS, valore_num_scontrino)
                End If
            End If
        Catch ex As Exception
            ScriviLogTx("OnChangedFileWpos - catch " & ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' MarginBounds limits how much of aText is measured and drawn on each page. The drawn
    ''' characters are then cut off, and another page is requested while any text remains. aText
    ''' must be set before each print job, because it is empty at the end of one.
    ''' </summary>
    Private Sub stampanteSelezionata_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles stampanteSelezionata.PrintPage
        Dim linesFilled, charsFitted As Integer

        e.Graphics.MeasureString(aText, Me.Font, e.MarginBounds.Size, StringFormat.GenericTypographic, charsFitted, linesFilled)
        e.Graphics.DrawString(aText, Me.Font, Brushes.Black, e.MarginBounds, StringFormat.GenericTypographic)

        aText = aText.Substring(charsFitted)
        e.HasMorePages = (aText.Length > 0)
    End Sub

    ''' <summary>
    ''' Clears the live connection, timer and error text first, so no printing runs on the old
    ''' settings while the ini values are replaced.
    ''' </summary>
    Public Sub CancellaTermica()
        printer = Nothing
        If connectionTermica IsNot Nothing Then connectionTermica.Stop()
        TimerTermica.Stop()
        myHubTermica = Nothing
        strErroreTermica = ""

        FileIniUtils.IniWrite(percorsoFileIni, "Termica", "key", "inserire key", False)
        FileIniUtils.IniWrite(percorsoFileIni, "Termica", "ip", "inserire ip", False)
        FileIniUtils.IniWrite(percorsoFileIni, "Termica", "port", "inserire porta", False)

        ' Reading the values back keeps the fields equal to what the ini file now holds, which is
        ' the placeholder texts just written.
        key_termica = FileIniUtils.IniRead(percorsoFileIni, "Termica", "key", "", False)
        ipTermica = FileIniUtils.IniRead(percorsoFileIni, "Termica", "ip", "", False)
        portTermica = FileIniUtils.IniRead(percorsoFileIni, "Termica", "port", "", False)
        nomeTermica = ""
        FileIniUtils.IniWrite(percorsoFileIni, "Interfaccia", "nometermica", "", False)
        refresha_termica = False
        ' The interface timer is started at 100 ms with refresha_interfaccia set, so the form
        ' shows the cleared state soon after.
        refresha_interfaccia = True
        TimerInterfaccia.Interval = 100
        TimerInterfaccia.Start()
    End Sub
    ''' <summary>
    ''' Builds a "host:port" connection string, for example "a" and "9100" give "a:9100". If the
    ''' constructor throws, printer keeps its previous value, and the error is logged only when
    ''' LogIni is True.
    ''' </summary>
    Public Sub networkConnectionTermica(ip_address As String, port As String)
        printer_settings = New ESCPOS_NET.ImmediateNetworkPrinterSettings()
        printer_settings.ConnectionString = String.Format("{0}:{1}", ip_address, port)
        printer_settings.PrinterName = ""
        Try
            printer = New ESCPOS_NET.ImmediateNetworkPrinter(printer_settings)
        Catch ex As Exception
            If LogIni = True Then
                ScriviLogTx("networkConnectionTermica:  " & ex.ToString)
            End If
        End Try
    End Sub

    Public Sub networkDisconnectionTermica()
        ' Only the reference is dropped. Nothing is stopped or disposed here.
        printer = Nothing
    End Sub


    Public Sub UsbConnectionTermica()
        ' The port and baud rate are fixed and do not come from the ini settings.
        serial_printer = New ESCPOS_NET.SerialPrinter("COM3", 115200)
    End Sub

    ''' <summary>
    ''' Sets string_tipo_documento from the document type, and several types share the same label.
    ''' The numbered cases at the end, and any value not listed, leave the label from the previous
    ''' call unchanged.
    ''' </summary>
    Public Sub scegliDocumentoTermica(doc As Documento)

        Select Case doc.tipoDocumento
            Case Documento.TIPO_DOCUMENTO_SCONTRINO 'venduto
                string_tipo_documento = "Vendita al banco n. "
            Case Documento.TIPO_DOCUMENTO_FATTURA 'fattura
                string_tipo_documento = "Fattura n."
            Case Documento.TIPO_DOCUMENTO_FATT_PASS 'fattura
                string_tipo_documento = "Fattura n."
            Case Documento.TIPO_DOCUMENTO_DDT 'bolla
                string_tipo_documento = "DDT n."
            Case Documento.TIPO_DOCUMENTO_DDT_PASS 'bolla
                string_tipo_documento = "DDT n."
            Case Documento.TIPO_DOCUMENTO_NOTA_CRED 'nota di credito
                string_tipo_documento = "Nota di credito n. "
            Case Documento.TIPO_DOCUMENTO_NOTA_CRED_PASS 'nota di credito
                string_tipo_documento = "Nota di credito n. "
            Case Documento.TIPO_DOCUMENTO_CARICO 'carico
                string_tipo_documento = "Carico n."
            Case Documento.TIPO_DOCUMENTO_RESO 'ordine reso
                string_tipo_documento = "Reso n."
            Case Documento.TIPO_DOCUMENTO_RESO_A_FORN 'ordine reso
                string_tipo_documento = "Reso n."
            Case Documento.TIPO_DOCUMENTO_SCAMBIO 'ordine scambio
                string_tipo_documento = "Scambio n."
            Case Documento.TIPO_DOCUMENTO_NOTA_CRED_SEMPLIFICATA 'nota di credito con articoli per conto TERZI
                string_tipo_documento = "Nota di credito n."
            Case Documento.TIPO_DOCUMENTO_PRIMA_NOTA 'prima nota
                string_tipo_documento = "Prima nota n."
            Case Documento.TIPO_DOCUMENTO_RICEVUTA_FISCALE 'ricevuta fiscale
                string_tipo_documento = "Ricevuta fiscale n."
            Case Documento.TIPO_DOCUMENTO_VENDITA_SENZA_DOC 'Vendita non contabilizzata fiscale
                string_tipo_documento = "Vendita non contabilizzata n."
            Case Documento.TIPO_DOCUMENTO_RESO_CLI_SENZA_DOC 'reso non contabilizzato
                string_tipo_documento = "Reso non contabilizzato n."
            Case Documento.TIPO_DOCUMENTO_ORDINE 'ordine cliente
                string_tipo_documento = "Ordine n."
            Case Documento.TIPO_DOCUMENTO_PREVENTIVO 'preventivo
                string_tipo_documento = "Preventivo n."
            Case Documento.TIPO_DOCUMENTO_GIFT_CARD 'gift card
                string_tipo_documento = "Gift card n."
            Case Documento.TIPO_DOCUMENTO_PACKING_LIST 'packing list
                string_tipo_documento = "Packing list n."
            Case Documento.TIPO_DOCUMENTO_CORRISPETTIVO 'corrispettivo
                string_tipo_documento = "Corrispettivo n."
            Case 6 'ordine acquisto
            Case 9 'ordine prodotto
            Case 13 'consegna
            Case 14 'ddt di reso su acquisto
            Case 19 'ordine acquisto per conto terzi
            Case 20 'ordine acquisto per conto terzi
            Case 21 'consegna x conto terzi
            Case 25 'consegna x conto terzi
            Case 27 'ordine fornitore
        End Select


    End Sub

End Class
