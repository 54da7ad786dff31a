''' <summary>
''' A settings form that edits two folder and file-name pairs, one plain and one with the "Ris"
''' suffix. Each pair is kept both in shared fields of variabili and under the "Olivetti" section of
''' the INI file at variabili.percorsoFileIni. On load, the shared fields fill the controls. The
''' folder buttons save a chosen folder to both places at once, while Save copies all four control
''' values back and then closes the form.
''' </summary>
Public Class ImpostazioniOlivetti

    Private Sub ImpostazioniOlivetti_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        labPercorso.Text = variabili.olivettiPath
        txtNomeFile.Text = variabili.olivettiNomeFile

        labPercorsoRis.Text = variabili.olivettiPathRis
        txtNomeFileRis.Text = variabili.olivettiNomeFileRis

    End Sub

    Private Sub btnSalva_Click(sender As Object, e As EventArgs) Handles btnSalva.Click
        ' Each value is set in variabili before its INI key is written. If a write throws, the
        ' later keys are skipped and the full exception text is shown. The form closes anyway,
        ' because Me.Close comes after the Try block.
        Try
            variabili.olivettiNomeFile = txtNomeFile.Text
            FileIniUtils.IniWrite(variabili.percorsoFileIni, "Olivetti", "nomefile", variabili.olivettiNomeFile, False)
            variabili.olivettiPath = labPercorso.Text
            FileIniUtils.IniWrite(variabili.percorsoFileIni, "Olivetti", "path", variabili.olivettiPath, False)

            variabili.olivettiNomeFileRis = txtNomeFileRis.Text
            FileIniUtils.IniWrite(variabili.percorsoFileIni, "Olivetti", "nomefileRis", variabili.olivettiNomeFileRis, False)
            variabili.olivettiPathRis = labPercorsoRis.Text
            FileIniUtils.IniWrite(variabili.percorsoFileIni, "Olivetti", "pathRis", variabili.olivettiPathRis, False)

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
        Me.Close()
    End Sub

    Private Sub buttCambiaPerc_Click(sender As Object, e As EventArgs) Handles buttCambiaPerc.Click
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.SelectedPath = Application.StartupPath

        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' A backslash is appended, so choosing C:\Dati stores C:\Dati\.
            variabili.olivettiPath = FolderBrowserDialog1.SelectedPath & "\"
            FileIniUtils.IniWrite(variabili.percorsoFileIni, "Olivetti", "path", variabili.olivettiPath, False)
        End If
        ' This runs on cancel too, so the label always shows the stored value.
        labPercorso.Text = variabili.olivettiPath
    End Sub

    Private Sub buttCambiaPercRis_Click(sender As Object, e As EventArgs) Handles buttCambiaPercRis.Click
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.SelectedPath = Application.StartupPath

        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' This mirrors the main folder button, using the pathRis key and its own label.
            variabili.olivettiPathRis = FolderBrowserDialog1.SelectedPath & "\"
            FileIniUtils.IniWrite(variabili.percorsoFileIni, "Olivetti", "pathRis", variabili.olivettiPathRis, False)
        End If
        labPercorsoRis.Text = variabili.olivettiPathRis
    End Sub
End Class
