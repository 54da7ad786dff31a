' Maintains three SignalR sessions, named Dymo, POS and Zebra, on one server, and reports Epson
' receipt results through a separate cash-register hub proxy. Each connect routine builds a new
' HubConnection, registers the server callbacks, starts the connection, logs in with its key, sets
' a refresh flag and starts a one-minute timer. Each refresh routine re-sends the key with the
' stored access id, and on any failure it stops the connection and runs its connect routine again.
' The Epson routines make a SOAP request first, then pass responseEpson to the cash-register hub.
Imports System.Drawing.Printing
Imports ESCPOS_NET
Imports Microsoft.AspNet.SignalR.Client
Imports Microsoft.AspNet.SignalR.Client.Hubs

Partial Public Class MainPageClient
    Inherits System.Windows.Forms.Form

#Region "dymo"
    Async Sub connettiDymo()
        connectionDymo = New HubConnection("http://" + variabili.server + ":" + variabili.porta)
        myHubDymo = connectionDymo.CreateHubProxy("DortadorHub")
        ' The callbacks are registered on the proxy before Start, because the SignalR client takes
        ' subscriptions only before the connection starts, so the login confirmation is not
        ' missed.
        myHubDymo.On(Of Integer, String, Integer, String)("loginConfirmedDymo", AddressOf loginConfirmedDymo)
        myHubDymo.On(Of String)("loginErratoDymo", AddressOf loginErratoDymo)
        myHubDymo.On(Of String())("stampaEtichetteDymo", AddressOf stampaEtichetteDymo)
        ' If Start or the login call throws, the error is dropped and refresha_dymo stays
        ' unchanged, but the timer below is still started.
        Try
            Await connectionDymo.Start()
            Await myHubDymo.Invoke("loginDymo", variabili.key_dymo)
            refresha_dymo = True

        Catch ex As Exception

        End Try
        ' 60000 ms gives one tick per minute.
        TimerDymo.Interval = 60000
        TimerDymo.Start()
    End Sub

    Async Sub refreshaDymo()
        Try
            Await myHubDymo.Invoke("refreshDymo", variabili.key_dymo, variabili.idAccessoDymo)

        Catch ex As Exception
            ' Any failed refresh stops the connection, then rebuilds it and logs in again.
            connectionDymo.Stop()
            ' The connect routine is Async Sub and is not awaited here. It replaces connectionDymo
            ' and myHubDymo with new objects and restarts the timer.
            connettiDymo()
        End Try
    End Sub
#End Region
#Region "pos"
    Async Sub connettiPos()
        connectionPos = New HubConnection("http://" + variabili.server + ":" + variabili.porta)
        myHubPos = connectionPos.CreateHubProxy("DortadorHub")
        myHubPos.On(Of Integer, String, Integer)("loginConfirmedPos", AddressOf loginConfirmedPos)
        myHubPos.On(Of String)("loginErratoPos", AddressOf loginErratoPos)
        myHubPos.On(Of String, String, String, Double, String)("pagamentoPos", AddressOf pagamentoPos)
        ' chiusuraPos and totaliPos take no arguments, so they use the non-generic On overload.
        myHubPos.On("chiusuraPos", AddressOf chiusuraPos)
        myHubPos.On("totaliPos", AddressOf totaliPos)
        myHubPos.On(Of String, String)("statusPos", AddressOf statusPos)

        Try
            Await connectionPos.Start()
            Await myHubPos.Invoke("loginPos", variabili.key_pos)
            refresha_pos = True
        Catch ex As Exception

        End Try
        TimerPos.Interval = 60000
        TimerPos.Start()
    End Sub
    Async Sub refreshaPos()
        Try
            Await myHubPos.Invoke("refreshPos", variabili.key_pos, variabili.idAccessoPos)
        Catch ex As Exception
            connectionPos.Stop()
            ' Reconnecting goes through the same login path as the first connection, so
            ' idAccessoPos is only updated by the login callbacks.
            connettiPos()
        End Try
    End Sub
#End Region
#Region "zebra"
    Async Sub connettiZebra()
        connectionZebra = New HubConnection("http://" + variabili.server + ":" + variabili.porta)
        myHubZebra = connectionZebra.CreateHubProxy("DortadorHub")
        myHubZebra.On(Of Integer, String, Integer, Integer)("loginConfirmedZebra", AddressOf loginConfirmedZebra)
        myHubZebra.On(Of String)("loginErratoZebra", AddressOf loginErratoZebra)
        myHubZebra.On(Of String)("stampaLDVZebra", AddressOf stampaLDVZebra)
        Try
            Await connectionZebra.Start()
            Await myHubZebra.Invoke("loginZebra", variabili.key_zebra)
            refresha_zebra = True
        Catch ex As Exception

        End Try
        TimerZebra.Interval = 60000
        TimerZebra.Start()
    End Sub

    Async Sub refreshaZebra()
        Try
            Await myHubZebra.Invoke("refreshZebra", variabili.key_zebra, variabili.idAccessoZebra)

        Catch ex As Exception
            connectionZebra.Stop()
            connettiZebra()
        End Try
    End Sub
#End Region
#Region "epson"
    Async Sub stampaScontrinoEpson(ByVal xmlRichiesta As String, ByVal idDocumento As Integer)
        ' requestSoapEpson is a plain synchronous call. The hub call below sends whatever
        ' responseEpson holds once this call returns.
        requestSoapEpson(xmlRichiesta, variabili.protocolloEpson)

        Try
            Await myHubCassa.Invoke("salvarisultatoScontrinoEpson", variabili.key_cassa, idDocumento, responseEpson)
        Catch ex As Exception
            ' Unlike the refresh routines, a failed hub call is only logged, and nothing
            ' reconnects or retries.
            scriviLog.ScriviLogTx("stampaScontrinoEpson - catch " & ex.ToString)
        End Try

    End Sub

    Async Sub richiestaAnnulloScontrino(ByVal xmlRichiesta As String, ByVal idDocumento As Integer)
        requestSoapEpson(xmlRichiesta, variabili.protocolloEpson)
        Try
            Await myHubCassa.Invoke("salvaRisultatoAnnullo", variabili.key_cassa, idDocumento, responseEpson)
        Catch ex As Exception
            scriviLog.ScriviLogTx("richiestaAnnulloScontrino - catch " & ex.ToString)
        End Try

    End Sub
#End Region

End Class
