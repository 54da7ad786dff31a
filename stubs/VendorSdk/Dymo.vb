' Stand-in for the DYMO SDK (not served by any registry here): only the members WelneVel calls.
' Printers are the sub-folders of the folder named by DYMO_PRINTERS (default "dymo" in the working
' folder); printing writes the filled label XML as a new numbered file into the printer's folder.
Imports System.Xml.Linq

Namespace DymoSDK

    Public Class App
        Public Shared Sub Init()
            IO.Directory.CreateDirectory(Implementations.DymoPrinter.Cartella)
        End Sub
    End Class

End Namespace

Namespace DymoSDK.Interfaces

    Public Interface ILabelObject
        ReadOnly Property Name As String
    End Interface

    Public Interface IDymoLabel
        Sub LoadLabelFromXML(xml As String)
        Function GetLabelObject(name As String) As ILabelObject
        Sub UpdateLabelObject(labelObject As ILabelObject, value As String)
    End Interface

End Namespace

Namespace DymoSDK.Implementations

    Public Class Printer
        Public Property Name As String
        Public Property IsConnected As Boolean
    End Class

    Public Class DymoPrinter
        Public Shared ReadOnly Property Instance As New DymoPrinter

        Friend Shared ReadOnly Property Cartella As String
            Get
                Return If(Environment.GetEnvironmentVariable("DYMO_PRINTERS"), "dymo")
            End Get
        End Property

        ''' <summary>One printer per sub-folder; a folder holding a file named "offline" is not connected.</summary>
        Public Function GetPrinters() As List(Of Printer)
            If Not IO.Directory.Exists(Cartella) Then Return New List(Of Printer)
            Return IO.Directory.GetDirectories(Cartella).OrderBy(Function(d) d).Select(Function(d) New Printer With {
                .Name = IO.Path.GetFileName(d), .IsConnected = Not IO.File.Exists(IO.Path.Combine(d, "offline"))}).ToList()
        End Function

        Public Function PrintLabel(label As Interfaces.IDymoLabel, printerName As String, Optional copies As Integer = 1, Optional collate As Boolean = False,
                                   Optional mirror As Boolean = False, Optional rollSelected As Integer = 0, Optional chainMarks As Boolean = False, Optional barcodeGraphsQuality As Boolean = False) As Boolean
            If Not GetPrinters().Any(Function(p) p.Name = printerName AndAlso p.IsConnected) Then
                Throw New InvalidOperationException("Printer not found: " & printerName)
            End If
            Dim destinazione As String = IO.Path.Combine(Cartella, printerName)
            For c As Integer = 1 To copies
                Dim n As Integer = IO.Directory.GetFiles(destinazione, "label*.xml").Length + 1
                IO.File.WriteAllText(IO.Path.Combine(destinazione, "label" & n.ToString("D5") & ".xml"), CType(label, DymoLabel).Xml.ToString())
            Next
            Return True
        End Function
    End Class

    Public Class LabelObject
        Implements Interfaces.ILabelObject
        Friend Elemento As XElement

        Public ReadOnly Property Name As String Implements Interfaces.ILabelObject.Name
            Get
                Return Elemento.Element("Name").Value
            End Get
        End Property
    End Class

    Public Class DymoLabel
        Implements Interfaces.IDymoLabel
        Public Shared ReadOnly Property Instance As New DymoLabel
        Friend Xml As XDocument

        Public Sub LoadLabelFromXML(xml As String) Implements Interfaces.IDymoLabel.LoadLabelFromXML
            Me.Xml = XDocument.Parse(xml)
        End Sub

        ''' <summary>The object whose Name child is the given name, or Nothing.</summary>
        Public Function GetLabelObject(name As String) As Interfaces.ILabelObject Implements Interfaces.IDymoLabel.GetLabelObject
            Dim el As XElement = Xml.Descendants().FirstOrDefault(Function(x) x.Elements("Name").Any(Function(n) n.Value = name) AndAlso x.Name.LocalName.EndsWith("Object"))
            Return If(el Is Nothing, Nothing, New LabelObject With {.Elemento = el})
        End Function

        ''' <summary>Sets the object's text: its String elements (text objects) or its Text element (barcodes).</summary>
        Public Sub UpdateLabelObject(labelObject As Interfaces.ILabelObject, value As String) Implements Interfaces.IDymoLabel.UpdateLabelObject
            If labelObject Is Nothing Then Return
            Dim el As XElement = CType(labelObject, LabelObject).Elemento
            Dim testi = el.Descendants("String").ToList()
            If testi.Count = 0 Then testi = el.Elements("Text").ToList()
            For Each t As XElement In testi
                t.Value = If(value, "")
            Next
        End Sub
    End Class

End Namespace
