' Drives a payment terminal over TCP, where each request is an ASCII frame of STX, fixed-position
' fields, ETX and a one-character XOR check, written to the shared stream that Connect opens.
' PaymentPOS, StatusPOS, TotalsPOS and ClosurePOS each build and send their frame, record the
' operation in operation_type, then hand over to ListenResponse. ListenResponse reads until the
' peer closes or the link drops, answers each accepted reply frame with an ACK frame, and copies
' fields at fixed offsets into the shared result variables that callers read afterwards. Calls
' therefore go Connect, one request, then Disconnect. The string and number helpers format the
' amount and pad fields to the widths the frames need.
Imports System.Net.Sockets
Imports System.Text
Imports System.IO
Imports System.Text.Encoding
Imports Newtonsoft.Json


''' <summary>
''' All state is Shared, so the class serves one terminal exchange at a time. A payment or status
''' request empties its result fields first; the other results stay until overwritten.
''' </summary>
Public Class funzioniPOS

#Region "Variables"
    ''' <summary>
    ''' Set by Connect to "Connesso" only when the TCP connect succeeds, otherwise "Disconnesso".
    ''' </summary>
    Public Shared connection_status As String = ""
    ''' <summary>
    ''' Holds the text of the latest single Read in ListenResponse, not a reassembled reply;
    ''' Disconnect clears it.
    ''' </summary>
    Public Shared message As String = ""
    Public Shared payment_result As String = "" ' approved/refused
    Public Shared operation_type As String = "" ' payment/totals/closure/status
    Public Shared transaction_type As String = ""   ' chip card/magnetic strip card/keyed by merchant/cless magstripe/cless chip
    Public Shared transaction_datetime As String = ""
    Public Shared card_type As String = ""  'ATM card/Credit card
    Public Shared pan_card As String = ""
    Public Shared id_acquire As String = ""
    Public Shared stan_number As String = ""
    Public Shared sequential_number As String = ""
    ''' <summary>
    ''' JSON of a RispostaPagamentoPos, filled by ListenResponse once a payment exchange ends.
    ''' </summary>
    Public Shared risposta_completa_pagamento As String = ""
    ''' <summary>
    ''' The eight characters that follow STX in the last accepted reply frame.
    ''' </summary>
    Public Shared terminalIdresponse As String = ""
    ''' <summary>
    ''' Ten characters taken from a status reply, rewritten to a day/month/year hour:minute form
    ''' after ListenResponse's loop ends.
    ''' </summary>
    Public Shared datetime_status As String = ""
    Public Shared status_pos As String = "" ' terminal no set
    ''' <summary>
    ''' Set when a read begins with bytes 6 and 3; a reply frame is parsed only while this is True.
    ''' </summary>
    Public Shared ACK As Boolean = False
    Public Shared ack_char As Char = Chr(6)
    Public Shared stx As Char = Chr(2)
    Public Shared etx As Char = Chr(3)
    ''' <summary>
    ''' Check character of the frame most recently built; Disconnect resets it to "0".
    ''' </summary>
    Public Shared LRC As Char = "0"
    Public Shared totals_result As String = "" 'operazione effettuata/ operazione non effettuata
    ''' <summary>
    ''' Total from a totals reply: the 16-digit field divided by 100, turned into text with the
    ''' current culture.
    ''' </summary>
    Public Shared totals_total As String = ""
    Public Shared closure_result As String = "" 'operazione effettuata/ operazione non effettuata
    Public Shared closure_total As String = ""

    ''' <summary>
    ''' Created by Connect; every request writes to stream and ListenResponse reads from it.
    ''' </summary>
    Public Shared client As TcpClient = Nothing
    Public Shared socket As Socket = Nothing
    Public Shared stream As NetworkStream = Nothing
#End Region


