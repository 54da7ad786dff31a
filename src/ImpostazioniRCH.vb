' Settings form for how the program talks to the RCH register, in one of two modes chosen by
' tipoComunicazioneCassa. In file mode it edits a receipt file name and two folders. In API mode
' it edits an IP address. The load handler fills and shows only the controls for the active mode.
' Save copies the values into the shared module variables and the INI file under section "RCH". In
' API mode it first checks the address and queries the register, keeping the IP only on success.
Imports System.Xml

Public Class ImpostazioniRCH
    Private isIpAvailable As Boolean
    Private statusRCH As String
    ''' <summary>
    ''' Holds the errorCode text from the register's reply, or 1 when the request or parsing fails;
    ''' only a value equal to 0 lets the IP be saved.
    ''' </summary>
    Private errorCode As String

    Private Sub ImpostazioniRCH_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' If the mode is neither value, no field is filled and every control stays visible.
        If tipoComunicazioneCassa = COMUNICAZIONE_RCH_MULTIDRIVER_SERVER Then
            labPercorso.Text = RCHPath
            txtNomeFile.Text = RCHNomeFile
            labPercorsoRis.Text = RCHPathRis
            IpLabel.Visible = False
            TextBoxIp.Visible = False
        ElseIf tipoComunicazioneCassa = COMUNICAZIONE_RCH_API Then
            TextBoxIp.Text = ipCassaRCH
            labTitPercorso.Visible = False
            labNomeFileScontrino.Visible = False
            labTitPercorsoRisultato.Visible = False
            buttCambiaPerc.Visible = False
            buttCambiaPercRis.Visible = False
            labPercorso.Visible = False
            labPercorsoRis.Visible = False
            txtNomeFile.Visible = False
        End If
    End Sub
    Private Sub btnSalva_Click(sender As Object, e As EventArgs) Handles btnSalva.Click
        Try
            If tipoComunicazioneCassa = COMUNICAZIONE_RCH_MULTIDRIVER_SERVER Then

                RCHNomeFile = txtNomeFile.Text
                FileIniUtils.IniWrite(percorsoFileIni, "RCH", "nomefile", RCHNomeFile)
                RCHPath = labPercorso.Text
                FileIniUtils.IniWrite(percorsoFileIni, "RCH", "path", RCHPath)

                ' The result file name is derived from the receipt name by replacing each "txt"
                ' with "OK", for example "scontrino.txt" becomes "scontrino.OK".
                RCHNomeFileRis = Replace(RCHNomeFile, "txt", "OK")
                FileIniUtils.IniWrite(percorsoFileIni, "RCH", "nomefileRis", RCHNomeFileRis)
                RCHPathRis = labPercorsoRis.Text
                FileIniUtils.IniWrite(percorsoFileIni, "RCH", "pathRis", RCHPathRis)
            ElseIf tipoComunicazioneCassa = COMUNICAZIONE_RCH_API Then
                TryConnectionLabel.Text = "Tentativo di connessione in corso.."
                TryConnectionLabel.ForeColor = Color.Black
                ' Pauses the UI thread for one second before the reachability check; the form
                ' stays unresponsive meanwhile.
                Task.Delay(1000).Wait()
                isIpAvailable = IsHostAvailable(TextBoxIp.Text, 10000)
                If isIpAvailable Then

                    Try
                        ' Sends the "=K" request to the typed address and parses the XML reply for
                        ' /Service/Request/errorCode.
                        statusRCH = MainPageClient.requestSoapRCH(TextBoxIp.Text, "=K")
                        Dim doc As New XmlDocument()
                        doc.LoadXml(statusRCH)

                        ' Trova l'elemento "errorCode" e ottieni il valore
                        errorCode = doc.SelectSingleNode("/Service/Request/errorCode").InnerText
                    Catch ex As Exception
                        ' A failed request, malformed XML or a missing errorCode node all end here
                        ' and count as failure.
                        errorCode = 1
                    End Try

                    If LogIni Then
                        ScriviLogTx(DateTime.Now & "-> " & "ImpostazioniRCH - errorCode=> " & errorCode & " indirizzo ip inserito => " & TextBoxIp.Text)
                    End If

                    If errorCode = 0 Then
                        Try
                            ipCassaRCH = TextBoxIp.Text
                            FileIniUtils.IniWrite(percorsoFileIni, "RCH", "ip", ipCassaRCH)
                        Catch ex As Exception
                            ScriviLogTx(" ButtonConnect_Click - epson - errore scrittura nel file ini - " & ex.ToString())
                        End Try
                    Else
                        MessageBox.Show("Connessione non riuscita")
                    End If
                Else
                    MessageBox.Show("Connessione non riuscita, controllare indirizzo ip")
                    ' The placeholder replaces the IP in memory only; the INI file keeps its
                    ' previous value.
                    ipCassaRCH = "inserire ip"
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
        ' The form closes on every path, including failed connections and caught exceptions.
        Me.Close()
    End Sub

    ''' <summary>
    ''' The chosen folder gets a trailing backslash and is written to the INI at once, without Save.
    ''' On cancel the label just shows the current path again.
    ''' </summary>
    Private Sub buttCambiaPerc_Click(sender As Object, e As EventArgs) Handles buttCambiaPerc.Click
        FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.SelectedPath = Application.StartupPath
        Dim result As DialogResult = FolderBrowserDialog1.ShowDialog()
        If (result = DialogResult.OK) Then
            RCHPath = FolderBrowserDialog1.SelectedPath & "\"
            FileIniUtils.IniWrite(percorsoFileIni, "RCH", "path", RCHPath)
        End If
        labPercorso.Text = RCHPath
    End Sub

    ''' <summary>
    ''' Same as the receipt folder picker, but for the result folder under key "pathRis".
    ''' </summary>
    Private Sub buttCambiaPercRis_Click(sender As Object, e As EventArgs) Handles buttCambiaPercRis.Click

        FolderBrowserDialog1.RootFolder = System.Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.SelectedPath = Application.StartupPath
        Dim result As DialogResult = FolderBrowserDialog1.ShowDialog()
        If (result = DialogResult.OK) Then
            RCHPathRis = FolderBrowserDialog1.SelectedPath & "\"
            FileIniUtils.IniWrite(percorsoFileIni, "RCH", "pathRis", RCHPathRis)
        End If
        labPercorsoRis.Text = RCHPathRis
    End Sub

End Class
