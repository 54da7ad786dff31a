''' <summary>
''' Program-wide mutable state, shared through public module fields: paths, client configuration
''' keys, and settings for the register, thermal, Dymo, POS and Zebra devices. It also holds
''' constants for register types and communication modes. Most fields start as empty strings or
''' zero.
''' </summary>
Public Module variabili

    Public current_version As String = ""
    Public update_version As String = "1.0.0"

    ' Percorsi
    Public percorsoFileIni As String = ""
    ''' <summary>
    ''' Folder where scriviLog writes its daily log and error files.
    ''' </summary>
    Public percTmp As String = Application.CommonAppDataPath

    ' File Config Client
    Public server As String = ""
    Public porta As String = ""
    Public key_cassa As String = ""
    Public key_termica As String = ""
    Public key_dymo As String = ""
    Public key_pos As String = ""
    Public key_zebra As String = ""

    Public LogIni As Boolean = False

    'Acceso File Ini
    Public IDAccesso As Integer = 0
    Public nomeCassa As String = ""
    ''' <summary>
    ''' Starts at 0, which is TipoCassa.NONDEFINITO, until a register type is set.
    ''' </summary>
    Public tipoCassa As TipoCassa = 0
    Public tipoComunicazioneCassa As Integer = 0
    Public protocollo_cassa As String = ""
    Public idAccessoTermica As Integer = 0
    Public nomeTermica As String = ""
    Public tipoPrinterTermica As Integer = 0
    Public idDeviceTermica As String = ""
    Public ipTermica As String = ""
    Public portTermica As String = ""
    ''' <summary>
    ''' Unlike its neighbours, this field has no initializer, so it starts as Nothing rather than an
    ''' empty string.
    ''' </summary>
    Public dymo_printer_name As String
    Public idAccessoDymo As Integer = 0
    Public nomeDymo As String = ""
    Public tipoPrinterDymo As Integer = 0
    Public idDeviceDymo As String = ""
    Public tipoTerminalPos As Integer = 0
    Public idAccessoPos As Integer = 0
    Public nomePos As String = ""
    Public ipPos As String = ""
    Public portPos As String = ""
    Public idAccessoZebra As Integer = 0
    Public nomeZebra As String = ""
    Public tipoPrinterZebra As Integer = 0
    Public tipoComunicazioneZebra As Integer = 0
    Public ipZebra As String = ""
    Public portZebra As String = ""
    Public usbaddressZebra As String = ""


    Public ipCassaEpson As String = ""
    Public protocolloEpson As Boolean = False
    Public ipCassaDitron As String = ""
    Public ipCassaRCH As String = ""

    ''' <summary>
    ''' The code 4 is skipped. TipoCassa takes its values from these constants.
    ''' </summary>
    Public Const CASSA_OLIVETTI As Integer = 1
    Public Const CASSA_DITRON As Integer = 2
    Public Const CASSA_WPOS As Integer = 3
    Public Const CASSA_EPSON As Integer = 5
    Public Const CASSA_RCH As Integer = 6

    ''' <summary>
    ''' Ditron and RCH both use 0 and 1 for their modes, so a mode value means something only
    ''' together with the register type.
    ''' </summary>
    Public Const COMUNICAZIONE_DITRON_WINECRCOM As Integer = 0
    Public Const COMUNICAZIONE_DITRON_API As Integer = 1

    Public Const COMUNICAZIONE_RCH_MULTIDRIVER_SERVER As Integer = 0
    Public Const COMUNICAZIONE_RCH_API As Integer = 1

    ''' <summary>
    ''' USB is 2 and TCP is 1. The default of 0 for tipoComunicazioneZebra matches neither mode.
    ''' </summary>
    Public Const COMUNICAZIONE_ZEBRA_USB As Integer = 2
    Public Const COMUNICAZIONE_ZEBRA_TCP As Integer = 1

    'Olivetti
    Public olivettiPath As String = ""
    Public olivettiNomeFile As String = ""

    Public olivettiPathRis As String = ""
    Public olivettiNomeFileRis As String = ""

    'Ditron
    Public ditronPath As String = ""
    Public ditronNomeFile As String = ""

    Public ditronPathRis As String = ""
    Public ditronNomeFileRis As String = ""

    'RCH
    Public RCHPath As String = ""
    Public RCHNomeFile As String = ""

    Public RCHPathRis As String = ""
    Public RCHNomeFileRis As String = ""

    'Wpos
    Public wposPath As String = ""
    Public wposPathRis As String = ""

    Public wposCom As String = ""
    Public wposKey As String = ""
    Public wposFileRis As String = ""

End Module

Namespace Casse
''' <summary>
''' The same codes as the CASSA_* constants, with 0 for a register not assigned yet. It stands in
''' its own namespace so that the variable variabili.tipoCassa, typed with it, keeps its name.
''' </summary>
Public Enum TipoCassa
    NONDEFINITO = 0
    OLIVETTI = CASSA_OLIVETTI
    DITRON = CASSA_DITRON
    WPOS = CASSA_WPOS
    EPSON = CASSA_EPSON
    RCH = CASSA_RCH
End Enum
End Namespace
