''' <summary>
''' When the Info form loads, LabelVersion shows the text held in variabili.current_version.
''' </summary>
Public Class Info
    Private Sub Info_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LabelVersion.Text = variabili.current_version
    End Sub
End Class
