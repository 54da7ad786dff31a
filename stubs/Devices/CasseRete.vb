' Stand-ins for the network cash registers, on 127.0.0.1 (HTTP port 80 and HTTPS port 443 by
' default, the ports the program's URLs use): Ditron's WEC API (POST /cmd/wec, HTTPS), RCH's
' service.cgi (XML), and Epson's fpmate.cgi (SOAP, HTTP or HTTPS). Each checks the commands as the
' device would, keeps a receipt counter and a Z counter, and answers in the device's format.
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml.Linq

''' <summary>
''' Both servers share one handler, and Gestisci locks the instance, so requests from the HTTP and
''' HTTPS listeners update Scontrino and Ricevuti one at a time. The path alone picks the answer
''' format, so every device format answers on either port. Scontrino starts at 0 and Azzeramento at
''' 12. Only Ditron's CHIUS, RCH's "=T" and an accepted Epson receipt raise Scontrino, and nothing
''' changes Azzeramento, though Epson reports it plus one. Ditron's INFO CODICE=10 joins the two as
''' four digits each: after three closes it answers "00120003".
''' </summary>
Public Class CasseRete
    Private ReadOnly _http As ServerHttp
    Private ReadOnly _https As ServerHttp
    Public Scontrino As Integer
    Public Azzeramento As Integer = 12
    ''' <summary>Every command line or XML request received, in order.</summary>
    Public ReadOnly Ricevuti As New List(Of String)

    Public Sub New(portaHttp As Integer, portaHttps As Integer, certificato As X509Certificate2)
        _http = New ServerHttp(portaHttp, AddressOf Gestisci)
        _https = New ServerHttp(portaHttps, AddressOf Gestisci, certificato)
    End Sub

    Public Sub Start()
        _http.Start()
        _https.Start()
    End Sub

    Public Sub [Stop]()
        _http.Stop()
        _https.Stop()
    End Sub

    Private Sub Gestisci(r As RichiestaHttp)
        SyncLock Me
            Ricevuti.Add(r.Corpo)
            Console.WriteLine(r.Percorso & " " & r.Corpo)
            Select Case r.Percorso
                Case "/cmd/wec" : r.Rispondi(200, "text/plain", Ditron(r.Corpo))
                Case "/service.cgi" : r.Rispondi(200, "text/xml", Rch(r.Corpo))
                Case "/cgi-bin/fpmate.cgi" : r.Rispondi(200, "text/xml", Epson(r.Corpo))
                Case Else : r.Rispondi(404, "text/plain", "")
            End Select
        End SyncLock
    End Sub

    ''' <summary>One answer line per command up to "wecfine": OK, the INFO value, or ERR for an unknown command.</summary>
    Private Function Ditron(corpo As String) As String
        Dim righe As New List(Of String)
        For Each comando As String In corpo.Split({vbLf}, StringSplitOptions.None).Select(Function(c) c.Trim()).Where(Function(c) c <> "")
            If comando = "wecfine" Then Exit For
            Dim parola As String = comando.Split(" "c)(0)
            If comando.StartsWith("INFO CODICE=10") Then
                righe.Add(Azzeramento.ToString("D4") & Scontrino.ToString("D4"))
            ElseIf comando.StartsWith("INFO CODICE=19") Then
                righe.Add("2")
            ElseIf {"VEND", "PAGA", "CHIUS", "ALLEG", "SCONTO", "RESO", "STORNO", "TESTA", "CODF"}.Contains(parola) Then
                If parola = "CHIUS" Then Scontrino += 1
                righe.Add("OK")
            Else
                righe.Add("ERR 01 " & comando)
            End If
        Next
        Return String.Join(vbLf, righe) & vbLf
    End Function

    ''' <summary>Each &lt;cmd&gt; must be an RCH command ("=" and a letter); "=T" closes a receipt.</summary>
    Private Function Rch(corpo As String) As String
        Dim errore As Integer = 0
        Try
            For Each cmd As XElement In XDocument.Parse(corpo).Root.Elements("cmd").Where(Function(c) c.Value.Trim() <> "")
                Dim c As String = cmd.Value.Trim()
                If c.Length < 2 OrElse c(0) <> "="c OrElse Not Char.IsLetter(c(1)) Then
                    errore = 3
                    Exit For
                End If
                If c.StartsWith("=T") Then Scontrino += 1
            Next
        Catch ex As Xml.XmlException
            errore = 1
        End Try
        Return New XElement("Service", New XElement("Request", New XElement("errorCode", errore), New XElement("printerError", 0),
            New XElement("paperEnd", 0), New XElement("lastZ", Azzeramento), New XElement("lastDocF", Scontrino))).ToString()
    End Function

    ''' <summary>Answers queryPrinterStatus, fiscal receipts (items and total), and VOID/REFUND messages.</summary>
    Private Function Epson(corpo As String) As String
        Dim successo As Boolean = False, codice As String = "", info As New XElement("addInfo")
        Try
            Dim body As XElement = XDocument.Parse(corpo).Root.Elements().First(Function(e) e.Name.LocalName = "Body")
            Dim comando As XElement = body.Elements().First()
            If comando.Descendants("queryPrinterStatus").Any() Then
                successo = True
                info.Add(New XElement("elementList", "lastCommand,cpuRel,mfRel,mfStatus,fpStatus"), New XElement("lastCommand", "74"),
                         New XElement("cpuRel", "07.00"), New XElement("mfRel", "07.00"), New XElement("mfStatus", "0"), New XElement("fpStatus", "00110"))
            ElseIf comando.Name.LocalName = "printerFiscalReceipt" Then
                Dim messaggio As XElement = comando.Descendants("printRecMessage").FirstOrDefault()
                Dim annullo As Boolean = messaggio IsNot Nothing AndAlso (CStr(messaggio.Attribute("message")).StartsWith("VOID") OrElse CStr(messaggio.Attribute("message")).StartsWith("REFUND"))
                If annullo OrElse (comando.Descendants("printRecItem").Any() AndAlso comando.Descendants("printRecTotal").Any()) Then
                    successo = True
                    Scontrino += 1
                    Dim totale As Decimal = comando.Descendants("printRecItem").Sum(Function(i) CDec(Val(CStr(i.Attribute("unitPrice")))) * CDec(Val(If(CStr(i.Attribute("quantity")), "1"))))
                    info.Add(New XElement("elementList", "lastCommand,printerStatus,fiscalReceiptNumber,fiscalReceiptAmount,zRepNumber"), New XElement("lastCommand", "74"),
                             New XElement("printerStatus", "20110"), New XElement("fiscalReceiptNumber", Scontrino),
                             New XElement("fiscalReceiptAmount", totale.ToString("0.00").Replace(".", ",")), New XElement("zRepNumber", Azzeramento + 1))
                Else
                    codice = "EPTR_REC_EMPTY"
                End If
            Else
                codice = "FP_UNKNOWN_COMMAND"
            End If
        Catch ex As Exception
            codice = "SCHEMA_ERROR"
        End Try
        Dim soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
        Return "<?xml version=""1.0"" encoding=""utf-8""?>" & New XElement(soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soapenv", soap),
            New XElement(soap + "Body", New XElement("response", New XAttribute("success", successo.ToString().ToLower()), New XAttribute("code", codice),
            New XAttribute("status", "2"), info))).ToString(SaveOptions.DisableFormatting)
    End Function
End Class
