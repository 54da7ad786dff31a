''' <summary>
''' Edits the WPOS key, folder path and COM port number, loading them from variabili and saving them
''' to the WPOS section of the INI file. The port list is fixed to "1" through "4". The folder
''' button writes the new path to the INI file at once, and saving writes the label's path under
''' both "path" and "pathRis".
''' </summary>
Public Class ImpostazioniWPOS
    Private Sub ImpostazioniWPOS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtChiaveWpos.Text = variabili.wposKey
        labPercorso.Text = variabili.wposPath

        ' The list has to be filled before the stored port can be matched as the selected item.
        inizializzaDropCom()
        dropCom.SelectedItem = variabili.wposCom
    End Sub
    Protected Sub inizializzaDropCom()
        dropCom.Items.Clear()
        dropCom.Items.Add("1")
        dropCom.Items.Add("2")
        dropCom.Items.Add("3")
        dropCom.Items.Add("4")
    End Sub
    Private Sub btnSalva_Click(sender As Object, e As EventArgs) Handles btnSalva.Click
        Try
            variabili.wposKey = txtChiaveWpos.Text
            FileIniUtils.IniWrite(percorsoFileIni, "WPOS", "chiaveWpos", variabili.wposKey, False)

            variabili.wposPath = labPercorso.Text
            FileIniUtils.IniWrite(percorsoFileIni, "WPOS", "path", variabili.wposPath, False)

            variabili.wposCom = dropCom.Text
            FileIniUtils.IniWrite(percorsoFileIni, "WPOS", "com", variabili.wposCom, False)

            ' pathRis gets the same folder as path.
            variabili.wposPathRis = labPercorso.Text
            FileIniUtils.IniWrite(percorsoFileIni, "WPOS", "pathRis", variabili.wposPathRis, False)
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try


        ' This sits outside the Try, so the form closes even after an error message.
        Me.Close()

    End Sub

    Private Sub buttCambiaPerc_Click(sender As Object, e As EventArgs) Handles buttCambiaPerc.Click
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.SelectedPath = Application.StartupPath
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            ' A trailing backslash is added, so the stored path ends in a separator.
            variabili.wposPath = FolderBrowserDialog1.SelectedPath + "\"
            FileIniUtils.IniWrite(percorsoFileIni, "WPOS", "path", variabili.wposPath, False)

        End If
        ' If the dialog is cancelled, this shows the unchanged stored path.
        labPercorso.Text = variabili.wposPath


    End Sub

End Class
