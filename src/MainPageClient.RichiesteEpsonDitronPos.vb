Imports System.Net.Http
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports ESCPOS_NET.Utilities

Partial Public Class MainPageClient
    Inherits Form

    ''' <summary>
    ''' The hub receives responseEpson as it stands once requestSoapEpson returns. That call sits
    ''' outside the Try, so its exceptions are not logged here. Being an Async Sub, callers cannot
    ''' await the save.
    ''' </summary>
    Public Async Sub richiestaReso(ByVal xmlRichiesta As String, ByVal idDocumento As Integer)
        requestSoapEpson(xmlRichiesta, variabili.protocolloEpson)
        Try
            Await myHubCassa.Invoke("salvaRisultatoReso", variabili.key_cassa, idDocumento, responseEpson)
        Catch ex As Exception
            scriviLog.ScriviLogTx("richiestaReso - catch " & ex.ToString)
        End Try
    End Sub

    Public Async Sub getStatoEpson(ByVal stringa_vuota As String)
        Try
            Dim statoEpson As String


            ' GetStatusEpson is called synchronously, so the status is complete before being
            ' forwarded to the hub under this till's key.
            statoEpson = MainPageClient.GetStatusEpson(variabili.ipCassaEpson, variabili.protocolloEpson)

            Await myHubCassa.Invoke("salvaStatusEpson", variabili.key_cassa, statoEpson)

        Catch ex As Exception
            scriviLog.ScriviLogTx("getStatoEpson - catch " & ex.ToString)
        End Try

    End Sub

    Public Async Function APIRequestDitronAsync(ByVal ipDitron As String, ByVal data As String) As Task(Of String)
        Dim handler As New HttpClientHandler()

        ' The server certificate is accepted only when the SSL policy check reports no errors.
        handler.ServerCertificateCustomValidationCallback = Function(sender As HttpRequestMessage, cert As X509Certificate2, chain As X509Chain, sslPolicyErrors As System.Net.Security.SslPolicyErrors) sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
        ' Each call builds a new handler and client and disposes the one held by the shared client
        ' field, so that field only ever holds the latest client.
        If client IsNot Nothing Then client.Dispose()
        client = New HttpClient(handler)

        ' The payload is sent with the fixed suffix "wecfine" plus a line feed appended.
        Dim dati_da_inviare = data & "wecfine" & vbLf

        Dim contentByte = New StringContent(dati_da_inviare, Encoding.UTF8, "text/plain")

        Dim response As HttpResponseMessage =
            Await client.PostAsync(String.Format("https://{0}/{1}", ipDitron, "cmd/wec"), contentByte)

        If response.IsSuccessStatusCode Then
            Try
                ' Get the response content.

                Dim rispostaDitron = Await response.Content.ReadAsStringAsync()

                If variabili.LogIni = True Then
                    ScriviLogTx("MainPageClient.vb - APIRequestDitronAsync" & vbLf & "rispostaDitron: " & vbLf & rispostaDitron)
                End If

                Return rispostaDitron
            Catch ex As Exception
                ' Read failures are rethrown unchanged, so callers see the original exception.
                Throw
            End Try
        End If

        ' A non-success status ends here, e.g. "Server error (HTTP NotFound: Not Found).", since
        ' the enum is formatted by name.
        Throw New HttpRequestException(String.Format("Server error (HTTP {0}: {1}).",
                                                     response.StatusCode,
                                                     response.ReasonPhrase))
    End Function


    Public Async Sub pagamentoPos(ByVal IDAccount As String, ByVal IDPos As String, ByVal IDUtente As String, ByVal importo As Double, ByVal testoSulloScontrino As String)
        ' Connect runs before the Try, so a failed connection is neither logged nor followed by
        ' Disconnect.
        funzioniPOS.Connect(variabili.ipPos, variabili.portPos)

        Try
            funzioniPOS.PaymentPOS("00000000", "00000000", importo, testoSulloScontrino)

            ' The result fields are read only after PaymentPOS returns, and the Finally
            ' disconnects even when the hub call fails.
            Await myHubPos.Invoke("riceviPagamentoPos", IDAccount, IDPos, IDUtente, funzioniPOS.payment_result, funzioniPOS.risposta_completa_pagamento)
        Catch ex As Exception
            If variabili.LogIni = True Then
                scriviLog.ScriviLogTx("pagamentoPos - catch => " & ex.ToString)
            End If
        Finally
            funzioniPOS.Disconnect()
        End Try

    End Sub

    Public Async Sub statusPos(ByVal IDAccount As String, ByVal IDPos As String)
        ' This follows the same connect, query, forward and disconnect order as pagamentoPos,
        ' reading status_pos after StatusPOS.
        funzioniPOS.Connect(variabili.ipPos, variabili.portPos)
        Try
            funzioniPOS.StatusPOS("00000000")
            Await myHubPos.Invoke("riceviStatoPos", IDAccount, IDPos, funzioniPOS.status_pos)
        Catch ex As Exception
            If variabili.LogIni = True Then
                scriviLog.ScriviLogTx("statusPos - catch => " & ex.ToString)
            End If
        Finally
            funzioniPOS.Disconnect()
        End Try

    End Sub

    Public Async Function PrintTestAsync() As Task
        ' The shared e field is replaced with a fresh EPSON emitter. The 48-dash rules match the
        ' line width used for receipts.
        e = New ESCPOS_NET.Emitters.EPSON()


        Dim intestazioneTest = ByteSplicer.Combine(
                e.PrintLine("------------------------------------------------"),
                e.SetStyles(ESCPOS_NET.Emitters.PrintStyle.DoubleHeight),
                e.PrintLine("CONNESSIONE RIUSCITA"),
                e.SetStyles(ESCPOS_NET.Emitters.PrintStyle.None),
                e.PrintLine("------------------------------------------------"),
                e.SetStyles(ESCPOS_NET.Emitters.PrintStyle.None)
                )

        ' The blank lines and three-line feed move the text past the cutter before the full cut.
        Dim piedeTest = ByteSplicer.Combine(
            e.PrintLine(""),
            e.PrintLine(""),
            e.FeedLines(3),
            e.FullCut
        )

        Dim bytesTest = ByteSplicer.Combine(intestazioneTest, piedeTest)

        Await printer.WriteAsync(bytesTest)
    End Function


    Public Delegate Sub scriviLabel()


End Class
