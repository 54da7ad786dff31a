' Stand-ins for a network thermal receipt printer (ESC/POS) and a Zebra label printer (ZPL): each
' listens on a TCP port of 127.0.0.1 and writes what it receives to a file. The thermal printer
' keeps the raw bytes (<file>.bin) and the printable text (<file>.txt) decoded with the code page
' the bytes select, with its commands shown in brackets.
Imports System.Net.Sockets

Public Class StampanteTcp
    Inherits ServizioTcp
    Private ReadOnly _file As String
    Private ReadOnly _escPos As Boolean

    Public Sub New(porta As Integer, file As String, escPos As Boolean)
        MyBase.New(porta)
        _file = file
        _escPos = escPos
    End Sub

    Protected Overrides Sub Servi(client As TcpClient)
        Dim dati As New MemoryStream()
        client.GetStream().CopyTo(dati)
        SyncLock Me
            If _escPos Then
                Using f As New FileStream(_file & ".bin", FileMode.Append)
                    dati.WriteTo(f)
                End Using
                IO.File.AppendAllText(_file & ".txt", Decodifica(dati.ToArray()))
            Else
                IO.File.AppendAllText(_file, Encoding.UTF8.GetString(dati.ToArray()))
            End If
        End SyncLock
        Console.WriteLine("printed " & dati.Length & " bytes")
    End Sub

    ''' <summary>The text of an ESC/POS stream: characters in the selected code page, commands as [..].</summary>
    Public Shared Function Decodifica(b As Byte()) As String
        Encoding.RegisterProvider(CodePagesEncodingProvider.Instance)
        Dim testo As New StringBuilder
        Dim pagina As Encoding = Encoding.GetEncoding(437)
        Dim i As Integer = 0
        While i < b.Length
            If b(i) = &H1B AndAlso i + 1 < b.Length Then
                Select Case b(i + 1)
                    Case &H40 : i += 2
                    Case &H74
                        Dim tabelle As New Dictionary(Of Byte, Integer) From {{0, 437}, {2, 850}, {16, 1252}, {19, 858}}
                        pagina = Encoding.GetEncoding(If(tabelle.ContainsKey(b(i + 2)), tabelle(b(i + 2)), 437))
                        i += 3
                    Case &H64
                        testo.Append(vbLf, b(i + 2))
                        i += 3
                    Case Else : i += 3
                End Select
            ElseIf b(i) = &H1D AndAlso i + 1 < b.Length Then
                Select Case b(i + 1)
                    Case &H56
                        testo.Append("[CUT]" & vbLf)
                        i += If(b(i + 2) >= 65, 4, 3)
                    Case &H6B
                        Dim n As Integer = b(i + 3)
                        testo.Append("[BARCODE " & b(i + 2) & " " & Encoding.ASCII.GetString(b, i + 4, n) & "]")
                        i += 4 + n
                    Case &H76
                        Dim larghezza As Integer = b(i + 4) + 256 * b(i + 5), altezza As Integer = b(i + 6) + 256 * b(i + 7)
                        testo.Append("[IMAGE " & larghezza * 8 & "x" & altezza & "]")
                        i += 8 + larghezza * altezza
                    Case Else : i += 3
                End Select
            Else
                Dim fine As Integer = i
                While fine < b.Length AndAlso b(fine) <> &H1B AndAlso b(fine) <> &H1D
                    fine += 1
                End While
                testo.Append(pagina.GetString(b, i, fine - i))
                i = fine
            End If
        End While
        Return testo.ToString()
    End Function
End Class
