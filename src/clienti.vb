''' <summary>
''' Holds one contact record: whether it is a private person, a company or a public body, plus
''' address, phones with prefixes, e-mails, references by ID, shipping contact, registry details,
''' loyalty and user-area data, a list of SedeAlternativa objects and a list of group IDs. The
''' constructor delegates to inizializzaVuoto, which gives almost every field a known default, so a
''' new Cliente starts as an empty record rather than one full of Nothing. Most members are plain
''' properties over those fields. GetSedeAlternativa searches the alternate-site list by ID, and
''' getNomeRagioneCliente builds a display name and shortens it through the Left extension in
''' StringExtensions.
''' </summary>
Public Class Cliente
    ''' <summary>
    ''' Values meant for TipoCliente. In this class only TIPO_CLIENTE_AZIENDA is ever tested, by
    ''' getNomeRagioneCliente, and the default TipoCliente of -1 matches none of the three.
    ''' </summary>
    Public Const TIPO_CLIENTE_PRIVATO As Integer = 0
    Public Const TIPO_CLIENTE_AZIENDA As Integer = 1
    Public Const TIPO_CLIENTE_PUBBLICA_AMMINISTRAZIONE As Integer = 2

    ''' <summary>
    ''' Backs the read-only del property; it starts False and has no setter in this class.
    ''' </summary>
    Private privateDel As Boolean
    Private privateIDCliente As Integer
    Private privateIDUtenteCreazione As Integer
    Private privateTipoCliente As Integer
    Private privateRagioneSociale As String
    Private privateNome As String
    Private privateCognome As String
    Private privateIndirizzo As String
    Private Privatecivico As String
    Private Privatecap As String
    Private Privatecomune As String
    Private PrivateProvincia As String
    Private PrivateNazione As String
    Private PrivateTelefono1 As String
    Private PrivateTelefono2 As String
    Private PrivateCellulare As String
    Private PrivateEmail1 As String
    Private PrivateEmail2 As String
    Private PrivatePec As String
    Private PrivateUrl As String
    ''' <summary>
    ''' PrivatedataNascita, PrivatedataRegistrazione and PrivatedataInserimento are not touched by
    ''' inizializzaVuoto, so on a new instance they hold DateTime.MinValue.
    ''' </summary>
    Private PrivatedataNascita As DateTime
    Private PrivatedataRegistrazione As DateTime
    Private PrivatedataInserimento As DateTime
    Private Privatesesso As String
    Private Privatecf As String
    Private Privatepi As String
    Private PrivatePrefPiva As String
    Private PrivatePrefNazione As String
    Private PrivateNote As String
    ''' <summary>
    ''' Starts as an empty list created per instance in inizializzaVuoto, so two Cliente objects
    ''' never share the same default list.
    ''' </summary>
    Private privateSediAlternative As List(Of SedeAlternativa)

    Private PrivatePrefissoTelefono1 As String
    Private PrivatePrefissoTelefono2 As String
    Private PrivatePrefissoCellulare As String
    Private PrivateNickname As String
    Private PrivateFido As String
    Private privateIDListinoSconto As Integer
    Private privateIDModalitaPagamento As Integer
    Private privateIDGruppoScadenza As Integer
    Private privateIDConto As Integer

    Private privateIDIvaFornitore As Integer
    Private privateCodiceIvaFornitore As String
    Private privateIDContoFornitore As Integer
    Private privateIDModalitaPagamentoFornitore As Integer
    Private privateIDGruppoScadenzaFornitore As Integer
    Private privateIDRitenutaFornitore As Integer

    ''' <summary>
    ''' Single backing field for both Tipo and TipoContatto, so writing either property changes what
    ''' both return.
    ''' </summary>
    Private privateTipo As Integer


    Private privateUserArea As Boolean
    Private privateIDProfilouserArea As Integer
    Private PrivateBanca As String
    Private PrivateIban As String
    Private PrivateBicSwift As String
    Private privateCTerzi As Boolean
    Private privatePubblicaAmministrazione As Boolean
    Private privateIndicePA As String
    Private privateIDIva As Integer
    Private privateCodiceIva As String
    Private privateIDRitenuta As Integer

    Private privateFatturazioneElettronicaPrivati As Boolean
    Private privateCodicefattElettronicaPrivati As String

    Private privateLead As Boolean

    Private privateSpedizioneNome As String
    Private privateSpedizioneCognome As String
    Private privateSpedizioneTelefono As String
    Private privateSpedizioneEmail As String
    Private privateRegimeFiscale As String

    Private privateREAProvincia As String
    Private privateREANumero As String
    Private privateREACapitaleSociale As String
    Private privateREASocioUnico As String
    Private privateREALiquidazione As String


    Private privateTotPunti As Integer
    Private privateSplitPayment As Boolean

    ''' <summary>
    ''' These three fields are left out of inizializzaVuoto. The username and password are the only
    ''' string fields that start as Nothing instead of "", and the activation date starts at
    ''' DateTime.MinValue.
    ''' </summary>
    Private privateUserAreaUsername As String
    Private privateUserAreaPassword As String
    Private privateUserAreaDataAttivazione As DateTime

    Private privatecard As String
    Private privateScelta1 As Boolean
    Private privateScelta2 As Boolean
    Private privateCodiceBindComm As String
    Private privateinserimentoDaBindComm As Boolean

    Private privateVisibilita As Integer
    Private privateIDRagioneInserimento As Integer
    Private privateIDClienteStripe As String
    Private privateisAffiliato As Boolean

    ''' <summary>
    ''' Starts as an empty list of Integer; the gruppiContatti setter can replace it with any list,
    ''' including Nothing.
    ''' </summary>
    Private gruppiDiContatti As List(Of Integer)

    ''' <summary>
    ''' All starting values come from inizializzaVuoto, so a field added to the class only gets a
    ''' non-default start if a line for it is added there.
    ''' </summary>
    Public Sub New()

        inizializzaVuoto()
    End Sub

    ''' <summary>
    ''' Sets every field except the birth, registration and insertion dates and the user-area
    ''' username, password and activation date. A field missing from here keeps its type default:
    ''' Nothing for strings, 0 or False for numbers and flags, MinValue for dates.
    ''' </summary>
    Private Sub inizializzaVuoto()
        ' Integer ID fields start at -1, except IDProfilouserArea and IDRagioneInserimento, which
        ' start at 0. A check for an unset reference therefore has to use the matching sentinel
        ' for each field.
        privateIDCliente = -1
        privateDel = False
        privateIDUtenteCreazione = -1
        ' -1 equals none of the TIPO_CLIENTE_ constants, so an unclassified record is treated as a
        ' non-company by getNomeRagioneCliente.
        privateTipoCliente = -1
        privateRagioneSociale = ""
        privateNome = ""
        privateCognome = ""
        privateIndirizzo = ""
        Privatecivico = ""
        Privatecap = ""
        Privatecomune = ""
        PrivateProvincia = ""
        PrivateNazione = ""
        PrivateTelefono1 = ""
        PrivateTelefono2 = ""
        PrivateCellulare = ""
        PrivateEmail1 = ""
        PrivateEmail2 = ""
        PrivatePec = ""
        Privatesesso = ""
        Privatecf = ""
        Privatepi = ""
        ' The two country prefixes default to "IT" and the three phone prefixes below to "0039";
        ' these are among the few string fields that do not start empty.
        PrivatePrefPiva = "IT"
        PrivatePrefNazione = "IT"
        PrivateNote = ""
        PrivateUrl = ""

        privatecard = ""
        privateScelta1 = False
        privateScelta2 = False

        ' A fresh list is created here so that GetSedeAlternativa can iterate it right away
        ' without a null check.
        privateSediAlternative = New List(Of SedeAlternativa)

        PrivatePrefissoTelefono1 = "0039"
        PrivatePrefissoTelefono2 = "0039"
        PrivatePrefissoCellulare = "0039"
        PrivateNickname = ""
        PrivateFido = ""
        privateIDListinoSconto = -1
        privateIDModalitaPagamento = -1
        privateIDGruppoScadenza = -1
        privateIDConto = -1

        privateIDIvaFornitore = -1
        privateCodiceIvaFornitore = ""
        privateIDContoFornitore = -1
        privateIDModalitaPagamentoFornitore = -1
        privateIDGruppoScadenzaFornitore = -1
        privateIDRitenutaFornitore = -1

        privateTipo = -1
        privateUserArea = False
        ' One of the two integer ID fields that starts at 0 rather than -1.
        privateIDProfilouserArea = 0

        PrivateBanca = ""
        PrivateIban = ""
        PrivateBicSwift = ""
        privateCTerzi = False
        privateIDIva = -1
        privateCodiceIva = ""
        privateIDRitenuta = -1
        privatePubblicaAmministrazione = False
        privateIndicePA = ""

        privateFatturazioneElettronicaPrivati = False
        privateCodicefattElettronicaPrivati = ""

        privateLead = False
        privateSpedizioneNome = ""
        privateSpedizioneCognome = ""
        privateSpedizioneTelefono = ""
        privateSpedizioneEmail = ""

        ' Starts at "RF01" rather than empty, so a record that never sets this field still carries
        ' a non-empty regimeFiscale.
        privateRegimeFiscale = "RF01"
        privateREAProvincia = ""
        privateREANumero = ""
        privateREACapitaleSociale = ""
        privateREASocioUnico = ""
        privateREALiquidazione = ""

        privateTotPunti = 0
        privateSplitPayment = False

        privateCodiceBindComm = ""
        privateinserimentoDaBindComm = False

        ' The only integer field here that starts at 1; the others start at -1 or 0.
        privateVisibilita = 1
        privateIDRagioneInserimento = 0
        privateIDClienteStripe = ""
        privateisAffiliato = False

        ' Created per instance, like the alternate-site list above.
        gruppiDiContatti = New List(Of Integer)

    End Sub

    ''' <summary>
    ''' Read-only from outside and without a setter in this class, so after construction it returns
    ''' the -1 assigned by inizializzaVuoto.
    ''' </summary>
    Public ReadOnly Property IDCliente As Integer
        Get
            Return privateIDCliente
        End Get
    End Property

    ''' <summary>
    ''' Second name for the same value as IDCliente; both read privateIDCliente.
    ''' </summary>
    Public ReadOnly Property getID As Integer
        Get
            Return privateIDCliente
        End Get
    End Property

    ''' <summary>
    ''' Exposes privateDel without a setter; it reads False on a new instance.
    ''' </summary>
    Public ReadOnly Property del As Boolean
        Get
            Return privateDel
        End Get
    End Property

    Public ReadOnly Property IDUtenteCreazione As Integer
        Get
            Return privateIDUtenteCreazione
        End Get
    End Property

    Public Property TipoCliente As Integer
        Get
            Return privateTipoCliente
        End Get
        Set(ByVal value As Integer)
            privateTipoCliente = value
        End Set
    End Property

    Public Property RagioneSociale As String
        Get
            Return privateRagioneSociale
        End Get
        Set(ByVal value As String)
            privateRagioneSociale = value
        End Set
    End Property

    Public Property Nome As String
        Get
            Return privateNome
        End Get
        Set(ByVal value As String)
            privateNome = value
        End Set
    End Property

    Public Property Cognome As String
        Get
            Return privateCognome
        End Get
        Set(ByVal value As String)
            privateCognome = value
        End Set
    End Property

    Public Property indirizzo As String
        Get
            Return privateIndirizzo
        End Get
        Set(ByVal value As String)
            privateIndirizzo = value
        End Set
    End Property

    Public Property civico As String
        Get
            Return Privatecivico
        End Get
        Set(ByVal value As String)
            Privatecivico = value
        End Set
    End Property

    Public Property cap As String
        Get
            Return Privatecap
        End Get
        Set(ByVal value As String)
            Privatecap = value
        End Set
    End Property

    Public Property comune As String
        Get
            Return Privatecomune
        End Get
        Set(ByVal value As String)
            Privatecomune = value
        End Set
    End Property

    Public Property provincia As String
        Get
            Return PrivateProvincia
        End Get
        Set(ByVal value As String)
            PrivateProvincia = value
        End Set
    End Property

    Public Property nazione As String
        Get
            Return PrivateNazione
        End Get
        Set(ByVal value As String)
            PrivateNazione = value
        End Set
    End Property

    Public Property telefono1 As String
        Get
            Return PrivateTelefono1
        End Get
        Set(ByVal value As String)
            PrivateTelefono1 = value
        End Set
    End Property

    Public Property telefono2 As String
        Get
            Return PrivateTelefono2
        End Get
        Set(ByVal value As String)
            PrivateTelefono2 = value
        End Set
    End Property

    Public Property cellulare As String
        Get
            Return PrivateCellulare
        End Get
        Set(ByVal value As String)
            PrivateCellulare = value
        End Set
    End Property

    Public Property prefissoTelefono1 As String
        Get
            Return PrivatePrefissoTelefono1
        End Get
        Set(ByVal value As String)
            PrivatePrefissoTelefono1 = value
        End Set
    End Property

    Public Property prefissoTelefono2 As String
        Get
            Return PrivatePrefissoTelefono2
        End Get
        Set(ByVal value As String)
            PrivatePrefissoTelefono2 = value
        End Set
    End Property

    Public Property prefissoCellulare As String
        Get
            Return PrivatePrefissoCellulare
        End Get
        Set(ByVal value As String)
            PrivatePrefissoCellulare = value
        End Set
    End Property

    Public Property Nickname As String
        Get
            Return PrivateNickname
        End Get
        Set(ByVal value As String)
            PrivateNickname = value
        End Set
    End Property

    Public Property Fido As String
        Get
            Return PrivateFido
        End Get
        Set(ByVal value As String)
            PrivateFido = value
        End Set
    End Property

    Public Property email1 As String
        Get
            Return PrivateEmail1
        End Get
        Set(ByVal value As String)
            PrivateEmail1 = value
        End Set
    End Property

    Public Property email2 As String
        Get
            Return PrivateEmail2
        End Get
        Set(ByVal value As String)
            PrivateEmail2 = value
        End Set
    End Property

    Public Property pec As String
        Get
            Return PrivatePec
        End Get
        Set(ByVal value As String)
            PrivatePec = value
        End Set
    End Property

    Public Property url As String
        Get
            Return PrivateUrl
        End Get
        Set(ByVal value As String)
            PrivateUrl = value
        End Set
    End Property

    Public Property dataNascita As DateTime
        Get
            Return PrivatedataNascita
        End Get
        Set(ByVal value As DateTime)
            PrivatedataNascita = value
        End Set
    End Property

    Public Property dataRegistrazione As DateTime
        Get
            Return PrivatedataRegistrazione
        End Get
        Set(ByVal value As DateTime)
            PrivatedataRegistrazione = value
        End Set
    End Property

    ''' <summary>
    ''' Has no setter, and inizializzaVuoto does not assign the field, so a new instance returns
    ''' DateTime.MinValue.
    ''' </summary>
    Public ReadOnly Property dataInserimento As DateTime
        Get
            Return PrivatedataInserimento
        End Get
    End Property

    Public Property sesso As String
        Get
            Return Privatesesso
        End Get
        Set(ByVal value As String)
            Privatesesso = value
        End Set
    End Property

    Public Property codiceFiscale As String
        Get
            Return Privatecf
        End Get
        Set(ByVal value As String)
            Privatecf = value
        End Set
    End Property

    Public Property partitaIva As String
        Get
            Return Privatepi
        End Get
        Set(ByVal value As String)
            Privatepi = value
        End Set
    End Property

    Public Property prefissoPartitaIva As String
        Get
            Return PrivatePrefPiva
        End Get
        Set(ByVal value As String)
            PrivatePrefPiva = value
        End Set
    End Property

    Public Property prefissoNazione As String
        Get
            Return PrivatePrefNazione
        End Get
        Set(ByVal value As String)
            PrivatePrefNazione = value
        End Set
    End Property

    Public Property note As String
        Get
            Return PrivateNote
        End Get
        Set(ByVal value As String)
            PrivateNote = value
        End Set
    End Property


    Public Property IDListinoSconto As Integer
        Get
            Return privateIDListinoSconto
        End Get
        Set(ByVal value As Integer)
            privateIDListinoSconto = value
        End Set
    End Property


    Public Property IDModalitaPagamento As Integer
        Get
            Return privateIDModalitaPagamento
        End Get
        Set(ByVal value As Integer)
            privateIDModalitaPagamento = value
        End Set
    End Property


    Public Property IDIvaFornitore As Integer
        Get
            Return privateIDIvaFornitore
        End Get
        Set(ByVal value As Integer)
            privateIDIvaFornitore = value
        End Set
    End Property


    Public Property codiceIvaFornitore As String
        Get
            Return privateCodiceIvaFornitore
        End Get
        Set(ByVal value As String)
            privateCodiceIvaFornitore = value
        End Set
    End Property


    Public Property IDContoFornitore As Integer
        Get
            Return privateIDContoFornitore
        End Get
        Set(ByVal value As Integer)
            privateIDContoFornitore = value
        End Set
    End Property

    Public Property IDModalitaPagamentoFornitore As Integer
        Get
            Return privateIDModalitaPagamentoFornitore
        End Get
        Set(ByVal value As Integer)
            privateIDModalitaPagamentoFornitore = value
        End Set
    End Property

    Public Property IDGruppoScadenzaFornitore As Integer
        Get
            Return privateIDGruppoScadenzaFornitore
        End Get
        Set(ByVal value As Integer)
            privateIDGruppoScadenzaFornitore = value
        End Set
    End Property

    Public Property IDRitenutaFornitore As Integer
        Get
            Return privateIDRitenutaFornitore
        End Get
        Set(ByVal value As Integer)
            privateIDRitenutaFornitore = value
        End Set
    End Property

    Public Property userArea As Boolean
        Get
            Return privateUserArea
        End Get
        Set(ByVal value As Boolean)
            privateUserArea = value
        End Set
    End Property

    Public Property IDProfiloUserArea As Integer
        Get
            Return privateIDProfilouserArea
        End Get
        Set(ByVal value As Integer)
            privateIDProfilouserArea = value
        End Set
    End Property

    Public Property dataAttivazioneUserArea As DateTime
        Get
            Return privateUserAreaDataAttivazione
        End Get
        Set(ByVal value As DateTime)
            privateUserAreaDataAttivazione = value
        End Set
    End Property

    Public Property IDGruppoScadenza As Integer
        Get
            Return privateIDGruppoScadenza
        End Get
        Set(ByVal value As Integer)
            privateIDGruppoScadenza = value
        End Set
    End Property

    ''' <summary>
    ''' Reads through TipoContatto while its setter writes privateTipo directly; both routes reach
    ''' the same field, so Tipo and TipoContatto always agree.
    ''' </summary>
    Public Property Tipo As Integer
        Get
            Return TipoContatto
        End Get
        Set(ByVal value As Integer)
            privateTipo = value
        End Set
    End Property

    ''' <summary>
    ''' Default is -1 from inizializzaVuoto.
    ''' </summary>
    Public Property TipoContatto As Integer
        Get
            Return privateTipo
        End Get
        Set(ByVal value As Integer)
            privateTipo = value
        End Set
    End Property

    Public Property Banca As String
        Get
            Return PrivateBanca
        End Get
        Set(ByVal value As String)
            PrivateBanca = value
        End Set
    End Property

    Public Property Iban As String
        Get
            Return PrivateIban
        End Get
        Set(ByVal value As String)
            PrivateIban = value
        End Set
    End Property

    Public Property BicSwift As String
        Get
            Return PrivateBicSwift
        End Get
        Set(ByVal value As String)
            PrivateBicSwift = value
        End Set
    End Property

    Public Property ContoTerzi As Boolean
        Get
            Return privateCTerzi
        End Get
        Set(ByVal value As Boolean)
            privateCTerzi = value
        End Set
    End Property

    Public Property lead As Boolean
        Get
            Return privateLead
        End Get
        Set(ByVal value As Boolean)
            privateLead = value
        End Set
    End Property

    ''' <summary>
    ''' Read-only; after construction it returns -1, and this class offers no way to change it.
    ''' </summary>
    Public ReadOnly Property IDConto As Integer
        Get
            Return privateIDConto
        End Get
    End Property

    ''' <summary>
    ''' Read-only, like IDConto; starts at -1.
    ''' </summary>
    Public ReadOnly Property IDRitenuta As Integer
        Get
            Return privateIDRitenuta
        End Get
    End Property


    Public Property userAreaUsername As String
        Get
            Return privateUserAreaUsername
        End Get
        Set(ByVal value As String)
            privateUserAreaUsername = value
        End Set
    End Property

    Public Property userAreaPassword As String
        Get
            Return privateUserAreaPassword
        End Get
        Set(ByVal value As String)
            privateUserAreaPassword = value
        End Set
    End Property

    Public Property visibilita As Integer
        Get
            Return privateVisibilita
        End Get
        Set(ByVal value As Integer)
            privateVisibilita = value
        End Set
    End Property

    Public Property IDRagioneInserimento As Integer
        Get
            Return privateIDRagioneInserimento
        End Get
        Set(ByVal value As Integer)
            privateIDRagioneInserimento = value
        End Set
    End Property

    Public Property IDClienteStripe As String
        Get
            Return privateIDClienteStripe
        End Get
        Set(ByVal value As String)
            privateIDClienteStripe = value
        End Set
    End Property


    ''' <summary>
    ''' The setter stores whatever list it is given. Assigning Nothing makes GetSedeAlternativa
    ''' throw NullReferenceException when it iterates the list.
    ''' </summary>
    Public Property sediAlternative As List(Of SedeAlternativa)
        Get
            Return privateSediAlternative
        End Get
        Set(ByVal value As List(Of SedeAlternativa))
            privateSediAlternative = value
        End Set
    End Property

    ''' <summary>
    ''' Backed by privateIDIva, which starts at -1; the property name differs from the field name.
    ''' </summary>
    Public Property IDIvaPredefinita As Integer
        Get
            Return privateIDIva
        End Get
        Set(ByVal value As Integer)
            privateIDIva = value
        End Set
    End Property

    Public Property CodiceIvaPredefinita As String
        Get
            Return privateCodiceIva
        End Get
        Set(ByVal value As String)
            privateCodiceIva = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of TipoCliente: setting this flag does not change TipoCliente, and setting
    ''' TipoCliente to TIPO_CLIENTE_PUBBLICA_AMMINISTRAZIONE does not set this flag.
    ''' </summary>
    Public Property pubblicaAmministrazione As Boolean
        Get
            Return privatePubblicaAmministrazione
        End Get
        Set(ByVal value As Boolean)
            privatePubblicaAmministrazione = value
        End Set
    End Property

    Public Property indicePA As String
        Get
            Return privateIndicePA
        End Get
        Set(ByVal value As String)
            privateIndicePA = value
        End Set
    End Property


    Public Property fatturazioneElettronicaPrivati As Boolean
        Get
            Return privateFatturazioneElettronicaPrivati
        End Get
        Set(ByVal value As Boolean)
            privateFatturazioneElettronicaPrivati = value
        End Set
    End Property

    Public Property codicefatturazioneElettronicaPrivati As String
        Get
            Return privateCodicefattElettronicaPrivati
        End Get
        Set(ByVal value As String)
            privateCodicefattElettronicaPrivati = value
        End Set
    End Property

    Public Property splitPayment As Boolean
        Get
            Return privateSplitPayment
        End Get
        Set(ByVal value As Boolean)
            privateSplitPayment = value
        End Set
    End Property

    Public Property SpedizioneNome As String
        Get
            Return privateSpedizioneNome
        End Get
        Set(ByVal value As String)
            privateSpedizioneNome = value
        End Set
    End Property

    Public Property SpedizioneCognome As String
        Get
            Return privateSpedizioneCognome
        End Get
        Set(ByVal value As String)
            privateSpedizioneCognome = value
        End Set
    End Property

    Public Property SpedizioneTelefono As String
        Get
            Return privateSpedizioneTelefono
        End Get
        Set(ByVal value As String)
            privateSpedizioneTelefono = value
        End Set
    End Property

    Public Property SpedizioneEmail As String
        Get
            Return privateSpedizioneEmail
        End Get
        Set(ByVal value As String)
            privateSpedizioneEmail = value
        End Set
    End Property

    ''' <summary>
    ''' A read-write property despite the get prefix, as are the other get-named members below; it
    ''' starts at 0.
    ''' </summary>
    Public Property getTotPunti As Integer
        Get
            Return privateTotPunti
        End Get
        Set(ByVal value As Integer)
            privateTotPunti = value
        End Set
    End Property

    Public Property getCard As String
        Get
            Return privatecard
        End Get
        Set(ByVal value As String)
            privatecard = value
        End Set
    End Property

    Public Property getScelta1 As Boolean
        Get
            Return privateScelta1
        End Get
        Set(ByVal value As Boolean)
            privateScelta1 = value
        End Set
    End Property

    Public Property getScelta2 As Boolean
        Get
            Return privateScelta2
        End Get
        Set(ByVal value As Boolean)
            privateScelta2 = value
        End Set
    End Property


    Public Property getCodiceBindCommerce As String
        Get
            Return privateCodiceBindComm
        End Get
        Set(ByVal value As String)
            privateCodiceBindComm = value
        End Set
    End Property

    Public Property getInseritoDaBindCommerce As Boolean
        Get
            Return privateinserimentoDaBindComm
        End Get
        Set(ByVal value As Boolean)
            privateinserimentoDaBindComm = value
        End Set
    End Property

    ''' <summary>
    ''' Does a linear scan of sediAlternative and returns the first entry whose IDSede equals
    ''' id_sede, or Nothing when none matches. With duplicate IDs, the earlier entry in the list
    ''' wins. For example, with sites whose IDs are 4, 7 and 7, asking for 7 returns the second item
    ''' and asking for 9 returns Nothing.
    ''' </summary>
    Public Function GetSedeAlternativa(id_sede As Integer) As SedeAlternativa
        ' Goes through the property rather than the field, so a list assigned through the setter
        ' is the one searched.
        For Each sede As SedeAlternativa In sediAlternative
            If sede.IDSede = id_sede Then
                Return sede
            End If
        Next
        Return Nothing
    End Function

    Public Property regimeFiscale As String
        Get
            Return privateRegimeFiscale
        End Get
        Set(ByVal value As String)
            privateRegimeFiscale = value
        End Set
    End Property


    Public Property REAProvincia As String
        Get
            Return privateREAProvincia
        End Get
        Set(ByVal value As String)
            privateREAProvincia = value
        End Set
    End Property


    Public Property REANumero As String
        Get
            Return privateREANumero
        End Get
        Set(ByVal value As String)
            privateREANumero = value
        End Set
    End Property


    Public Property REACapitaleSociale As String
        Get
            Return privateREACapitaleSociale
        End Get
        Set(ByVal value As String)
            privateREACapitaleSociale = value
        End Set
    End Property


    Public Property REASocioUnico As String
        Get
            Return privateREASocioUnico
        End Get
        Set(ByVal value As String)
            privateREASocioUnico = value
        End Set
    End Property


    Public Property REALiquidazione As String
        Get
            Return privateREALiquidazione
        End Get
        Set(ByVal value As String)
            privateREALiquidazione = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored list itself, so callers that add or remove IDs change this record's list
    ''' directly.
    ''' </summary>
    Public Property gruppiContatti As List(Of Integer)
        Get
            Return gruppiDiContatti
        End Get
        Set(ByVal value As List(Of Integer))
            gruppiDiContatti = value
        End Set
    End Property

    ''' <summary>
    ''' Builds a display name and optionally caps its length. maxLength 0 or less, including the
    ''' default -1, means no limit. A positive maxLength returns the name unchanged when it fits;
    ''' otherwise the name is cut and "..." is appended, so the result is exactly maxLength
    ''' characters whenever maxLength is 3 or more.
    ''' </summary>
    Public Function getNomeRagioneCliente(Optional maxLength As Integer = -1) As String
        Dim ris As String = ""
        ' Only TIPO_CLIENTE_AZIENDA selects RagioneSociale. Every other value, including
        ' TIPO_CLIENTE_PUBBLICA_AMMINISTRAZIONE and the default -1, falls into the
        ' name-and-surname branch.
        If TipoCliente = TIPO_CLIENTE_AZIENDA Then
            ris = RagioneSociale
        Else
            ' The & operator treats Nothing as "", so this branch never yields Nothing; on a fresh
            ' record with empty names it yields a single space.
            ris = Nome & " " & Cognome
        End If
        ' Reached with the default -1, this returns the full name without touching its Length.
        If maxLength <= 0 Then
            Return ris
        Else
            ' If RagioneSociale was set to Nothing, ris is Nothing here and reading Length throws
            ' NullReferenceException; the "" default from inizializzaVuoto avoids that.
            If ris.Length <= maxLength Then
                Return ris
            Else
                ' Keeps maxLength - 3 characters so that the three dots fill the rest. For a
                ' 25-character name and maxLength 10, Left keeps the first 7 characters and the
                ' result is 7 + 3 = 10. For maxLength 3, Left(ris, 0) gives "" and the result is
                ' just "...".
                Return StringExtensions.Left(ris, maxLength - 3) & "..."
            End If
        End If
    End Function
End Class

''' <summary>
''' Record for one extra address of a Cliente, linked to it through IDCliente and looked up by
''' IDSede in Cliente.GetSedeAlternativa. It has only the full constructor and no parameterless one.
''' </summary>
Public Class SedeAlternativa
    Private ID_ As Integer
    Private IDCliente_ As Integer
    Private etichetta_ As String
    Private contatto_ As String
    Private indirizzo_ As String
    Private civico_ As String
    Private cap_ As String
    Private comune_ As String
    Private provincia_ As String
    Private nazione_ As String

    Private spedizioneNome_ As String
    Private spedizioneCognome_ As String
    Private spedizioneTelefono_ As String
    Private spedizioneEmail_ As String

    ''' <summary>
    ''' Copies every argument into its field as given, with no defaults or checks, so any Nothing
    ''' passed in stays Nothing in the matching property.
    ''' </summary>
    Public Sub New(IDSede As Integer, IDCliente As Integer, etichetta As String,
                   contatto As String, indirizzo As String, civico As String,
                   cap As String, comune As String, provincia As String,
                   nazione As String, spedizioneNome As String,
                   spedizioneCognome As String, spedizioneTelefono As String,
                   spedizioneEmail As String)
        ID_ = IDSede
        IDCliente_ = IDCliente
        etichetta_ = etichetta
        contatto_ = contatto
        indirizzo_ = indirizzo
        civico_ = civico
        cap_ = cap
        comune_ = comune
        provincia_ = provincia
        nazione_ = nazione
        spedizioneNome_ = spedizioneNome
        spedizioneCognome_ = spedizioneCognome
        spedizioneTelefono_ = spedizioneTelefono
        spedizioneEmail_ = spedizioneEmail
    End Sub

    ''' <summary>
    ''' The key that GetSedeAlternativa compares; changing it after the object is in a Cliente's
    ''' list changes which ID finds it.
    ''' </summary>
    Public Property IDSede As Integer
        Get
            Return ID_
        End Get
        Set(ByVal value As Integer)
            ID_ = value
        End Set
    End Property

    Public Property IDCliente As Integer
        Get
            Return IDCliente_
        End Get
        Set(ByVal value As Integer)
            IDCliente_ = value
        End Set
    End Property

    Public Property etichetta As String
        Get
            Return etichetta_
        End Get
        Set(ByVal value As String)
            etichetta_ = value
        End Set
    End Property

    Public Property contatto As String
        Get
            Return contatto_
        End Get
        Set(ByVal value As String)
            contatto_ = value
        End Set
    End Property

    Public Property indirizzo As String
        Get
            Return indirizzo_
        End Get
        Set(ByVal value As String)
            indirizzo_ = value
        End Set
    End Property

    Public Property civico As String
        Get
            Return civico_
        End Get
        Set(ByVal value As String)
            civico_ = value
        End Set
    End Property

    Public Property cap As String
        Get
            Return cap_
        End Get
        Set(ByVal value As String)
            cap_ = value
        End Set
    End Property

    Public Property provincia As String
        Get
            Return provincia_
        End Get
        Set(ByVal value As String)
            provincia_ = value
        End Set
    End Property

    Public Property comune As String
        Get
            Return comune_
        End Get
        Set(ByVal value As String)
            comune_ = value
        End Set
    End Property

    Public Property nazione As String
        Get
            Return nazione_
        End Get
        Set(ByVal value As String)
            nazione_ = value
        End Set
    End Property

    Public Property spedizioneNome As String
        Get
            Return spedizioneNome_
        End Get
        Set(ByVal value As String)
            spedizioneNome_ = value
        End Set
    End Property

    Public Property spedizioneCognome As String
        Get
            Return spedizioneCognome_
        End Get
        Set(ByVal value As String)
            spedizioneCognome_ = value
        End Set
    End Property

    Public Property spedizioneTelefono As String
        Get
            Return spedizioneTelefono_
        End Get
        Set(ByVal value As String)
            spedizioneTelefono_ = value
        End Set
    End Property

    Public Property spedizioneEmail As String
        Get
            Return spedizioneEmail_
        End Get
        Set(ByVal value As String)
            spedizioneEmail_ = value
        End Set
    End Property
End Class

''' <summary>
''' Holds the Left helper that getNomeRagioneCliente uses to truncate display names.
''' </summary>
Module StringExtensions
    ''' <summary>
    ''' The Extension attribute lets any String call this as value.Left(n); getNomeRagioneCliente
    ''' instead calls it through the module name.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Function Left(ByVal value As String, ByVal maxLength As Integer) As String
        ' Nothing comes back as Nothing and "" as "", before any Length or Substring call that
        ' would fail on Nothing.
        If String.IsNullOrEmpty(value) Then
            Return value
        End If

        ' Treats a negative length as positive, so Left("abcdef", -2) returns "ab". Math.Abs
        ' throws OverflowException for Integer.MinValue, which has no positive counterpart.
        maxLength = Math.Abs(maxLength)

        'Make the string no longer than the max length
        Return If(value.Length <= maxLength, value, value.Substring(0, maxLength))
    End Function
End Module
