' Stand-in for the Dortador cloud's SignalR 2 hub "DortadorHub" (the real server can't be had here).
' It speaks the SignalR 2 protocol the .NET client uses (negotiate, serverSentEvents connect and
' reconnect, start, send, abort, ping, keep-alive), answers login* from a device file, records every
' call the clients make and sends hub commands typed on its console. Other paths serve the files of a
' folder; with --update it also serves the update check and package over HTTPS on port 443.
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class ConnessioneHub
    Public Id As String
    Public Flusso As RichiestaHttp
    Public Chiusa As New ManualResetEvent(False)
    Public Cursore As Integer
End Class

Public Class HubServer
    Private ReadOnly _http As ServerHttp
    Private _https As ServerHttp
    Private ReadOnly _dispositivi As String
    Private ReadOnly _cartella As String
    Private ReadOnly _connessioni As New Dictionary(Of String, ConnessioneHub)
    Private ReadOnly _chiavi As New Dictionary(Of String, List(Of ConnessioneHub))
    Private _versione As String
    Private _zip As String
    ''' <summary>Every call a client made: method and arguments, in order.</summary>
    Public ReadOnly Ricevute As New List(Of Tuple(Of String, JArray))

    Public Sub New(porta As Integer, fileDispositivi As String, Optional cartella As String = ".")
        _dispositivi = fileDispositivi
        _cartella = cartella
        _http = New ServerHttp(porta, AddressOf Gestisci)
    End Sub

    ''' <summary>Serves "major-minor-build" at /checkVersClient.aspx and the zip at its download path over HTTPS.</summary>
    Public Sub ServiAggiornamento(porta As Integer, versione As String, zip As String, certificato As X509Certificate2)
        _versione = versione
        _zip = zip
        If _https IsNot Nothing Then Return
        _https = New ServerHttp(porta, AddressOf Gestisci, certificato)
        _https.Start()
    End Sub

    Public Sub Start()
        _http.Start()
    End Sub

    Public Sub [Stop]()
        _http.Stop()
        If _https IsNot Nothing Then _https.Stop()
        SyncLock _connessioni
            For Each c As ConnessioneHub In _connessioni.Values
                c.Chiusa.Set()
            Next
        End SyncLock
    End Sub

    ''' <summary>Sends hub method metodo with args to every connection logged in with chiave; returns how many got it.</summary>
    Public Function Invia(metodo As String, chiave As String, ParamArray args As Object()) As Integer
        Dim destinatari As List(Of ConnessioneHub) = Nothing
        SyncLock _connessioni
            If Not _chiavi.TryGetValue(chiave, destinatari) Then Return 0
            destinatari = destinatari.ToList()
        End SyncLock
        For Each c As ConnessioneHub In destinatari
            Comando(c, metodo, JArray.FromObject(args))
        Next
        Return destinatari.Count
    End Function

    ''' <summary>Calls of metodo received so far (case-insensitive), each with its arguments.</summary>
    Public Function Chiamate(metodo As String) As List(Of JArray)
        SyncLock Ricevute
            Return Ricevute.Where(Function(r) String.Equals(r.Item1, metodo, StringComparison.OrdinalIgnoreCase)).Select(Function(r) r.Item2).ToList()
        End SyncLock
    End Function

    ''' <summary>Calls hub method metodo on the client of connection c, as the next message of its stream.</summary>
    Private Shared Sub Comando(c As ConnessioneHub, metodo As String, args As JArray)
        Dim m As New JObject(New JProperty("H", "DortadorHub"), New JProperty("M", metodo), New JProperty("A", args))
        Try
            c.Cursore += 1
            Evento(c, New JObject(New JProperty("C", c.Cursore.ToString()), New JProperty("M", New JArray(m))).ToString(Formatting.None))
        Catch ex As Exception
            c.Chiusa.Set()
        End Try
    End Sub

    Private Shared Sub Evento(c As ConnessioneHub, dati As String)
        c.Flusso.Scrivi(Text.Encoding.UTF8.GetBytes("data: " & dati & vbLf & vbLf))
    End Sub

    Private Sub Gestisci(r As RichiestaHttp)
        Dim azione As String = r.Percorso.TrimEnd("/"c)
        If Not azione.StartsWith("/signalr/") Then
            ServiFile(r)
            Return
        End If
        azione = azione.Substring(9)
        Dim token As String = If(r.Query.ContainsKey("connectionToken"), r.Query("connectionToken"), "")
        Dim c As ConnessioneHub = Nothing
        SyncLock _connessioni
            _connessioni.TryGetValue(token, c)
        End SyncLock
        Select Case azione
            Case "negotiate"
                Dim id As String = Guid.NewGuid().ToString("N")
                SyncLock _connessioni
                    _connessioni(id) = New ConnessioneHub With {.Id = id}
                End SyncLock
                r.Rispondi(200, "application/json", New JObject(New JProperty("Url", "/signalr"), New JProperty("ConnectionToken", id),
                    New JProperty("ConnectionId", id), New JProperty("KeepAliveTimeout", 20.0), New JProperty("DisconnectTimeout", 10.0),
                    New JProperty("ConnectionTimeout", 110.0), New JProperty("TryWebSockets", False),
                    New JProperty("ProtocolVersion", If(r.Query.ContainsKey("clientProtocol"), r.Query("clientProtocol"), "1.5")),
                    New JProperty("TransportConnectTimeout", 5.0), New JProperty("LongPollDelay", 0.0)).ToString(Formatting.None))
            Case "connect", "reconnect"
                If c Is Nothing OrElse r.Query("transport") <> "serverSentEvents" Then
                    r.Rispondi(404, "text/plain", "unknown connection")
                    Return
                End If
                c.Flusso = r
                c.Chiusa.Reset()
                r.Rispondi(200, "text/event-stream")
                Evento(c, "initialized")
                Evento(c, "{""C"":""0"",""S"":1,""M"":[]}")
                Console.WriteLine("* " & azione & " " & c.Id)
                ' Keep-alive every 10 s until the stream fails, the client aborts or the hub stops.
                While Not c.Chiusa.WaitOne(10000)
                    Try
                        Evento(c, "{}")
                    Catch ex As Exception
                        Exit While
                    End Try
                End While
            Case "start"
                r.Rispondi(If(c Is Nothing, 404, 200), "application/json", "{""Response"":""started""}")
            Case "ping"
                r.Rispondi(200, "application/json", "{""Response"":""pong""}")
            Case "abort"
                If c IsNot Nothing Then c.Chiusa.Set()
                r.Rispondi(200, "text/plain", "")
            Case "send"
                If c Is Nothing Then
                    r.Rispondi(404, "text/plain", "unknown connection")
                    Return
                End If
                Dim campi As New Dictionary(Of String, String)
                ServerHttp.LeggiCampi(r.Corpo, campi)
                Dim invocazione As JObject = JObject.Parse(campi("data"))
                r.Rispondi(200, "application/json", New JObject(New JProperty("I", invocazione("I"))).ToString(Formatting.None))
                Chiamata(c, CStr(invocazione("M")), CType(invocazione("A"), JArray))
            Case Else
                r.Rispondi(404, "text/plain", "")
        End Select
    End Sub

    ''' <summary>Records a client call; a login* gets its loginConfirmed* or loginErrato* answer, and a
    ''' confirmed login is where the hub sends the commands for that key.</summary>
    Private Sub Chiamata(c As ConnessioneHub, metodo As String, args As JArray)
        SyncLock Ricevute
            Ricevute.Add(Tuple.Create(metodo, args))
        End SyncLock
        Console.WriteLine("<- " & metodo & " " & args.ToString(Formatting.None))
        If Not metodo.StartsWith("login") Then Return
        Dim chiave As String = CStr(args(0))
        Dim tipo As String = metodo.Substring(5)
        Dim valori As String() = Dispositivo(chiave, tipo)
        If valori Is Nothing Then
            Comando(c, "loginErrato" & tipo, New JArray("Chiave " & chiave & " non valida"))
            Return
        End If
        Dim a As New JArray(valori.Select(Function(v) If(IsNumeric(v) AndAlso Not v.Contains("."), CObj(CLng(v)), CObj(v))))
        Comando(c, "loginConfirmed" & If(tipo = "Cassa", "", tipo), a)
        SyncLock _connessioni
            If Not _chiavi.ContainsKey(chiave) Then _chiavi(chiave) = New List(Of ConnessioneHub)
            _chiavi(chiave).RemoveAll(Function(x) x.Chiusa.WaitOne(0))
            If Not _chiavi(chiave).Contains(c) Then _chiavi(chiave).Add(c)
        End SyncLock
    End Sub

    ''' <summary>The device file has one line per key: key;Cassa|Termica|Dymo|Pos|Zebra;then the login's arguments.</summary>
    Private Function Dispositivo(chiave As String, tipo As String) As String()
        For Each riga As String In IO.File.ReadAllLines(_dispositivi)
            Dim campi() As String = riga.Split(";"c)
            If campi.Length > 2 AndAlso campi(0) = chiave AndAlso String.Equals(campi(1), tipo, StringComparison.OrdinalIgnoreCase) Then Return campi.Skip(2).ToArray()
        Next
        Return Nothing
    End Function

    Private Sub ServiFile(r As RichiestaHttp)
        If _versione IsNot Nothing AndAlso r.Percorso = "/checkVersClient.aspx" Then
            r.Rispondi(200, "text/plain", _versione)
        ElseIf _zip IsNot Nothing AndAlso r.Percorso = "/dati/welnevel/win/welnevel_windows.zip" Then
            r.Rispondi(200, "application/zip", IO.File.ReadAllBytes(_zip))
        Else
            Dim file As String = IO.Path.Combine(_cartella, r.Percorso.TrimStart("/"c))
            If r.Percorso.Contains("..") OrElse Not IO.File.Exists(file) Then
                r.Rispondi(404, "text/plain", "not found")
            Else
                r.Rispondi(200, "application/octet-stream", IO.File.ReadAllBytes(file))
            End If
        End If
    End Sub
End Class

Public Module Program
    ''' <summary>
    ''' Hub.exe port devices-file [folder] [--update version zip pfx]; then type "method key args..."
    ''' (an argument @file is that file's text, one in [] or {} is JSON, a number is a number).
    ''' </summary>
    Public Sub Main(args As String())
        Dim hub As New HubServer(CInt(args(0)), args(1), If(args.Length > 2 AndAlso args(2) <> "--update", args(2), "."))
        hub.Start()
        Dim u As Integer = Array.IndexOf(args, "--update")
        If u >= 0 Then hub.ServiAggiornamento(443, args(u + 1), args(u + 2), New X509Certificate2(args(u + 3)))
        Console.WriteLine("DortadorHub stand-in on http://127.0.0.1:" & args(0))
        While True
            Dim riga As String = Console.ReadLine()
            If riga Is Nothing Then
                Thread.Sleep(Timeout.Infinite)
            End If
            Dim parti() As String = riga.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If parti.Length < 2 Then Continue While
            Dim valori As Object() = parti.Skip(2).Select(Function(p) Argomento(p)).ToArray()
            Console.WriteLine("-> " & parti(0) & " to " & hub.Invia(parti(0), parti(1), valori) & " connection(s)")
        End While
    End Sub

    Private Function Argomento(p As String) As Object
        If p.StartsWith("@") Then Return IO.File.ReadAllText(p.Substring(1))
        If p.StartsWith("[") OrElse p.StartsWith("{") Then Return JToken.Parse(p)
        If IsNumeric(p) Then Return Double.Parse(p, Globalization.CultureInfo.InvariantCulture)
        Return p
    End Function
End Module
