''' <summary>
''' Plain property holders for a barcode, two texts and a price text, with the second class adding
''' another price text.
''' </summary>
Public Class etDymo
    Public Property BARCODE As String
    Public Property TESTO2 As String
    Public Property TESTO1 As String
    Public Property TESTOPREZZO As String
End Class
Public Class etDymoSaldo
    Public Property BARCODE As String
    Public Property TESTO2 As String
    Public Property TESTO1 As String
    Public Property TESTOPREZZO As String
    Public Property TESTOPREZZOSALDO As String
End Class
