''' <summary>
''' Lets the user save a Zebra key and then watches the connection attempt from a timer. Saving
''' writes the key to the Zebra/key entry of the INI file, clears MainPageClient.strErroreZebra,
''' calls MainPageClient.connettiZebra and starts TimerInterfacciaZebra. Each tick, gated by
''' refresha_UI_zebra, checks shared state until an error string appears, which puts the placeholder
''' "inserire key" back in memory and in the INI, or until variabili.nomeZebra is non-empty, which
''' reports success and swaps the save button for ConfiguraZebra. Closing stops the local timer and
''' has MainPageClient refresh its interface.
''' </summary>
Public Class ImpostazioniZebra
    Public refresha_UI_zebra As Boolean
    Private Sub ImpostazioniZebra_Load(sender As Object, e As EventArgs) Handles Me.Load
        EntryKey.Text = variabili.key_zebra
    End Sub
    Private Sub ImpostazioniZebra_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        MainPageClient.refresha_interfaccia = True
        MainPageClient.TimerInterfaccia.Start()
        TimerInterfacciaZebra.Stop()
    End Sub
    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        ' An unchanged key skips the INI write and the reconnection, so pressing save again does
        ' not restart the check.
        If (variabili.key_zebra = EntryKey.Text) Then
            Exit Sub
        End If
        Try
            refresha_UI_zebra = True
            variabili.key_zebra = EntryKey.Text
            FileIniUtils.IniWrite(variabili.percorsoFileIni, "Zebra", "key", variabili.key_zebra, False)
            LabelCaricamento.ForeColor = Color.Black
            LabelCaricamento.Text = "Caricamento in corso..."
            MainPageClient.strErroreZebra = ""
            If (variabili.key_zebra <> "inserire key") Then
                MainPageClient.connettiZebra()

                TimerInterfacciaZebra.Enabled = True
                ' A 20 ms interval makes the tick poll the shared state almost continuously while
                ' the connection attempt runs.
                TimerInterfacciaZebra.Interval = 20
                TimerInterfacciaZebra.Start()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.ToString())
        End Try
    End Sub

    Private Sub ButtonChiudi_Click(sender As Object, e As EventArgs) Handles ButtonChiudi.Click
        Me.Close()
    End Sub

    Public Sub aggiornaLabelCaricamento(testo As String, ok As Boolean)
        LabelCaricamento.Text = testo
        If (ok) Then
            LabelCaricamento.ForeColor = Color.Green
        Else
            LabelCaricamento.ForeColor = Color.Red
        End If
    End Sub

    Private Sub TimerInterfacciaZebra_Tick(sender As Object, e As EventArgs) Handles TimerInterfacciaZebra.Tick
        If (refresha_UI_zebra) Then
            If (MainPageClient.strErroreZebra <> "") Then
                aggiornaLabelCaricamento(MainPageClient.strErroreZebra, False)
                FileIniUtils.IniWrite(variabili.percorsoFileIni, "Zebra", "key", "inserire key", False)
                variabili.key_zebra = "inserire key"
                MainPageClient.TimerZebra.Stop()
                MainPageClient.refresha_zebra = False
                TimerInterfacciaZebra.Stop()
                refresha_UI_zebra = False
            Else
                If variabili.nomeZebra <> "" Then
                    aggiornaLabelCaricamento("Chiave aggiunta", True)
                    SaveButton.Hide()
                    ConfiguraZebra.Show()
                    TimerInterfacciaZebra.Stop()
                    refresha_UI_zebra = False
                End If
            End If

        End If
    End Sub

End Class
