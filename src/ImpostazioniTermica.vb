''' <summary>
''' Lets the user change a key stored under the Termica section of the INI file and shows whether
''' connecting with it worked. Saving stores the key, clears MainPageClient.strErroreTermica, calls
''' MainPageClient.connettiTermica and starts a 20 ms timer. The timer polls for the outcome: a
''' non-empty error rolls the key back to the "inserire key" placeholder, and a non-empty
''' variabili.nomeTermica counts as success. Closing the form hands interface refreshing back to
''' MainPageClient.
''' </summary>
Public Class ImpostazioniTermica
    ''' <summary>
    ''' Set by a save and cleared once the tick sees an outcome, so the tick does nothing outside a
    ''' pending attempt.
    ''' </summary>
    Public refresha_UI_termica As Boolean
    Private Sub ImpostazioniTermica_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        entryKey.Text = key_termica
    End Sub
    Private Sub ImpostazioniTermica_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        MainPageClient.refresha_interfaccia = True
        MainPageClient.TimerInterfaccia.Start()

        TimerInterfacciaTermica.Stop()
    End Sub

    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        ' An unchanged key skips the save, the reconnection and the polling.
        If Not key_termica = entryKey.Text Then
            Try
                refresha_UI_termica = True

                key_termica = entryKey.Text
                IniWrite(percorsoFileIni, "Termica", "key", key_termica, False)


                LabelCaricamento.ForeColor = Color.Black
                LabelCaricamento.Text = "Caricamento in corso..."


                ' Clearing the old error first means the tick only reacts to an error from this
                ' attempt.
                MainPageClient.strErroreTermica = ""

                ' The placeholder text stands for no key, so there is nothing to connect or poll
                ' for.
                If Not key_termica = "inserire key" Then
                    MainPageClient.connettiTermica()
                    TimerInterfacciaTermica.Enabled = True
                    TimerInterfacciaTermica.Interval = 20
                    TimerInterfacciaTermica.Start()
                End If
            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try

        End If
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub
    Public Sub aggiornaLabelCaricamento(testo As String, ok As Boolean)
        LabelCaricamento.Text = testo
        If ok Then
            LabelCaricamento.ForeColor = Color.Green
        Else
            LabelCaricamento.ForeColor = Color.Red
        End If
    End Sub

    Private Sub TimerInterfacciaTermica_Tick(sender As Object, e As EventArgs) Handles TimerInterfacciaTermica.Tick
        If refresha_UI_termica Then
            ' The error check comes first, so a failure wins even if a name is also set.
            If Not MainPageClient.strErroreTermica = "" Then
                aggiornaLabelCaricamento(MainPageClient.strErroreTermica, False)

                ' Both the INI file and the in-memory key return to the placeholder, so a failed
                ' key is not used again.
                IniWrite(percorsoFileIni, "Termica", "key", "inserire key", False)
                key_termica = "inserire key"
                MainPageClient.TimerTermica.Stop()
                MainPageClient.refresha_termica = False

                TimerInterfacciaTermica.Stop()
                refresha_UI_termica = False
            Else
                ' While neither the error nor the name is set, the timer keeps running and the
                ' next tick checks again.
                If Not variabili.nomeTermica = "" Then
                    aggiornaLabelCaricamento("Chiave aggiunta", True)

                    SaveButton.Hide()
                    ConfiguraTermica.Show()

                    TimerInterfacciaTermica.Stop()
                    refresha_UI_termica = False
                End If
            End If

        End If

    End Sub
End Class
