' Stand-in for the Zebra Link-OS SDK (not served by any registry here): only the members WelneVel
' calls. TcpConnection talks TCP; UsbConnection writes to the file its address names; the USB bus is
' the folder named by ZEBRA_USB (default "zebra-usb"), one file per printer with ADDRESS= and MODEL= lines.
Imports System.Net.Sockets

Namespace Zebra.Sdk.Comm

    Public Class ConnectionException
        Inherits Exception
        Public Sub New(message As String, inner As Exception)
            MyBase.New(message, inner)
        End Sub
    End Class

    Public MustInherit Class Connection
        Protected Flusso As IO.Stream

        Public MustOverride Sub Open()

        Public ReadOnly Property Connected As Boolean
            Get
                Return Flusso IsNot Nothing
            End Get
        End Property

        Public Sub Write(data As Byte())
            If Flusso Is Nothing Then Throw New ConnectionException("Connection is not open", Nothing)
            Flusso.Write(data, 0, data.Length)
            Flusso.Flush()
        End Sub

        Public Overridable Sub Close()
            If Flusso IsNot Nothing Then Flusso.Dispose()
            Flusso = Nothing
        End Sub
    End Class

    Public Class TcpConnection
        Inherits Connection
        Private ReadOnly _address As String
        Private ReadOnly _port As Integer
        Private _client As TcpClient

        Public Sub New(address As String, port As Integer)
            _address = address
            _port = port
        End Sub

        Public Overrides Sub Open()
            Try
                _client = New TcpClient(_address, _port)
                Flusso = _client.GetStream()
            Catch ex As SocketException
                Throw New ConnectionException("Could not connect to " & _address & ":" & _port, ex)
            End Try
        End Sub

        Public Overrides Sub Close()
            MyBase.Close()
            If _client IsNot Nothing Then _client.Close()
        End Sub
    End Class

    Public Class UsbConnection
        Inherits Connection
        Private ReadOnly _address As String

        Public Sub New(symbolicName As String)
            _address = symbolicName
        End Sub

        Public Overrides Sub Open()
            Try
                Flusso = New IO.FileStream(_address, IO.FileMode.Append, IO.FileAccess.Write)
            Catch ex As Exception
                Throw New ConnectionException("Could not open " & _address, ex)
            End Try
        End Sub
    End Class

End Namespace

Namespace Zebra.Sdk.Printer

    Public Enum PrinterLanguage
        ZPL
        CPCL
        LINE_PRINT
    End Enum

    Public Interface ToolsUtil
        Sub SendCommand(command As String)
    End Interface

    Public Interface ZebraPrinter
        Inherits ToolsUtil
    End Interface

    Friend Class ZebraPrinterImpl
        Implements ZebraPrinter
        Friend Connessione As Comm.Connection

        Public Sub SendCommand(command As String) Implements ToolsUtil.SendCommand
            Connessione.Write(Text.Encoding.UTF8.GetBytes(command))
        End Sub
    End Class

    Public Class ZebraPrinterFactory
        ''' <summary>
        ''' The language argument is ignored in this stub: every printer sends its command as UTF-8
        ''' bytes to the connection. The Link-OS factory builds a printer for the language it is
        ''' given.
        ''' </summary>
        Public Shared Function GetInstance(language As PrinterLanguage, connection As Comm.Connection) As ZebraPrinter
            Return New ZebraPrinterImpl With {.Connessione = connection}
        End Function
    End Class

End Namespace

Namespace Zebra.Sdk.Printer.Discovery

    Public Class ZebraPrinterFilter
    End Class

    Public Class DiscoveredUsbPrinter
        Public ReadOnly Property DiscoveryDataMap As New Dictionary(Of String, String)
    End Class

    Public Class UsbDiscoverer
        ''' <summary>
        ''' The filter is ignored here, unlike the SDK, which applies it. Every file with an ADDRESS
        ''' line counts as a printer, and files are taken in name order.
        ''' </summary>
        Public Shared Function GetZebraUsbPrinters(filter As ZebraPrinterFilter) As List(Of DiscoveredUsbPrinter)
            Dim trovate As New List(Of DiscoveredUsbPrinter)
            Dim cartella As String = If(Environment.GetEnvironmentVariable("ZEBRA_USB"), "zebra-usb")
            If Not IO.Directory.Exists(cartella) Then Return trovate
            For Each f As String In IO.Directory.GetFiles(cartella).OrderBy(Function(x) x)
                Dim p As New DiscoveredUsbPrinter
                For Each riga As String In IO.File.ReadAllLines(f)
                    Dim i As Integer = riga.IndexOf("="c)
                    If i > 0 Then p.DiscoveryDataMap(riga.Substring(0, i).Trim()) = riga.Substring(i + 1).Trim()
                Next
                If p.DiscoveryDataMap.ContainsKey("ADDRESS") Then trovate.Add(p)
            Next
            Return trovate
        End Function
    End Class

End Namespace
