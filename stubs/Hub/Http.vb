' Shared by the stand-ins in stubs/ (hub, update server, network cash registers): a minimal
' HTTP/1.1 server on 127.0.0.1, one request per connection, optionally over TLS.
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

Public Class RichiestaHttp
    Public Metodo As String
    Public Percorso As String
    Public Query As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public Corpo As String = ""
    Public Flusso As IO.Stream

    ''' <summary>Writes the status line and headers; with a body, its length, and the body.</summary>
    Public Sub Rispondi(status As Integer, tipo As String, Optional corpo As Byte() = Nothing)
        ' Every status other than 200 gets the reason phrase "Error", and every response carries
        ' Connection: close, so each connection serves one request; a standard HTTP/1.1 server
        ' gives each status its own phrase and can keep the connection open for further requests.
        Dim testa As String = "HTTP/1.1 " & status & " " & If(status = 200, "OK", "Error") & vbCrLf & "Content-Type: " & tipo & vbCrLf &
            "Cache-Control: no-cache" & vbCrLf & "Connection: close" & vbCrLf & If(corpo Is Nothing, "", "Content-Length: " & corpo.Length & vbCrLf) & vbCrLf
        Scrivi(Encoding.ASCII.GetBytes(testa))
        If corpo IsNot Nothing Then Scrivi(corpo)
    End Sub

    Public Sub Rispondi(status As Integer, tipo As String, corpo As String)
        Rispondi(status, tipo, Encoding.UTF8.GetBytes(corpo))
    End Sub

    Public Sub Scrivi(dati As Byte())
        SyncLock Me
            Flusso.Write(dati, 0, dati.Length)
            Flusso.Flush()
        End SyncLock
    End Sub
End Class

''' <summary>A TCP service on 127.0.0.1 serving each client on its own thread until stopped.</summary>
Public MustInherit Class ServizioTcp
    Private ReadOnly _listener As TcpListener

    Protected Sub New(porta As Integer)
        _listener = New TcpListener(IPAddress.Loopback, porta)
    End Sub

    Public Sub Start()
        _listener.Start()
        Dim t As New Thread(AddressOf Accetta) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Sub [Stop]()
        _listener.Stop()
    End Sub

    Private Sub Accetta()
        Try
            While True
                Dim client As TcpClient = _listener.AcceptTcpClient()
                Dim t As New Thread(Sub()
                                        Using client
                                            Try
                                                Servi(client)
                                            Catch ex As Exception
                                                Console.WriteLine(ex.Message)
                                            End Try
                                        End Using
                                    End Sub) With {.IsBackground = True}
                t.Start()
            End While
        Catch ex As SocketException
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    Protected MustOverride Sub Servi(client As TcpClient)
End Class

Public Class ServerHttp
    Inherits ServizioTcp
    Private ReadOnly _gestore As Action(Of RichiestaHttp)
    Private ReadOnly _certificato As X509Certificate2

    Public Sub New(porta As Integer, gestore As Action(Of RichiestaHttp), Optional certificato As X509Certificate2 = Nothing)
        MyBase.New(porta)
        _gestore = gestore
        _certificato = certificato
    End Sub

    Protected Overrides Sub Servi(client As TcpClient)
        Dim flusso As IO.Stream = client.GetStream()
        If _certificato IsNot Nothing Then
            Dim ssl As New SslStream(flusso)
            ssl.AuthenticateAsServer(_certificato)
            flusso = ssl
        End If
        Dim r As New RichiestaHttp With {.Flusso = flusso}
        Dim testa() As String = LeggiTesta(flusso).Split({vbCrLf}, StringSplitOptions.None)
        Dim prima() As String = testa(0).Split(" "c)
        r.Metodo = prima(0)
        Dim q As Integer = prima(1).IndexOf("?"c)
        r.Percorso = Uri.UnescapeDataString(If(q < 0, prima(1), prima(1).Substring(0, q)))
        If q >= 0 Then LeggiCampi(prima(1).Substring(q + 1), r.Query)
        Dim lunghezza As Integer = 0
        For Each h As String In testa.Skip(1)
            ' Only Content-Length sizes the body here, so a request sent with Transfer-Encoding:
            ' chunked reaches the handler with an empty body, whereas HTTP/1.1 requires servers to
            ' decode chunked request bodies.
            If h.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase) Then lunghezza = CInt(h.Substring(15).Trim())
        Next
        Dim corpo(lunghezza - 1) As Byte
        Dim letti As Integer = 0
        While letti < lunghezza
            Dim n As Integer = flusso.Read(corpo, letti, lunghezza - letti)
            If n = 0 Then Exit While
            letti += n
        End While
        r.Corpo = Encoding.UTF8.GetString(corpo, 0, letti)
        _gestore(r)
    End Sub

    Private Shared Function LeggiTesta(flusso As IO.Stream) As String
        Dim sb As New StringBuilder
        While Not sb.ToString().EndsWith(vbCrLf & vbCrLf)
            Dim b As Integer = flusso.ReadByte()
            If b < 0 Then Throw New IO.EndOfStreamException()
            sb.Append(ChrW(b))
        End While
        Return sb.ToString().TrimEnd()
    End Function

    ''' <summary>Fills campi from "a=1&amp;b=2" (URL-encoded, '+' for space).</summary>
    Public Shared Sub LeggiCampi(testo As String, campi As Dictionary(Of String, String))
        For Each coppia As String In testo.Split("&"c)
            Dim i As Integer = coppia.IndexOf("="c)
            If i > 0 Then campi(coppia.Substring(0, i)) = Uri.UnescapeDataString(coppia.Substring(i + 1).Replace("+", " "))
        Next
    End Sub
End Class
