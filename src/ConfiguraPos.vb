''' <summary>
''' Form that loads the shared POS address and port into text boxes, tries a connection with the
''' edited values, and on success disconnects and saves them to the ini "Pos" section. The shared
''' ipPos and portPos values are overwritten before the test, so they keep the typed values even if
''' it fails.
''' </summary>
Public Class ConfiguraPos
    Private Sub ConfiguraPos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBoxIp.Text = ipPos
        TextBoxPort.Text = portPos
    End Sub

    Private Sub ButtonConnect_Click(sender As Object, e As EventArgs) Handles ButtonConnect.Click

        ipPos = TextBoxIp.Text

        portPos = TextBoxPort.Text

        Try
            ' CInt throws on a non-numeric port, and that is handled the same way as a refused
            ' connection.
            funzioniPOS.Connect(ipPos, CInt(portPos))
        Catch ex As Exception
            MessageBox.Show("Connessione non riuscita")
            If LogIni Then ScriviLogTx("ButtonConnect_Click - Connessione pos non riuscita - ip: " + ipPos + " - porta: " + portPos)
        End Try

        If funzioniPOS.connection_status = "Connesso" Then
            ' The connection is only a check, so it is closed at once.
            funzioniPOS.Disconnect()
            MessageBox.Show("Connessione riuscita")
            Try
                IniWrite(percorsoFileIni, "Pos", "ip", ipPos, False)
                IniWrite(percorsoFileIni, "Pos", "port", portPos, False)
            Catch ex As Exception
                ScriviLogTx(" ButtonConnect_Click - Pos - errore scrittura nel file ini - " & ex.ToString)
            End Try
        ElseIf funzioniPOS.connection_status = "Disconnesso" Then
            MessageBox.Show("Connessione non riuscita")
        End If
        Me.Close()
    End Sub
End Class
