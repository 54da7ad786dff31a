' The device stand-ins of stubs/Devices, one per command line:
'   Devices.exe termica <port> <file>      thermal ESC/POS printer (file.bin, file.txt)
'   Devices.exe zebra <port> <file>        Zebra printer (ZPL appended to file)
'   Devices.exe pos <port>                 card-payment POS terminal
'   Devices.exe casse <cert.pfx> [http https]   Ditron API, RCH API and Epson registers (ports 80 and 443)
'   Devices.exe driver <settings.ini>      the registers' file drivers (Olivetti, Ditron, RCH, WPOS)
Imports System.Security.Cryptography.X509Certificates

Public Module Program
    Public Sub Main(args As String())
        Select Case args(0)
            Case "termica", "zebra" : Call New StampanteTcp(CInt(args(1)), args(2), args(0) = "termica").Start()
            Case "pos" : Call New TerminalePos(CInt(args(1))).Start()
            Case "casse" : Call New CasseRete(If(args.Length > 2, CInt(args(2)), 80), If(args.Length > 3, CInt(args(3)), 443), New X509Certificate2(args(1))).Start()
            Case "driver" : Call New DriverFile(args(1)).Start()
        End Select
        Console.WriteLine(args(0) & " stand-in running")
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub
End Module
