' Stand-in for a card-payment POS terminal speaking the framed protocol of funzioniPOS.vb on a TCP
' port of 127.0.0.1: STX message ETX LRC (LRC = 127 xor every byte from STX to ETX). A frame with a
' wrong LRC is answered NAK; a good one ACK, then the response, computed from the request: payments
' (refused above the limit), status, totals since the last closure, and the closure that resets them.
' The connection closes once the client acknowledges the response.
Imports System.Net.Sockets
Imports System.Threading

Public Class TerminalePos
    Inherits ServizioTcp
    Public Const STX As Char = ChrW(2), ETX As Char = ChrW(3), ACK As Char = ChrW(6), NAK As Char = ChrW(21)
    ''' <summary>Payments above this amount (in cents) are refused.</summary>
    Public LimiteCentesimi As Long = 100000
    Public Transazioni As Integer
    Public TotaleCentesimi As Long
    ''' <summary>Every request frame received, in order.</summary>
    Public ReadOnly Richieste As New List(Of String)

    Public Sub New(porta As Integer)
        MyBase.New(porta)
    End Sub

    Public Shared Function Lrc(testo As String) As Char
        Dim x As Integer = 127
        For Each c As Char In testo
            x = x Xor AscW(c)
        Next
        Return ChrW(x)
    End Function

    Public Shared Function Trama(messaggio As String) As String
        Return STX & messaggio & ETX & Lrc(STX & messaggio & ETX)
    End Function

    Private Shared Function Leggi(flusso As NetworkStream) As String
        Dim buffer(4095) As Byte
        Dim n As Integer = flusso.Read(buffer, 0, buffer.Length)
        Return Encoding.ASCII.GetString(buffer, 0, n)
    End Function

    Private Shared Sub Scrivi(flusso As NetworkStream, testo As String)
        Dim b As Byte() = Encoding.ASCII.GetBytes(testo)
        flusso.Write(b, 0, b.Length)
    End Sub

    Protected Overrides Sub Servi(client As TcpClient)
        Dim flusso As NetworkStream = client.GetStream()
        flusso.ReadTimeout = 10000
        Dim richiesta As String = Leggi(flusso)
        If richiesta = "" Then Return
        SyncLock Richieste
            Richieste.Add(richiesta)
        End SyncLock
        Console.WriteLine("request " & richiesta.Replace(STX, "<STX>").Replace(ETX, "<ETX>"))
        If richiesta.Length < 4 OrElse richiesta(0) <> STX OrElse richiesta(richiesta.Length - 2) <> ETX OrElse Lrc(richiesta.Substring(0, richiesta.Length - 1)) <> richiesta(richiesta.Length - 1) Then
            Scrivi(flusso, NAK & ETX & Lrc(NAK & ETX))
            Return
        End If
        Scrivi(flusso, ACK & ETX & Lrc(ACK & ETX))
        Thread.Sleep(200)
        Scrivi(flusso, Trama(Risposta(richiesta.Substring(1, richiesta.Length - 3))))
        Leggi(flusso)
    End Sub

    ''' <summary>The response message for a request message (terminal id, "0", operation letter, ...).</summary>
    Private Function Risposta(m As String) As String
        Dim terminale As String = m.Substring(0, 8)
        Dim adesso As Date = Date.Now
        Select Case m(9)
            Case "P"c
                Dim centesimi As Long = CLng(m.Substring(23, 8))
                If centesimi > LimiteCentesimi Then
                    Return terminale & "0E01" & "Transazione negata".PadRight(24) & centesimi.ToString("D8")
                End If
                Transazioni += 1
                TotaleCentesimi += centesimi
                Return terminale & "0E00" & "4999990000001234".PadRight(19) & "ICC".PadRight(9) & adesso.DayOfYear.ToString("D3") & adesso.ToString("HHmm") &
                    "2" & "00000012345" & Transazioni.ToString("D6") & Transazioni.ToString("D6") & centesimi.ToString("D8")
            Case "s"c
                Return terminale & "0s0" & "000000000" & adesso.ToString("ddMMyyHHmm") & "2"
            Case "T"c, "C"c
                Dim esito As String = terminale & "0" & m(9) & "00" & TotaleCentesimi.ToString("D16") & Transazioni.ToString("D4")
                If m(9) = "C"c Then
                    TotaleCentesimi = 0
                    Transazioni = 0
                End If
                Return esito
            Case Else
                Return terminale & "0" & m(9) & "01"
        End Select
    End Function
End Class