#Region "Methods"

    ''' <summary>
    ''' XORs every ASCII byte of the text into a start value of 127 and returns the result as a
    ''' character. For ACK then ETX: 127 xor 6 = 121, xor 3 = 122, giving "z". Callers pass the
    ''' frame from STX through ETX inclusive.
    ''' </summary>
    Public Shared Function Calculatelrc(ByVal lrcstr As String) As Char
        Dim intstart As Integer
        Dim intloop As Integer
        Dim lrcbyte As Byte
        Dim bytearray() As Byte
        bytearray = ASCII.GetBytes(lrcstr)
        lrcbyte = 127
        intstart = 0
        For intloop = intstart To bytearray.Length - 1
            lrcbyte = lrcbyte Xor bytearray(intloop)
        Next
        Return System.Convert.ToChar(lrcbyte)
    End Function

    ''' <summary>
    ''' Creates a new TcpClient on every call and keeps its stream for the request methods; a failed
    ''' connect sets Disconnesso and logs the exception when logging is on.
    ''' </summary>
    Public Shared Sub Connect(ip_address As String, network_port As Integer)
        Try
            client = New TcpClient
            client.Connect(ip_address, network_port)
            If (client.Connected) Then
                connection_status = "Connesso"
                stream = client.GetStream()
            Else
                connection_status = "Disconnesso"
            End If
        Catch ex As Exception
            connection_status = "Disconnesso"
            If variabili.LogIni Then
                scriviLog.ScriviLogTx(" FunzioniPos - Connect:  " & ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Clears the per-exchange reply text, check character and terminal id, then closes stream and
    ''' client. Precondition: Connect has run, so client is set.
    ''' </summary>
    Public Shared Sub Disconnect()
        LRC = "0"
        message = ""
        terminalIdresponse = ""
        ' stream is Nothing when no connection has succeeded yet.
        If stream IsNot Nothing Then stream.Close()
        client.Close()
        client = Nothing
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Builds the three-byte answer ACK, ETX, check character, i.e. bytes 6, 3, 122 as traced at
    ''' Calculatelrc; it also overwrites the shared LRC.
    ''' </summary>
    Public Shared Function AckMessage() As Byte()
        LRC = Calculatelrc(ack_char & etx)
        Dim ack_message As String = ack_char & etx & LRC
        Dim messageBytes() As Byte = ASCII.GetBytes(ack_message)
        Return messageBytes
    End Function

    ''' <summary>
    ''' Loops on stream.Read until it returns 0, the client disconnects, or an exception occurs; an
    ''' exception is printed to the console and ends the loop. Each chunk is logged through
    ''' MessaggioPerLog and dispatched on operation_type, so the request method must set
    ''' operation_type before calling here. After the loop the stored results are shaped for the
    ''' caller for payment and status.
    ''' </summary>
    Public Shared Sub ListenResponse()
        Try
            Dim i As Integer = 1
            While client.Connected = True AndAlso i > 0
                stream = client.GetStream()
                ' Fresh buffer the size of the socket's receive buffer; only the first i bytes are
                ' meaningful, and each check below looks at one Read's bytes alone.
                Dim data(client.ReceiveBufferSize - 1) As Byte
                i = stream.Read(data, 0, client.ReceiveBufferSize)
                message = ASCII.GetString(data, 0, i)
                If variabili.LogIni Then
                    scriviLog.ScriviLogTx("ListenResponse() - type: " & operation_type & " risposta pos= " & MessaggioPerLog(message))
                End If
                Select Case operation_type
                    Case "payment"
                        ' Bytes 6 then 3 (ACK, ETX) acknowledge the request; data is parsed only
                        ' from a read that starts with STX.
                        If data(0) = 6 AndAlso data(1) = 3 Then
                            ACK = True
                        ElseIf data(0) = 21 Then
                            Dim bad_luhn_byte = data(1)
                        End If
                        ' Accepts a frame only if it starts with STX, has reply code "E" at index
                        ' 10 and ETX just before the final check character.
                        If ACK AndAlso message.StartsWith(stx) AndAlso message(10) = "E" AndAlso message(message.Length - 2) = etx Then
                            ' Indices 1 to 8, right after STX.
                            terminalIdresponse = message.Substring(1, 8)
                            If message(12) = "0" Then  ' controllore la risposta 0 3 corretta
                                payment_result = "Transazione approvata"
                                ' The first tag found anywhere in the reply decides the type. With
                                ' none found, transaction_type stays empty.
                                If message.Contains("ICC") Then
                                    transaction_type = "chip card"
                                ElseIf message.Contains("MAG") Then
                                    transaction_type = "magnetic strip card"
                                ElseIf message.Contains("MAN") Then
                                    transaction_type = "manual"
                                ElseIf message.Contains("CLM") Then
                                    transaction_type = "cless magstripe"
                                ElseIf message.Contains("CLI") Then
                                    transaction_type = "cless chip"
                                End If

                                ' 19-character field from index 13, the same span MessaggioPerLog
                                ' masks when logging.
                                pan_card = message.Substring(13, 19)

                                ' Seven characters from index 41: three-digit day of year, then
                                ' hour and minutes. "0451505" gives day 45, January 1 plus 44 days
                                ' = 14 February, so "14.2.<year> 15:05"; the year comes from the
                                ' local clock, not the reply.
                                Dim messageDate As String = message.Substring(41, 7)
                                Dim day As Integer = System.Convert.ToInt64(messageDate.Substring(0, 3)) ' 003 = January 3
                                Dim hour As String = messageDate.Substring(3, 2)
                                Dim minutes As String = messageDate.Substring(5, 2)
                                Dim res As DateTime = DateTime.Now
                                Dim date2 As New DateTime(res.Year, 1, 1)
                                Dim result = date2.AddDays(day - 1)
                                Dim dataTransazione As String = result.ToString("d.M.yyyy")
                                Dim orario As String = hour & ":" & minutes
                                transaction_datetime = dataTransazione & " " & orario
                                ' One-character card kind at index 48; codes other than 1 to 3 map
                                ' to Unknown card.
                                Dim tipo_card As String = message.Substring(48, 1)
                                If tipo_card = "1" Then
                                    card_type = "ATM card"
                                ElseIf tipo_card = "2" Then
                                    card_type = "Credit card"
                                ElseIf tipo_card = "3" Then
                                    card_type = "Other card"
                                Else
                                    card_type = "Unknown card"
                                End If

                                ' Fixed spans 49-59, 60-65 and 66-71; a reply shorter than 72
                                ' characters throws here, the outer Catch ends the loop, and the
                                ' fields already set stay.
                                id_acquire = message.Substring(49, 11)
                                stan_number = message.Substring(60, 6)
                                sequential_number = message.Substring(66, 6)
                            Else
                                ' Any non-zero result code: known texts found anywhere in the
                                ' frame refine the outcome, otherwise the 24 characters from index
                                ' 13 are reported as the reason.
                                payment_result = "Transazione rifiutata"
                                If message.Contains("Operazione annullata") Then
                                    payment_result = "Operazione annullata"
                                ElseIf message.Contains("Transazione negata") Then
                                    payment_result = "Transazione negata"
                                ElseIf message.Contains("Carta Invalida") Then
                                    payment_result = "Carta invalida"
                                Else
                                    payment_result = message.Substring(13, 24)
                                End If
                            End If

                            ' Acknowledges the accepted frame; reading goes on until the terminal
                            ' closes the connection.
                            Dim messageBytes() As Byte = AckMessage()
                            stream.Write(messageBytes, 0, messageBytes.Length)
                        End If
                    ' Reply code "s"; date-time sits at indices 21-30 and a one-digit terminal
                    ' state at 31.
                    Case "status"
                        If data(0) = 6 AndAlso data(1) = 3 Then
                            ACK = True
                        ElseIf data(0) = 21 Then
                            Dim bad_luhn_byte = data(1)
                        End If
                        If ACK AndAlso message.StartsWith(stx) AndAlso message(10) = "s" AndAlso message(message.Length - 2) = etx Then
                            terminalIdresponse = message.Substring(1, 8)
                            datetime_status = message.Substring(21, 10)

                            ' Holds the state digit, mapped to readable text; anything outside 0-6
                            ' becomes unknown status.
                            Dim messageDate As String = message.Substring(31, 1)
                            If messageDate = "0" Then
                                status_pos = "terminal no set"
                            ElseIf messageDate = "1" Then
                                status_pos = "terminal set/no DLL"
                            ElseIf messageDate = "2" Then
                                status_pos = "terminal running"
                            ElseIf messageDate = "3" Then
                                status_pos = "terminal not aligned (reset manually)"
                            ElseIf messageDate = "4" Then
                                status_pos = "KMPB and/or KPOS keys corrupted (run first DLL)"
                            ElseIf messageDate = "5" Then
                                status_pos = "Manually DLL requested "
                            ElseIf messageDate = "6" Then
                                status_pos = "SW electronic upload requested "
                            Else
                                status_pos = "unknown status"
                            End If

                            Dim messageBytes() As Byte = AckMessage()
                            stream.Write(messageBytes, 0, messageBytes.Length)
                        End If

                    ' Reply code "T"; on result "0" the 16 digits from index 13 are hundredths,
                    ' e.g. "0000000000012550" becomes 125.5, written with the current culture's
                    ' separator.
                    Case "totals"
                        If data(0) = 6 AndAlso data(1) = 3 Then
                            ACK = True
                        ElseIf data(0) = 21 Then
                            Dim bad_luhn_byte = data(1)
                        End If
                        If ACK AndAlso message.StartsWith(stx) AndAlso message(10) = "T" AndAlso message(message.Length - 2) = etx Then
                            terminalIdresponse = message.Substring(1, 8)
                            If message(12) = "0" Then  ' controllore la 0 corretta
                                totals_result = "Operazione effettuata"
                                totals_total = (cDouble(message.Substring(13, 16)) / 100).ToString
                            Else
                                totals_result = "Operazione non effettuata"
                            End If

                            Dim messageBytes() As Byte = AckMessage()
                            stream.Write(messageBytes, 0, messageBytes.Length)
                        End If

                    ' Same layout as totals with reply code "C", filling the closure fields
                    ' instead.
                    Case "closure"
                        If data(0) = 6 AndAlso data(1) = 3 Then
                            ACK = True
                        ElseIf data(0) = 21 Then
                            Dim bad_luhn_byte = data(1)
                        End If
                        If ACK AndAlso message.StartsWith(stx) AndAlso message(10) = "C" AndAlso message(message.Length - 2) = etx Then
                            terminalIdresponse = message.Substring(1, 8)
                            If message(12) = "0" Then  ' controllore la 0 corretta
                                closure_result = "Operazione effettuata"
                                closure_total = (cDouble(message.Substring(13, 16)) / 100).ToString
                            Else
                                closure_result = "Operazione non effettuata"
                            End If

                            Dim messageBytes() As Byte = AckMessage()
                            stream.Write(messageBytes, 0, messageBytes.Length)
                        End If
                End Select
            End While
        Catch ex As Exception
            ' Any read or parse failure lands here; the post-processing below still runs on
            ' whatever was stored.
            Console.WriteLine(ex.ToString())
        End Try
        ' After a payment exchange the results are packed as JSON; detail fields are copied only
        ' for an approved transaction, so a refusal carries just the terminal id and outcome.
        If Object.Equals(funzioniPOS.operation_type, "payment") Then
            Dim rispostaPagamento As RispostaPagamentoPos = New RispostaPagamentoPos()
            rispostaPagamento.terminalId = funzioniPOS.terminalIdresponse
            rispostaPagamento.transactionResult = funzioniPOS.payment_result
            If Object.Equals(funzioniPOS.payment_result, "Transazione approvata") Then
                rispostaPagamento.panCard = funzioniPOS.pan_card
                rispostaPagamento.transactionType = funzioniPOS.transaction_type
                rispostaPagamento.transactionDatetime = funzioniPOS.transaction_datetime
                rispostaPagamento.cardType = funzioniPOS.card_type
                rispostaPagamento.idAcquire = funzioniPOS.id_acquire
                rispostaPagamento.stanNumber = funzioniPOS.stan_number
                rispostaPagamento.sequentialNumber = funzioniPOS.sequential_number
            End If
            funzioniPOS.risposta_completa_pagamento = JsonConvert.SerializeObject(rispostaPagamento)
        ElseIf Object.Equals(funzioniPOS.operation_type, "status") AndAlso funzioniPOS.datetime_status <> "" Then
            ' Only a status reply that was read sets the ten characters.
            ' "0502241430" becomes "05/02/24 14:30".
            Dim day As String = funzioniPOS.datetime_status.Substring(0, 2)
            Dim month As String = funzioniPOS.datetime_status.Substring(2, 2)
            Dim year As String = funzioniPOS.datetime_status.Substring(4, 2)
            Dim hours As String = funzioniPOS.datetime_status.Substring(6, 2)
            Dim minutes As String = funzioniPOS.datetime_status.Substring(8, 2)
            funzioniPOS.datetime_status = day & "/" & month & "/" & year & " " & hours & ":" & minutes
            Return
        ElseIf Object.Equals(funzioniPOS.operation_type, "totals") Then
            Return
        ElseIf Object.Equals(funzioniPOS.operation_type, "closure") Then
            Return
        End If
    End Sub

    ''' <summary>
    ''' Masks the card number in payment log lines: scanning indices 31 down to 13, it keeps the
    ''' first four digits met, the last four of the number, and stars the rest. "1234567890123456"
    ''' plus three spaces logs as "************3456   ". Other operations, Nothing, and chunks under
    ''' 32 characters are returned unchanged.
    ''' </summary>
    Private Shared Function MessaggioPerLog(ByVal msg As String) As String
        If Not Object.Equals(operation_type, "payment") OrElse msg Is Nothing OrElse msg.Length < 32 Then
            Return msg
        End If
        Dim chars() As Char = msg.ToCharArray()
        Dim digits As Integer = 0
        For k As Integer = 31 To 13 Step -1
            If Char.IsDigit(chars(k)) Then
                digits += 1
                If digits > 4 Then
                    chars(k) = "*"c
                End If
            End If
        Next
        Return New String(chars)
    End Function

    ''' <summary>
    ''' Left-pads a numeric string with zeros to lunghezza: "7" with 2 gives "07". Longer input
    ''' keeps its first lunghezza characters, and empty or Nothing becomes lunghezza spaces through
    ''' getStrLungaNDaString.
    ''' </summary>
    Shared Function getStrLungaNDaInteger(ByVal source As String, ByVal lunghezza As Integer) As String
        If String.IsNullOrEmpty(source) Then
            Return getStrLungaNDaString(source, lunghezza, " ", True)
        ElseIf source.Length > lunghezza Then
            Return Left(source, lunghezza)
        End If

        Dim stringa As String = source
        For i As Integer = source.Length To lunghezza - 1
            stringa = "0" & stringa
        Next

        Return stringa
    End Function

    ''' <summary>
    ''' Pads with riempiCon at the end, or at the start when riempiInFondo is False, once per
    ''' missing character; empty or Nothing first becomes one space, so the result is all filler.
    ''' "AB" with 5 gives "AB   "; longer input keeps its first lunghezza characters.
    ''' </summary>
    Shared Function getStrLungaNDaString(ByVal source As String, ByVal lunghezza As Integer, Optional riempiCon As String = " ", Optional riempiInFondo As Boolean = True) As String
        If String.IsNullOrEmpty(source) Then
            source = " "
        End If
        If source.Length > lunghezza Then
            Return Left(source, lunghezza)
        End If

        Dim stringa As String = source
        For i As Integer = source.Length To lunghezza - 1
            If riempiInFondo Then
                stringa &= riempiCon
            Else
                stringa = riempiCon & stringa
            End If
        Next

        Return stringa
    End Function

    ''' <summary>
    ''' Returns the cents of a non-negative value. Scaling by 10000, truncating, dividing by 100 and
    ''' rounding in cInteger absorbs floating error: 12.34 leaves a fraction of 0.33999…, 3399 after
    ''' Fix, 33.99 after the division, and 34 after rounding.
    ''' </summary>
    Public Shared Function parteDecimale(numero As Double) As Integer
        Return cInteger(System.Convert.ToInt32(Fix((numero - System.Convert.ToInt32(Fix(numero))) * 10000)) / 100)
    End Function
    Public Shared Function FormattaPrezzoPerPos(ByVal Prezzo As Double, ByVal quanteCifrePrimaDellaVirgola As Integer) As String
        ' Rounding first keeps integer part and cents consistent: 3.999 becomes 4 with cents 0,
        ' while unrounded it would give integer 3 and cents 100.
        Prezzo = Math.Round(Prezzo, 2, MidpointRounding.AwayFromZero)

        If Prezzo < 0 Then
            Prezzo *= -1
        End If

        ' Turns the amount into digits with two implied decimals and no separator: 12.5 gives
        ' cents "50" and integer "000012" for width 6, so "00001250"; with -1 the integer is not
        ' padded, giving "1250".
        Dim decimals As Integer = parteDecimale(Prezzo)
        Dim decimalsString As String = getStrLungaNDaInteger(decimals.ToString, 2)   ' 0 diventa "00" e 10 rimane 10
        Dim prezzoFormattato As String = Fix(Prezzo).ToString
        prezzoFormattato = Replace(prezzoFormattato, ",", "")
        prezzoFormattato = Replace(prezzoFormattato, ".", "")
        If quanteCifrePrimaDellaVirgola = -1 Then
            prezzoFormattato = prezzoFormattato & decimalsString
        Else
            ' Zero-padded to the requested width, 6 for the payment amount, so the field is 8
            ' characters.
            prezzoFormattato = getStrLungaNDaInteger(prezzoFormattato, quanteCifrePrimaDellaVirgola) & decimalsString
        End If

        Return prezzoFormattato
    End Function
    Public Shared Function cDouble(ByVal source As System.Object) As Double
        Dim dRet As Double
        Dim sString As String

        If ReferenceEquals(source, DBNull.Value) Then
            Return 0
        End If
        If (source Is Nothing) Then
            Return 0
        End If

        sString = source.ToString
        If Not IsNumeric(sString) Then
            Return 0
        End If

        dRet = 0

        If sString.Contains(".") AndAlso Not sString.Contains(",") Then
            sString = Replace(sString, ".", ",")
        End If

        Try
            dRet = System.Convert.ToDouble(sString)
        Catch ex As Exception
            dRet = 0
        End Try

        If (dRet.ToString = "-∞") Then
            Return 0
        End If

        If (dRet.ToString = "∞") Then
            Return 0
        End If

        Return dRet
    End Function

    ''' <summary>
    ''' Returns 0 for DBNull, Nothing, non-numeric input or a failed conversion. Convert.ToInt64
    ''' rounds a fractional value to the nearest integer, halves to even: 33.99 gives 34, 2.5 gives
    ''' 2.
    ''' </summary>
    Shared Function cInteger(ByVal source As System.Object) As Integer
        Dim iRet As Integer

        If ReferenceEquals(source, DBNull.Value) Then
            Return 0
        End If
        If (source Is Nothing) Then
            Return 0
        End If
        If Not IsNumeric(source) Then
            Return 0
        End If

        iRet = 0

        Try
            iRet = System.Convert.ToInt64(source)
        Catch ex As Exception
            iRet = 0
        End Try

        Return iRet
    End Function

    ''' <summary>
    ''' Clears every payment result, then sends a frame only when both ids have 8 characters and the
    ''' amount is above 0 and at most 999999.99, which keeps the integer part within 6 padded
    ''' digits. Invalid input sends nothing and leaves the cleared fields empty.
    ''' </summary>
    Shared Async Sub PaymentPOS(ByVal terminalID As String, ByVal ecrID As String, ByVal amountToPay As Double, ByVal textPrinted As String)
        payment_result = ""
        risposta_completa_pagamento = ""
        transaction_type = ""
        transaction_datetime = ""
        card_type = ""
        pan_card = ""
        id_acquire = ""
        stan_number = ""
        sequential_number = ""

        If terminalID.Length = 8 AndAlso ecrID.Length = 8 AndAlso amountToPay > 0 AndAlso amountToPay <= 999999.99 Then
            Dim operation_code As String = "0"
            Dim messageType As String = "0"
            Dim amount As String = FormattaPrezzoPerPos(amountToPay, 6)
            Dim cash_register_description As String = ""
            Dim fixed_length As Integer = 168

            ' The description field is exactly 168 characters: longer text is cut, shorter text
            ' padded with spaces.
            If textPrinted.Length > fixed_length Then
                cash_register_description = textPrinted.Substring(0, fixed_length)
            Else
                cash_register_description = getStrLungaNDaString(textPrinted, fixed_length)
            End If

            ' Fields in order: terminal id, "0P", ECR id, operation code, "000", message type,
            ' 8-digit amount, 168-character description, eight zeros.
            Dim message As String = terminalID & "0P" & ecrID & operation_code & "000" & messageType & amount & cash_register_description & "00000000"
            ' The check character covers STX and ETX too, then is appended after ETX.
            LRC = Calculatelrc(stx & message & etx)
            Dim paymentMessage As String = stx & message & etx & LRC

            If variabili.LogIni Then
                scriviLog.ScriviLogTx(" FunzioniPos - PaymentPOS - requeststring =>  " & paymentMessage)
            End If

            Dim messageBytes() As Byte = ASCII.GetBytes(paymentMessage)
            ' A failed write is logged and no reply is awaited.
            Try
                stream.Write(messageBytes, 0, messageBytes.Length)
            Catch ex As Exception
                If variabili.LogIni Then scriviLog.ScriviLogTx(" FunzioniPos - PaymentPOS - write:  " & ex.ToString)
                Return
            End Try
            ' Set only after a successful write, as ListenResponse dispatches on it.
            operation_type = "payment"
            ' Runs synchronously, blocking the calling thread until the connection closes.
            ListenResponse()
        End If

    End Sub

    ''' <summary>
    ''' Clears the status fields and, for an 8-character terminal id, sends STX, id, "0s", ETX and
    ''' check character, then waits in ListenResponse; no ECR id is used.
    ''' </summary>
    Shared Async Sub StatusPOS(ByVal terminalID As String)
        status_pos = ""
        datetime_status = ""

        If terminalID.Length = 8 Then
            Dim operation_code As String = "s"
            Dim message As String = terminalID & "0" & operation_code
            LRC = Calculatelrc(stx & message & etx)
            Dim statusMessage As String = stx & message & etx & LRC
            Dim messageBytes() As Byte = ASCII.GetBytes(statusMessage)
            Try
                stream.Write(messageBytes, 0, messageBytes.Length)
            Catch ex As Exception
                If variabili.LogIni Then scriviLog.ScriviLogTx(" FunzioniPos - write:  " & ex.ToString)
                Return
            End Try
            operation_type = "status"
            ListenResponse()

        End If
    End Sub
    ''' <summary>
    ''' Sends the closure request: terminal id, "0C", ECR id, operation code and seven zeros, framed
    ''' like the others; ids that are not 8 characters long send nothing.
    ''' </summary>
    Shared Async Sub ClosurePOS(ByVal terminalID As String, ByVal ecrID As String)

        If terminalID.Length = 8 AndAlso ecrID.Length = 8 Then
            Dim operation_code As String = "0"
            Dim message As String = terminalID & "0C" & ecrID & operation_code & "0000000"
            LRC = Calculatelrc(stx & message & etx)
            Dim closureMessage As String = stx & message & etx & LRC
            Dim messageBytes() As Byte = ASCII.GetBytes(closureMessage)
            Try
                stream.Write(messageBytes, 0, messageBytes.Length)
            Catch ex As Exception
                If variabili.LogIni Then scriviLog.ScriviLogTx(" FunzioniPos - write:  " & ex.ToString)
                Return
            End Try
            operation_type = "closure"
            ListenResponse()

        End If
    End Sub

    ''' <summary>
    ''' Same frame as ClosurePOS but with "0T"; the reply fills totals_result and totals_total.
    ''' </summary>
    Shared Async Sub TotalsPOS(ByVal terminalID As String, ByVal ecrID As String)

        If terminalID.Length = 8 AndAlso ecrID.Length = 8 Then
            Dim operation_code As String = "0"
            Dim message As String = terminalID & "0T" & ecrID & operation_code & "0000000"
            LRC = Calculatelrc(stx & message & etx)
            Dim totalsMessage As String = stx & message & etx & LRC
            Dim messageBytes() As Byte = ASCII.GetBytes(totalsMessage)
            Try
                stream.Write(messageBytes, 0, messageBytes.Length)
            Catch ex As Exception
                If variabili.LogIni Then scriviLog.ScriviLogTx(" FunzioniPos - write:  " & ex.ToString)
                Return
            End Try
            operation_type = "totals"
            ListenResponse()

        End If
    End Sub
#End Region

End Class
