' The cash registers driven by files, with the file-driver stand-in.
<TestFixture, NonParallelizable>
Public Class Casse
    ''' <summary>
    ''' Set by Configura only once the dialog has been saved, so it stays Nothing in a test that
    ''' fails before that point.
    ''' </summary>
    Private _driver As DriverFile

    <TearDown>
    Public Sub Chiudi()
        ' Stops the driver after each test so it does not keep acting on this test's settings.ini
        ' and folders during the next one; the Nothing check covers a test that failed before
        ' Configura created it.
        If _driver IsNot Nothing Then _driver.Stop()
    End Sub

    ''' <summary>
    ''' Creates a folder under the working folder and returns it with a trailing "/", so callers can
    ''' append a file name directly: "olivetti1001" gives Cartella/olivetti1001/, and cartella &amp;
    ''' "scontrino.txt" is then a full path. Directory.CreateDirectory does nothing if the folder
    ''' already exists.
    ''' </summary>
    Private Shared Function NuovaCartella(nome As String) As String
        Dim c As String = Path.Combine(Programma.Cartella, nome)
        Directory.CreateDirectory(c)
        Return c & "/"
    End Function

    ''' <summary>Logs the register in, opens its settings dialog from Config, fills it and saves.</summary>
    Private Sub Configura(chiave As String, dialogo As Type, campi As Dictionary(Of String, String))
        ' Impostazioni writes [General] first, so "key=..." lands in [General] and the register
        ' name goes in [Interfaccia].
        Impostazioni("key=" & chiave, "[Interfaccia]", "nomecassa=Cassa")
        ' The shared variable outlives each run, so it is reset here; otherwise the wait below
        ' could be satisfied by the previous test's login.
        variabili.tipoCassa = TipoCassa.NONDEFINITO ' as in a new process
        Avvia()
        ' Waits until the login has finished and has set the register type.
        Attendi(Function() Finestra.refresha_cassa AndAlso variabili.tipoCassa <> TipoCassa.NONDEFINITO, "the login")
        Ui(Sub() Finestra.ConfigCassaButton.PerformClick())
        Dim f As Form = Modulo(dialogo)
        ' Each dictionary key is a control name searched at any depth. Single() throws if the name
        ' is missing or matches more than one control. Ui runs synchronously on the UI thread, so
        ' each field is set before the next one.
        For Each c In campi
            Ui(Sub()
                   Dim controllo As Control = f.Controls.Find(c.Key, True).Single()
                   If TypeOf controllo Is ComboBox Then CType(controllo, ComboBox).SelectedItem = c.Value Else controllo.Text = c.Value
               End Sub)
        Next
        ' Clic does not wait for the Save handler, so a message box shown by that handler cannot
        ' block the test.
        Clic(CType(f.Controls.Find("btnSalva", True).Single(), Button))
        Attendi(Function() Ui(Function() f.IsDisposed), "the dialog to close")
        ' The driver is created only after Save has written settings.ini with the paths from the
        ' dialog.
        _driver = New DriverFile(Path.Combine(Programma.Cartella, "settings.ini"))
        _driver.Start()
    End Sub

    ''' <summary>
    ''' Polls the recorded salvaRisultatoScontrino calls for one whose argument 1 is this document
    ''' id, takes the newest, and returns argument 2, the reported receipt number.
    ''' </summary>
    Private Shared Function Risultato(idDocumento As Integer) As String
        Dim r As Newtonsoft.Json.Linq.JArray = Nothing
        Attendi(Function()
                    r = Hub.Chiamate("salvaRisultatoScontrino").LastOrDefault(Function(x) CInt(x(1)) = idDocumento)
                    Return r IsNot Nothing
                End Function, "salvaRisultatoScontrino for " & idDocumento)
        Return r(2).ToString()
    End Function

    <TestCase("K-CASSA", "Olivetti", GetType(ImpostazioniOlivetti), "1001", "0001", "0002", "scontrino.txt", "esito.txt")>
    <TestCase("K-CASSA", "Olivetti", GetType(ImpostazioniOlivetti), "1101", "0001", "0002", "", "")>
    <TestCase("K-DITRON", "Ditron", GetType(ImpostazioniDitron), "2001", "0012-0001", "0012-0002", "scontrino.txt", "esito.txt")>
    <TestCase("K-DITRON", "Ditron", GetType(ImpostazioniDitron), "2101", "0012-0001", "0012-0002", "", "esito.txt")>
    <TestCase("K-RCH", "RCH", GetType(ImpostazioniRCH), "3001", "0012-0001", "0012-0002", "scontrino.txt", "")>
    <TestCase("K-WPOS", "WPOS", GetType(ImpostazioniWPOS), "4001", "0001", "0002", "", "")>
    Public Sub ReceiptFileIsPrintedAndItsNumberReported(chiave As String, sezione As String, dialogo As Type, id As Integer, primo As String, secondo As String, nomeFile As String, nomeFileRis As String)
        ' Each case gets its own pair of folders, for example olivetti1001/ and olivetti1001-ris/,
        ' so cases sharing a register do not read each other's files.
        Dim cartella As String = NuovaCartella(sezione.ToLower() & id), esiti As String = NuovaCartella(sezione.ToLower() & id & "-ris")
        Dim campi As New Dictionary(Of String, String) From {{"labPercorso", cartella}}
        ' WPOS gets a key and a COM port and no result folder. RCH gets no result file name, and
        ' its name is checked below as scontrino.OK. The other registers get both a result folder
        ' and a result file name.
        Select Case sezione
            Case "WPOS" : campi.Add("txtChiaveWpos", "WK-123") : campi.Add("dropCom", "2")
            Case "RCH" : campi.Add("txtNomeFile", nomeFile) : campi.Add("labPercorsoRis", esiti)
            Case Else : campi.Add("txtNomeFile", nomeFile) : campi.Add("labPercorsoRis", esiti) : campi.Add("txtNomeFileRis", nomeFileRis)
        End Select
        Configura(chiave, dialogo, campi)
        Assert.That(Ini(sezione, "path"), Iz.EqualTo(cartella))
        If sezione = "WPOS" Then
            ' The two values are concatenated, so "WK-123" & "2" must give "WK-1232".
            Assert.That(Ini("WPOS", "chiaveWpos") & Ini("WPOS", "com"), Iz.EqualTo("WK-1232"))
        Else
            Assert.That(Ini(sezione, "pathRis"), Iz.EqualTo(esiti))
        End If
        If sezione = "RCH" Then Assert.That(Ini("RCH", "nomefileRis"), Iz.EqualTo("scontrino.OK"))

        ' Two sale lines and a closing line, separated by LF and ending with a trailing LF.
        Dim scontrino As String = "VEND REP=1, PREZZO=15.25, DES='Maglia blu'" & vbLf & "VEND REP=1, PREZZO=12.20, DES='Cappello'" & vbLf & "CHIUS T=1" & vbLf
        Hub.Invia("printScontrino", chiave, scontrino, id)
        ' The second receipt, sent with id + 1, must report the next number, for example 0012-0001
        ' and then 0012-0002 for Ditron.
        Assert.That(Risultato(id), Iz.EqualTo(primo))
        Hub.Invia("printScontrino", chiave, scontrino, id + 1)
        Assert.That(Risultato(id + 1), Iz.EqualTo(secondo))
        ' The driver must have counted exactly two receipts under this register's section.
        Assert.That(_driver.Contatori(sezione), Iz.EqualTo(2))
    End Sub

    <Test>
    Public Sub DitronResultFolderWithoutTrailingSeparatorIsRead()
        ' The result folder is given without its trailing "/", and the result must still be found.
        Configura("K-DITRON", GetType(ImpostazioniDitron), New Dictionary(Of String, String) From {
                  {"labPercorso", NuovaCartella("ditron-2")}, {"txtNomeFile", "scontrino.txt"}, {"labPercorsoRis", NuovaCartella("ditron-2-ris").TrimEnd("/"c)}, {"txtNomeFileRis", "esito.txt"}})
        Hub.Invia("printScontrino", "K-DITRON", "VEND REP=1, PREZZO=1.00, DES='X'" & vbLf & "CHIUS T=1" & vbLf, 2201)
        Assert.That(Risultato(2201), Iz.EqualTo("0012-0001"))
    End Sub

    <TestCase("K-CASSA", GetType(ImpostazioniOlivetti), 5101, "esito.txt", "NUMERO SCONTRINO: 0042" & vbCrLf, "0042")>
    <TestCase("K-RCH", GetType(ImpostazioniRCH), 5102, "scontrino.OK", "NUM=0042;ZREP=12;", "0012-0042")>
    Public Sub HalfWrittenResultFileIsReportedOnceComplete(chiave As String, dialogo As Type, id As Integer, nomeFileRis As String, esito As String, numero As String)
        ' Folders are named after the dialog type, for example ImpostazioniOlivetti-meta/.
        Dim cartella As String = NuovaCartella(dialogo.Name & "-meta"), esiti As String = NuovaCartella(dialogo.Name & "-meta-ris")
        Dim campi As New Dictionary(Of String, String) From {{"labPercorso", cartella}, {"txtNomeFile", "scontrino.txt"}, {"labPercorsoRis", esiti}}
        ' Only the Olivetti dialog takes a result file name; RCH's result file is scontrino.OK.
        If dialogo Is GetType(ImpostazioniOlivetti) Then campi.Add("txtNomeFileRis", nomeFileRis)
        Configura(chiave, dialogo, campi)
        ' The driver is stopped and given a second to finish its last round, so that the result
        ' file below is written only by the test.
        _driver.Stop() ' the test writes the result file itself, once the driver's last round is over
        Threading.Thread.Sleep(1000)
        Hub.Invia("printScontrino", chiave, "VEND 1" & vbLf & "CHIUS" & vbLf, id)
        Attendi(Function() File.Exists(cartella & "scontrino.txt"), "the receipt file")
        ' Writes only the first four characters ("NUME" or "NUM="), a half-written result file.
        File.WriteAllText(esiti & nomeFileRis, esito.Substring(0, 4))
        ' The half file stays in place for 1.5 s, and no number may be taken from it.
        Threading.Thread.Sleep(1500)
        File.Delete(esiti & nomeFileRis) ' then written anew in one write, as the drivers do
        File.WriteAllText(esiti & nomeFileRis, esito)
        ' Olivetti reports the number as written ("0042"). For RCH the expected value joins
        ' ZREP=12, padded to "0012", with NUM=0042, giving "0012-0042".
        Assert.That(Risultato(id), Iz.EqualTo(numero))
    End Sub

    <Test>
    Public Sub DitronReceiptWithoutDocumentIsPrintedAndNotReported()
        ' Receipt file name without an extension.
        Configura("K-DITRON", GetType(ImpostazioniDitron), New Dictionary(Of String, String) From {
                  {"labPercorso", NuovaCartella("ditron-1")}, {"txtNomeFile", "scontrino"}, {"labPercorsoRis", NuovaCartella("ditron-1-ris")}, {"txtNomeFileRis", "esito.txt"}})
        ' Document id -1 is sent with the receipt.
        Hub.Invia("printScontrino", "K-DITRON", "VEND REP=1, PREZZO=1.00, DES='X'" & vbLf & "CHIUS T=1" & vbLf, -1)
        ' Waits until the driver has received a Ditron receipt.
        Attendi(Function() _driver.Contatori.ContainsKey("Ditron"), "the receipt")
        Threading.Thread.Sleep(3000)
        ' After three more seconds, no result may have been reported for id -1.
        Assert.That(Hub.Chiamate("salvaRisultatoScontrino").Where(Function(x) CInt(x(1)) = -1), Iz.Empty)
    End Sub

    <Test>
    Public Sub MissingReceiptFolderShowsTheMessageAndTheProgramGoesOn()
        ' The receipt folder "manca" is never created.
        Configura("K-CASSA", GetType(ImpostazioniOlivetti), New Dictionary(Of String, String) From {
                  {"labPercorso", Path.Combine(Programma.Cartella, "manca") & "/"}, {"txtNomeFile", "scontrino.txt"},
                  {"labPercorsoRis", NuovaCartella("oli-ris")}, {"txtNomeFileRis", "esito.txt"}})
        Hub.Invia("printScontrino", "K-CASSA", "VEND 1" & vbLf & "CHIUS" & vbLf, 5001)
        ' Messaggio answers the box with OK and returns its text.
        Assert.That(Messaggio(), Does.StartWith("ATTENZIONE - Directory"))
        ' After the error the program must still handle a refreshCassa from the hub and its forced
        ' timer tick, which shows up as its own refreshCassa call.
        Hub.Invia("refreshCassa", "K-CASSA", 0)
        Scatta(Finestra.TimerCassa)
        Attendi(Function() Hub.Chiamate("refreshCassa").Count > 0, "the program to go on")
    End Sub
End Class
