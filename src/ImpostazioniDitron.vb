''' <summary>
''' Settings form for a Ditron cash register that edits either file-exchange settings or an IP
''' address, depending on the global tipoComunicazioneCassa. Load copies the shared globals into the
''' controls and hides the controls of the other mode. The two folder buttons save a folder at once.
''' Save stores the rest in the INI file, or for the API mode first checks that the register
''' answers, then always closes the form.
''' </summary>
Public Class ImpostazioniDitron
    Dim isIpAvailable As Boolean
    Dim statusDitron As String

    Private Sub ImpostazioniDitron_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' When the type matches neither constant, no control is filled or hidden.
        If tipoComunicazioneCassa = COMUNICAZIONE_DITRON_WINECRCOM Then
            labPercorso.Text = ditronPath
            txtNomeFile.Text = ditronNomeFile
            labPercorsoRis.Text = ditronPathRis
            txtNomeFileRis.Text = ditronNomeFileRis
            TextBoxIp.Hide()
            IpLabel.Hide()
        ElseIf tipoComunicazioneCassa = COMUNICAZIONE_DITRON_API Then
            TextBoxIp.Text = ipCassaDitron
            labPercorso.Hide()
            txtNomeFile.Hide()
            labNomeFileScontrino.Hide()
            labTitPercorso.Hide()
            buttCambiaPerc.Hide()
            labPercorsoRis.Hide()
            txtNomeFileRis.Hide()
            labTitPathRis.Hide()
            labTitNomeFileRis.Hide()
            buttCambiaPercRis.Hide()
        End If
    End Sub

    Private Sub buttCambiaPerc_Click(sender As Object, e As EventArgs) Handles buttCambiaPerc.Click
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.SelectedPath = Application.StartupPath
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            ' Adds a trailing backslash so a file name can be appended directly, for example
            ' C:\Cassa becomes C:\Cassa\; the global and the INI value change before Save is
            ' pressed.
            ditronPath = FolderBrowserDialog1.SelectedPath + "\"
            IniWrite(percorsoFileIni, "Ditron", "path", ditronPath, False)
        End If
        ' Also runs on Cancel, so the label just shows the unchanged current path.
        labPercorso.Text = ditronPath
    End Sub

    Private Sub buttCambiaPercRis_Click(sender As Object, e As EventArgs) Handles buttCambiaPercRis.Click
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        FolderBrowserDialog1.SelectedPath = Application.StartupPath
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            ' Same steps as the receipt folder, but for the folder and INI key of the result file.
            ditronPathRis = FolderBrowserDialog1.SelectedPath + "\"
            IniWrite(percorsoFileIni, "Ditron", "pathRis", ditronPathRis, False)
        End If
        labPercorsoRis.Text = ditronPathRis
    End Sub

    Private Async Sub btnSalva_Click(sender As Object, e As EventArgs) Handles btnSalva.Click
        Try
            If tipoComunicazioneCassa = COMUNICAZIONE_DITRON_WINECRCOM Then
                '---Prendo il nome file scontrino
                ditronNomeFile = txtNomeFile.Text
                IniWrite(percorsoFileIni, "Ditron", "nomefile", ditronNomeFile, False)
                '---Prendo il path e lo scrivo nel file ini
                ditronPath = labPercorso.Text
                IniWrite(percorsoFileIni, "Ditron", "path", ditronPath, False)

                '********Result***************
                '---Prendo il nome file scontrino
                ditronNomeFileRis = txtNomeFileRis.Text
                IniWrite(percorsoFileIni, "Ditron", "nomefileRis", ditronNomeFileRis, False)
                '---Prendo il path e lo scrivo nel file ini
                ditronPathRis = labPercorsoRis.Text
                IniWrite(percorsoFileIni, "Ditron", "pathRis", ditronPathRis, False)
            ElseIf tipoComunicazioneCassa = COMUNICAZIONE_DITRON_API Then
                TryConnectionLabel.Text = "Tentativo di connessione in corso.."
                TryConnectionLabel.ForeColor = Color.Black
                ' Blocks the calling thread for one second before the host check.
                Task.Delay(1000).Wait()
                isIpAvailable = IsHostAvailable(TextBoxIp.Text, 10000)
                If isIpAvailable Then
                    Try
                        ' Sends the INFO CODICE=19 command ended by a line feed; the reply text
                        ' becomes the status checked below.
                        statusDitron = Await MainPageClient.APIRequestDitronAsync(TextBoxIp.Text, "INFO CODICE=19" + vbLf)
                    Catch ex As Exception
                    End Try
                    If LogIni Then
                        ScriviLogTx(DateTime.Now & "-> ImpostazioniDitron - statusDitron=> " & statusDitron & " indirizzo ip inserito => " & TextBoxIp.Text)
                    End If
                    ' The string reply is converted to a number by Visual Basic, so a reply of "3"
                    ' saves the IP while "7" shows the failure message; a non-numeric reply throws
                    ' and reaches the outer Catch.
                    If statusDitron >= 1 And statusDitron <= 5 Then
                        Try
                            ipCassaDitron = TextBoxIp.Text
                            IniWrite(percorsoFileIni, "Ditron", "ip", ipCassaDitron, False)
                        Catch ex As Exception
                            ScriviLogTx(" ButtonConnect_Click - epson - errore scrittura nel file ini - " & ex.ToString)
                        End Try
                    Else
                        MessageBox.Show("Connessione non riuscita")
                    End If
                Else
                    MessageBox.Show("Connessione non riuscita, controllare indirizzo ip")
                    ' Only the global changes here; the INI file keeps its previous ip value.
                    ipCassaDitron = "inserire ip"
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
        ' Reached on every path, including after an error message, so the form always closes.
        Me.Close()
    End Sub

End Class
