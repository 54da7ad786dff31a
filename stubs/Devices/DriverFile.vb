' Stand-in for the cash registers' file drivers (Olivetti, Ditron's WinEcrCom, RCH's multidriver,
' WPOS): it watches the folders that settings.ini names, takes each receipt file the program
' writes, prints it on the console and writes the result file(s) each driver writes, with the
' receipt number from a counter it keeps per register.
Imports System.Threading

Public Class DriverFile
    Private ReadOnly _ini As String
    Private _attivo As Boolean
    Public ReadOnly Contatori As New Dictionary(Of String, Integer)
    Public Azzeramento As Integer = 12

    Public Sub New(fileIni As String)
        _ini = fileIni
    End Sub

    Public Sub Start()
        _attivo = True
        Dim t As New Thread(Sub()
                                While _attivo
                                    Giro()
                                    Thread.Sleep(200)
                                End While
                            End Sub) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Sub [Stop]()
        _attivo = False
    End Sub

    Private Function Leggi(sezione As String, chiave As String) As String
        Dim valore As String = ""
        Kernel32Ini.GetPrivateProfileString(sezione, chiave, "", valore, 1024, _ini)
        Return valore.Trim().Replace("\", "/")
    End Function

    Private Function Prossimo(cassa As String) As Integer
        Contatori(cassa) = If(Contatori.ContainsKey(cassa), Contatori(cassa), 0) + 1
        Return Contatori(cassa)
    End Function

    ''' <summary>The receipt files waiting: the named file (".txt" added where the program adds it), else scontr_*.txt.</summary>
    Private Shared Function Scontrini(cartella As String, nome As String, txt As Boolean) As String()
        If Not Directory.Exists(cartella) Then Return {}
        If nome = "" Then Return Directory.GetFiles(cartella, "scontr_*.txt")
        If txt AndAlso Not nome.EndsWith(".txt") Then nome &= ".txt"
        Return {Path.Combine(cartella, nome)}.Where(AddressOf File.Exists).ToArray()
    End Function

    ''' <summary>Reads and removes a file the program wrote, once the program has written and closed it.</summary>
    Private Shared Function Prendi(file As String) As String
        Try
            Dim testo As String = IO.File.ReadAllText(file)
            If testo = "" Then Return Nothing
            IO.File.Delete(file)
            Return testo
        Catch ex As IOException
            Return Nothing
        End Try
    End Function

    ''' <summary>Writes a result file anew in one write, as the drivers do, after the time printing takes.</summary>
    Private Shared Sub Risultato(file As String, testo As String)
        Thread.Sleep(500)
        IO.File.Delete(file)
        IO.File.WriteAllText(file, testo)
        Console.WriteLine("result " & file & ": " & testo)
    End Sub

    Private Sub Giro()
        Try
            For Each f As String In Scontrini(Leggi("Olivetti", "path"), Leggi("Olivetti", "nomefile"), True)
                Dim testo As String = Prendi(f)
                If testo Is Nothing Then Continue For
                Console.WriteLine("Olivetti receipt:" & vbLf & testo)
                Dim nomeRis As String = Leggi("Olivetti", "nomefileRis")
                Risultato(Path.Combine(Leggi("Olivetti", "pathRis"), If(nomeRis = "", Path.GetFileName(f), nomeRis)),
                          "NUMERO SCONTRINO: " & Prossimo("Olivetti").ToString("D4") & vbCrLf)
            Next
            Dim ditron As String = Leggi("Ditron", "path")
            For Each f As String In Scontrini(ditron, Leggi("Ditron", "nomefile"), True)
                Dim testo As String = Prendi(f)
                If testo Is Nothing Then Continue For
                If testo.StartsWith("INFO CODICE=10") Then
                    Dim destinazione As String = testo.Substring(testo.IndexOf("FILE='") + 6).TrimEnd().TrimEnd("'"c).Replace("\", "/")
                    Risultato(destinazione, Azzeramento.ToString("D4") & If(Contatori.ContainsKey("Ditron"), Contatori("Ditron"), 0).ToString("D4"))
                ElseIf testo.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).All(Function(r) r.Trim() = "" OrElse Char.IsLetter(r.Trim()(0))) Then
                    Console.WriteLine("Ditron receipt " & Prossimo("Ditron") & ":" & vbLf & testo)
                    Risultato(Path.Combine(Leggi("Ditron", "pathRis"), Leggi("Ditron", "nomefileRis")), "")
                Else
                    Risultato(Path.Combine(Leggi("Ditron", "pathRis"), Leggi("Ditron", "nomefileRis")), "ERRORE 01 comando non valido")
                End If
            Next
            Dim rch As String = If(Leggi("RCH", "nomefile") = "", "scontrino.txt", Leggi("RCH", "nomefile"))
            For Each f As String In Scontrini(Leggi("RCH", "path"), rch, False)
                Dim testo As String = Prendi(f)
                If testo Is Nothing Then Continue For
                Dim numero As Integer = Prossimo("RCH")
                Console.WriteLine("RCH receipt " & numero & ":" & vbLf & testo)
                Dim nomeRis As String = If(Leggi("RCH", "nomefileRis") = "", rch.Replace("txt", "OK"), Leggi("RCH", "nomefileRis"))
                Risultato(Path.Combine(Leggi("RCH", "pathRis"), nomeRis), "NUM=" & numero.ToString("D4") & ";ZREP=" & Azzeramento & ";")
            Next
            Dim wpos As String = Leggi("WPOS", "path"), com As String = ".00" & Leggi("WPOS", "com")
            Dim avvio As String = Path.Combine(wpos, "SR_START" & com)
            If File.Exists(avvio) AndAlso File.Exists(Path.Combine(wpos, "SR_DATI" & com)) AndAlso New FileInfo(avvio).Length > 0 Then
                Dim testo As String = Prendi(Path.Combine(wpos, "SR_DATI" & com))
                Dim chiave As String = If(testo Is Nothing, Nothing, Prendi(avvio))
                If chiave IsNot Nothing Then
                    Console.WriteLine("WPOS receipt:" & vbLf & testo)
                    Risultato(Path.Combine(wpos, "SR_OUT" & com), If(chiave.Trim() = Leggi("WPOS", "chiaveWpos"),
                        "ESITO OK" & vbCrLf & "OK SCONTR. FISCALE N. " & Prossimo("WPOS").ToString("D4") & ",TOT" & vbCrLf, "ESITO KO" & vbCrLf & "CHIAVE ERRATA" & vbCrLf))
                End If
            End If
        Catch ex As Exception
            Console.WriteLine("driver: " & ex.Message)
        End Try
    End Sub
End Class
