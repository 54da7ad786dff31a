' Holds the program's shared helpers. caricaImpostazioni works out where settings.ini lives, calls
' generaFileINI to write defaults for missing keys, and then copies every key into global settings
' variables. It must run before any code reads those variables. Formatta and Sformatta are an
' encode/decode pair for text that goes into and comes out of storage. The c* converters turn
' DBNull, Nothing or unparsable input into fixed fallback values instead of throwing. The rest
' builds T-SQL CONVERT literals and compact timestamps, performs HTTP, FTP, ping and TCP checks,
' writes files and renders collections as text for logs.
Imports System.IO
Imports System.Net
Imports System.Text

Public Module funzioni

    ''' <summary>
    ''' Loads every setting into global variables. The order matters: first the ini path is derived,
    ''' then generaFileINI seeds any missing keys, then the values are read back, so each IniRead
    ''' below finds a key. Values that hold paths or file names go through Sformatta so that escaped
    ''' text such as "xamp;" is decoded. Path values that are still empty fall back to the
    ''' executable's folder.
    ''' </summary>
    Public Sub caricaImpostazioni()
        Try
            ' The ini path is rebuilt only when percTmp is set; otherwise percorsoFileIni keeps
            ' its previous value. The length of the last backslash segment is cut off and
            ' replaced, so "C:\app\prog.exe" becomes "C:\app\settings.ini".
            If percTmp <> "" Then
                Dim segmenti() As String = Split(percTmp, "\")
                Dim LunNomeFile As Integer = segmenti(segmenti.Length - 1).Length
                percorsoFileIni = Left(percTmp, (percTmp.Length - LunNomeFile)) & "settings.ini"
            End If
        Catch ex As Exception
            ' The exception is rethrown as a plain Exception whose message is the full original
            ' text, stack trace included. Callers therefore see only the base type.
            Throw New Exception(ex.ToString)
        End Try
        ' This must come before the reads so that a new or partial file already holds defaults
        ' when the values are loaded.
        generaFileINI()
        server = FileIniUtils.IniRead(percorsoFileIni, "General", "server", "", False)
        porta = FileIniUtils.IniRead(percorsoFileIni, "General", "port", "", False)
        key_cassa = FileIniUtils.IniRead(percorsoFileIni, "General", "key", "", False)
        key_termica = FileIniUtils.IniRead(percorsoFileIni, "Termica", "key", "", False)
        ipTermica = FileIniUtils.IniRead(percorsoFileIni, "Termica", "ip", "", False)
        portTermica = FileIniUtils.IniRead(percorsoFileIni, "Termica", "port", "", False)
        key_dymo = FileIniUtils.IniRead(percorsoFileIni, "Dymo", "key", "", False)
        key_pos = FileIniUtils.IniRead(percorsoFileIni, "Pos", "key", "", False)
        ipPos = FileIniUtils.IniRead(percorsoFileIni, "Pos", "ip", "", False)
        portPos = FileIniUtils.IniRead(percorsoFileIni, "Pos", "port", "", False)
        key_zebra = FileIniUtils.IniRead(percorsoFileIni, "Zebra", "key", "", False)
        ipZebra = FileIniUtils.IniRead(percorsoFileIni, "Zebra", "ip", "", False)
        portZebra = FileIniUtils.IniRead(percorsoFileIni, "Zebra", "port", "", False)
        usbaddressZebra = FileIniUtils.IniRead(percorsoFileIni, "Zebra", "usbaddress", "", False)
        nomeCassa = FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "nomecassa", "", False)
        nomeTermica = FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "nometermica", "", False)
        nomeDymo = FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "nomedymo", "", False)
        nomePos = FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "nomepos", "", False)
        nomeZebra = FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "nomezebra", "", False)
        protocollo_cassa = FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "protocollocassa", "", False)
        dymo_printer_name = FileIniUtils.IniRead(percorsoFileIni, "Dymo", "nome", "", False)
        ipCassaEpson = FileIniUtils.IniRead(percorsoFileIni, "Epson", "ip", "", False)
        protocolloEpson = FileIniUtils.IniRead(percorsoFileIni, "Epson", "protocollo", "", False)
        ' Empty path values are replaced with Application.StartupPath so that later file
        ' operations always get a directory. The same pattern repeats for Ditron, RCH and WPOS.
        olivettiPath = Sformatta(FileIniUtils.IniRead(percorsoFileIni, "Olivetti", "path", "", False))
        If olivettiPath = "" Then
            olivettiPath = Application.StartupPath
        End If
        olivettiNomeFile = Sformatta(FileIniUtils.IniRead(percorsoFileIni, "Olivetti", "nomefile", "", False))
        olivettiPathRis = Sformatta(FileIniUtils.IniRead(percorsoFileIni, "Olivetti", "pathRis", "", False))
        If olivettiPathRis = "" Then
            olivettiPathRis = Application.StartupPath
        End If
        olivettiNomeFileRis = Sformatta(FileIniUtils.IniRead(percorsoFileIni, "Olivetti", "nomefileRis", "", False))
        ipCassaDitron = FileIniUtils.IniRead(percorsoFileIni, "Ditron", "ip", "", False)
        ditronPath = Sformatta(FileIniUtils.IniRead(percorsoFileIni, "Ditron", "path", "", False))
        If ditronPath = "" Then
            ditronPath = Application.StartupPath
        End If
        ditronNomeFile = Sformatta(FileIniUtils.IniRead(percorsoFileIni, "Ditron", "nomefile", "", False))
        ditronPathRis = Sformatta(FileIniUtils.IniRead(percorsoFileIni, "Ditron", "pathRis", "", False))
        If ditronPathRis = "" Then
            ditronPathRis = Application.StartupPath
        End If
        ditronNomeFileRis = Sformatta(FileIniUtils.IniRead(percorsoFileIni, "Ditron", "nomefileRis", "", False))

        ipCassaRCH = FileIniUtils.IniRead(percorsoFileIni, "RCH", "ip", "", False)
        RCHPath = Sformatta(FileIniUtils.IniRead(percorsoFileIni, "RCH", "path", "", False))
        If RCHPath = "" Then
            RCHPath = Application.StartupPath
        End If
        RCHNomeFile = Sformatta(FileIniUtils.IniRead(percorsoFileIni, "RCH", "nomefile", "", False))
        ' RCH is the only section whose file names get a default ("scontrino.txt"); the Olivetti
        ' and Ditron file names may stay empty.
        If RCHNomeFile = "" Then
            RCHNomeFile = "scontrino.txt"
        End If
        RCHPathRis = Sformatta(FileIniUtils.IniRead(percorsoFileIni, "RCH", "pathRis", "", False))
        If RCHPathRis = "" Then
            RCHPathRis = Application.StartupPath
        End If
        RCHNomeFileRis = Sformatta(FileIniUtils.IniRead(percorsoFileIni, "RCH", "nomefileRis", "", False))
        If RCHNomeFileRis = "" Then
            RCHNomeFileRis = "scontrino.txt"
        End If

        wposPath = Sformatta(FileIniUtils.IniRead(percorsoFileIni, "WPOS", "path", "", False))
        If wposPath = "" Then
            wposPath = Application.StartupPath
        End If
        wposKey = FileIniUtils.IniRead(percorsoFileIni, "WPOS", "chiaveWpos", "", False)
        wposCom = FileIniUtils.IniRead(percorsoFileIni, "WPOS", "com", "", False)
        wposPathRis = Sformatta(FileIniUtils.IniRead(percorsoFileIni, "WPOS", "pathRis", "", False))
        If wposPathRis = "" Then
            wposPathRis = Application.StartupPath
        End If

        ' cBoolean maps the seeded default "False" to False; only "true" in any case, "1" or text
        ' that CBool accepts turns logging on.
        LogIni = cBoolean(FileIniUtils.IniRead(percorsoFileIni, "General", "log", "", False))
    End Sub

    ''' <summary>
    ''' Writes a default for each key only when reading it returns an empty string, so calling this
    ''' repeatedly never overwrites values the user has edited. The placeholders such as "inserire
    ''' key" are non-empty, so after the first run they are read back as real values until someone
    ''' edits them.
    ''' </summary>
    Public Sub generaFileINI()
        If FileIniUtils.IniRead(percorsoFileIni, "General", "server", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "General", "server", "cloud.server.example", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "General", "port", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "General", "port", "80", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "General", "key", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "General", "key", "inserire key", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "General", "log", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "General", "log", "False", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Olivetti", "path", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Olivetti", "path", Application.StartupPath, False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Olivetti", "nomefile", "", False) = "" Then
            ' Keys whose default is the empty string still read as empty after the write, so they
            ' are rewritten with "" on every call.
            FileIniUtils.IniWrite(percorsoFileIni, "Olivetti", "nomefile", "", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Ditron", "path", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Ditron", "path", Application.StartupPath, False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Ditron", "nomefile", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Ditron", "nomefile", "", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Ditron", "ip", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Ditron", "ip", "inserire ip", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "RCH", "path", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "RCH", "path", Application.StartupPath, False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "RCH", "nomefile", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "RCH", "nomefile", "scontrino.txt", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "WPOS", "path", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "WPOS", "path", Application.StartupPath, False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "WPOS", "chiaveWpos", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "WPOS", "chiaveWpos", "", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "WPOS", "com", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "WPOS", "com", "1", False)
        End If

        If FileIniUtils.IniRead(percorsoFileIni, "Epson", "ip", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Epson", "ip", "inserire ip", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Epson", "protocollo", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Epson", "protocollo", "false", False)
        End If

        If FileIniUtils.IniRead(percorsoFileIni, "Termica", "key", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Termica", "key", "inserire key", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Termica", "ip", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Termica", "ip", "inserire ip", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Termica", "port", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Termica", "port", "inserire porta", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Dymo", "key", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Dymo", "key", "inserire key", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Dymo", "nome", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Dymo", "nome", "inserire nome", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Pos", "key", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Pos", "key", "inserire key", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Pos", "ip", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Pos", "ip", "inserire ip", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Pos", "port", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Pos", "port", "inserire porta", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Zebra", "key", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Zebra", "key", "inserire key", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Zebra", "ip", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Zebra", "ip", "inserire ip", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Zebra", "port", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Zebra", "port", "inserire porta", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Zebra", "usbaddress", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Zebra", "usbaddress", "inserire usbaddress", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "protocollocassa", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Interfaccia", "protocollocassa", "non assegnato", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "nomecassa", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Interfaccia", "nomecassa", "", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "nometermica", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Interfaccia", "nometermica", "", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "nomedymo", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Interfaccia", "nomedymo", "", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "nomepos", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Interfaccia", "nomepos", "", False)
        End If
        If FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "nomezebra", "", False) = "" Then
            FileIniUtils.IniWrite(percorsoFileIni, "Interfaccia", "nomezebra", "", False)
        End If
    End Sub

    ''' <summary>
    ''' Returns a new array with arr1 followed by arr2, e.g. {1,2} and {3} give {1,2,3}; neither
    ''' input is modified.
    ''' </summary>
    Public Function attacchaByteArr(arr1() As Byte, arr2() As Byte) As Byte()
        Dim indice As Integer = 0
        ' VB array bounds are inclusive, hence the -1: lengths 2 and 1 give indices 0..2, exactly
        ' three slots.
        Dim arr(arr1.Length + arr2.Length - 1) As Byte
        For Each val As Byte In arr1
            arr(indice) = val
            indice += 1
        Next
        For Each val As Byte In arr2
            arr(indice) = val
            indice += 1
        Next
        Return arr
    End Function

    ''' <summary>
    ''' Performs a web request and returns the response body as text. On any exception the Catch is
    ''' empty, so the function falls through and returns Nothing. Callers must treat Nothing as
    ''' failure.
    ''' </summary>
    Public Function richiestaHTTP(ByVal RICHIESTA As String, Optional ByVal userRichiesta As String = "", Optional ByVal passRichiesta As String = "", Optional method As String = "", Optional ByRef status As Object = Nothing, Optional enco As Encoding = Nothing) As String
        Try
            ' The credentials are appended with "&", which assumes RICHIESTA already carries a
            ' query string. They are sent this way and also as NetworkCredential below.
            If userRichiesta <> "" Then
                RICHIESTA = RICHIESTA & "&user=" & userRichiesta & "&password=" & passRichiesta
            End If
            Dim WebReq As HttpWebRequest = WebRequest.Create(RICHIESTA)
            If userRichiesta <> "" Then
                WebReq.Credentials = New Net.NetworkCredential(userRichiesta, passRichiesta)
            End If
            ' When method is empty the request keeps its default verb, GET.
            If method <> "" Then WebReq.Method = method

            ' GetResponse raises WebException for error statuses, so in that case status is not
            ' written and the function returns Nothing.
            Dim WebResp As HttpWebResponse = WebReq.GetResponse()
            ' status is assigned only when the caller passed a non-Nothing value by reference,
            ' which acts as an opt-in for receiving the HttpStatusCode.
            If status IsNot Nothing Then
                status = WebResp.StatusCode
            End If

            Dim reader As String = ""
            ' Without an explicit encoding, StreamReader uses its default UTF-8 decoding with
            ' byte-order-mark detection; passing enco forces a specific encoding.
            If enco Is Nothing Then
                Dim stream As StreamReader = New StreamReader(WebResp.GetResponseStream)
                reader = stream.ReadToEnd()
                stream.Close()
            Else
                Dim stream As StreamReader = New StreamReader(WebResp.GetResponseStream, enco)
                reader = stream.ReadToEnd()
                stream.Close()
            End If

            Return reader
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Turns a hex string into text. Each group of three hex digits is read as one number, divided
    ''' by 7 and emitted as the character with that code point. For example, "0E7" is 231, and 231/7
    ''' = 33 gives "!".
    ''' </summary>
    Public Function getPswDb(ByVal arraydichar As String) As String
        Dim arr As New ArrayList
        Dim pass As String = ""
        ' The loop steps three characters at a time and stops at Length-3, so one or two trailing
        ' characters beyond the last full group are ignored.
        For i As Integer = 0 To (arraydichar.Length - 3) Step 3
            Dim t As Integer = Hex2Dec(arraydichar(i) & arraydichar(i + 1) & arraydichar(i + 2))
            ' t is an Integer, so a value that 7 does not divide evenly is rounded by the
            ' Double-to-Integer conversion rather than truncated.
            t = (t / 7)
            pass = pass & Char.ConvertFromUtf32(t)
        Next
        Return pass
    End Function

    ''' <summary>
    ''' Escapes text for storage and for embedding in SQL string literals; Sformatta reverses it.
    ''' For example, "a(b)" becomes "axpara;bxparc;" and "it's" becomes "it''s". DBNull and Nothing
    ''' become "".
    ''' </summary>
    Public Function Formatta(ByVal source As Object, Optional ByVal sostituisciVbcrlf As Boolean = True) As String
        If source Is DBNull.Value Then
            Return ""
        End If
        If source Is Nothing Then
            Return ""
        End If
        Dim s As String = ""
        s = source.ToString
        ' Doubling single quotes lets the result sit inside a '...' SQL literal; Sformatta turns
        ' "''" back into "'".
        s = Replace(s, "'", "''")
        ' & is encoded before the line breaks are turned into "<br />", so the ampersand
        ' replacement never touches text this method inserts.
        s = Replace(s, "&", "xamp;")
        If sostituisciVbcrlf Then
            ' Line breaks are turned into "<br />" before < and > are encoded, so a break is
            ' finally stored as "xlt;br /xgt;". Sformatta decodes that back to "<br />".
            s = Replace(s, vbCrLf, "<br />")
            s = Replace(s, vbCr, "<br />")
            s = Replace(s, vbLf, "<br />")
        End If
        ' The order matters. If these two replacements ran before the line-break step, the stored
        ' form of line breaks would change.
        s = Replace(s, "<", "xlt;")
        s = Replace(s, ">", "xgt;")
        s = Replace(s, "(", "xpara;")
        s = Replace(s, ")", "xparc;")
        Return s
    End Function

    ''' <summary>
    ''' Produces a bare identifier-like name. Punctuation, quotes, brackets, slashes, dashes,
    ''' underscores, asterisks and CRLF pairs are removed and &amp; becomes "E", so "Rossi &amp;
    ''' Co." gives "Rossi E Co". Spaces and lone CR or LF characters are kept.
    ''' </summary>
    Public Function FormattaNomeDB(ByVal source As Object) As String
        If source Is DBNull.Value Then
            Return ""
        End If
        If source Is Nothing Then
            Return ""
        End If
        Return Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(Replace(source.ToString, "'", ""), """", ""), "&", "E"), vbCrLf, ""), "<", ""), ">", ""), "(", ""), ")", ""), ".", ""), ",", ""), ";", ""), ":", ""), "/", ""), "\", ""), "-", ""), "_", ""), "*", "")
    End Function

    ''' <summary>
    ''' Keeps only the digits, so "+39 (02) 123" becomes "3902123". With controllaZero, a leading 0
    ''' may be added as traced at the check below.
    ''' </summary>
    Public Function FormattaTelefono(ByVal source As Object, Optional ByVal controllaZero As Boolean = False) As String
        If source Is DBNull.Value Then
            Return ""
        End If
        If source Is Nothing Then
            Return ""
        End If
        Dim s As String = source.ToString
        Dim telFormattato As String = ""
        For Each carattere As Char In s.ToCharArray
            If Char.IsDigit(carattere) Then
                telFormattato = telFormattato & carattere.ToString
            End If
        Next
        ' A number starting with 3 gets a 0 only when it has at most 9 digits: "33312345" becomes
        ' "033312345", while "393331234567" is unchanged. Any other non-empty number not starting
        ' with 0 is prefixed, so "2555" becomes "02555".
        If controllaZero Then
            If telFormattato.StartsWith("3") Then
                If telFormattato.Length <= 9 Then
                    telFormattato = "0" & telFormattato
                End If
            ElseIf Not telFormattato.StartsWith("0") Then
                If telFormattato <> "" Then
                    telFormattato = "0" & telFormattato
                End If
            End If
        End If
        Return telFormattato
    End Function

    ''' <summary>
    ''' Strips one surrounding pair of double quotes from a CSV cell, then escapes it with Formatta.
    ''' For example, "\"a(b)\"" becomes "axpara;bxparc;".
    ''' </summary>
    Public Function FormattaValoreCSV(ByVal source As Object) As String
        If source Is DBNull.Value Then
            Return ""
        End If
        If source Is Nothing Then
            Return ""
        End If
        Dim s As String = ""
        s = source.ToString
        ' A lone "\"" becomes empty after the first strip, so the EndsWith check then sees "" and
        ' does nothing.
        If s.StartsWith("""") Then
            s = Right(s, s.Length - 1)
        End If
        If s.EndsWith("""") Then
            s = Left(s, s.Length - 1)
        End If
        s = Formatta(s)
        Return s
    End Function

    ''' <summary>
    ''' Reverses Formatta. By default "&lt;br /&gt;" is left in place for HTML display. targetCsv
    ''' turns it into " - " and "enbsp;" into a space, while rimuoviBR restores real CRLF line
    ''' breaks. toLower lowercases the result.
    ''' </summary>
    Public Function Sformatta(ByVal source As Object, Optional ByVal rimuoviBR As Boolean = False, Optional targetCsv As Boolean = False, Optional toLower As Boolean = False) As String
        If source Is DBNull.Value Then
            Return ""
        End If
        If source Is Nothing Then
            Return ""
        End If
        Dim s As String = ""
        s = source.ToString
        ' Quotes are collapsed first, matching Formatta's first step; the x-codes are decoded
        ' afterwards.
        s = Replace(s, "''", "'")
        s = Replace(s, "xamp;", "&")
        s = Replace(s, "xlt;", "<")
        s = Replace(s, "xgt;", ">")
        s = Replace(s, "xpara;", "(")
        s = Replace(s, "XPARA;", "(")
        s = Replace(s, "xparc;", ")")
        s = Replace(s, "XPARC;", ")")
        ' "enbsp;" is not produced by Formatta. Here it becomes either a plain space or the HTML
        ' entity "&nbsp;", depending on the target.
        If targetCsv Then
            s = Replace(s, "enbsp;", " ")
        Else
            s = Replace(s, "enbsp;", "&nbsp;")
        End If
        ' targetCsv takes precedence over rimuoviBR, so with both set the breaks become " - ", not
        ' CRLF.
        If targetCsv Then
            s = Replace(s, "<br />", " - ")
        Else
            If rimuoviBR Then
                s = Replace(s, "<br />", vbCrLf)
            End If
        End If
        ' The s <> "" test only skips the call on empty text; lowercasing an empty string would
        ' give the same result.
        If toLower And s <> "" Then
            s = s.ToLower
        End If
        Return s
    End Function

    ''' <summary>
    ''' Truncates for display. Text of up to lunghezza+2 characters is returned unchanged, so with
    ''' the default 6, "abcdefgh" (8 characters) stays whole and "abcdefghi" becomes "abcdef...".
    ''' str must not be Nothing, because .Length is read at once.
    ''' </summary>
    Public Function Scorcia(ByVal str As String, Optional ByVal lunghezza As Integer = 6) As String
        If str.Length <= lunghezza + 2 Then Return str
        str = Left(str, lunghezza) & "..."
        Return str
    End Function

    ''' <summary>
    ''' Converts to DateTime, using 1900-01-01 as the "no date" value for DBNull, Nothing or
    ''' anything IsDate rejects. cData1900 relies on that year to show an empty string.
    ''' </summary>
    Public Function cData(ByVal source As Object) As DateTime
        If source Is DBNull.Value Then
            Return New DateTime(1900, 1, 1)
        End If
        If source Is Nothing Then
            Return New DateTime(1900, 1, 1)
        End If
        If Not IsDate(source) Then
            Return New DateTime(1900, 1, 1)
        End If
        Dim res As DateTime = New DateTime(1900, 1, 1)
        Try
            res = CDate(source)
        Catch ex As Exception
            res = New DateTime(1900, 1, 1)
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Combines the date part of sourcedata with the time part of sourceTime. Time text is tried as
    ''' is, then with dots turned into colons ("14.30" becomes "14:30"), and finally replaced by the
    ''' current time. An invalid date yields 1900-01-01 through cData.
    ''' </summary>
    Public Function cDataTime(ByVal sourcedata As Object, ByVal sourceTime As Object) As DateTime
        Dim data As DateTime = cData(sourcedata)
        Dim orario As DateTime
        Try
            orario = TimeValue(CType(sourceTime, String))
        Catch ex As Exception
            Try
                orario = TimeValue(Replace(CType(sourceTime, String), ".", ":"))
            Catch ex1 As Exception
                ' Formatting Now as LongTime and parsing it back keeps only hours, minutes and
                ' seconds, so no milliseconds leak into the result.
                orario = CDate(FormatDateTime(Now, DateFormat.LongTime))
            End Try
        End Try

        Dim annoR As String = Year(data)
        Dim meseR As String = Month(data)
        Dim giornoR As String = DateAndTime.Day(data)
        Dim oreR As String = Hour(orario)
        Dim minutiR As String = Minute(orario)
        Dim secondiR As String = Second(orario)
        ' Rebuilding from components drops milliseconds and any date part that TimeValue carried,
        ' so the result always has whole seconds.
        Return New DateTime(cInteger(annoR), cInteger(meseR), cInteger(giornoR), cInteger(oreR), cInteger(minutiR), cInteger(secondiR))
    End Function

    ''' <summary>
    ''' Same as cData but falls back to the current moment instead of the 1900 value, so callers
    ''' always get a usable timestamp.
    ''' </summary>
    Public Function cDataNow(ByVal source As Object) As DateTime
        If source Is DBNull.Value Then
            Return Now
        End If
        If source Is Nothing Then
            Return Now
        End If
        If Not IsDate(source) Then
            Return Now
        End If
        Dim res As DateTime = Now
        Try
            res = CDate(source)
        Catch ex As Exception
            res = Now
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Returns 0 for DBNull, Nothing, non-numeric text and values CInt cannot hold. For example,
    ''' "3000000000" overflows and gives 0. CInt rounds, so "2.5" gives 2 and "3.5" gives 4.
    ''' </summary>
    Public Function cInteger(ByVal source As Object) As Integer
        If source Is DBNull.Value Then
            Return 0
        End If
        If source Is Nothing Then
            Return 0
        End If
        If Not IsNumeric(source) Then
            Return 0
        End If
        Dim res As Integer = 0
        Try
            res = CInt(source)
        Catch ex As Exception
            res = 0
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Same conversion as cInteger, but every failure gives -1, so a genuine 0 can be told apart
    ''' from a missing value.
    ''' </summary>
    Public Function CIntegerMenoUno(ByVal source As Object) As Integer
        If source Is DBNull.Value Then
            Return -1
        End If
        If source Is Nothing Then
            Return -1
        End If
        If Not IsNumeric(source) Then
            Return -1
        End If
        Dim res As Integer = -1
        Try
            res = CInt(source)
        Catch ex As Exception
            res = -1
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Returns text for building SQL: "NULL" for DBNull, "-1" for Nothing or non-numeric input,
    ''' otherwise the integer as digits. For example, 7.6 becomes "8".
    ''' </summary>
    Public Function CIntegerNULL(ByVal source As Object) As String
        If source Is DBNull.Value Then
            Return "NULL"
        End If
        If source Is Nothing Then
            Return -1
        End If
        If Not IsNumeric(source) Then
            Return -1
        End If
        Dim res As Integer = -1
        Try
            res = CInt(source)
        Catch ex As Exception
            res = -1
        End Try
        Return res
    End Function

    ''' <summary>
    ''' Long.TryParse uses integer number styles. Text such as "12.5" passes IsNumeric but fails to
    ''' parse, and TryParse then leaves res at 0.
    ''' </summary>
    Public Function cLong(ByVal source As Object) As Long
        If source Is DBNull.Value Then
            Return 0
        End If
        If source Is Nothing Then
            Return 0
        End If
        If Not IsNumeric(source) Then
            Return 0
        End If
        Dim res As Long = 0
        Try
            Long.TryParse(source, res)
        Catch ex As Exception
            res = 0
        End Try
        Return res
    End Function

    ''' <summary>
    ''' "true" in any letter case and "1" are accepted directly. Anything else goes through CBool,
    ''' so "False" gives False and text CBool rejects, such as "yes", gives False instead of
    ''' throwing.
    ''' </summary>
    Public Function cBoolean(ByVal source As Object) As Boolean
        If source Is DBNull.Value Then
            Return False
        End If
        If source Is Nothing Then
            Return False
        End If
        Dim bool As Boolean = False
        If source.ToString.ToLower = "true" Or source.ToString = "1" Then
            bool = True
        Else
            Try
                bool = CBool(source)
            Catch ex As Exception
                bool = False
            End Try
        End If
        Return bool
    End Function

    ''' <summary>
    ''' Maps to 1 or 0 so the value can be written straight into a bit or integer column.
    ''' </summary>
    Public Function cBooleanDB(ByVal source As Object) As Integer
        If cBoolean(source) Then
            Return 1
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Parses a number after turning dots into commas. This relies on the current culture reading
    ''' "," as the decimal separator, e.g. "12.5" becomes "12,5", which parses to 12.5. Non-numeric
    ''' input gives 0.
    ''' </summary>
    Public Function cDouble(ByVal source As Object) As Double
        If source Is DBNull.Value Then
            Return 0
        End If
        If source Is Nothing Then
            Return 0
        End If
        Dim sourcestr As String = source.ToString
        If Not IsNumeric(sourcestr) Then Return 0
        Dim [double] As Double = 0
        sourcestr = Replace(sourcestr, ".", ",")
        Try
            [double] = CDbl(sourcestr)
        Catch ex As Exception
            [double] = 0
        End Try
        Return [double]
    End Function

    ''' <summary>
    ''' Drops everything except digits, dots and commas before parsing, so "€ 12.50" becomes
    ''' "12,50", which parses to 12.5. Minus signs are dropped too, so "-3" parses as 3. Unparsable
    ''' leftovers give 0.
    ''' </summary>
    Public Function cDoublePrezzo(ByVal source As Object) As Double
        If source Is DBNull.Value Then
            Return 0
        End If
        If source Is Nothing Then
            Return 0
        End If
        Dim sourcestr As String = source.ToString
        Dim normalizzata As String = ""
        For Each carattere As Char In sourcestr.ToCharArray
            If carattere.ToString = "." Or carattere.ToString = "," Then
                normalizzata = normalizzata & carattere.ToString
            Else
                If Char.IsDigit(carattere) Then
                    normalizzata = normalizzata & carattere.ToString
                End If
            End If
        Next
        Dim [double] As Double = 0
        normalizzata = Replace(normalizzata, ".", ",")
        Try
            [double] = CDbl(normalizzata)
        Catch ex As Exception
            [double] = 0
        End Try
        Return [double]
    End Function

    ''' <summary>
    ''' Like cDoublePrezzo but keeps a minus sign when it is the very first character, and returns
    ''' the number as text with "." as the decimal mark for SQL. For example, "-12,5 €" becomes
    ''' "-12.5". DBNull and Nothing give "0".
    ''' </summary>
    Public Function cDoubleDB(ByVal source As Object) As String
        If source Is DBNull.Value Then
            Return 0
        End If
        If source Is Nothing Then
            Return 0
        End If
        Dim sourcestr As String = source.ToString
        Dim normalizzata As String = ""
        Dim count As Integer = 0
        For Each carattere As Char In sourcestr.ToCharArray
            If carattere.ToString = "." Or carattere.ToString = "," Then
                normalizzata = normalizzata & carattere.ToString
            Else
                ' count is the position in the original string, so " -5" (leading space) loses its
                ' sign while "-5" keeps it.
                If carattere.ToString = "-" And count = 0 Then
                    normalizzata = normalizzata & carattere.ToString
                Else
                    If Char.IsDigit(carattere) Then
                        normalizzata = normalizzata & carattere.ToString
                    End If
                End If
            End If
            count = count + 1
        Next
        Dim [double] As Double = 0
        normalizzata = Replace(normalizzata, ".", ",")
        Try
            [double] = CDbl(normalizzata)
        Catch ex As Exception
            [double] = 0
        End Try
        ' The Double is converted to text in the current culture, and the comma swap turns it into
        ' the dot form SQL expects.
        Return Replace([double], ",", ".")
    End Function

    ''' <summary>
    ''' Returns the first two decimal digits, truncated. For example, 12.75 gives 75, 12.345 gives
    ''' 34 and -3.25 gives -25.
    ''' </summary>
    Public Function parteDecimale(ByVal numero As Double) As Integer
        Return cInteger(Fix((numero - Fix(numero)) * 100))
    End Function

    ''' <summary>
    ''' Substitutes the operator's name for the literal placeholder "=operatore" in a script text.
    ''' </summary>
    Public Function InserisciNomeScript(testo As String, nome As String) As String
        Return Replace(testo, "=operatore", nome)
    End Function

    ''' <summary>
    ''' Formats any value DateValue accepts as dd/MM/yyyy with zero-padded day and month; anything
    ''' that fails to convert gives "". Only the date part is used.
    ''' </summary>
    Public Function FormatDateTimeIta(ByVal data As Object) As String
        Try
            Dim data_reale As DateTime = DateValue(data)
            Dim annoR As String = Year(data_reale)
            Dim meseR As String = Month(data_reale)
            If meseR.Length < 2 Then
                meseR = "0" & meseR
            End If
            Dim giornoR As String = DateAndTime.Day(data_reale)
            If giornoR.Length < 2 Then
                giornoR = "0" & giornoR
            End If
            Return giornoR & "/" & meseR & "/" & annoR
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' DateTime overload with the same dd/MM/yyyy output. Overload resolution picks it for DateTime
    ''' arguments, so they skip the Object conversion.
    ''' </summary>
    Public Function FormatDateTimeIta(ByVal data As DateTime) As String
        Try
            Dim data_reale As DateTime = DateValue(data)
            Dim annoR As String = Year(data_reale)
            Dim meseR As String = Month(data_reale)
            If meseR.Length < 2 Then
                meseR = "0" & meseR
            End If
            Dim giornoR As String = DateAndTime.Day(data_reale)
            If giornoR.Length < 2 Then
                giornoR = "0" & giornoR
            End If
            Return giornoR & "/" & meseR & "/" & annoR
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Uploads a local file to an FTP URL in a single request. The whole file is read into memory
    ''' first, then written to the request stream. Empty credentials are passed as given when
    ''' username and pass are omitted.
    ''' </summary>
    Public Sub uploadFileUsingFTP(ByVal pathFTPCompleto As String, ByVal pathFTPLocale As String, Optional ByVal username As String = "", Optional ByVal pass As String = "")
        Dim request As System.Net.FtpWebRequest = DirectCast(System.Net.WebRequest.Create(pathFTPCompleto), System.Net.FtpWebRequest)
        request.Method = System.Net.WebRequestMethods.Ftp.UploadFile
        request.Credentials = New System.Net.NetworkCredential(username, pass)
        Dim buff() As Byte
        Dim sourceLength As Integer
        Using sourceStream As FileStream = File.OpenRead(pathFTPLocale)
            ' ReDim with Length as the upper bound allocates Length+1 bytes. Only sourceLength
            ' bytes, the count actually read, are written below.
            ReDim buff(CInt(sourceStream.Length))
            sourceLength = sourceStream.Read(buff, 0,
                                             buff.Length)
        End Using

        Using ftpStream As System.IO.Stream = request.GetRequestStream()
            ' Using closes the request stream, which completes the upload body.
            ftpStream.Write(buff, 0, sourceLength)
        End Using
    End Sub

    ''' <summary>
    ''' Returns a random integer from min to max inclusive, e.g. dammiRand(1, 6) yields 1 to 6.
    ''' </summary>
    Public Function dammiRand(min As Integer, max As Integer) As Integer
        ' Static keeps one Random for all calls, so quick successive calls do not create new
        ' generators with the same time-based seed.
        Static rnd As New Random
        ' max+1 is needed because Random.Next excludes its upper bound.
        dammiRand = rnd.Next(min, max + 1)
    End Function

    ''' <summary>
    ''' Builds a compact yyyyMMddHHmmss timestamp, padding each field after the year to two digits,
    ''' e.g. hour 9 becomes "09".
    ''' </summary>
    Public Function getDataeOraVoispeed(ByVal DataeOra As DateTime) As String
        Dim anno As String = Year(DataeOra)
        Dim mese As String = Month(DataeOra)
        Dim giorno As String = DateAndTime.Day(DataeOra)
        Dim ora As String = Hour(DataeOra)
        Dim minuti As String = Minute(DataeOra)
        Dim secondi As String = Second(DataeOra)

        If mese.Length = 1 Then mese = "0" & mese
        If giorno.Length = 1 Then giorno = "0" & giorno
        If ora.Length = 1 Then ora = "0" & ora
        If minuti.Length = 1 Then minuti = "0" & minuti
        If secondi.Length = 1 Then secondi = "0" & secondi

        Return anno & mese & giorno & ora & minuti & secondi
    End Function

    ''' <summary>
    ''' Parses a fixed-position timestamp laid out as yyyyMMddHHmmssfff: year from characters 1-4,
    ''' then two-digit fields at positions 5, 7, 9, 11 and 13, and the last three characters as
    ''' milliseconds. Missing or non-numeric fields become 0 through cInteger, which DateTime then
    ''' rejects for month or day.
    ''' </summary>
    Public Function getDataeOraDaVoispeed(data As String) As DateTime
        Dim anno As String = ""
        Dim mese As String = ""
        Dim giorno As String = ""
        Dim ora As String = ""
        Dim min As String = ""
        Dim sec As String = ""
        Dim mil As String = ""

        anno = Left(data, 4)
        mese = Mid(data, 5, 2)
        giorno = Mid(data, 7, 2)
        ora = Mid(data, 9, 2)
        min = Mid(data, 11, 2)
        sec = Mid(data, 13, 2)
        mil = Right(data, 3)

        Return New DateTime(cInteger(anno), cInteger(mese), cInteger(giorno), cInteger(ora), cInteger(min), cInteger(sec), cInteger(mil))
    End Function

    ''' <summary>
    ''' Returns the current local time as a T-SQL CONVERT(DATETIME, 'yyyy-MM-dd HH:mm:ss', 102)
    ''' expression, ready to splice into a query string. Now is read separately for each field, so a
    ''' second boundary can fall between the reads.
    ''' </summary>
    Public Function strNow() As String
        Dim annoR As String = Year(Now)
        Dim meseR As String = Month(Now)
        If meseR.Length < 2 Then
            meseR = "0" & meseR
        End If
        Dim giornoR As String = DateAndTime.Day(Now)
        If giornoR.Length < 2 Then
            giornoR = "0" & giornoR
        End If
        Dim oreR As String = Hour(Now)
        If oreR.Length < 2 Then
            oreR = "0" & oreR
        End If
        Dim minutiR As String = Minute(Now)
        If minutiR.Length < 2 Then
            minutiR = "0" & minutiR
        End If
        Dim secondiR As String = Second(Now)
        If secondiR.Length < 2 Then
            secondiR = "0" & secondiR
        End If
        Return "CONVERT(DATETIME, '" & annoR & "-" & meseR & "-" & giornoR & " " & oreR & ":" & minutiR & ":" & secondiR & "', 102)"
    End Function

    ''' <summary>
    ''' Builds the same CONVERT expression as strNow from separate date and time text. The date must
    ''' be valid, because DateValue is not guarded here. The time is tried as is, then with dots
    ''' turned into colons.
    ''' </summary>
    Public Function strNowConverti(data As String, orario As String) As String
        Dim dataValore As DateTime = DateValue(data)
        Dim oraValore As DateTime
        Try
            oraValore = TimeValue(CType(orario, String))
        Catch ex As Exception
            Try
                oraValore = TimeValue(Replace(CType(orario, String), ".", ":"))
            Catch ex1 As Exception
                ' If neither time form parses, the current time plus five minutes is used.
                oraValore = CDate(FormatDateTime(Now, DateFormat.LongTime))
                oraValore = DateAdd(DateInterval.Minute, 5, oraValore)
            End Try
        End Try

        Dim annoR As String = Year(dataValore)
        Dim meseR As String = Month(dataValore)
        If meseR.Length < 2 Then
            meseR = "0" & meseR
        End If
        Dim giornoR As String = DateAndTime.Day(dataValore)
        If giornoR.Length < 2 Then
            giornoR = "0" & giornoR
        End If
        Dim oreR As String = Hour(oraValore)
        If oreR.Length < 2 Then
            oreR = "0" & oreR
        End If
        Dim minutiR As String = Minute(oraValore)
        If minutiR.Length < 2 Then
            minutiR = "0" & minutiR
        End If
        Dim secondiR As String = Second(oraValore)
        If secondiR.Length < 2 Then
            secondiR = "0" & secondiR
        End If
        Return "CONVERT(DATETIME, '" & annoR & "-" & meseR & "-" & giornoR & " " & oreR & ":" & minutiR & ":" & secondiR & "', 102)"
    End Function

    ''' <summary>
    ''' Builds a CONVERT(DATETIME, ..., 121) expression that keeps milliseconds, so the stored value
    ''' matches the DateTime more closely than the style-102 helpers.
    ''' </summary>
    Public Function strNowConvertiMillisecondi(ByVal dataora As DateTime) As String
        Dim annoR As String = Year(dataora)
        Dim meseR As String = Month(dataora)
        If meseR.Length < 2 Then
            meseR = "0" & meseR
        End If
        Dim giornoR As String = DateAndTime.Day(dataora)
        If giornoR.Length < 2 Then
            giornoR = "0" & giornoR
        End If
        Dim oreR As String = Hour(dataora)
        If oreR.Length < 2 Then
            oreR = "0" & oreR
        End If
        Dim minutiR As String = Minute(dataora)
        If minutiR.Length < 2 Then
            minutiR = "0" & minutiR
        End If
        Dim secondiR As String = Second(dataora)
        If secondiR.Length < 2 Then
            secondiR = "0" & secondiR
        End If
        ' Milliseconds are padded to three digits: 7 becomes "007" and 45 becomes "045".
        Dim millisecondiR As String = dataora.Millisecond
        If millisecondiR.Length = 1 Then
            millisecondiR = "0" & millisecondiR
        End If
        If millisecondiR.Length = 2 Then
            millisecondiR = "0" & millisecondiR
        End If
        Return "CONVERT(DATETIME, '" & annoR & "-" & meseR & "-" & giornoR & " " & oreR & ":" & minutiR & ":" & secondiR & "." & millisecondiR & "', 121)"
    End Function

    ''' <summary>
    ''' Slices a yyyyMMddHHmmssfff string with the same positions as getDataeOraDaVoispeed straight
    ''' into a style-121 CONVERT expression, without checking the fields.
    ''' </summary>
    Public Function strNowConvertiVoispeed(data As String) As String
        Dim anno As String = ""
        Dim mese As String = ""
        Dim giorno As String = ""
        Dim ora As String = ""
        Dim min As String = ""
        Dim sec As String = ""
        Dim mil As String = ""

        anno = Left(data, 4)
        mese = Mid(data, 5, 2)
        giorno = Mid(data, 7, 2)
        ora = Mid(data, 9, 2)
        min = Mid(data, 11, 2)
        sec = Mid(data, 13, 2)
        mil = Right(data, 3)

        Return "CONVERT(DATETIME, '" & anno & "-" & mese & "-" & giorno & " " & ora & ":" & min & ":" & sec & "." & mil & "', 121)"
    End Function

    ''' <summary>
    ''' Tolerant variant for imported data: an unparsable date becomes 1900-01-01 and an unparsable
    ''' time becomes midnight, so the call never throws on bad input.
    ''' </summary>
    Public Function strNowConvertiImport(data As String, orario As String) As String
        Dim dataValore As DateTime
        Try
            dataValore = DateValue(data)
        Catch ex As Exception
            dataValore = DateValue("01/01/1900")
        End Try
        Dim oraValore As DateTime
        Try
            oraValore = TimeValue(orario)
        Catch ex As Exception
            oraValore = CDate(FormatDateTime(CDate("00:00"), DateFormat.ShortTime))
        End Try

        Dim annoR As String = Year(dataValore)
        Dim meseR As String = Month(dataValore)
        If meseR.Length < 2 Then
            meseR = "0" & meseR
        End If
        Dim giornoR As String = DateAndTime.Day(dataValore)
        If giornoR.Length < 2 Then
            giornoR = "0" & giornoR
        End If
        Dim oreR As String = Hour(oraValore)
        If oreR.Length < 2 Then
            oreR = "0" & oreR
        End If
        Dim minutiR As String = Minute(oraValore)
        If minutiR.Length < 2 Then
            minutiR = "0" & minutiR
        End If
        Dim secondiR As String = Second(oraValore)
        If secondiR.Length < 2 Then
            secondiR = "0" & secondiR
        End If
        Return "CONVERT(DATETIME, '" & annoR & "-" & meseR & "-" & giornoR & " " & oreR & ":" & minutiR & ":" & secondiR & "', 102)"
    End Function

    ''' <summary>
    ''' Checks that a day, month and year form a real calendar date without building a DateTime. A
    ''' year of -1 is rejected outright.
    ''' </summary>
    Public Function controllaData(ByVal giorno As Integer, ByVal mese As Integer, ByVal anno As Integer) As Boolean
        If giorno < 1 Or giorno > 31 Or mese < 1 Or mese > 12 Or anno = -1 Then Return False
        If mese = 2 Then
            If giorno > 29 Then
                Return False
            Else
                If giorno = 29 Then
                    ' Day 29 of February passes only in leap years. DateTime.IsLeapYear throws for
                    ' years outside 1 to 9999.
                    If DateTime.IsLeapYear(anno) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
            Return True
        Else
            ' The 30-day months cap the day at 30; every other month already passed the 1 to 31
            ' range check.
            If mese = 4 Or mese = 6 Or mese = 9 Or mese = 11 Then
                If giorno > 30 Then
                    Return False
                End If
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Converts a non-negative number to binary text by repeated division, putting each remainder
    ''' in front. For example, 6 gives "0", then "10", then "110". Zero and negative numbers give ""
    ''' because the loop never runs.
    ''' </summary>
    Public Function Dec2Bin(ByVal NUMERO As Long) As String
        Dec2Bin = ""
        Do While NUMERO > 0&
            Dec2Bin = IIf(NUMERO Mod 2& = 0&, "0", "1") & Dec2Bin
            NUMERO = Int(NUMERO / 2&)
        Loop
    End Function

    Public Function Bin2Dec(ByVal NUMERO As String) As Long
        Dim i As Long
        Dim recupero As Long
        recupero = 0
        For i = 1& To Len(NUMERO)
            recupero = recupero + ((Mid(NUMERO, i, 1) * 2) ^ (Len(NUMERO) - i))
        Next
        If Right(NUMERO, 1) = "0" Then recupero = recupero - 1
        Bin2Dec = recupero
    End Function

    ''' <summary>
    ''' Parses base-16 text, e.g. "1F" gives 31; characters outside 0-9 and A-F throw
    ''' FormatException.
    ''' </summary>
    Public Function Hex2Dec(ByVal value As String) As Int64
        Return Convert.ToInt64(value, 16)
    End Function

    ''' <summary>
    ''' Uppercase hex without leading zeros, e.g. 255 gives "FF".
    ''' </summary>
    Public Function Dec2Hex(ByVal value As Long) As String
        Return Hex(value)
    End Function

    ''' <summary>
    ''' Returns the number of days in the month of the given date, using AnnoBisestile for February.
    ''' </summary>
    Public Function UltimoDelMese(ByVal datadaValutare As DateTime) As Integer
        Dim mese As Integer = Month(datadaValutare)
        Dim anno As Integer = Year(datadaValutare)
        Dim ultimo As Integer
        If mese = 2 Then
            If AnnoBisestile(anno) Then
                ultimo = 29
            Else
                ultimo = 28
            End If
        ElseIf mese = 4 Or mese = 6 Or mese = 9 Or mese = 11 Then
            ultimo = 30
        Else
            ultimo = 31
        End If
        Return ultimo
    End Function

    ''' <summary>
    ''' Gregorian leap-year rule: divisible by 4, except century years not divisible by 400. So year
    ''' 100 is not a leap year and year 400 is.
    ''' </summary>
    Public Function AnnoBisestile(ByVal anno As Integer) As Boolean
        Dim fBisestile = False
        If anno Mod 4 = 0 Then
            fBisestile = ((anno Mod 100 > 0) Or (anno Mod 400 = 0))
        End If
        Return fBisestile
    End Function

    ''' <summary>
    ''' Joins the items' ToString values with the separator, e.g. {"a","b"} gives "a$$$$b". The list
    ''' must have at least one element, because the final Left trims the trailing separator and
    ''' would get a negative length on an empty list.
    ''' </summary>
    Public Function convertiArrListInsString(ByVal arrpulisci As ArrayList, Optional separatore As String = "$$$$") As String
        Dim strlista As String = ""
        For Each elem As Object In arrpulisci
            strlista = strlista & elem.ToString & separatore
        Next
        strlista = Left(strlista, (strlista.Length - separatore.Length))
        Return strlista
    End Function

    ''' <summary>
    ''' Splits on the separator and keeps only items that are non-empty after Sformatta decoding, so
    ''' "a$$$$$$$$b" yields {"a","b"}. Stored items come back decoded.
    ''' </summary>
    Public Function convertiStringInArrList(ByVal strLista As String, Optional separatore As String = "$$$$") As ArrayList
        Dim arr As New ArrayList
        Dim valori() = Split(strLista, separatore)
        For Each elem As String In valori
            If Sformatta(elem) <> "" Then
                arr.Add(Sformatta(elem))
            End If
        Next
        Return arr
    End Function

    ''' <summary>
    ''' Returns the text after the last dot: "a.tar.gz" gives "gz". A name without a dot is returned
    ''' whole, e.g. "README".
    ''' </summary>
    Public Function getEstensioneFile(nomefile As String) As String
        Try
            Dim segmenti() As String = Split(nomefile, ".")
            Dim ultimo As String = segmenti.Last
            Return ultimo
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Renders columns 0 to 20 as "i=value - " for logging. A row with fewer columns throws on the
    ''' first missing index, and the Catch returns what was built so far.
    ''' </summary>
    Public Function stampariga(ByVal r As DataRow) As String
        Dim riga As String = ""
        Try
            For i = 0 To 20
                riga = riga & i & "=" & r(i) & " - "
            Next
        Catch ex As Exception
            Return riga
        End Try
        Return riga
    End Function

    ''' <summary>
    ''' Renders pairs as "(k,v) - (k,v)". The final Left removes the trailing " - ", and an empty
    ''' dictionary gives "".
    ''' </summary>
    Public Function stampaDizionario(ByVal Dic As Dictionary(Of Integer, Integer)) As String
        Dim stringa As String = ""
        For Each chiaveValore As KeyValuePair(Of Integer, Integer) In Dic
            stringa = stringa & "(" & chiaveValore.Key & "," & chiaveValore.Value & ") - "
        Next
        If stringa.Length > 3 Then
            stringa = Left(stringa, stringa.Length - 3)
        End If
        Return stringa
    End Function

    Public Function stampaDizionario(ByVal Dic As Dictionary(Of Integer, Double)) As String
        Dim stringa As String = ""
        For Each chiaveValore As KeyValuePair(Of Integer, Double) In Dic
            stringa = stringa & "(" & chiaveValore.Key & "," & chiaveValore.Value & ") - "
        Next
        If stringa.Length > 3 Then
            stringa = Left(stringa, stringa.Length - 3)
        End If
        Return stringa
    End Function

    Public Function stampaDizionario(ByVal Dic As Dictionary(Of String, Integer)) As String
        Dim stringa As String = ""
        For Each chiaveValore As KeyValuePair(Of String, Integer) In Dic
            stringa = stringa & "(" & chiaveValore.Key & "," & chiaveValore.Value & ") - "
        Next
        If stringa.Length > 3 Then
            stringa = Left(stringa, stringa.Length - 3)
        End If
        Return stringa
    End Function

    ''' <summary>
    ''' ArrayList values are expanded through stampaArrayList; any other value is concatenated
    ''' through its string conversion.
    ''' </summary>
    Public Function stampaDizionario(ByVal Dic As Dictionary(Of Integer, Object)) As String
        Dim stringa As String = ""
        For Each chiaveValore As KeyValuePair(Of Integer, Object) In Dic
            If chiaveValore.Value.GetType Is GetType(ArrayList) Then
                stringa = stringa & "(" & chiaveValore.Key & "," & stampaArrayList(chiaveValore.Value) & ") - "
            Else
                stringa = stringa & "(" & chiaveValore.Key & "," & chiaveValore.Value & ") - "
            End If
        Next
        If stringa.Length > 3 Then
            stringa = Left(stringa, stringa.Length - 3)
        End If
        Return stringa
    End Function

    ''' <summary>
    ''' Produces "[ 1 - 2 ]" for {1, 2}, with Nothing items shown as empty slots. An empty list
    ''' gives "]", because Left on "[ " with length 0 leaves nothing.
    ''' </summary>
    Public Function stampaArrayList(ByVal arr As ArrayList) As String
        Dim arrString As String = "[ "
        For Each elem As Object In arr
            If elem Is Nothing Then
                arrString = arrString & " - "
            Else
                arrString = arrString & elem.ToString & " - "
            End If
        Next
        arrString = Left(arrString, arrString.Length - 2) & "]"
        Return arrString
    End Function

    ''' <summary>
    ''' Same bracketed format as stampaArrayList, listing each byte's decimal value.
    ''' </summary>
    Public Function stampaArrByte(ByVal arr() As Byte) As String
        Dim arrString As String = "[ "
        For Each elem As Byte In arr
            arrString = arrString & elem.ToString & " - "
        Next
        arrString = Left(arrString, arrString.Length - 2) & "]"
        Return arrString
    End Function

    ''' <summary>
    ''' Removes every space character, e.g. " a b " gives "ab"; tabs and other whitespace stay.
    ''' Nothing gives "".
    ''' </summary>
    Public Function TrimTutto(ByRef str As Object) As String
        If str Is Nothing Then
            Return ""
        Else
            Return Replace(str.ToString, " ", "")
        End If
    End Function

    ''' <summary>
    ''' Splits one CSV line into fields while respecting quoted text. Separators inside quotes are
    ''' first swapped for "$$$$" so the plain Split ignores them, then restored. Quote characters
    ''' are stripped from every field. For example, "\"a;b\";c" yields {"a;b","c"}. Only the first
    ''' character of separatore and identificatoreTesto is used for scanning.
    ''' </summary>
    Public Function getArrRigaDaCSV(ByVal str As String, Optional separatore As String = ";", Optional identificatoreTesto As String = """") As String()
        ' Collapses each "\";\";" into "\";" before scanning, so "\"a\";\";\";\"b\"" becomes
        ' "\"a\";\"b\"".
        str = Replace(str, """;"";", """;")
        Dim s1 As String = str
        Dim contaSeparatore As Integer = 0
        Dim dentro As Boolean = False

        Dim pos As Integer = 0
        Dim offset As Integer = 0
        For Each carattere As Char In str.ToCharArray
            If carattere = CChar(separatore) Then
                If dentro Then
                    ' sostituire ; con $$$$
                    ' pulire la stringa da 0 a pos
                    Dim l As String = Left(s1, s1.Length - (s1.Length - (pos + offset * 3)))
                    ' Replace with a start position returns only the text from that position
                    ' onward, so the prefix l is kept and put back in front. Each swap lengthens
                    ' s1 by 3, so offset*3 shifts later positions. In "\"a;b\";c", the ';' at
                    ' index 2 becomes "\"a$$$$b\";c".
                    s1 = Replace(s1, separatore, "$$$$", pos + 1 + offset * 3, 1)
                    s1 = l & s1
                    offset = offset + 1
                End If
            ElseIf carattere = CChar(identificatoreTesto) Then
                dentro = Not dentro
            End If
            pos = pos + 1
        Next
        ' Split now only sees separators outside quotes.
        Dim valori() As String = Split(s1, separatore)
        Dim atteso As Boolean = False
        ' A trailing separator leaves an empty last element, which is dropped: "a;b;" gives
        ' {"a","b"}. An empty line gives dimensione -1 and so an empty array.
        If Sformatta(valori(valori.Length - 1)) <> "" Then atteso = True
        Dim dimensione As Integer = 0
        If atteso Then
            dimensione = valori.Length - 1
        Else
            dimensione = valori.Length - 2
        End If
        Dim rit(dimensione) As String
        Dim n2 As String = ""
        Dim i As Integer = 0
        For i = 0 To dimensione
            n2 = Replace(valori(i), "$$$$", separatore)
            rit(i) = Replace(n2, identificatoreTesto, "")
        Next
        Return rit
    End Function

    ''' <summary>
    ''' Shows a date with the chosen format, but returns "" for anything cData maps to year 1900.
    ''' That includes unparsable input and real dates in 1900.
    ''' </summary>
    Public Function cData1900(ByVal data As Object, Optional ByVal NamedFormat As DateFormat = DateFormat.GeneralDate) As String
        If Year(cData(data)) = 1900 Then
            Return ""
        Else
            Return FormatDateTime(cData(data), NamedFormat)
        End If
    End Function

    ''' <summary>
    ''' Pads or truncates to a fixed width for fixed-column output. For example, ("ab", 5) gives "ab
    ''' ", riempiInFondo False gives "   ab" and ("abcdef", 3) gives "abc". Each missing position
    ''' adds one copy of riempiCon, so a longer filler makes the result exceed lunghezza.
    ''' </summary>
    Public Function getStrLungaNDaString(ByVal source As String, ByVal lunghezza As Integer, Optional ByVal riempiCon As String = " ", Optional ByVal riempiInFondo As Boolean = True) As String
        ' Null or empty input starts as a single space, so the result always has the requested
        ' width of spaces instead of being empty.
        If String.IsNullOrEmpty(source) Then source = " "
        If source.Length > lunghezza Then
            Return Left(source, lunghezza)
        Else
            Dim risultato As String = source
            For indice As Integer = source.Length To lunghezza - 1
                If riempiInFondo Then
                    risultato = risultato & riempiCon
                Else
                    risultato = riempiCon & risultato
                End If
            Next
            Return risultato
        End If
    End Function

    ''' <summary>
    ''' Left-pads numeric text with zeros to a fixed width: ("42", 5) gives "00042". Longer text
    ''' keeps its leftmost characters: ("123456", 4) gives "1234".
    ''' </summary>
    Public Function getStrLungaNDaInteger(ByVal source As String, ByVal lunghezza As Integer) As String
        ' In VB, Nothing compares equal to "", so both empty and missing input produce a field of
        ' spaces through getStrLungaNDaString.
        If source = "" Then
            Return getStrLungaNDaString(source, lunghezza)
        End If
        If source.Length > lunghezza Then
            Return Left(source, lunghezza)
        Else
            Dim risultato As String = source
            For indice As Integer = source.Length To lunghezza - 1
                risultato = "0" & risultato
            Next
            Return risultato
        End If
    End Function

    ''' <summary>
    ''' Pings host and returns True only when the reply status is Success. Timeouts and other
    ''' statuses return False. The return type is Object, so callers receive a boxed Boolean.
    ''' </summary>
    Public Function IsHostAvailable(ByVal host As Object, ByVal timeout As Object)
        Using r As New Net.NetworkInformation.Ping
            Try
                If CType(r.Send(host, timeout), Net.NetworkInformation.PingReply).Status = Net.NetworkInformation.IPStatus.Success Then
                    Return True
                End If
            Catch ex As Exception
                ' Ping errors such as an unresolvable name are logged and turned into False
                ' instead of being raised.
                scriviLog.ScriviLogTx("IsHostAvailable - catch ex => " & ex.ToString)
            End Try
        End Using
        Return False
    End Function

    ''' <summary>
    ''' Returns True when a TCP connection to host:port completes within timeout, and False when the
    ''' wait runs out. The Using block disposes the client either way.
    ''' </summary>
    Public Function IsPortOpen(host As String, port As Integer, [timeout] As TimeSpan) As Boolean
        Using client As New Net.Sockets.TcpClient()
            ' Wait returns False on timeout while the connect attempt may still be pending;
            ' disposing the client releases it.
            If client.ConnectAsync(host, port).Wait([timeout]) Then
                Return True
            End If

            client.Close()
            Return False
        End Using
    End Function

    ''' <summary>
    ''' Replaces the file's content with testo and a line break. Write and close errors are shown in
    ''' message boxes rather than thrown, so callers get no failure signal. The function returns
    ''' Nothing.
    ''' </summary>
    Public Function WriteToFile(ByVal filepath As String, ByVal testo As String)
        ' The old file is deleted first, so the append mode used below effectively starts an empty
        ' file. The delete sits outside the Try, so its exceptions reach the caller.
        If FileIO.FileSystem.FileExists(filepath) Then
            FileIO.FileSystem.DeleteFile(filepath)
        End If
        Try
            Dim objWriter As New System.IO.StreamWriter(filepath, True)
            Try
                objWriter.WriteLine(testo)
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
            Try
                objWriter.Close()
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
        Catch ex As Exception
            ' A missing directory gets a specific message naming the path; every other error shows
            ' the exception text.
            If ex.GetType.ToString = "System.IO.DirectoryNotFoundException" Then
                MessageBox.Show("ATTENZIONE - Directory " & filepath & " non trovata oppure non si hanno i permessi necessari per accedervi.")
            Else
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Function

End Module
