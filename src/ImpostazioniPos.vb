''' <summary>
''' Lets the user enter a POS key, store it in the ini file and watch the connection result. Saving
''' a changed key clears MainPageClient.strErrorePos, calls MainPageClient.connettiPos and starts a
''' 20 ms timer that polls for an outcome. An error restores the placeholder key and stops the POS
''' timers, while a non-empty nomePos shows success and reveals ConfiguraPos. Closing the form
''' restarts MainPageClient's interface timer.
''' </summary>
Public Class ImpostazioniPOS
    ''' <summary>
    ''' Set on save; the tick only acts while it is true and clears it once an outcome is shown.
    ''' </summary>
    Public refresha_UI_pos As Boolean
    Private Sub ImpostazioniPOS_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        EntryKey.Text = key_pos

    End Sub

    Private Sub ImpostazioniPos_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        MainPageClient.refresha_interfaccia = True
        MainPageClient.TimerInterfaccia.Start()
        TimerInterfacciaPos.Stop()
    End Sub

    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click

        ' An unchanged key does nothing, so no reconnection or timer start.
        If Not key_pos = EntryKey.Text Then

            Try
                refresha_UI_pos = True
                key_pos = EntryKey.Text
                IniWrite(percorsoFileIni, "Pos", "key", key_pos, False)


                LabelCaricamento.ForeColor = Color.Black
                LabelCaricamento.Text = "Caricamento in corso..."

                ' Cleared first so the tick cannot report a stale error from an earlier attempt.
                MainPageClient.strErrorePos = ""
                ' The placeholder key is saved but never connected, so the timer stays off and the
                ' label keeps showing loading.
                If key_pos <> "inserire key" Then
                    MainPageClient.connettiPos()


                    TimerInterfacciaPos.Enabled = True
                    TimerInterfacciaPos.Interval = 20
                    TimerInterfacciaPos.Start()
                End If

            Catch ex As Exception
                MessageBox.Show(ex.ToString)

            End Try
        End If


    End Sub

    Private Sub ButtonChiudi_Click(sender As Object, e As EventArgs) Handles ButtonChiudi.Click
        Me.Close()
    End Sub
    Public Sub aggiornaLabelCaricamento(testo As String, ok As Boolean)
        LabelCaricamento.Text = testo
        If ok Then
            LabelCaricamento.ForeColor = System.Drawing.Color.Green
        Else
            LabelCaricamento.ForeColor = System.Drawing.Color.Red
        End If
    End Sub

    Private Sub TimerInterfacciaPos_Tick(sender As Object, e As EventArgs) Handles TimerInterfacciaPos.Tick
        If refresha_UI_pos Then
            ' The error is checked before nomePos, so it wins if both are set; with neither set
            ' the timer keeps polling.
            If MainPageClient.strErrorePos <> "" Then
                aggiornaLabelCaricamento(MainPageClient.strErrorePos, False)
                IniWrite(percorsoFileIni, "Pos", "key", "inserire key", False)
                key_pos = "inserire key"
                MainPageClient.TimerPos.Stop()
                MainPageClient.refresha_pos = False
                TimerInterfacciaPos.Stop()
                refresha_UI_pos = False
            ElseIf nomePos <> "" Then
                aggiornaLabelCaricamento("Chiave aggiunta", True)
                SaveButton.Hide()
                ConfiguraPos.Show()
                TimerInterfacciaPos.Stop()
                refresha_UI_pos = False
            End If

        End If
    End Sub


End Class
