''' <summary>
''' Lets the user change the cash register key, save it to the INI file and watch the connection
''' result. Saving a new key calls MainPageClient.connettiCassa and starts a 10 ms timer. The timer
''' polls shared state: a non-empty MainPageClient.strErroreCassa means failure, a non-empty
''' nomeCassa means success. On failure the key is reset to the placeholder. On success the settings
''' form matching tipoCassa opens. Closing hands interface refreshing back to MainPageClient's
''' timer.
''' </summary>
Public Class ImpostazioniCassa
    ''' <summary>
    ''' Set on each save and cleared once the tick sees an outcome, so ticks after that change
    ''' nothing.
    ''' </summary>
    Public refresha_UI_cassa As Boolean
    Private Sub ImpostazioniCassa_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        EntryKey.Text = key_cassa
    End Sub

    Private Sub ImpostazioniCassa_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        MainPageClient.refresha_interfaccia = True
        MainPageClient.TimerInterfaccia.Start()
        ' Stops polling once the form is closed.
        TimerInterfacciaCassa.Stop()
    End Sub
    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        ' Saving the same key again neither rewrites the INI file nor reconnects.
        If key_cassa <> EntryKey.Text Then
            Try

                refresha_UI_cassa = True
                key_cassa = EntryKey.Text
                IniWrite(percorsoFileIni, "General", "key", key_cassa, False)
                LabelCaricamento.ForeColor = Color.Black
                LabelCaricamento.Text = "Caricamento in corso..."
                ' Cleared before connecting so an earlier failure isn't read by the tick as this
                ' attempt's result.
                MainPageClient.strErroreCassa = ""

                ' The placeholder key is saved but never used to connect, nor waited for.
                If key_cassa <> "inserire key" Then
                    MainPageClient.connettiCassa()
                    TimerInterfacciaCassa.Enabled = True
                    TimerInterfacciaCassa.Interval = 10
                    TimerInterfacciaCassa.Start()
                End If

            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try
        End If
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Sub aggiornaLabelCaricamento(testo As String, ok As Boolean)
        LabelCaricamento.Text = testo
        If ok Then
            LabelCaricamento.ForeColor = Color.Green
        Else
            LabelCaricamento.ForeColor = Color.Red
        End If
    End Sub

    Private Sub TimerInterfacciaCassa_Tick(sender As Object, e As EventArgs) Handles TimerInterfacciaCassa.Tick

        If refresha_UI_cassa Then
            ' Checked before nomeCassa, so an error wins even if a name is also set.
            If MainPageClient.strErroreCassa <> "" Then
                aggiornaLabelCaricamento(MainPageClient.strErroreCassa, False)
                IniWrite(percorsoFileIni, "General", "key", "inserire key", False)
                key_cassa = "inserire key"
                MainPageClient.TimerCassa.Stop()
                MainPageClient.refresha_cassa = False
                TimerInterfacciaCassa.Stop()
                refresha_UI_cassa = False
                Exit Sub
            End If


            ' While both values are empty, the timer keeps ticking and waits.
            If nomeCassa <> "" Then
                aggiornaLabelCaricamento("Chiave aggiunta", True)
                SaveButton.Hide()
                ' Blocks the UI thread for one second before the settings form opens.
                Task.Delay(1000).Wait()
                Select Case tipoCassa
                    Case TipoCassa.OLIVETTI
                        ImpostazioniOlivetti.Show()
                    Case TipoCassa.DITRON
                        ImpostazioniDitron.Show()
                    Case TipoCassa.WPOS
                        ImpostazioniWPOS.Show()
                    Case TipoCassa.RCH
                        ImpostazioniRCH.Show()
                    Case TipoCassa.EPSON
                        ImpostazioniEpson.Show()
                    Case Else
                        MessageBox.Show("Cassa sconosciuta")
                End Select
                TimerInterfacciaCassa.Stop()
                refresha_UI_cassa = False
            End If
        End If

    End Sub
End Class
