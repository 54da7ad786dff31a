Imports Microsoft.AspNet.SignalR.Client
Imports ESCPOS_NET.Emitters
Imports DymoSDK.Implementations

Partial Public Class MainPageClient
    Inherits Form

#Disable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Runs DymoSDK.App.Init, then loads settings into variabili with caricaImpostazioni. Every
    ''' later step reads those fields, so loading must come first. If loading throws, the error is
    ''' shown and the handler goes on with whatever values the fields already hold.
    ''' </summary>
    Private Async Sub MainPageClient_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        DymoSDK.App.Init()

        Try
            funzioni.caricaImpostazioni()

        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try


        ' Each of the five hub connections is started only when its key differs from the literal
        ' "inserire key" and its connection field is still Nothing. A repeated Load therefore
        ' never replaces a live connection. Each connetti method is an Async Sub, so Load does not
        ' wait for the connection or the login to finish.
        If variabili.key_cassa <> "inserire key" Then
            If connectionCassa Is Nothing Then
                Try

                    connettiCassa()

                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try

            End If

        End If

        If variabili.key_termica <> "inserire key" Then
            If connectionTermica Is Nothing Then
                Try

                    connettiTermica()

                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try

            End If

        End If

        If variabili.key_dymo <> "inserire key" Then
            If connectionDymo Is Nothing Then
                Try

                    connettiDymo()

                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try

            End If

        End If

        If variabili.key_pos <> "inserire key" Then
            If connectionPos Is Nothing Then
                Try

                    connettiPos()

                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try

            End If

        End If

        If variabili.key_zebra <> "inserire key" Then
            If connectionZebra Is Nothing Then
                Try

                    connettiZebra()

                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try

            End If

        End If

        ' Label texts are read from the "Interfaccia" section of the ini file, which the
        ' loginConfirmed handlers write, not from the variabili fields. For each device, a
        ' non-empty name shows the label and hides Add. An empty name shows Add and hides Config
        ' and Delete.
        If variabili.nomeCassa <> "" Then
            LabelNomeCassa.Text = FileIniUtils.IniRead(variabili.percorsoFileIni, "Interfaccia", "nomecassa", "", False)
            AddCassaButton.Hide()
        Else
            AddCassaButton.Show()
            ConfigCassaButton.Hide()
            DeleteCassaButton.Hide()
        End If

        ' The protocol label is filled only when protocollo_cassa differs from the literal "non
        ' assegnato". Its text comes from the ini key that loginConfirmed writes.
        If variabili.protocollo_cassa <> "non assegnato" Then
            LabelProtocolloFiscale.Text = FileIniUtils.IniRead(variabili.percorsoFileIni, "Interfaccia", "protocollocassa", "", False)
        End If

        If variabili.nomeDymo <> "" Then
            LabelNomeDymo.Text = FileIniUtils.IniRead(variabili.percorsoFileIni, "Interfaccia", "nomedymo", "", False)
            ' The printer list is fetched from DymoPrinter.Instance only when a name is
            ' configured.
            Printers = DymoPrinter.Instance.GetPrinters()
            AddDymoButton.Hide()
        Else
            AddDymoButton.Show()
            ConfigDymoButton.Hide()
            DeleteDymoButton.Hide()
        End If

        If variabili.nomeTermica <> "" Then
            LabelNomeTermica.Text = FileIniUtils.IniRead(variabili.percorsoFileIni, "Interfaccia", "nometermica", "", False)
            AddTermicaButton.Hide()
        Else
            AddTermicaButton.Show()
            ConfigTermicaButton.Hide()
            DeleteTermicaButton.Hide()
        End If

        If variabili.nomePos <> "" Then
            LabelNomePos.Text = FileIniUtils.IniRead(variabili.percorsoFileIni, "Interfaccia", "nomepos", "", False)
            AddPosButton.Hide()
        Else
            AddPosButton.Show()
            ConfigPosButton.Hide()
            DeletePosButton.Hide()
        End If

        If variabili.nomeZebra <> "" Then
            LabelNomeZebra.Text = FileIniUtils.IniRead(variabili.percorsoFileIni, "Interfaccia", "nomezebra", "", False)
            AddZebraButton.Hide()
        Else
            AddZebraButton.Show()
            ConfigZebraButton.Hide()
            DeleteZebraButton.Hide()
        End If

        ' Assigned whether or not a name is configured.
        dymoSDKLabel = DymoLabel.Instance

        ' primoAvvio is cleared only inside the non-empty-reply branch. An empty reply from the
        ' server leaves it True, and the tray minimize below is skipped as well.
        If primoAvvio = True Then

            variabili.current_version = Application.ProductVersion

            ' The server reply is split on "-" and ProductVersion on "."; the first three parts of
            ' each are compared as numbers with Val.
            Dim checkVersione As String = "https://" & variabili.server & "/checkVersClient.aspx"
            variabili.update_version = funzioni.richiestaHTTP(checkVersione, "", "", "", Nothing, Nothing)

            If variabili.update_version <> "" Then
                Dim versione_aggiornamento() As String = Split(variabili.update_version, "-")
                Dim versione_corrente() As String = Split(variabili.current_version, ".")

                If Val(versione_aggiornamento(0)) > Val(versione_corrente(0)) Then
                    Update_WelneVel()
                Else
                    If Val(versione_aggiornamento(1)) > Val(versione_corrente(1)) And Val(versione_aggiornamento(0)) >= Val(versione_corrente(0)) Then
                        Update_WelneVel()
                    Else
                        If Val(versione_aggiornamento(2)) > Val(versione_corrente(2)) And Val(versione_aggiornamento(1)) >= Val(versione_corrente(1)) And Val(versione_aggiornamento(0)) >= Val(versione_corrente(0)) Then
                            Update_WelneVel()
                        End If
                    End If
                End If
                primoAvvio = False
                ' BeginInvoke posts the call to the UI message queue, so riduciSystemTray runs
                ' only after this Load handler has returned.
                BeginInvoke(New Action(Sub() riduciSystemTray("", 0)))
            End If
        End If

    End Sub
    Public Async Sub connettiTermica()
        ' A new HubConnection is built on every call, which lets refreshaTermica use this method
        ' to reconnect. The handlers are registered before Start so that the reply to loginTermica
        ' is dispatched.
        connectionTermica = New HubConnection("http://" & variabili.server & ":" & variabili.porta)
        myHubTermica = connectionTermica.CreateHubProxy("DortadorHub")

        myHubTermica.On(Of Integer, String, Integer, String, String, String)("loginConfirmedTermica", AddressOf loginConfirmedTermica)
        myHubTermica.On(Of String)("loginErratoTermica", AddressOf loginErratoTermica)
        myHubTermica.On(Of String)("stampaDocumentoTermica", AddressOf stampaDocumentoTermica)
        myHubTermica.On(Of String)("stampaDocumentoCortesiaTermica", AddressOf stampaDocumentoCortesiaTermica)
        myHubTermica.On(Of String)("stampaOrdineTermica", AddressOf stampaOrdineTermica)
        myHubTermica.On(Of String)("stampaPackingTermica", AddressOf stampaPackingTermica)
        myHubTermica.On(Of String)("stampaGiftCard", AddressOf stampaGiftCard)

        Try
            Await connectionTermica.Start()
            Await myHubTermica.Invoke("loginTermica", variabili.key_termica)
            ' Set only when both Start and the login call succeed. Any exception is swallowed.
            refresha_termica = True

        Catch ex As Exception
        End Try
        ' The 60000 ms interval is one minute. The timer starts even when connecting or logging in
        ' failed.
        TimerTermica.Interval = 60000
        TimerTermica.Start()
    End Sub

    ''' <summary>
    ''' Sends the key together with idAccessoTermica, which loginConfirmedTermica stores. Any
    ''' failure stops the connection and rebuilds it through connettiTermica, which also restarts
    ''' the timer.
    ''' </summary>
    Public Async Sub refreshaTermica()
        Try
            Await myHubTermica.Invoke("refreshTermica", variabili.key_termica, variabili.idAccessoTermica)

        Catch ex As Exception
            connectionTermica.Stop()
            connettiTermica()
        End Try
    End Sub

    Public Async Sub connettiCassa()
        ' Same pattern as connettiTermica. The registered server events are dispatched to the
        ' handlers in the CASSA region.
        connectionCassa = New HubConnection("http://" & variabili.server & ":" & variabili.porta)
        myHubCassa = connectionCassa.CreateHubProxy("DortadorHub")

        myHubCassa.On(Of Integer, String, Integer, Integer)("loginConfirmed", AddressOf loginConfirmed)
        myHubCassa.On(Of String, Integer)("printScontrino", AddressOf printScontrino)
        myHubCassa.On(Of String)("loginErratoCassa", AddressOf loginErratoCassa)
        myHubCassa.On(Of String)("getStato", AddressOf getStatoEpson)
        myHubCassa.On(Of String, Integer)("richiestaAnnullo", AddressOf richiestaAnnulloScontrino)
        myHubCassa.On(Of String, Integer)("richiestaReso", AddressOf richiestaReso)

        Try
            Await connectionCassa.Start()
            Await myHubCassa.Invoke("loginCassa", variabili.key_cassa)
            refresha_cassa = True
        Catch ex As Exception
        End Try
        TimerCassa.Interval = 60000
        TimerCassa.Start()
    End Sub

    ''' <summary>
    ''' Uses IDAccesso, which loginConfirmed sets. On failure it stops the connection, then rebuilds
    ''' it and logs in again.
    ''' </summary>
    Public Async Sub refreshaCassa()
        Try
            Await myHubCassa.Invoke("refreshCassa", variabili.key_cassa, variabili.IDAccesso)

        Catch ex As Exception
            connectionCassa.Stop()
            connettiCassa()
        End Try

    End Sub

    ''' <summary>
    ''' Reports a document result over myHubCassa. A failure is only logged and is not retried.
    ''' printScontrino calls this with a formatted number, and FormattaNumeroScontrinoRCH calls it
    ''' with -1 and the raw reply.
    ''' </summary>
    Public Async Sub inviaRisultatoDortador(idDocumento As Integer, n_scontrino As String)
        Try
            Await myHubCassa.Invoke("salvaRisultatoScontrino", variabili.key_cassa, idDocumento, n_scontrino)
        Catch ex As Exception
            scriviLog.ScriviLogTx("inviaRisultatoDortador - catch " & ex.ToString)
        End Try
    End Sub

End Class
