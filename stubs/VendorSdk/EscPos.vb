' Stand-in for the ESCPOS_NET library (not served by any registry here): only the members WelneVel
' calls. The EPSON emitter returns the real ESC/POS bytes; ImmediateNetworkPrinter sends them over TCP.
Imports System.Drawing
Imports System.Net.Sockets

Namespace ESCPOS_NET

    Public Class ImmediateNetworkPrinterSettings
        ''' <summary>"host:port"</summary>
        Public Property ConnectionString As String
        Public Property PrinterName As String
    End Class

    Public Class ImmediateNetworkPrinter
        Private ReadOnly _settings As ImmediateNetworkPrinterSettings

        Public Sub New(settings As ImmediateNetworkPrinterSettings)
            _settings = settings
        End Sub

        ''' <summary>Opens a connection to the printer, writes every array in order and closes it.</summary>
        Public Async Function WriteAsync(ParamArray arrays As Byte()()) As Task
            Dim p As Integer = _settings.ConnectionString.LastIndexOf(":"c)
            Using client As New TcpClient()
                Await client.ConnectAsync(_settings.ConnectionString.Substring(0, p), CInt(_settings.ConnectionString.Substring(p + 1)))
                Dim stream As NetworkStream = client.GetStream()
                For Each a As Byte() In arrays
                    If a IsNot Nothing Then Await stream.WriteAsync(a, 0, a.Length)
                Next
                Await stream.FlushAsync()
            End Using
        End Function
    End Class

    Public Class SerialPrinter
        Private ReadOnly _port As IO.Ports.SerialPort

        Public Sub New(portName As String, baudRate As Integer)
            _port = New IO.Ports.SerialPort(portName, baudRate)
            _port.Open()
        End Sub
    End Class

End Namespace

Namespace ESCPOS_NET.Utilities

    Public Class ByteSplicer
        ''' <summary>Joins the arrays in order; Nothing entries add nothing.</summary>
        Public Shared Function Combine(ParamArray arrays As Byte()()) As Byte()
            Dim result As New List(Of Byte)
            For Each a As Byte() In arrays
                If a IsNot Nothing Then result.AddRange(a)
            Next
            Return result.ToArray()
        End Function
    End Class

End Namespace

Namespace ESCPOS_NET.Emitters

    <Flags>
    Public Enum PrintStyle
        None = 0
        FontB = 1
        Bold = 8
        DoubleHeight = 16
        DoubleWidth = 32
        Underline = 128
    End Enum

    Public Enum CodePage
        PC437_USA_STANDARD_EUROPE = 0
        PC850_MULTILINGUAL = 2
        PC858_EURO = 19
    End Enum

    Public Enum BarLabelPrintPosition
        None = 0
        Above = 1
        Below = 2
        Both = 3
    End Enum

    Public Enum BarcodeType
        JAN13_EAN13 = 67
        JAN8_EAN8 = 68
        CODE39 = 69
        CODE128 = 73
    End Enum

    Public Enum BarcodeCode
        CODE_A = 65
        CODE_B = 66
        CODE_C = 67
    End Enum

    Public Class EPSON
        Private Const ESC As Byte = &H1B
        Private Const GS As Byte = &H1D

        Shared Sub New()
            System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
        End Sub

        Public Function PrintLine(line As String) As Byte()
            Return Utilities.ByteSplicer.Combine(System.Text.Encoding.GetEncoding(858).GetBytes(If(line, "")), {&HA})
        End Function

        Public Function SetStyles(style As PrintStyle) As Byte()
            Return {ESC, &H21, CByte(style)}
        End Function

        Public Function LeftAlign() As Byte()
            Return {ESC, &H61, 0}
        End Function

        Public Function CenterAlign() As Byte()
            Return {ESC, &H61, 1}
        End Function

        Public Function RightAlign() As Byte()
            Return {ESC, &H61, 2}
        End Function

        Public Function FeedLines(lineCount As Integer) As Byte()
            Return {ESC, &H64, CByte(lineCount)}
        End Function

        Public Function FullCut() As Byte()
            Return {GS, &H56, 0}
        End Function

        Public Function CodePage(page As CodePage) As Byte()
            Return {ESC, &H74, CByte(page)}
        End Function

        Public Function SetBarcodeHeightInDots(height As Integer) As Byte()
            Return {GS, &H68, CByte(height)}
        End Function

        Public Function SetBarLabelPosition(position As BarLabelPrintPosition) As Byte()
            Return {GS, &H48, CByte(position)}
        End Function

        ''' <summary>GS k in function B form: type, length, data (CODE128 data starts with "{" and the code set).</summary>
        Public Function PrintBarcode(type As BarcodeType, barcode As String, Optional code As BarcodeCode = BarcodeCode.CODE_B) As Byte()
            Dim data As String = If(type = BarcodeType.CODE128, "{" & ChrW(code) & barcode, barcode)
            Return Utilities.ByteSplicer.Combine({GS, &H6B, CByte(type), CByte(data.Length)}, System.Text.Encoding.ASCII.GetBytes(data))
        End Function

        ''' <summary>GS v 0 raster image: the picture scaled to maxWidth dots, dark pixels printed.</summary>
        Public Function PrintImage(image As Byte(), isHiDPI As Boolean, Optional isLegacy As Boolean = False, Optional maxWidth As Integer = -1, Optional color As Integer = 1) As Byte()
            Using bmp As New Bitmap(New IO.MemoryStream(image))
                Dim w As Integer = If(maxWidth > 0 AndAlso maxWidth < bmp.Width, maxWidth, bmp.Width)
                Dim h As Integer = Math.Max(1, CInt(bmp.Height * w / bmp.Width))
                Using scaled As New Bitmap(bmp, w, h)
                    Dim bytesPerRow As Integer = (w + 7) \ 8
                    Dim raster(bytesPerRow * h - 1) As Byte
                    For y As Integer = 0 To h - 1
                        For x As Integer = 0 To w - 1
                            Dim c As Color = scaled.GetPixel(x, y)
                            If c.A > 127 AndAlso c.GetBrightness() < 0.5 Then raster(y * bytesPerRow + x \ 8) = raster(y * bytesPerRow + x \ 8) Or CByte(&H80 >> (x Mod 8))
                        Next
                    Next
                    ' Worked example: a picture 100 dots wide gives bytesPerRow (100 + 7) \ 8 =
                    ' 13, and each dark pixel at column x sets bit &H80 >> (x Mod 8) of byte x \ 8
                    ' in its row. Mode byte 0 is for isHiDPI and 3 otherwise, and both width and
                    ' height are sent as a low byte then a high byte.
                    Return Utilities.ByteSplicer.Combine({GS, &H76, &H30, If(isHiDPI, CByte(0), CByte(3)), CByte(bytesPerRow Mod 256), CByte(bytesPerRow \ 256), CByte(h Mod 256), CByte(h \ 256)}, raster)
                End Using
            End Using
        End Function
    End Class

End Namespace
