''' <summary>
''' Form that tests the thermal printer settings by opening a connection through MainPageClient and
''' printing a test page. The shared ipTermica and portTermica values take the typed text before the
''' test. They are written to the ini "Termica" section only when the print completes without an
''' exception.
''' </summary>
Public Class ConfiguraTermica

    Private Sub ConfiguraTermica_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBoxIp.Text = ipTermica
        TextBoxPort.Text = portTermica
    End Sub

    Private Async Sub ButtonConnect_Click(sender As Object, e As EventArgs) Handles ButtonConnect.Click

        ipTermica = TextBoxIp.Text
        portTermica = TextBoxPort.Text

        ' This call sits outside the Try, so an exception raised while connecting is not caught by
        ' this handler.
        MainPageClient.networkConnectionTermica(ipTermica, portTermica)
        Dim ok As Boolean = False

        Try
            Await MainPageClient.PrintTestAsync()
            ' Reached only if the test print finished, so ok stays False on any exception.
            ok = True
        Catch ex As Exception
            MainPageClient.networkDisconnectionTermica()
            MessageBox.Show("Connessione non riuscita ")
            If LogIni Then ScriviLogTx("ButtonConnect_Click - Connessione termica non riuscita - ip: " + ipTermica + " - porta: " + portTermica & " Eccezione:" + ex.ToString)
        End Try

        If ok = True Then
            ' The connection is closed on success as well as on failure, so the test leaves no
            ' connection open.
            MainPageClient.networkDisconnectionTermica()
            MessageBox.Show("Parametri corretti, connessione riuscita")
            If LogIni Then ScriviLogTx("ButtonConnect_Click - Connessione termica - Parametri corretti, connessione riuscita")
            Try
                IniWrite(percorsoFileIni, "Termica", "ip", ipTermica, False)
                IniWrite(percorsoFileIni, "Termica", "port", portTermica, False)
            Catch ex As Exception
                ScriviLogTx(" ButtonConnect_Click - termica - errore scrittura nel file ini - " & ex.ToString)
            End Try
        End If

        ' The form closes whatever the outcome.
        Me.Close()

    End Sub


End Class
