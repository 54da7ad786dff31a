' Builds one ESC/POS byte stream for the current document `doc` and sends it to `printer` in a
' single write. The header, rows, totals, VAT summary, payments, installments, bank details,
' points, courtesy messages, barcode and cut are each built into their own byte-array field, and
' then joined in a fixed order. `stampa_prezzi` picks one of two layouts: a priced receipt with
' totals and payments, or a courtesy receipt with no amounts, which adds messages and a barcode
' instead. Several of those fields are filled by appending to their current value, so the method
' clears all of them after sending.
Imports Newtonsoft.Json
Imports System.Text
Imports Newtonsoft.Json.Linq

Imports DymoSDK.Implementations
Imports ESCPOS_NET
Imports ESCPOS_NET.Emitters

Imports WelneVel.Documento
Imports Microsoft.AspNet.SignalR.Client

Imports System.Net.Http
Imports System.Net.Http.Headers

Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports ESCPOS_NET.Utilities
Imports System.Runtime


Partial Public Class MainPageClient
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' `stampa_prezzi` True prints prices, totals, VAT lines, payments and exemption texts. False
    ''' replaces them with the courtesy heading, the document's messages and a barcode. Reads `doc`,
    ''' `destinatario`, `destinazione` and the string fields, and writes and then clears the section
    ''' fields.
    ''' </summary>
    Sub PrintMyDocument(stampa_prezzi As Boolean)
        ' Uses a new EPSON emitter on each call; every command in the document is produced by this
        ' `e`.
        e = New EPSON
        ' .NET Core and later only know code page 858 ("IBM00858") once the code-pages provider is
        ' registered, so this must run before any `GetEncoding` call below.
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        'inserisco logo!!!!
        If Not doc.logoBase64 Is Nothing Then
            ' The logo is decoded from base64, centered and printed as an image with a blank line
            ' after it. With no logo, `dati_logo` stays as it is, which is normally Nothing after
            ' the reset at the end of the previous call.
            Dim bytes As Byte() = Convert.FromBase64String(doc.logoBase64)
            dati_logo = ByteSplicer.Combine({e.CenterAlign, e.PrintImage(bytes, True, True, 100, 1),
                                           e.PrintLine("")
            })
        End If
        ''logo fine
        ''dati esercente inizio
        mittente = doc.ragioneSociale.Split(New String() {"<br />"}, StringSplitOptions.RemoveEmptyEntries)
        ' The seller, recipient and destination blocks all arrive as HTML text and are split on
        ' "<br />" into one printed line each. For the recipient and destination, lines that are
        ' only an empty bold tag pair are dropped. A missing recipient or destination becomes an
        ' empty array, so the loops below simply print nothing.
        If Not doc.destinatario Is Nothing Then
            destinatario = doc.destinatario.Split(New String() {"<br />"}, StringSplitOptions.RemoveEmptyEntries)
            destinatario = destinatario.Where(Function(o) o <> "<b></b>").ToArray
        Else
            destinatario = {}
        End If


        If Not doc.destinazione Is Nothing Then
            destinazione = doc.destinazione.Split(New String() {"<br />"}, StringSplitOptions.RemoveEmptyEntries)
            destinazione = destinazione.Where(Function(o) o <> "<b></b>").ToArray
        Else
            destinazione = {}
        End If

        Dim r As Byte()
        Dim dati_testata_1 As Byte() = ByteSplicer.Combine({e.CenterAlign()
                                                                                           })

        ' `stato` counts the seller lines: the first line is switched to double height and the
        ' second back to normal, so only the first line (normally the business name) prints large.
        Dim stato As Integer = 0
        For Each item In mittente
            If stato = 0 Then
                dati_testata_1 = ByteSplicer.Combine({dati_testata_1, e.SetStyles(PrintStyle.DoubleHeight)})
            ElseIf stato = 1 Then
                dati_testata_1 = ByteSplicer.Combine({dati_testata_1, e.SetStyles(PrintStyle.None)})
            End If
            ' HTML tags are stripped and the text is encoded in code page 858 to match the
            ' PC858_EURO command. On each pass the code-page command is placed in front of
            ' everything built so far, and the line and a line feed are appended after it.
            Dim strToChange As String = StripHTML(item)
            Dim line_to_byte As Byte() = Encoding.GetEncoding("IBM00858").GetBytes(strToChange)
            dati_testata_1 = ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO), dati_testata_1, line_to_byte, e.PrintLine("")})
            stato = stato + 1
        Next

        Dim dati_testata_2 As Byte() = ByteSplicer.Combine({e.SetStyles(PrintStyle.Bold),
               e.PrintLine(""),'sotto aggiunta
               e.PrintLine(Me.string_tipo_documento + doc.strNumero),
               e.PrintLine(" del " + doc.dataDoc.ToString("dd/MM/yyyy")),
               e.PrintLine(""),
               e.SetStyles(PrintStyle.None)
           })

        Dim dati_testata_3 As Byte() = ByteSplicer.Combine({e.CenterAlign()
                                                                                            })

        'destinatario
        For Each item In Me.destinatario
            Dim strToChange As String = StripHTML(item)
            Dim line_to_byte As Byte() = Encoding.GetEncoding("IBM00858").GetBytes(strToChange)
            dati_testata_3 = ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO), dati_testata_3, line_to_byte, e.PrintLine("")})
        Next

        ' With no recipient lines the whole recipient block is replaced by a bare center-align
        ' command. Otherwise one blank line separates it from the next block.
        If Me.destinatario.Length = 0 Then
            dati_testata_3 = e.CenterAlign
        Else
            dati_testata_3 = ByteSplicer.Combine({dati_testata_3, e.PrintLine("")})
        End If
        'destinatario fine



        'Caso di resa! (resa luogo)

        Dim dati_testata_4 As Byte() = ByteSplicer.Combine({e.SetStyles(PrintStyle.Bold),
               e.PrintLine("Resa / Destinazione"),
               e.PrintLine(""),
               e.SetStyles(PrintStyle.None)
           })

        Dim dati_testata_5 As Byte() = ByteSplicer.Combine({e.CenterAlign()
                                                                                          })
        For Each item In destinazione
            Dim strToChange As String = StripHTML(item)
            strToChange = strToChange.Replace("Seleziona", "")
            Dim line_to_byte As Byte() = Encoding.GetEncoding("IBM00858").GetBytes(strToChange)

            dati_testata_5 = ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO), dati_testata_5, line_to_byte, e.PrintLine("")})
        Next

        ' With no destination lines, the bold "Resa / Destinazione" heading is replaced by a
        ' center-align command, so neither the heading nor any lines print.
        If destinazione.Length = 0 Then
            dati_testata_4 = e.CenterAlign
        End If

        ' The column heading reads PREZZO for the two invoice types, transfers and delivery notes,
        ' and P.NETTO for every other type. Both headings fill the same 48-character width.
        Dim dati_lista_articoli As Byte()
        If ((doc.tipoDocumento = tipi_docs.fatturaAccompagnatoria) OrElse (doc.tipoDocumento = tipi_docs.trasferimento) OrElse
         (doc.tipoDocumento = tipi_docs.fatturaImmediata) OrElse (doc.tipoDocumento = tipi_docs.bolla)) Then
            dati_lista_articoli = ByteSplicer.Combine({e.PrintLine("------------------------------------------------"),
            e.LeftAlign,
            e.PrintLine("CODICE  QT  DESCRIZIONE               PREZZO IVA")})
        Else
            dati_lista_articoli = ByteSplicer.Combine({e.PrintLine("------------------------------------------------"),
            e.LeftAlign,
            e.PrintLine("CODICE  QT  DESCRIZIONE              P.NETTO IVA")})
        End If


        Dim iDoc As Integer = 0
        ' Each row adds to `dati_middle`, which starts from whatever the field holds. It is empty
        ' only because the end of the previous call clears it.
        For Each riga In doc.righe

            Dim strPrezzo = ""
            Dim strSconto As String = ""
            ' `iDoc` starts at 0, so rows with `IDDocRif` 0 get no banner. A centered
            ' "**description**" banner is printed each time the reference changes from the
            ' previous row. Rows of the same referenced document that are not consecutive
            ' therefore get a second banner.
            If iDoc <> riga.IDDocRif Then
                iDoc = riga.IDDocRif
                dati_middle = ByteSplicer.Combine({dati_middle, e.CenterAlign,
                                            e.PrintLine("**" + riga.descrizioneDocRif + "**")})
            End If

            ' For these six types the unit price is printed. `prza` and `przb` print as stored,
            ' while `przc` prints the rounded VAT-inclusive figure. If `qualePrezzo` matches none
            ' of the three cases, `strPrezzo` stays empty and only the VAT text follows on the
            ' price line.
            If (doc.tipoDocumento = tipi_docs.fatturaAccompagnatoria) OrElse (doc.tipoDocumento = tipi_docs.trasferimento) OrElse
            (doc.tipoDocumento = tipi_docs.fatturaImmediata) OrElse (doc.tipoDocumento = tipi_docs.bolla) OrElse (doc.tipoDocumento = tipi_docs.preventivo) OrElse
            (doc.tipoDocumento = tipi_docs.preordini) Then
                Dim net_or_gross_price As Double = 0
                Dim net_or_gross_price_current As Double = 0
                Dim net_or_gross_discount As Double = 0

                Select Case doc.qualePrezzo
                    Case "prza"
                        net_or_gross_price = Math.Round(riga.prza, doc.arrotondamento) * riga.qt
                        net_or_gross_price_current = riga.prza
                        strPrezzo = String.Format("{0:0.00}", net_or_gross_price_current)
                    Case "przb"
                        net_or_gross_price = Math.Round(riga.przb, doc.arrotondamento) * riga.qt
                        net_or_gross_price_current = riga.przb
                        strPrezzo = String.Format("{0:0.00}", net_or_gross_price_current)
                    Case "przc"
                        net_or_gross_price = Math.Round(riga.przc, doc.arrotondamento) * riga.qt
                        net_or_gross_price_current = riga.przcIvatoArrotondato
                        strPrezzo = String.Format("{0:0.00}", net_or_gross_price_current)
                End Select

                ' Example: unit price 10.00 and a discount value of 1.50 after rounding to
                ' `doc.arrotondamento` digits. "-1.50" goes in `strSconto`, and the printed unit
                ' price becomes 8.50.
                If riga.scontoperc > 0 Then
                    ' The discount is computed on the printed unit price and taken off it.
                    net_or_gross_discount = riga.CalcolaValoreSconto(riga.scontoperc, net_or_gross_price_current)
                    net_or_gross_discount = Math.Round(net_or_gross_discount, doc.arrotondamento)
                    strSconto = String.Format("{0:0.00}", net_or_gross_discount * -1)
                    net_or_gross_price_current = net_or_gross_price_current - net_or_gross_discount
                    strPrezzo = String.Format("{0:0.00}", net_or_gross_price_current)
                End If
            Else
                ' For the other types a line total is printed: the net unit price is rounded
                ' first, then multiplied by the quantity, and the discount is computed on that
                ' total. Example: `przaNetto` 10.004, rounding 2 and qt 3 give 30.00. If
                ' `CalcolaValoreSconto` returns 3.00, the printed value is 27.00. An unmatched
                ' `qualePrezzo` prints "0.00".
                Dim net_or_gross_price As Double = 0
                Dim net_or_gross_discount As Double = 0

                Select Case doc.qualePrezzo
                    Case "prza"
                        net_or_gross_price = Math.Round(riga.przaNetto, doc.arrotondamento) * riga.qt
                        net_or_gross_discount = riga.CalcolaValoreSconto(riga.scontoperc, net_or_gross_price)
                        net_or_gross_discount = Math.Round(net_or_gross_discount, doc.arrotondamento)
                        If net_or_gross_discount > 0 Then
                            net_or_gross_price = net_or_gross_price - net_or_gross_discount
                        End If
                    Case "przb"

                        net_or_gross_price = Math.Round(riga.przbNetto, doc.arrotondamento) * riga.qt
                        net_or_gross_discount = riga.CalcolaValoreSconto(riga.scontoperc, net_or_gross_price)
                        net_or_gross_discount = Math.Round(net_or_gross_discount, doc.arrotondamento)
                        If net_or_gross_discount > 0 Then
                            net_or_gross_price = net_or_gross_price - net_or_gross_discount
                        End If
                    Case "przc"
                        net_or_gross_price = Math.Round(riga.przcNetto, doc.arrotondamento) * riga.qt
                        net_or_gross_discount = riga.CalcolaValoreSconto(riga.scontoperc, net_or_gross_price)
                        net_or_gross_discount = Math.Round(net_or_gross_discount, doc.arrotondamento)
                        If net_or_gross_discount > 0 Then
                            net_or_gross_price = net_or_gross_price - net_or_gross_discount
                        End If
                End Select

                strPrezzo = String.Format("{0:0.00}", net_or_gross_price)
            End If

            ' Withholding-tax rows always show "0%". Rows with a zero rate show the VAT element's
            ' code from `GetElementoIva`, such as an exemption code. Any other row shows its rate,
            ' for example "22%".
            Dim strAliquotaIva As String = ""
            If riga.codice = TAX_RITENUTA Then
                'appunto ho imposto zero per ritenute d'acconto
                strAliquotaIva = "0%"
            Else
                'l'iva
                If riga.iva = 0 Then
                    strAliquotaIva = doc.GetElementoIva(riga.IDIva).Codice
                Else
                    strAliquotaIva = riga.iva.ToString + "%"
                End If

            End If


            ' The description line is code, two spaces, quantity with "x" and the receipt
            ' description, with HTML removed and encoded in code page 858.
            Dim strToPrint As String = StripHTML(riga.codice + "  " + CStr(riga.qt) + "x  " + riga.descrizioneScontrino)

            Dim riga_to_byte As Byte() = Encoding.GetEncoding("IBM00858").GetBytes(strToPrint)
            ' Priced layout: the description goes on one left-aligned line and "price VAT" on a
            ' right-aligned line. A discounted row adds a "Sconto" line and the negative discount
            ' with the same VAT text, and each row ends with a blank line.
            If stampa_prezzi = True Then
                If strSconto <> "" Then
                    dati_middle = ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO),
                                               dati_middle, e.LeftAlign, riga_to_byte, e.PrintLine("")})
                    dati_middle = ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO),
                                              dati_middle, e.RightAlign, e.PrintLine(strPrezzo + " " + strAliquotaIva)})
                    Dim sconto_to_byte As Byte() = Encoding.GetEncoding("IBM00858").GetBytes("Sconto")
                    dati_middle = ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO),
                                              dati_middle, e.LeftAlign, sconto_to_byte, e.PrintLine("")})
                    dati_middle = ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO),
                                              dati_middle, e.RightAlign, e.PrintLine(strSconto + " " + strAliquotaIva),
                                              e.PrintLine("")})
                Else
                    dati_middle = ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO),
                                               dati_middle, e.LeftAlign, riga_to_byte, e.PrintLine("")})
                    dati_middle = ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO),
                                              dati_middle, e.RightAlign, e.PrintLine(strPrezzo + " " + strAliquotaIva),
                                               e.PrintLine("")})
                End If
            Else
                ' Courtesy layout: only the description line and a blank line are printed, with no
                ' price or VAT.
                dati_middle = ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO) _
                                           , dati_middle, e.LeftAlign, riga_to_byte, e.PrintLine(""), e.PrintLine("")})

            End If

        Next

        'tolgo iva dal totale lordo scontrino perchè questa è composta solo dal lordo MENO gli sconti (perchè se togliamo anche l'iva poi perchè è in esclusivo viene ricalcolata!

        Me.totale_lordo_scontrino = Me.doc.totaleIvato - Me.doc.totaleNetto
        ' Totals are padded to the 48-character paper width: spaces = 48 − label length − amount
        ' length. Example: a 6-character label with "123.45" gives 36 spaces, so the amount ends
        ' at the right margin.
        Dim lenstrTotComplessivo As Integer = Me.strTotComplessivo.Length
        Dim lendoc_totaleIvato As Integer = String.Format("{0:0.00}", Me.doc.totaleIvato).Length
        Dim spaces As String = New String(" "c, 48 - lenstrTotComplessivo - lendoc_totaleIvato)

        ' `totale_lordo_scontrino`, set just above as `totaleIvato` minus `totaleNetto`, is the
        ' tax part of the total. Example: 122.00 − 100.00 = 22.00, printed after the `strIva`
        ' label with the same 48-column padding.
        Dim lentotale_lordo_scontrino As Integer = String.Format("{0:0.00}", Math.Round(totale_lordo_scontrino, 2)).Length
        Dim spaces2 As String = New String(" "c, 48 - strIva.Length - lentotale_lordo_scontrino)
        Dim dati_qta() As Byte = Encoding.GetEncoding("IBM00858").GetBytes(Me.strTotQuantita)
        ' The priced layout prints the grand total in double height, the tax line, the quantity
        ' total and the VAT summary heading. The courtesy layout prints only the separator and the
        ' quantity total.
        If stampa_prezzi Then
            dati_end_middle =
                ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO),
                e.LeftAlign,
                e.PrintLine("-----------------------------------------------"),
                e.LeftAlign,
                e.SetStyles(PrintStyle.DoubleHeight),
                e.PrintLine(strTotComplessivo + spaces + String.Format("{0:0.00}", doc.totaleIvato)),
                e.SetStyles(PrintStyle.None),
                e.PrintLine(strIva + spaces2 + String.Format("{0:0.00}", Math.Round(totale_lordo_scontrino, 2))),
                e.LeftAlign,
                dati_qta,
                e.PrintLine(doc.totaleQt.ToString),
                e.PrintLine(""),
                e.PrintLine("ALIQUOTA  IMPONIBILE                     IMPOSTA")
                })
        Else
            dati_end_middle =
        ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO),
        e.LeftAlign,
        e.PrintLine("-----------------------------------------------"),
        e.PrintLine(""),
        e.LeftAlign,
        dati_qta,
        e.PrintLine(doc.totaleQt.ToString)
        })
        End If
        Dim i3 As Integer

        ' One summary line per VAT entry, with base and tax to three decimals. The text after a
        ' one-digit rate is 9 characters and after a longer rate 8, so the base starts in the same
        ' column. Example: "4", base "100.000" and tax "4.000" give 48−1−7−5−9 = 26 spaces, 48
        ' characters in all.
        For Each elemento In Me.doc.riepilogoIva
            Dim strAliquotaIva As String
            strAliquotaIva = elemento.Aliquota.ToString
            Dim spaces5 As String
            Dim spaces6 As String
            Dim spazi As String
            spaces5 = "%        "
            spaces6 = "%       "
            string_imponibile = String.Format("{0:0.000}", elemento.Imponibile)
            string_imposta = String.Format("{0:0.000}", elemento.Imposta)
            If strAliquotaIva.Length = 1 Then

                spazi = New String(" "c, 48 - strAliquotaIva.Length - string_imponibile.Length - string_imposta.Length - spaces5.Length)

                r = e.PrintLine(strAliquotaIva + spaces5 + string_imponibile + spazi + string_imposta)

            Else
                spazi = New String(" "c, 48 - strAliquotaIva.Length - string_imponibile.Length - string_imposta.Length - spaces6.Length)

                r = e.PrintLine(strAliquotaIva + spaces6 + string_imponibile + spazi + string_imposta)
            End If


            ' Priced lines are appended to `dati_aliquota_imponibile_imposta`. For a courtesy
            ' receipt the field is set to Nothing on every pass, so no summary lines are printed.
            If stampa_prezzi = True Then
                dati_aliquota_imponibile_imposta = ByteSplicer.Combine({dati_aliquota_imponibile_imposta, r})

            Else

                dati_aliquota_imponibile_imposta = Nothing
            End If


        Next




        ' Payment lines are built only for these document types. Each line is the mode, padding to
        ' 48 columns, and the amount. Example: "Contanti" (8) and "50.00" (5) give 35 spaces. For
        ' a courtesy receipt `dati_pagamenti` ends up as Nothing.
        If doc.tipoDocumento = tipi_docs.fatturaAccompagnatoria OrElse doc.tipoDocumento = tipi_docs.fatturaImmediata OrElse doc.tipoDocumento = TIPO_DOCUMENTO_RESO OrElse doc.tipoDocumento = TIPO_DOCUMENTO_RESO_A_FORN OrElse doc.tipoDocumento = TIPO_DOCUMENTO_CARICO Then

            For Each p In Me.doc.pagamenti
                Dim lenModalita As Integer = p.strModalita.Length
                Dim lenPrezzo As Integer = String.Format("{0:0.00}", p.importo).Length
                Dim spaces7 As String = New String(" "c, 48 - lenModalita - lenPrezzo)
                Dim strToPrint As String = p.strModalita + spaces7 + String.Format("{0:0.00}", p.importo)
                Dim descrizione_1_write As Byte() = Encoding.GetEncoding("IBM00858").GetBytes(strToPrint)


                If stampa_prezzi Then

                    dati_pagamenti = ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO),
                dati_pagamenti, descrizione_1_write, e.PrintLine("")})

                Else
                    dati_pagamenti = Nothing
                End If

            Next

        End If


        ' The installment table (mode, due or paid date, paid flag, amount) is built only for
        ' these types. `spa` is declared outside the loop, so an amount whose formatted length
        ' matches no listed case keeps the previous installment's padding.
        If doc.tipoDocumento = TIPO_DOCUMENTO_FATTURA OrElse doc.tipoDocumento = TIPO_DOCUMENTO_FATT_PASS OrElse doc.tipoDocumento = TIPO_DOCUMENTO_NOTA_CRED OrElse doc.tipoDocumento = TIPO_DOCUMENTO_NOTA_CRED_PASS OrElse doc.tipoDocumento = tipi_docs.bolla OrElse doc.tipoDocumento = tipi_docs.trasferimento Then
            scritta_scadenze = ByteSplicer.Combine({e.LeftAlign,
                      e.PrintLine("MOD.PAGAMENTO     SCADENZA     PAGATO    IMPORTO")})
            Dim spa As String = ""
            Dim importo_pagamento As Double = 0
            For Each s In Me.doc.scadenze
                ' `dati_scadenze` holds only the current installment's line, so it is cleared
                ' before each one is built.
                dati_scadenze = Nothing

                If s.statoPagamento = stato_pagamento_rata.pagata Then

                    ' `spa` plus the amount always fills 13 characters for amount lengths 4 to 8,
                    ' for example "12.50" (5) gets 8 spaces. This right-aligns the amounts in the
                    ' last column.
                    If String.Format("{0:0.00}", s.importo).Length = 4 Then
                        spa = "         "
                    ElseIf String.Format("{0:0.00}", s.importo).Length = 5 Then
                        spa = "        "
                    ElseIf String.Format("{0:0.00}", s.importo).Length = 6 Then
                        spa = "       "
                    ElseIf String.Format("{0:0.00}", s.importo).Length = 7 Then
                        spa = "      "
                    ElseIf String.Format("{0:0.00}", s.importo).Length = 8 Then
                        spa = "     "
                    End If

                    ' Mode names longer than 17 characters are cut to 17 to fit the first column.
                    ' Padding = 48 − mode − date − 7 (the "     SI" text) − `spa` − amount.
                    ' Example: mode 8, date 10, `spa` 8 and amount 5 give 10 spaces, making
                    ' exactly 48 characters.
                    If Not s.modPagamento.modPagamento Is Nothing Then
                        If s.modPagamento.modPagamento.Length > 17 Then
                            Dim stamperiamo As String = s.modPagamento.modPagamento.Substring(0, 17)
                            Dim spaces14 As String = New String(ChrW(32), 48 - stamperiamo.Length - s.dataPagamento.Date.ToShortDateString.Length - 7 - spa.Length - String.Format("{0:0.00}", s.importo).Length)
                            Dim strValues As String = stamperiamo & spaces14 & s.dataPagamento.Date.ToShortDateString + "     SI" + spa + String.Format("{0:0.00}", s.importo)
                            Dim line_to_byte As Byte() = Encoding.GetEncoding("IBM00858").GetBytes(strValues)
                            dati_scadenze = ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO),
                                               e.RightAlign, line_to_byte, e.PrintLine("")})
                        Else

                            Dim spaces14 As String = New String(ChrW(32), 48 - s.modPagamento.modPagamento.Length - s.dataPagamento.Date.ToShortDateString.Length - 7 - spa.Length - String.Format("{0:0.00}", s.importo).Length)
                            Dim strValues As String = s.modPagamento.modPagamento & spaces14 & s.dataPagamento.Date.ToShortDateString + "     SI" + spa + String.Format("{0:0.00}", s.importo)

                            Dim line_to_byte As Byte() = Encoding.GetEncoding("IBM00858").GetBytes(strValues)
                            dati_scadenze = ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO),
                                               e.RightAlign, line_to_byte, e.PrintLine("")})

                        End If
                    End If


                Else
                    'NO'
                    If String.Format("{0:0.00}", s.importo).Length = 3 Then
                        ' Unpaid installments also accept a 3-character amount, giving 10 spaces,
                        ' so `spa` and the amount again total 13 characters.
                        spa = "          "
                    End If
                    If String.Format("{0:0.00}", s.importo).Length = 4 Then
                        spa = "         "
                    End If


                    If String.Format("{0:0.00}", s.importo).Length = 5 Then
                        spa = "        "
                    ElseIf String.Format("{0:0.00}", s.importo).Length = 6 Then
                        spa = "       "
                    ElseIf String.Format("{0:0.00}", s.importo).Length = 7 Then
                        spa = "      "
                    ElseIf String.Format("{0:0.00}", s.importo).Length = 8 Then
                        spa = "     "
                    End If

                    If Not s.modPagamento.modPagamento Is Nothing Then
                        If s.modPagamento.modPagamento.Length > 17 Then
                            Dim stamperiamo As String = s.modPagamento.modPagamento.Substring(0, 17)

                            ' Unpaid lines print the due date `s.data` with "NO". The padding is
                            ' still computed from the length of the payment date, so both dates
                            ' must format to the same length for the line to stay 48 characters.
                            Dim spaces14 As String = New String(ChrW(32), 48 - stamperiamo.Length - s.dataPagamento.Date.ToShortDateString.Length - 7 - spa.Length - String.Format("{0:0.00}", s.importo).Length)
                            Dim strValues As String = stamperiamo & spaces14 & s.data.ToShortDateString + "     NO" + spa + String.Format("{0:0.00}", s.importo)
                            Dim line_to_byte As Byte() = Encoding.GetEncoding("IBM00858").GetBytes(strValues)
                            dati_scadenze = ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO),
                                                e.RightAlign, line_to_byte, e.PrintLine("")})
                        Else

                            Dim spaces14 As String = New String(ChrW(32), 48 - s.modPagamento.modPagamento.Length - s.dataPagamento.Date.ToShortDateString.Length - 7 - spa.Length - String.Format("{0:0.00}", s.importo).Length)
                            Dim strValues As String = s.modPagamento.modPagamento & spaces14 & s.data.ToShortDateString + "     NO" + spa + String.Format("{0:0.00}", s.importo)


                            Dim line_to_byte As Byte() = Encoding.GetEncoding("IBM00858").GetBytes(strValues)
                            dati_scadenze = ByteSplicer.Combine({e.CodePage(CodePage.PC858_EURO),
                                                e.RightAlign, line_to_byte, e.PrintLine("")})

                        End If
                    End If

                End If

                ' dati_scadenze holds only the current installment's line, none without a payment mode;
                ' this appends it to the section.
                dati_scadenze_write = ByteSplicer.Combine({dati_scadenze_write, dati_scadenze})
                ' The running sum adds every installment, whether paid or unpaid and whether or
                ' not it printed a line.
                importo_pagamento = importo_pagamento + s.importo
            Next
            ' A "Residuo da concordare" line is added only when the amount due exceeds the
            ' installments' sum. Example: due 130.00 and installments 100.00 give 30.00, with 48 −
            ' 21 − 5 = 22 spaces before it.
            If doc.totaleDovuto > importo_pagamento Then
                Dim importo_residuo As Double = doc.totaleDovuto - importo_pagamento
                Dim mypriceStr As String = String.Format("{0:0.00}", importo_residuo)
                Dim mypriceLen As Integer = mypriceStr.Length
                Dim residuo_testo As String = "Residuo da concordare"
                Dim mydescrizionelen As Integer = residuo_testo.Length

                Dim leftspaces2 As String = New String(ChrW(32), 48 - mydescrizionelen - mypriceLen)

                Dim str2Print As String = residuo_testo + leftspaces2 + String.Format("{0:0.00}", importo_residuo)
                dati_importo_residuo = ByteSplicer.Combine({e.LeftAlign,
                  e.PrintLine(str2Print)})
            End If

            ' `kk` ensures the "COORDINATE BANCARIE" heading is built only once, when the first
            ' account line of any installment is added. If no installment has accounts, the
            ' heading is never set.
            Dim kk As Integer = 0
            For Each s In Me.doc.scadenze
                ' Each installment restarts `coordinate_bancarie` and lists its mode's accounts as
                ' label, two spaces and coordinates. Accounts shared by several installments are
                ' therefore printed once per installment.
                coordinate_bancarie = ByteSplicer.Combine({e.LeftAlign()})

                For k = 0 To s.modPagamento.contiCorrenti.Count - 1
                    Dim str2Print As String = s.modPagamento.contiCorrenti(k).getEtichetta + "  " + s.modPagamento.contiCorrenti(k).getCoordinate
                    Dim line_to_byte As Byte() = Encoding.GetEncoding("IBM00858").GetBytes(str2Print)
                    coordinate_bancarie = ByteSplicer.Combine({coordinate_bancarie, e.CodePage(CodePage.PC858_EURO),
                       e.LeftAlign, line_to_byte, e.PrintLine("")})

                    If coordinate_bancarie IsNot Nothing AndAlso kk = 0 Then
                        scritta_coordinate_bancarie = ByteSplicer.Combine({e.PrintLine(""),
                                   e.LeftAlign, e.PrintLine("COORDINATE BANCARIE")})
                        kk = kk + 1
                    End If

                Next

                ' Each installment's account block is appended to `coordinate_bancarie_write`,
                ' which collects every installment's accounts for printing.
                coordinate_bancarie_write = ByteSplicer.Combine({coordinate_bancarie_write, coordinate_bancarie})
            Next
        End If


        For Each item In Me.doc.riepilogoIva
            ' Only zero-rate entries print their exemption text.
            If item.Aliquota = 0 Then
                'qua faccio la roba dell'iva
                Me.descrizione_iva =
                    item.Codice + ": " + item.Descrizione
                ' Exemption texts ("code: description") are appended for priced receipts only.
                ' `Me.descrizione_iva` keeps the last one until the reset below.
                If stampa_prezzi = True Then
                    descrizione_iva_write = ByteSplicer.Combine({descrizione_iva_write, e.PrintLine(Me.descrizione_iva)})
                Else
                    descrizione_iva_write = Nothing
                End If
            End If

        Next

        ' The customer's points total is printed on both layouts.
        dati_punti_end = ByteSplicer.Combine({e.PrintLine("Tot. Punti " + CStr(Me.doc.cliente.getTotPunti)),
       e.PrintLine("")})

        ' The priced layout clears the courtesy sections. The courtesy layout builds a bold
        ' heading, the messages and a barcode.
        If stampa_prezzi = True Then
            dati_messaggi_cortesia = Nothing
            dati_barcode_end = Nothing
        Else

            dati_messaggi_cortesia = ByteSplicer.Combine({e.SetStyles(PrintStyle.Bold), e.PrintLine("Scontrino Cortesia:"), e.SetStyles(PrintStyle.None)})

            ' `formatoMessaggi` is read by the same index as `messaggi`, so it needs at least as
            ' many entries. A message whose format matches no case is skipped.
            For i3 = 0 To Me.doc.messaggi.Count - 1
                Dim formattoMessaggio As Integer = Me.doc.formatoMessaggi(i3)
                Dim messaggio As String = Me.doc.messaggi(i3)
                ' The four formats are normal, bold, bold with double height, and double height
                ' alone. Each styled message ends with a return to PrintStyle.None.
                Select Case formattoMessaggio
                    Case FORMATO_SCONTRINO_CARATTERE_STANDARD ' NORMALE
                        dati_messaggi_cortesia = ByteSplicer.Combine({dati_messaggi_cortesia, e.PrintLine(messaggio)})
                    Case FORMATO_SCONTRINO_CARATTERE_BOLD '' BOLD
                        dati_messaggi_cortesia = ByteSplicer.Combine({dati_messaggi_cortesia, e.SetStyles(PrintStyle.Bold), e.PrintLine(messaggio), e.SetStyles(PrintStyle.None)})
                    Case FORMATO_SCONTRINO_CARATTERE_BOLD_ALT_DOPPIA '' GRANDE
                        dati_messaggi_cortesia = ByteSplicer.Combine({dati_messaggi_cortesia, e.SetStyles(PrintStyle.Bold), e.SetStyles(PrintStyle.DoubleHeight), e.PrintLine(messaggio), e.SetStyles(PrintStyle.None)})
                    Case FORMATO_SCONTRINO_CARATTERE_ALT_DOPPIA 'super grande
                        dati_messaggi_cortesia = ByteSplicer.Combine({dati_messaggi_cortesia, e.SetStyles(PrintStyle.DoubleHeight), e.PrintLine(messaggio), e.SetStyles(PrintStyle.None)})
                End Select


            Next


            ' The document's barcode is printed as CODE128 (code set B), 54 dots high, with its
            ' label below. The same text is then printed again on its own line.
            dati_barcode_end = ByteSplicer.Combine({e.PrintLine(""),
               e.CenterAlign(),
               e.SetBarcodeHeightInDots(54),
               e.SetBarLabelPosition(BarLabelPrintPosition.Below),
               e.PrintBarcode(BarcodeType.CODE128, doc.barcode, BarcodeCode.Code_B),
               e.PrintLine(""),
               e.PrintLine(doc.barcode)
                    })


        End If

        ' Blank lines and three feeds move the last printed line past the cutter before the full
        ' cut.
        Dim dati_cut_end As Byte() = ByteSplicer.Combine({
                           e.PrintLine(""),
                           e.PrintLine(""),
                           e.FeedLines(3),
                           e.FullCut
                        })

        'aggiunto fullcut

        Dim toPrint As Byte() = ByteSplicer.Combine(
            {
            dati_logo,
                dati_testata_1, dati_testata_2, dati_testata_3, dati_testata_4, dati_testata_5,
                dati_lista_articoli,
                  dati_middle,
                  dati_end_middle, dati_aliquota_imponibile_imposta,
                  ByteSplicer.Combine({e.PrintLine("")}),
                  dati_pagamenti,
                  scritta_scadenze, dati_scadenze_write, dati_importo_residuo,
                  scritta_coordinate_bancarie, coordinate_bancarie_write,
                  descrizione_iva_write,
                  dati_punti_end,
                   dati_messaggi_cortesia,
                  dati_barcode_end, dati_cut_end
            })

        'stamperà tutto il documentoo!

        printer.WriteAsync(toPrint)

        ' The sections built by appending start from the field's current value, and `dati_logo` is
        ' set only when a logo exists. Clearing everything here stops the next document from
        ' repeating this one's rows, totals, installments or logo.
        dati_messaggi_cortesia = Nothing
        dati_barcode_end = Nothing
        dati_logo = Nothing
        dati_testata_1 = Nothing
        dati_testata_2 = Nothing
        dati_testata_3 = Nothing
        dati_testata_4 = Nothing
        dati_testata_5 = Nothing
        dati_lista_articoli = Nothing
        dati_middle = Nothing
        dati_end_middle = Nothing
        dati_aliquota_imponibile_imposta = Nothing
        dati_pagamenti = Nothing
        scritta_scadenze = Nothing
        dati_scadenze_write = Nothing
        dati_importo_residuo = Nothing
        scritta_coordinate_bancarie = Nothing
        coordinate_bancarie_write = Nothing
        descrizione_iva_write = Nothing
        dati_punti_end = Nothing
        Me.descrizione_iva = ""
        totale_lordo_scontrino = 0
        dati_cut_end = Nothing
        toPrint = Nothing


        ' With logging enabled, the end of printing is written to the log.
        If variabili.LogIni = True Then
            scriviLog.ScriviLogTx(" PrintMyDocument - Fine ")
        End If
    End Sub

End Class
