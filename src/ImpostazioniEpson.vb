' Tests an Epson cash register's IP address and protocol, and stores them only when the device
' confirms them. ButtonConnect_Click first checks that the host is reachable. It then asks
' MainPageClient.GetStatusEpson for a status reply, turns that XML into JSON with
' ConvertXmlToJson, and deserializes it into RispostaStatusEpson.Root to read its success flag.
' Only a true flag updates ipCassaEpson, protocolloEpson and the ini file. The form closes once
' the handler finishes.
Imports Newtonsoft.Json

Public Class ImpostazioniEpson
    Private isIpCorrect As Boolean = False
    Private isIpAvailable As Boolean
    Private Sub ImpostazioniEpson_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBoxIp.Text = ipCassaEpson
        CheckBoxProtocollo.Checked = protocolloEpson
    End Sub


    Private Sub ButtonConnect_Click(sender As Object, e As EventArgs) Handles ButtonConnect.Click
        TryConnectionLabel.Text = "Tentativo di connessione in corso.."
        TryConnectionLabel.ForeColor = Color.Black
        ' The wait and the checks below all run on the UI thread, so the form stays unresponsive
        ' until they finish.
        Task.Delay(1000).Wait()

        ' The status request uses the chosen protocol; it is applied and reaches the ini file
        ' only on success.
        isIpAvailable = IsHostAvailable(TextBoxIp.Text, 10000)

        If isIpAvailable Then
            Try
                ' A failed request, malformed XML, a missing node, or a flag that
                ' Convert.ToBoolean cannot parse all end in the Catch below.
                Dim success As String = Newtonsoft.Json.JsonConvert.DeserializeObject(Of WelneVel.RispostaStatusEpson.Root)(ConvertXmlToJson(MainPageClient.GetStatusEpson(TextBoxIp.Text, CheckBoxProtocollo.Checked))).soapenvEnvelope.soapenvBody.response.success
                isIpCorrect = Convert.ToBoolean(success)
            Catch ex As Exception
                MessageBox.Show("Connessione non riuscita")
                If LogIni Then
                    scriviLog.ScriviLogTx("ButtonConnect_Click - Connessione epson non riuscita - ip: " & ipCassaEpson)
                    scriviLog.ScriviLogTx("ButtonConnect_Click - Catch - ex: " & ex.ToString)
                End If
                ' Close does not return from this handler, so execution still reaches the
                ' isIpCorrect check.
                Me.Close()
            End Try
            If isIpCorrect Then
                TryConnectionLabel.Visible = False
                MessageBox.Show("Parametri corretti, connessione riuscita")
                If LogIni Then
                    scriviLog.ScriviLogTx("ButtonConnect_Click - Connessione epson - Parametri corretti, connessione riuscita")
                End If

                Try
                    ipCassaEpson = TextBoxIp.Text
                    protocolloEpson = CheckBoxProtocollo.Checked
                    'Aggiorna file ini
                    IniWrite(percorsoFileIni, "Epson", "ip", ipCassaEpson, False)
                    IniWrite(percorsoFileIni, "Epson", "protocollo", protocolloEpson, False)
                Catch ex As Exception
                    scriviLog.ScriviLogTx(" ButtonConnect_Click - epson - errore scrittura nel file ini - " & ex.ToString)
                    scriviLog.ScriviLogTx("ButtonConnect_Click - Catch - ex: " & ex.ToString)
                End Try


            End If
        Else
            MessageBox.Show("Connessione non riuscita, controllare indirizzo ip")
            ' Only the in-memory IP is reset to the placeholder; the ini file keeps its previous
            ' value.
            ipCassaEpson = "inserire ip"
        End If
        Me.Close()
    End Sub

    Shared Function ConvertXmlToJson(xml As String) As String
        Dim doc As XDocument = XDocument.Parse(xml)
        ' Element names keep their namespace prefixes as JSON keys, so the types used for
        ' deserializing must match those keys.
        Dim jsonText As String = JsonConvert.SerializeXNode(doc, Newtonsoft.Json.Formatting.Indented)
        Return jsonText
    End Function
End Class
