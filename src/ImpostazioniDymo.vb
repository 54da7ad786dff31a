''' <summary>
''' Lets the user enter a Dymo key, saves it to the ini file and polls for the result of the
''' connection that the main page starts. SaveButton_Click does nothing if the key is unchanged.
''' Otherwise it writes the key and, unless it is the placeholder "inserire key", calls
''' MainPageClient.connettiDymo and starts TimerInterfacciaDymo every 20 ms. Each tick reads
''' MainPageClient.strErroreDymo and variabili.nomeDymo. An error resets the key to the placeholder
''' in memory and in the ini file, and stops the main page's Dymo timer. A non-empty name shows
''' ConfiguraDymo in place of the save button. refresha_UI_dymo gates the tick until one of these
''' outcomes is reached, and closing the form restarts the main page's interface timer.
''' </summary>
Public Class ImpostazioniDymo
    Public refresha_UI_dymo As Boolean
    Private Sub ImpostazioniDymo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        EntryKey.Text = key_dymo
    End Sub

    Private Sub ImpostazioniDymo_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        MainPageClient.refresha_interfaccia = True
        MainPageClient.TimerInterfaccia.Start()
        TimerInterfacciaDymo.Stop()
    End Sub



    Private Sub SaveButton_Click(sender As Object, e As EventArgs) Handles SaveButton.Click
        If key_dymo = EntryKey.Text Then
            'non fare nulla se e' la stessa chiave
        Else
            Try
                refresha_UI_dymo = True
                'Inserisci qui il codice da eseguire dopo la pressione del pulsante SaveButton
                key_dymo = EntryKey.Text
                IniWrite(percorsoFileIni, "Dymo", "key", key_dymo, False)
                LabelCaricamento.ForeColor = Color.Black
                LabelCaricamento.Text = "Caricamento in corso..."


                MainPageClient.strErroreDymo = ""
                If key_dymo <> "inserire key" Then
                    MainPageClient.connettiDymo()

                    TimerInterfacciaDymo.Enabled = True
                    TimerInterfacciaDymo.Interval = 20
                    TimerInterfacciaDymo.Start()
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
            LabelCaricamento.ForeColor = Color.Green
        Else
            LabelCaricamento.ForeColor = Color.Red

        End If
    End Sub

    Private Sub TimerInterfacciaDymo_Tick(sender As Object, e As EventArgs) Handles TimerInterfacciaDymo.Tick
        If refresha_UI_dymo Then

            If MainPageClient.strErroreDymo <> "" Then
                'C'e' un errore durante inserimento chiave
                Call aggiornaLabelCaricamento(MainPageClient.strErroreDymo, False)

                'Se da errore oppure chiave vuota, resetta il file ini
                IniWrite(percorsoFileIni, "Dymo", "key", "inserire key", False)
                key_dymo = "inserire key"
                MainPageClient.TimerDymo.Stop()
                MainPageClient.refresha_dymo = False
                TimerInterfacciaDymo.Stop()
                refresha_UI_dymo = False
            Else
                'non ci sono stati errori
                If variabili.nomeDymo <> "" Then
                    'ok quindi usa il dymo
                    aggiornaLabelCaricamento("Chiave aggiunta", True)

                    SaveButton.Hide()
                    ConfiguraDymo.Show()
                    TimerInterfacciaDymo.Stop()
                    refresha_UI_dymo = False
                End If


            End If
        End If
    End Sub
End Class
