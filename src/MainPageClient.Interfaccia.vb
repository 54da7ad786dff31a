' Turns the list_card tokens into one ESC/POS byte stream for a gift card and sends it to the
' thermal printer, and manages the Dymo, POS and Zebra device slots, the tray icon and the
' settings buttons. Each device timer ticks into its own refresh routine when that device's
' refresh flag is set, and into its connect routine otherwise. The Cancella routines stop a
' device, clear its fields and write placeholder values back to the INI file. Each then sets
' refresha_interfaccia and starts TimerInterfaccia, whose next tick rereads the device names from
' the INI file and shows or hides the Add, Config and Delete buttons.
Imports System.Drawing.Printing
Imports System.Text
Imports System.IO.Ports
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Net.Http.Headers
Imports Microsoft.AspNet.SignalR
Imports Microsoft.AspNet.SignalR.Client
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports System.Net.Sockets
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window
Imports System.Management
Imports ESCPOS_NET
Imports System.Data.SqlTypes
Imports ESCPOS_NET.Emitters
Imports ESCPOS_NET.Utilities
Imports DymoSDK.Interfaces
Imports DymoSDK.Implementations
Imports System.Security.Cryptography.X509Certificates
Imports System.Net.Http

Partial Public Class MainPageClient
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks list_card in order, turns each token into ESC/POS bytes in temp and appends them to
    ''' dati_card_final, so a style or alignment token affects every line that follows it.
    ''' </summary>
    Public Sub PrintMyGiftCard()

        Try
            Dim temp() As Byte = Nothing
            e = New EPSON()
            For Each dato As String In list_card
                ' A Nothing entry resets the printer to plain style instead of failing on the
                ' string checks below.
                If dato Is Nothing Then
                    temp = ByteSplicer.Combine(e.SetStyles(PrintStyle.None))
                Else
                    ' The provider must be registered before GetEncoding("IBM00858") runs in the
                    ' plain-text branch, because .NET Core and later do not ship that code page by
                    ' default.
                    System.Text.Encoding.RegisterProvider(System.Text.CodePagesEncodingProvider.Instance)
                    Select Case dato
                        Case "ALIGN_CENTER"
                            temp = ByteSplicer.Combine(e.CenterAlign())
                        Case "ALIGN_LEFT"
                            temp = ByteSplicer.Combine(e.LeftAlign())
                        Case "ALIGN_RIGHT"
                            temp = ByteSplicer.Combine(e.RightAlign())
                        Case "FORMATO_SCONTRINO_CARATTERE_BOLD"
                            temp = ByteSplicer.Combine(e.SetStyles(PrintStyle.Bold))
                        Case "FORMATO_SCONTRINO_CARATTERE_STANDARD"
                            temp = ByteSplicer.Combine(e.SetStyles(PrintStyle.None))
                        Case "FORMATO_SCONTRINO_CARATTERE_ALT_DOPPIA"
                            temp = ByteSplicer.Combine(e.SetStyles(PrintStyle.DoubleHeight))
                        Case "FORMATO_SCONTRINO_CARATTERE_BOLD_ALT_DOPPIA"
                            temp = ByteSplicer.Combine(e.SetStyles(PrintStyle.Bold), e.SetStyles(PrintStyle.DoubleHeight))
                        ' These checks use Contains rather than an exact match, and they run in
                        ' this order, so a token holding both "FEED|" and "<br>" is treated as a
                        ' feed.
                        Case Else
                            If dato.Contains("FEED|") Then
                                ' For "FEED|3" the split gives {"FEED","3"}, so three lines are
                                ' fed; a token with no number after the bar makes the index throw,
                                ' and the Catch ends the whole print.
                                Dim num As Integer = Integer.Parse(dato.Split({"|"}, StringSplitOptions.RemoveEmptyEntries)(1))
                                temp = ByteSplicer.Combine(e.FeedLines(num))
                            ElseIf dato.Contains("BARCODE|") Then
                                ' For "BARCODE|8001234567890|1" the data is values(1) and the type
                                ' is values(2), here EAN-13. RemoveEmptyEntries drops empty
                                ' fields, so "BARCODE||1" moves the fields along and makes
                                ' values(2) throw.
                                Dim values() As String = dato.Split({"|"}, StringSplitOptions.RemoveEmptyEntries)
                                ' The height is set to 54 dots, and the label is placed below the
                                ' bars before the barcode itself is emitted.
                                temp = ByteSplicer.Combine(
                                    e.SetBarcodeHeightInDots(54),
                                    e.SetBarLabelPosition(BarLabelPrintPosition.Below), ' hri printed out
                                    e.PrintBarcode(GetTipoBarcode(values(2)), values(1), BarcodeCode.CODE_B)
                                )
                            ElseIf dato.Contains("LOGO|") Then
                                ' The text after "LOGO|" must be Base64 image data; bad Base64
                                ' throws a FormatException into the Catch.
                                Dim values() As String = dato.Split({"|"}, StringSplitOptions.RemoveEmptyEntries)
                                Dim dato_logo As String = values(1)
                                temp = ByteSplicer.Combine(e.PrintImage(Convert.FromBase64String(dato_logo), True, False))
                            ElseIf dato.Contains("<br />") Then
                                temp = ByteSplicer.Combine(
                                    e.PrintLine(dato.Replace("<br />", " "))
                                )
                            ElseIf dato.Contains("<br>") Then
                                temp = ByteSplicer.Combine(
                                    e.PrintLine(dato.Replace("<br>", " "))
                                )
                            Else
                                ' Plain text is encoded in code page 858 and sent after the
                                ' matching CodePage command, so characters such as the euro sign
                                ' come out right; an empty PrintLine then ends the line.
                                Dim testo_to_byte() As Byte = System.Text.Encoding.GetEncoding("IBM00858").GetBytes(dato)
                                temp = ByteSplicer.Combine(e.CodePage(CodePage.PC858_EURO), testo_to_byte, e.PrintLine(""))
                            End If
                    End Select
                End If
                ' temp always holds this token's bytes here, because every branch above assigns
                ' it.
                dati_card_final = ByteSplicer.Combine(dati_card_final, temp)
            Next
            ' The full cut goes in as a second byte array after the whole card, and the returned
            ' task is not awaited.
            printer.WriteAsync(dati_card_final, e.FullCut())
            ' The buffer is cleared after the send, so the next card does not print this one's
            ' bytes again.
            dati_card_final = Nothing
            If LogIni Then scriviLog.ScriviLogTx("PrintMyGiftCard - fine")
        Catch ex As Exception
            ' Nothing was sent, and the next receipt starts empty all the same.
            dati_card_final = Nothing
            scriviLog.ScriviLogTx("PrintMyGiftCard - catch " & ex.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' The non-greedy pattern removes each tag on its own, so "&lt;b&gt;Totale&lt;/b&gt; 10"
    ''' becomes "Totale 10" and the text between tags is kept.
    ''' </summary>
    Public Shared Function StripHTML(input As String) As String
        Return Regex.Replace(input, "<.*?>", String.Empty)
    End Function
    ''' <summary>
    ''' "1" maps to EAN-13 and "2" to EAN-8. Every other value, including Nothing and the empty
    ''' string, falls back to CODE39.
    ''' </summary>
    Public Function GetTipoBarcode(str As String) As ESCPOS_NET.Emitters.BarcodeType
        Select Case str
            Case "1"
                Return BarcodeType.JAN13_EAN13
            Case "2"
                Return BarcodeType.JAN8_EAN8
            Case Else
                Return BarcodeType.CODE39
        End Select
    End Function

    ''' <summary>
    ''' Unlinks the Dymo printer by stopping its hub connection and timer, clearing its runtime
    ''' fields and writing placeholder values into the INI file.
    ''' </summary>
    Public Sub CancellaDymo()
        If connectionDymo IsNot Nothing Then connectionDymo.Stop()
        TimerDymo.Stop()
        myHubDymo = Nothing
        Printers = Nothing
        strErroreDymo = ""
        dymo_printer_name = ""
        FileIniUtils.IniWrite(percorsoFileIni, "Dymo", "key", "inserire key", False)
        ' The key is read back from the file, so key_dymo ends up holding the placeholder that was
        ' just written, not an empty string.
        key_dymo = FileIniUtils.IniRead(percorsoFileIni, "Dymo", "key", "", False)
        FileIniUtils.IniWrite(percorsoFileIni, "Dymo", "nome", "inserire nome", False)
        nomeDymo = ""
        ' Clearing nomedymo is what makes the next TimerInterfaccia tick show AddDymoButton and
        ' hide the Config and Delete buttons.
        FileIniUtils.IniWrite(percorsoFileIni, "Interfaccia", "nomedymo", "", False)
        ' TimerDymo stays stopped until Add calls connettiDymo again.
        refresha_dymo = False
        strErroreDymo = ""
        refresha_interfaccia = True
        ' A 100 ms interval makes the button refresh run almost at once; TimerInterfaccia_Tick
        ' stops the timer after one pass.
        TimerInterfaccia.Interval = 100
        TimerInterfaccia.Start()
    End Sub

    ''' <summary>
    ''' Sends the label to the named printer through dymoSDKPrinter in a single synchronous call.
    ''' Exceptions are swallowed, and they are logged only when LogIni is set.
    ''' </summary>
    Public Function printDymo(label As IDymoLabel, printer As String) As Task
        Try
            dymoSDKPrinter.PrintLabel(label, printer, 1, False, False, 0, False, False)
        Catch ex As Exception
            If LogIni Then scriviLog.ScriviLogTx("MainPageClient - printDymo - Exception " & ex.ToString)
        End Try
    End Function


    ''' <summary>
    ''' Caches the template's objects by their fixed names into the LabelObject fields, so the label
    ''' must use exactly these object names.
    ''' </summary>
    Public Sub loadObjectsLabel(dymo_label As IDymoLabel)
        LabelObjectBarcode = dymo_label.GetLabelObject("BARCODE")
        LabelObjectCodice = dymo_label.GetLabelObject("CODICE")
        LabelObjectTesto1 = dymo_label.GetLabelObject("TESTO1")
        LabelObjectTesto2 = dymo_label.GetLabelObject("TESTO2")
        LabelObjectTestoPrezzo1 = dymo_label.GetLabelObject("TESTOPREZZO")
        LabelObjectTestoPrezzoSaldo = dymo_label.GetLabelObject("TESTOPREZZOSALDO")
        LabelObjectSeriale = dymo_label.GetLabelObject("SERIALE")
        LabelObjectCodiceser = dymo_label.GetLabelObject("CODICESER")
    End Sub


    ''' <summary>
    ''' Unlinks the POS device. funzioniPOS.client is cleared first, then the hub connection and
    ''' timer are stopped.
    ''' </summary>
    Public Sub CancellaPos()
        funzioniPOS.client = Nothing
        If connectionPos IsNot Nothing Then connectionPos.Stop()
        TimerPos.Stop()
        myHubPos = Nothing
        strErrorePos = ""
        FileIniUtils.IniWrite(percorsoFileIni, "Pos", "key", "inserire key", False)
        FileIniUtils.IniWrite(percorsoFileIni, "Pos", "ip", "inserire ip", False)
        FileIniUtils.IniWrite(percorsoFileIni, "Pos", "port", "inserire porta", False)
        ' Key, ip and port are read back from the file, so these fields hold the placeholder texts
        ' that were just written.
        key_pos = FileIniUtils.IniRead(percorsoFileIni, "Pos", "key", "", False)
        ipPos = FileIniUtils.IniRead(percorsoFileIni, "Pos", "ip", "", False)
        portPos = FileIniUtils.IniRead(percorsoFileIni, "Pos", "port", "", False)
        nomePos = ""
        FileIniUtils.IniWrite(percorsoFileIni, "Interfaccia", "nomepos", "", False)
        refresha_pos = False
        refresha_interfaccia = True
        TimerInterfaccia.Interval = 100
        TimerInterfaccia.Start()
    End Sub

    ''' <summary>
    ''' Unlinks the Zebra printer. Unlike the POS routine, it assigns the placeholder texts to
    ''' usbaddressZebra, ipZebra and portZebra directly and reads only the key back from the file.
    ''' </summary>
    Public Sub CancellaZebra()
        If connectionZebra IsNot Nothing Then connectionZebra.Stop()
        TimerZebra.Stop()
        myHubZebra = Nothing
        strErroreZebra = ""
        usbaddressZebra = "inserire usbaddress"
        FileIniUtils.IniWrite(percorsoFileIni, "Zebra", "key", "inserire key", False)
        FileIniUtils.IniWrite(percorsoFileIni, "Zebra", "usbaddress", "inserire usbaddress", False)
        FileIniUtils.IniWrite(percorsoFileIni, "Zebra", "ip", "inserire ip", False)
        FileIniUtils.IniWrite(percorsoFileIni, "Zebra", "port", "inserire porta", False)
        key_zebra = FileIniUtils.IniRead(percorsoFileIni, "Zebra", "key", "", False)
        ipZebra = "inserire ip"
        portZebra = "inserire porta"
        nomeZebra = ""
        FileIniUtils.IniWrite(percorsoFileIni, "Interfaccia", "nomezebra", "", False)
        refresha_zebra = False
        refresha_interfaccia = True
        TimerInterfaccia.Interval = 100
        TimerInterfaccia.Start()

    End Sub

    ''' <summary>
    ''' TimerCassa through TimerZebra all follow this pattern: while the device's refresh flag is
    ''' True each tick refreshes, otherwise it tries to connect. The Cancella routines clear the
    ''' flag and stop the timer, so a removed device gets no further ticks.
    ''' </summary>
    Private Sub TimerCassa_Tick(sender As Object, e As EventArgs) Handles TimerCassa.Tick
        If refresha_cassa = True Then
            refreshaCassa()
        Else
            connettiCassa()
        End If
    End Sub

    Private Sub TimerTermica_Tick(sender As Object, e As EventArgs) Handles TimerTermica.Tick
        If refresha_termica = True Then
            refreshaTermica()
        Else
            connettiTermica()
        End If
    End Sub

    Private Sub TimerDymo_Tick(sender As Object, e As EventArgs) Handles TimerDymo.Tick
        If refresha_dymo = True Then
            refreshaDymo()
        Else
            connettiDymo()
        End If
    End Sub

    Private Sub TimerPos_Tick(sender As Object, e As EventArgs) Handles TimerPos.Tick
        If refresha_pos = True Then
            refreshaPos()
        Else
            connettiPos()
        End If
    End Sub

    Private Sub TimerZebra_Tick(sender As Object, e As EventArgs) Handles TimerZebra.Tick
        If refresha_zebra = True Then
            refreshaZebra()
        Else
            connettiZebra()
        End If
    End Sub


    ''' <summary>
    ''' Does nothing and keeps running while refresha_interfaccia is False. After one pass with the
    ''' flag True, it clears the flag and stops itself.
    ''' </summary>
    Private Sub TimerInterfaccia_Tick(sender As Object, e As EventArgs) Handles TimerInterfaccia.Tick
        If refresha_interfaccia = True Then
            ' The INI file, not the runtime fields, decides the button state: a non-empty name
            ' means the device is configured, so only Config and Delete are shown; an empty name
            ' shows only Add.
            LabelNomeTermica.Text = FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "nometermica", "", False)
            If LabelNomeTermica.Text <> "" Then
                AddTermicaButton.Hide()
                ConfigTermicaButton.Show()
                DeleteTermicaButton.Show()
            Else
                AddTermicaButton.Show()
                ConfigTermicaButton.Hide()
                DeleteTermicaButton.Hide()
            End If

            LabelNomeDymo.Text = FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "nomedymo", "", False)
            If LabelNomeDymo.Text <> "" Then
                AddDymoButton.Hide()
                ConfigDymoButton.Show()
                DeleteDymoButton.Show()
            Else
                AddDymoButton.Show()
                ConfigDymoButton.Hide()
                DeleteDymoButton.Hide()
            End If

            ' The fiscal protocol is only displayed and does not change any button.
            LabelProtocolloFiscale.Text = FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "protocollocassa", "", False)

            LabelNomeCassa.Text = FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "nomecassa", "", False)
            If LabelNomeCassa.Text <> "" Then
                AddCassaButton.Hide()
                ConfigCassaButton.Show()
                DeleteCassaButton.Show()
            Else
                AddCassaButton.Show()
                ConfigCassaButton.Hide()
                DeleteCassaButton.Hide()
            End If

            LabelNomePos.Text = FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "nomepos", "", False)
            If LabelNomePos.Text <> "" Then
                AddPosButton.Hide()
                ConfigPosButton.Show()
                DeletePosButton.Show()
            Else
                AddPosButton.Show()
                ConfigPosButton.Hide()
                DeletePosButton.Hide()
            End If

            LabelNomeZebra.Text = FileIniUtils.IniRead(percorsoFileIni, "Interfaccia", "nomezebra", "", False)
            If LabelNomeZebra.Text <> "" Then
                AddZebraButton.Hide()
                ConfigZebraButton.Show()
                DeleteZebraButton.Show()
            Else
                AddZebraButton.Show()
                ConfigZebraButton.Hide()
                DeleteZebraButton.Hide()
            End If

            ' Repaints at once so all the button changes above appear together.
            Me.Refresh()

            refresha_interfaccia = False
            TimerInterfaccia.Stop()
        End If
    End Sub

    Private Sub NotifyIcon1_MouseClick(sender As Object, e As MouseEventArgs) Handles NotifyIcon1.MouseClick
        portaInPrimoPiano()
    End Sub
    Private Sub apriToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles apriToolStripMenuItem1.Click
        portaInPrimoPiano()
    End Sub
    Private Sub EsciToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles EsciToolStripMenuItem1.Click
        ' uscita is set before Close runs, and the tray icon is disposed first so it is removed
        ' from the notification area along with the form.
        uscita = True
        NotifyIcon1.Dispose()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Show comes before setting Normal, because a form hidden by riduciSystemTray has to become
    ''' visible again before it can be restored and brought to the front.
    ''' </summary>
    Protected Sub portaInPrimoPiano()
        Me.Show()
        Me.WindowState = FormWindowState.Normal
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Always minimises and hides the form, and shows the balloon only when tempo is not 0; for
    ''' example, riduciSystemTray("In esecuzione", 3000) passes 3000 as the balloon timeout.
    ''' </summary>
    Public Sub riduciSystemTray(Optional messaggio As String = "", Optional tempo As Integer = 0)
        Me.WindowState = FormWindowState.Minimized
        Me.Hide()
        If tempo <> 0 Then
            NotifyIcon1.BalloonTipText = messaggio
            NotifyIcon1.ShowBalloonTip(tempo)
        End If
    End Sub

    Private Sub InfoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InfoToolStripMenuItem.Click
        Info.Show()
    End Sub

    Private Sub DiagnosticaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DiagnosticaToolStripMenuItem.Click
        Diagnostica.Show()
    End Sub

    Private Sub EsciToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EsciToolStripMenuItem.Click
        uscita = True
        NotifyIcon1.Dispose()
        Me.Close()
    End Sub

    Private Sub AddFiscale_Click(sender As Object, e As EventArgs) Handles AddCassaButton.Click
        ImpostazioniCassa.Show()
    End Sub

    ''' <summary>
    ''' Opens the settings form that matches the current tipoCassa; any other value only shows a
    ''' message.
    ''' </summary>
    Private Sub ConfigFiscale_Click(sender As Object, e As EventArgs) Handles ConfigCassaButton.Click
        Select Case tipoCassa
            Case TipoCassa.OLIVETTI
                ImpostazioniOlivetti.Show()
            Case TipoCassa.WPOS
                ImpostazioniWPOS.Show()
            Case TipoCassa.RCH
                ImpostazioniRCH.Show()
            Case TipoCassa.DITRON
                ImpostazioniDitron.Show()
            Case TipoCassa.EPSON
                ImpostazioniEpson.Show()
            Case Else
                MessageBox.Show("cassa sconosciuta")
        End Select
    End Sub

    Private Sub DeleteFiscale_Click(sender As Object, e As EventArgs) Handles DeleteCassaButton.Click
        CancellaCassa()
    End Sub

    Private Sub AddTermica_Click(sender As Object, e As EventArgs) Handles AddTermicaButton.Click
        ImpostazioniTermica.Show()
    End Sub

    ''' <summary>
    ''' An empty key stops the configuration. A tipoPrinterTermica of 0 or less is reported as a
    ''' wrong key, so only a positive type opens ConfiguraTermica.
    ''' </summary>
    Private Sub ConfigTermica_Click(sender As Object, e As EventArgs) Handles ConfigTermicaButton.Click
        If key_termica = "" Then
            MessageBox.Show("Inserire la chiave Dortador")
        Else
            If tipoPrinterTermica > 0 Then
                ConfiguraTermica.Show()
            Else
                MessageBox.Show("Chiave errata")
            End If
        End If

    End Sub

    Private Sub DeleteTermica_Click(sender As Object, e As EventArgs) Handles DeleteTermicaButton.Click
        CancellaTermica()
    End Sub

    Private Sub AddDymo_Click(sender As Object, e As EventArgs) Handles AddDymoButton.Click
        ImpostazioniDymo.Show()
    End Sub

    ''' <summary>
    ''' This handler is shared by the ConfigDymo control and ConfigDymoButton, so both open the same
    ''' form.
    ''' </summary>
    Private Sub ConfigDymo_Click(sender As Object, e As EventArgs) Handles ConfigDymo.Click, ConfigDymoButton.Click
        ConfiguraDymo.Show()
    End Sub

    ''' <summary>
    ''' Both Dymo delete controls run the same CancellaDymo routine.
    ''' </summary>
    Private Sub DeleteDymo_Click(sender As Object, e As EventArgs) Handles DeleteDymo.Click, DeleteDymoButton.Click
        CancellaDymo()
    End Sub

    Private Sub AddPosButton_Click(sender As Object, e As EventArgs) Handles AddPosButton.Click
        ImpostazioniPOS.Show()
    End Sub

    Private Sub ConfigPosButton_Click(sender As Object, e As EventArgs) Handles ConfigPosButton.Click
        ConfiguraPos.Show()
    End Sub

    Private Sub DeletePosButton_Click(sender As Object, e As EventArgs) Handles DeletePosButton.Click
        CancellaPos()
    End Sub

    Private Sub AddZebraButton_Click(sender As Object, e As EventArgs) Handles AddZebraButton.Click
        ImpostazioniZebra.Show()
    End Sub

    Private Sub ConfigZebraButton_Click(sender As Object, e As EventArgs) Handles ConfigZebraButton.Click
        ConfiguraZebra.Show()
    End Sub

    Private Sub DeleteZebraButton_Click(sender As Object, e As EventArgs) Handles DeleteZebraButton.Click
        CancellaZebra()
    End Sub

End Class
