Public Class Diagnostica

    ''' <summary>
    ''' Set only by CheckedChanged; if the log is off at load, it stays False until the box is
    ''' clicked.
    ''' </summary>
    Dim VarLog As Boolean
    'click del checkbox
    Private Sub CheckBoxAttLog_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAttLog.CheckedChanged
        VarLog = CheckBoxAttLog.Checked
    End Sub

    'inizializzazione della form
    Private Sub Diagnostica_Load(sender As Object, e As EventArgs) Handles Me.Load

        variabili.LogIni = FileIniUtils.IniRead(variabili.percorsoFileIni, "General", "log", "", False) 'legge il valore dal file .ini
        If variabili.LogIni Then
            ' Setting Checked raises CheckedChanged, so VarLog becomes True as well.
            CheckBoxAttLog.Checked = True
        End If

    End Sub

    'click sul button di salva'
    Private Sub Salva_Click(sender As Object, e As EventArgs) Handles Button1.Click

        FileIniUtils.IniWrite(variabili.percorsoFileIni, "General", "log", VarLog, False)
        variabili.LogIni = VarLog
        Me.Close()

    End Sub


End Class
