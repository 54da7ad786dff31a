' Builds ESC/POS byte streams for a receipt printer from the order held in ord or the packing list
' held in pck, and sends them through printer. Both methods follow the same path: HTML text
' fragments are split at "<br />", stripped of tags, encoded in code page 858 and wrapped in
' alignment and style commands from the emitter e. The blocks are then joined in a fixed order and
' written in one call. Several buffers are class fields that grow across loop passes, so each
' method sets them back to Nothing once the stream is written. Column layouts assume a
' 48-character line.
Imports System.Net.Sockets
Imports System.Net.NetworkInformation
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json.Linq
Imports Microsoft.VisualBasic.ApplicationServices
Imports ESCPOS_NET
Imports ESCPOS_NET.Emitters
Imports ESCPOS_NET.Utilities

Partial Public Class MainPageClient
    Inherits System.Windows.Forms.Form

    Sub PrintMyOrder()
        Dim numeroDocumento As String = "Ordine n."
        ' A fresh emitter is created on every call and stored in the shared field e, which every
        ' command below is built from.
        e = New EPSON()
        '0) se logo caricato aggiungilo

        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)

        ' The logo block is only built when a base64 image is present. Otherwise dati_logo keeps
        ' the Nothing left by the previous call's cleanup.
        If ord.logoBase64 IsNot Nothing Then
            dati_logo = ByteSplicer.Combine(
                        e.CenterAlign(),
                        e.PrintImage(Convert.FromBase64String(ord.logoBase64), True, True, 100, 1),
                        e.PrintLine("")
                    )
        End If

        ' Separa testo in array
        mittente = ord.strIntestazione.Split(New String() {"<br />"}, StringSplitOptions.RemoveEmptyEntries)

        ' Entries equal to "<b></b>" are dropped after the split because they are empty bold tags
        ' that would otherwise print as blank lines. A missing contact gives an empty array, so
        ' the loop below adds nothing.
        If ord.strContatto IsNot Nothing Then
            destinatario = ord.strContatto.Split(New String() {"<br />"}, StringSplitOptions.RemoveEmptyEntries)
            Me.destinatario = destinatario.Where(Function(o) o <> "<b></b>").ToArray
        Else
            destinatario = {}
        End If

        ' Same treatment as the contact: split at "<br />", drop empty bold tags, and use an empty
        ' array when there is no destination.
        If ord.destinazione IsNot Nothing Then
            destinazione = ord.destinazione.Split(New String() {"<br />"}, StringSplitOptions.RemoveEmptyEntries)
            Me.destinazione = destinazione.Where(Function(o) o <> "<b></b>").ToArray
        Else
            destinazione = {}
        End If

        ' i counts header lines so that only the first one, usually the company name, is printed
        ' in double height.
        Dim i As Integer = 0

        Dim line As String
        'aggiungi ragione sociale azienda+sede del mittente
        dati_ragione = e.CenterAlign()

        ' Each pass puts the code page command at the front of the accumulated block. The printer
        ' is therefore switched to PC858 before any header text, and the bytes from GetBytes match
        ' that table.
        For Each line In mittente
            If i = 0 Then
                dati_ragione = ByteSplicer.Combine(
                    dati_ragione,
                    e.SetStyles(PrintStyle.DoubleHeight)
                )
            ElseIf i = 1 Then
                dati_ragione = ByteSplicer.Combine(
                    dati_ragione,
                    e.SetStyles(PrintStyle.None)
                )
            End If

            ' Conversione della stringa in array di byte
            Dim strRagione As String = StripHTML(line)
            ' The IBM00858 encoding is only resolvable because the code-pages provider was
            ' registered above. Without it, GetEncoding throws on .NET Core and later.
            Dim line_to_byteR As Byte() = System.Text.Encoding.GetEncoding("IBM00858").GetBytes(strRagione)

            ' Concatenazione degli array di byte
            dati_ragione = ByteSplicer.Combine(
                e.CodePage(CodePage.PC858_EURO),
                dati_ragione,
                line_to_byteR,
                e.PrintLine("")
            )
            i += 1
        Next

        ' A direzione value of 5 prints the document as a quote, with an extra validity line taken
        ' from dataScadenza. Every other value prints as an order.
        If ord.direzione = 5 Then
            'caso di preventivo
            numeroDocumento = "Preventivo n."
            dati_num_ordine = ByteSplicer.Combine(
                e.CenterAlign(),
                e.SetStyles(PrintStyle.Bold),
                e.PrintLine(""),
                e.PrintLine(numeroDocumento & ord.numero & " del " & ord.data.ToString("dd/MM/yyyy")),
                e.PrintLine("Offerta valida fino al " & ord.dataScadenza.ToString("dd/MM/yyyy")),
                e.PrintLine(""),
                e.SetStyles(PrintStyle.None)
            )
        Else
            dati_num_ordine = ByteSplicer.Combine(
                e.CenterAlign(),
                e.SetStyles(PrintStyle.Bold),
                e.PrintLine(""),
                e.PrintLine(numeroDocumento & ord.numero & " del " & ord.data.ToString("dd/MM/yyyy")),
                e.PrintLine(""),
                e.SetStyles(PrintStyle.None)
            )
        End If


        'armo le intestazioni per il numero ordine
        Dim numero_ordine_da_stampare As Byte() = ByteSplicer.Combine(
            e.CenterAlign()
        )

        'aggiungi dati del cliente
        'aggiungo la ragione sociale
        For Each line In destinatario
            ' Conversione della stringa in array di byte
            Dim strRagione As String = StripHTML(line)
            Dim line_to_byteR As Byte() = System.Text.Encoding.GetEncoding("IBM00858").GetBytes(strRagione)

            ' Concatenazione degli array di byte
            numero_ordine_da_stampare = ByteSplicer.Combine(
                e.CodePage(CodePage.PC858_EURO),
                numero_ordine_da_stampare,
                line_to_byteR,
                e.PrintLine("")
            )
        Next
        ' With no contact lines, the client block shrinks to a bare center-align command.
        If destinatario.Length = 0 Then
            numero_ordine_da_stampare = e.CenterAlign()
        End If


        'intestazione resa 
        Dim resa_dest As Byte() = ByteSplicer.Combine(
            e.SetStyles(PrintStyle.Bold),
            e.PrintLine("Resa / Destinazione"),
            e.PrintLine(""),
            e.SetStyles(PrintStyle.None)
        )

        'aggiungo destinazione
        Dim destinazione_da_stampare As Byte() = ByteSplicer.Combine(
            e.CenterAlign()
        )

        ' Destination lines also have the literal "Seleziona" removed after tag stripping, so that
        ' text never reaches the paper.
        For Each line In destinazione
            ' Conversione della stringa in array di byte
            Dim strDestinazione As String = StripHTML(line)
            strDestinazione = strDestinazione.Replace("Seleziona", "")
            Dim line_to_byteD As Byte() = System.Text.Encoding.GetEncoding("IBM00858").GetBytes(strDestinazione)

            ' Concatenazione degli array di byte
            destinazione_da_stampare = ByteSplicer.Combine(
                e.CodePage(CodePage.PC858_EURO),
                destinazione_da_stampare,
                line_to_byteD,
                e.PrintLine("")
            )
        Next
        ' When there is no destination, the "Resa / Destinazione" heading is replaced by a bare
        ' center-align command, so neither heading nor body prints.
        If destinazione.Length = 0 Then
            resa_dest = e.CenterAlign()
        End If

        'stampa intestazioni colonne merce
        Dim descrizione_cols As Byte() = ByteSplicer.Combine(
            e.PrintLine("------------------------------------------------"),
            e.LeftAlign(),
            e.PrintLine("CODICE  QT  DESCRIZIONE               PREZZO IVA")
        )

        'lista articoli ordine

        For Each rigo In ord.oggettiscan
            ' The line amount is unit price times quantity, using the VAT-inclusive price only
            ' when the document is flagged as PREZZI_IVATI. For example, prezzoIvato 12.50 with qt
            ' 2 gives 25.00, shown with two decimals.
            If ord.comePrezzi = Documento.PREZZI_IVATI Then
                prezzo_finale_riga = rigo.prezzoIvato * rigo.qt
                str_prezzo = String.Format("{0:0.00}", prezzo_finale_riga)
            Else
                prezzo_finale_riga = rigo.prezzoNetto * rigo.qt
                str_prezzo = String.Format("{0:0.00}", prezzo_finale_riga)
            End If
            ' Code, quantity and description go on one left-aligned line. The amount and VAT rate
            ' follow on their own right-aligned line, so long descriptions never push the price
            ' out of place.
            Dim str_rigo As String = rigo.codice & "  " & rigo.qt & "x " & rigo.descrizione & " "
            Dim rigo_to_byte As Byte() = System.Text.Encoding.GetEncoding("IBM00858").GetBytes(str_rigo)

            ' dati_middle is a class field that grows by one item per row. It must be reset after
            ' printing or the next receipt would repeat these rows.
            dati_middle = ByteSplicer.Combine(
                e.CodePage(CodePage.PC858_EURO),
                dati_middle,
                e.LeftAlign(),
                rigo_to_byte,
                e.PrintLine(""),
                e.RightAlign(),
                e.PrintLine(str_prezzo & " " & rigo.iva & "%"),
                e.PrintLine("")
            )
        Next

        '1- armo i totali
        'calcolo gli spazi di separazione delle voci nella stringa
        Dim lenTotComplessivo As Integer = strTotComplessivo.Length
        ' The total line is padded to 48 columns: label length plus spaces plus the formatted
        ' total. For example, a 6-character label and "1234.50" (7) leave 35 spaces. If the label
        ' and number together exceed 48, New String raises ArgumentOutOfRangeException.
        Dim numeroTotNetto As Double = ord.totaleIvato
        Dim lenTotale As Integer = String.Format("{0:0.00}", numeroTotNetto).Length
        Dim numSpaces As Integer = 48 - lenTotComplessivo - lenTotale
        Dim space As String = New String(" "c, numSpaces)

        'compilo riga iva
        Dim numeroIva As Double = ord.totaleIvato - ord.totaleNetto
        Dim lenstrIva As Integer = strIva.Length
        Dim lenIva As Integer = String.Format("{0:0.00}", numeroIva).Length
        Dim numSpacesIva As Integer = 48 - lenstrIva - lenIva
        Dim spaceIva As String = New String(" "c, numSpacesIva)

        ' The quantity label is sent as raw bytes with no line feed, so the following PrintLine of
        ' totaleStorico prints on the same line after it.
        Dim str_quant As Byte() = System.Text.Encoding.GetEncoding("IBM00858").GetBytes(strTotQuantitaOrdinata)

        'linea divisoria
        Dim div_line_tot As Byte() = ByteSplicer.Combine(
            e.CodePage(CodePage.PC858_EURO),
            e.LeftAlign(),
            e.PrintLine("------------------------------------------------"),
            e.SetStyles(PrintStyle.DoubleHeight),
            e.PrintLine(strTotComplessivo & space & String.Format("{0:0.00}", ord.totaleIvato)),
            e.SetStyles(PrintStyle.None),
            e.PrintLine(strIva & spaceIva & String.Format("{0:0.00}", Math.Round(numeroIva, 2))),
            e.PrintLine(""),
            str_quant,
            e.PrintLine(ord.totaleStorico.ToString),
            e.PrintLine("")
        )

        ' i_pag makes the PAGAMENTI column header appear once, just before the first payment row.
        Dim i_pag As Integer = 0

        For Each pag As pagamentoOrdine In ord.pagamenti
            Console.WriteLine("Pagamento: " & pag.descrizioneScadenza)
            If pag IsNot Nothing Then
                If i_pag = 0 Then
                    pag_mod_imp = ByteSplicer.Combine(
                        e.LeftAlign(),
                        e.PrintLine("PAGAMENTI                   MODALITA     IMPORTO")
                    )
                    i_pag += 1
                End If
            End If
            Dim pagamentoPagato As String = " pagato"
            Dim pagamentoNonPagato As String = " non pagato"
            Dim pagatoOnonpagato As String = " "

            Dim spacesModalita As String
            Dim spacesIvato As String = ""
            ' The amount is padded on the left so that padding plus amount always spans 12
            ' characters. "0.00" (4) gets 8 spaces and "150.00" (6) gets 6. Amounts longer than 8
            ' characters get no padding.
            If String.Format("{0:0.00}", pag.ivato).Length = 4 Then
                spacesIvato = "        "
            ElseIf String.Format("{0:0.00}", pag.ivato).Length = 5 Then
                spacesIvato = "       "
            ElseIf String.Format("{0:0.00}", pag.ivato).Length = 6 Then
                spacesIvato = "      "
            ElseIf String.Format("{0:0.00}", pag.ivato).Length = 7 Then
                spacesIvato = "     "
            ElseIf String.Format("{0:0.00}", pag.ivato).Length = 8 Then
                spacesIvato = "    "
            End If

            ' Only a payment described as "Acconto" shows " pagato" or " non pagato". All other
            ' rows use a single space in that slot.
            If pag.descrizioneScadenza = "Acconto" Then
                If pag.pagato Then
                    pagatoOnonpagato = pagamentoPagato
                Else
                    pagatoOnonpagato = pagamentoNonPagato
                End If
            End If

            Dim lenScadenza As Integer = pag.strModalita.Length
            Dim lenDescrizione As Integer = pag.descrizioneScadenza.Length
            Dim lenIvato As Integer = String.Format("{0:0.00}", pag.ivato).Length

            'dati pagamento
            Dim dettaglioPagamento As String
            ' Payment modes longer than 14 characters are cut to 14 so the row stays within the
            ' 48-column layout.
            If pag.strModalita.Length > 14 Then
                Dim pag_short = pag.strModalita.Substring(0, 14)
                ' Fills the row to 48 columns. Example: "Acconto"(7) + " pagato"(7) +
                ' "Contanti"(8) + 6 spaces + "150.00"(6) leaves 14 spaces. A row too long for that
                ' keeps one space.
                spacesModalita = New String(" "c, Math.Max(1, 48 - lenIvato - spacesIvato.Length - pag_short.Length - pagatoOnonpagato.Length - lenDescrizione))
                dettaglioPagamento = pag.descrizioneScadenza & pagatoOnonpagato & spacesModalita & pag_short & spacesIvato & String.Format("{0:0.00}", pag.ivato)
                Dim dettaglioPagamento_to_byte As Byte() = System.Text.Encoding.GetEncoding("IBM00858").GetBytes(dettaglioPagamento)

                ' dati_pagamenti holds only the current row. It is appended to
                ' dati_pagamenti_ordine below, which collects every row for the receipt.
                dati_pagamenti = ByteSplicer.Combine(
                    e.CodePage(CodePage.PC858_EURO),
                    e.RightAlign(),
                    dettaglioPagamento_to_byte,
                    e.PrintLine("")
                )
            Else
                ' Same padding formula as the truncated branch, but using the full mode length.
                ' Math.Max keeps at least one space between description and mode.
                spacesModalita = New String(" "c, Math.Max(1, 48 - lenIvato - spacesIvato.Length - lenScadenza - pagatoOnonpagato.Length - lenDescrizione))
                dettaglioPagamento = pag.descrizioneScadenza & pagatoOnonpagato & spacesModalita & pag.strModalita & spacesIvato & String.Format("{0:0.00}", pag.ivato)
                Dim dettaglioPagamento_to_byte As Byte() = System.Text.Encoding.GetEncoding("IBM00858").GetBytes(dettaglioPagamento)

                dati_pagamenti = ByteSplicer.Combine(
                    e.CodePage(CodePage.PC858_EURO),
                    e.RightAlign(),
                    dettaglioPagamento_to_byte,
                    e.PrintLine("")
                )
            End If

            ' The running payment buffer is a class field, so the cleanup after printing is what
            ' keeps one receipt's payments out of the next.
            dati_pagamenti_ordine = ByteSplicer.Combine(
                dati_pagamenti_ordine,
                dati_pagamenti
            )
        Next

        ' The footer adds two blank lines and three feeds so the last text clears the cutter
        ' before the full cut.
        Dim dati_pied As Byte() = ByteSplicer.Combine(
            e.PrintLine(""),
            e.PrintLine(""),
            e.FeedLines(3),
            e.FullCut()
        )

        ' The order of the blocks here sets the printed layout: logo, company header, document
        ' number, client, destination, item table, totals, payments, then the cut.
        Dim dati_stampa As Byte() = ByteSplicer.Combine(
            dati_logo,
            dati_ragione,
            dati_num_ordine,
            numero_ordine_da_stampare,
            e.PrintLine(""),
            resa_dest,
            destinazione_da_stampare,
            descrizione_cols,
            dati_middle,
            div_line_tot,
            pag_mod_imp,
            dati_pagamenti_ordine,
            dati_pied
        )

        ' WriteAsync is not awaited, so the method carries on at once. Clearing the references
        ' afterwards does not alter the array already passed in. Clearing the fields resets the
        ' buffers that accumulate across calls.
        printer.WriteAsync(dati_stampa)
        dati_logo = Nothing
        dati_ragione = Nothing
        dati_num_ordine = Nothing
        numero_ordine_da_stampare = Nothing
        resa_dest = Nothing
        destinazione_da_stampare = Nothing
        descrizione_cols = Nothing
        dati_middle = Nothing
        div_line_tot = Nothing
        pag_mod_imp = Nothing
        dati_pagamenti = Nothing
        dati_pagamenti_ordine = Nothing
        dati_pied = Nothing
        dati_stampa = Nothing
        ' The completion entry is written to the log only when LogIni is enabled.
        If LogIni Then ScriviLogTx("PrintMyOrder - fine")
    End Sub

    ''' <summary>
    ''' Builds a packing-list receipt from pck by the same steps as the order, but with quantities
    ''' instead of prices, an optional title block and no payments section.
    ''' </summary>
    Sub PrintMyPacking()
        e = New EPSON()
        Dim numeroDocumento As String = "Ordine n."
        '0) se logo caricato aggiungilo

        System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)

        ' As with the order, the logo block exists only when pck carries a base64 image.
        If pck.logoBase64 IsNot Nothing Then
            dati_logo = ByteSplicer.Combine(
                e.CenterAlign(),
                e.PrintImage(Convert.FromBase64String(pck.logoBase64), True, True, 100, 1),
                e.PrintLine("")
            )
        End If

        ' Separa testo in array
        mittente = pck.strIntestazione.Split(New String() {"<br />"}, StringSplitOptions.RemoveEmptyEntries)

        ' Contact and destination lines are split at "<br />" with empty bold tags removed. A
        ' missing value gives an empty array.
        If pck.strContatto IsNot Nothing Then
            destinatario = pck.strContatto.Split(New String() {"<br />"}, StringSplitOptions.RemoveEmptyEntries)
            Me.destinatario = destinatario.Where(Function(o) o <> "<b></b>").ToArray
        Else
            destinatario = {}
        End If

        If pck.destinazione IsNot Nothing Then
            destinazione = pck.destinazione.Split(New String() {"<br />"}, StringSplitOptions.RemoveEmptyEntries)
            Me.destinazione = destinazione.Where(Function(o) o <> "<b></b>").ToArray
        Else
            destinazione = {}
        End If

        'aggiungi ragione sociale azienda+sede del mittente
        Dim ragioneSociale As Byte() = ByteSplicer.Combine(
            e.CenterAlign()
        )

        ' The first header line is printed in double height and style is reset from the second
        ' line onward, as in PrintMyOrder.
        Dim i As Integer = 0
        Dim line As String
        For Each line In mittente
            If i = 0 Then
                ragioneSociale = ByteSplicer.Combine(
                    ragioneSociale,
                    e.SetStyles(PrintStyle.DoubleHeight)
                )
            ElseIf i = 1 Then
                ragioneSociale = ByteSplicer.Combine(
                    ragioneSociale,
                    e.SetStyles(PrintStyle.None)
                )
            End If
            ' Conversione della stringa in array di byte
            Dim strRagione As String = StripHTML(line)
            Dim line_to_byteR As Byte() = System.Text.Encoding.GetEncoding("IBM00858").GetBytes(strRagione)

            ' Concatenazione degli array di byte
            ragioneSociale = ByteSplicer.Combine(
                e.CodePage(CodePage.PC858_EURO),
                ragioneSociale,
                line_to_byteR,
                e.PrintLine("")
            )
            i += 1
        Next

        'intestazione numero ordine
        Dim num_ordine As Byte() = ByteSplicer.Combine(
            e.CenterAlign(),
            e.SetStyles(PrintStyle.Bold),
            e.PrintLine(""),
            e.PrintLine(numeroDocumento & pck.numero & " del " & pck.data.ToString("dd/MM/yyyy")),
            e.PrintLine("")
        )

        ' The title block is built only when titoloDistinta is set. It also resets style to None,
        ' ending the bold started by num_ordine.
        If pck.titoloDistinta IsNot Nothing Then
            'intestazione documento
            dati_distinta = ByteSplicer.Combine(
                e.CenterAlign(),
                e.PrintLine(pck.titoloDistinta),
                e.PrintLine(""),
                e.SetStyles(PrintStyle.None)
            )
        End If

        'armo le intestazioni per il numero ordine
        Dim numero_ordine_da_stampare As Byte() = ByteSplicer.Combine(
            e.CenterAlign()
        )

        'aggiungi dati del cliente
        'aggiungo la ragione sociale
        For Each line In destinatario
            ' Conversione della stringa in array di byte
            Dim strRagione As String = StripHTML(line)
            Dim line_to_byteR As Byte() = System.Text.Encoding.GetEncoding("IBM00858").GetBytes(strRagione)

            ' Concatenazione degli array di byte
            If destinatario.Length <> 0 Then
                ' The style reset at the front of each pass makes client lines print in normal
                ' weight after the bold number heading.
                numero_ordine_da_stampare = ByteSplicer.Combine(
                    e.SetStyles(PrintStyle.None),
                    e.CodePage(CodePage.PC858_EURO),
                    numero_ordine_da_stampare,
                    line_to_byteR,
                    e.PrintLine("")
                )
            End If
        Next

        'intestazione resa 
        scritta_resa_dest = ByteSplicer.Combine(
            e.SetStyles(PrintStyle.Bold),
            e.PrintLine("Resa / Destinazione"),
            e.PrintLine(""),
            e.SetStyles(PrintStyle.None)
        )

        'aggiungo destinazione
        Dim destinazione_da_stampare As Byte() = ByteSplicer.Combine(
            e.CenterAlign()
        )

        ' "Seleziona" is removed from destination lines here too, after tag stripping.
        For Each line In destinazione
            ' Conversione della stringa in array di byte
            Dim strDestinazione As String = StripHTML(line)
            strDestinazione = strDestinazione.Replace("Seleziona", "")
            Dim line_to_byteD As Byte() = System.Text.Encoding.GetEncoding("IBM00858").GetBytes(strDestinazione)

            ' Concatenazione degli array di byte
            destinazione_da_stampare = ByteSplicer.Combine(
                e.CodePage(CodePage.PC858_EURO),
                destinazione_da_stampare,
                line_to_byteD,
                e.PrintLine("")
            )
        Next

        ' With no destination lines, the heading collapses to a center-align command and nothing
        ' prints for that section.
        If destinazione.Length = 0 Then
            scritta_resa_dest = e.CenterAlign()
        End If

        'stampa intestazioni colonne merce
        Dim descrizione_cols As Byte() = ByteSplicer.Combine(
            e.PrintLine("------------------------------------------------"),
            e.LeftAlign(),
            e.PrintLine("QUANTITA   CODICE           DESCRIZIONE ")
        )

        'lista articoli ordine
        Dim quantita_complessiva = 0.0
        ' Each row prints quantity first, then code and description, followed by a blank line.
        ' Quantities are summed as Double for the closing total.
        For Each rigo In pck.oggettiPackingList
            Dim str_rigo As String = " " & rigo.qt & "x        " & rigo.codice & "    " & rigo.descrizione
            Dim rigo_to_byte As Byte() = System.Text.Encoding.GetEncoding("IBM00858").GetBytes(str_rigo)

            dati_middle = ByteSplicer.Combine(
                e.CodePage(CodePage.PC858_EURO),
                dati_middle,
                e.LeftAlign(),
                rigo_to_byte,
                e.PrintLine(""),
                e.PrintLine("")
            )
            ' Quantities are summed as Double. For example, rows of 2 and 3.5 give 5.5, printed as
            ' 5.50.
            quantita_complessiva = quantita_complessiva + rigo.qt
        Next

        '1- armo la quantità complessiva
        'calcolo gli spazi di separazione delle voci nella stringa
        Dim strQuantitaComplessiva = "QUANTITA COMPLESSIVA"
        ' "QUANTITA COMPLESSIVA" is 20 characters, so with "5.50" (4) the padding is 48 - 20 - 4 =
        ' 24 spaces, filling one 48-column line.
        Dim str_quant As Integer = strQuantitaComplessiva.Length
        Dim numstr_quant As Integer = String.Format("{0:0.00}", quantita_complessiva).Length
        Dim numSpaces As Integer = 48 - str_quant - numstr_quant
        Dim space As String = New String(" "c, numSpaces)

        'linea divisoria
        Dim div_line_qt As Byte() = ByteSplicer.Combine(
            e.PrintLine("------------------------------------------------"),
            e.SetStyles(PrintStyle.DoubleHeight),
            e.PrintLine(strQuantitaComplessiva & space & String.Format("{0:0.00}", quantita_complessiva)),
            e.SetStyles(PrintStyle.None)
        )

        ' The footer uses the same blank lines, feeds and full cut as the order receipt.
        Dim dati_pied As Byte() = ByteSplicer.Combine(
            e.PrintLine(""),
            e.PrintLine(""),
            e.FeedLines(3),
            e.FullCut()
        )

        ' The packing stream has no payment blocks. dati_distinta sits between the document number
        ' and the client data.
        Dim dati_stampa As Byte() = ByteSplicer.Combine(
            dati_logo,
            ragioneSociale,
            num_ordine,
            dati_distinta,
            numero_ordine_da_stampare,
            e.PrintLine(""),
            scritta_resa_dest,
            destinazione_da_stampare,
            descrizione_cols,
            dati_middle,
            div_line_qt,
            dati_pied
        )

        ' The write is started without waiting. The field buffers, including dati_middle and
        ' dati_distinta, are cleared so the next packing list starts empty.
        printer.WriteAsync(dati_stampa)
        dati_logo = Nothing
        ragioneSociale = Nothing
        num_ordine = Nothing
        dati_distinta = Nothing
        numero_ordine_da_stampare = Nothing
        scritta_resa_dest = Nothing
        destinazione_da_stampare = Nothing
        descrizione_cols = Nothing
        dati_middle = Nothing
        div_line_qt = Nothing
        dati_pied = Nothing
        ' The completion entry is written to the log only when LogIni is enabled.
        If LogIni Then ScriviLogTx("PrintMyPacking - fine")
    End Sub
End Class
