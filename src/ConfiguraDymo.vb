''' <summary>
''' Lists the printers that the DYMO SDK reports in a combo box, filling in a connected printer's
''' name, and when the user confirms it stores the chosen name in memory and in the ini file's
''' "Dymo" section.
''' </summary>
Public Class ConfiguraDymo


    Private Sub ConfiguraDymo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        MainPageClient.Printers = DymoSDK.Implementations.DymoPrinter.Instance.GetPrinters()

        For Each p As Object In MainPageClient.Printers
            ChooseDymoComboBox.Items.Add(p.Name)
            If p.IsConnected Then
                ' Puts a connected printer's name into the editable text, which the click handler
                ' reads through Text.
                ChooseDymoComboBox.SelectedText = p.Name
            End If
        Next


    End Sub

    Private Sub AddDymoButton_Click(sender As Object, e As EventArgs) Handles AddDymoButton.Click

        ' Saves only when the choice differs from the stored name and key_dymo is not the
        ' "inserire key" placeholder; otherwise the form closes unchanged.
        If (dymo_printer_name <> ChooseDymoComboBox.Text AndAlso key_dymo <> "inserire key") Then
            dymo_printer_name = ChooseDymoComboBox.Text
            If (LogIni) Then
                ScriviLogTx("AddDymoButton_Click - dymo aggiunta ->" & dymo_printer_name)
            End If

            FileIniUtils.IniWrite(percorsoFileIni, "Dymo", "nome", dymo_printer_name, False)
        End If

        Me.Close()
    End Sub
End Class
