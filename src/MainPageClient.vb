' Holds the shared state of a Windows Forms window and releases it when the form is disposed. The
' fields cover file system watchers, five SignalR hub connections and five hub proxies, Boolean
' refresh flags, per-device error strings, zero-length byte buffers, Dymo SDK label objects, HTTP
' clients and last-document counters. The constructor sets up the form's components. Dispose frees
' the component container before handing off to the base form. Other members of the class read and
' write these public fields directly, so every value here is shared across the whole form.
Imports System.Data.Common
Imports System.Data.OleDb
Imports DymoSDK
Imports ESCPOS_NET
Imports ESCPOS_NET.Emitters
Imports System.Data.SqlClient
Imports DymoSDK.Implementations
Imports System.Net.Http
Imports System.Net
Imports System.Net.Http.Headers
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class MainPageClient
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents DeleteZebraButton As Button
    Friend WithEvents TimerZebra As System.Windows.Forms.Timer
    Friend WithEvents LabelNomeZebra As Label

    Public watcher As FileSystemWatcher
    Public watcher_ultimoscontrino As FileSystemWatcher
    ''' <summary>
    ''' Declared as Object even though it is initialised with a file-name string, so anything that
    ''' uses it as text gets no compile-time type check.
    ''' </summary>
    Public nomeFileUltimoScontrinoDitron As Object = "ultimoscontrino.txt"
    Public nomefile1 As String = ""
    ''' <summary>
    ''' Perclabel and percJson start from the same common application data path; app_path below is
    ''' that path with a trailing backslash added.
    ''' </summary>
    Public Perclabel As String = System.Windows.Forms.Application.CommonAppDataPath
    Public percJson As String = System.Windows.Forms.Application.CommonAppDataPath
    ''' <summary>
    ''' These are distinct codes, not combinable bit flags: bold (1) Or double height (8) gives 9,
    ''' while bold plus double height has its own value, 2.
    ''' </summary>
    Public Const FORMATO_SCONTRINO_CARATTERE_STANDARD As Integer = 0
    Public Const FORMATO_SCONTRINO_CARATTERE_BOLD As Integer = 1
    Public Const FORMATO_SCONTRINO_CARATTERE_ALT_DOPPIA As Integer = 8
    Public Const FORMATO_SCONTRINO_CARATTERE_BOLD_ALT_DOPPIA As Integer = 2
    Public aText As String = ""
    Public myDelegate As scriviLabel
    Public connectionCassa As Microsoft.AspNet.SignalR.Client.HubConnection
    Public connectionTermica As Microsoft.AspNet.SignalR.Client.HubConnection
    Public connectionDymo As Microsoft.AspNet.SignalR.Client.HubConnection
    Public connectionPos As Microsoft.AspNet.SignalR.Client.HubConnection
    Public connectionZebra As Microsoft.AspNet.SignalR.Client.HubConnection
    Public myHubCassa As Microsoft.AspNet.SignalR.Client.IHubProxy
    Public myHubTermica As Microsoft.AspNet.SignalR.Client.IHubProxy
    Public myHubDymo As Microsoft.AspNet.SignalR.Client.IHubProxy
    Public myHubPos As Microsoft.AspNet.SignalR.Client.IHubProxy
    Public myHubZebra As Microsoft.AspNet.SignalR.Client.IHubProxy
    Public uscita As Boolean = False
    Public refresha_cassa As Boolean = False
    Public refresha_termica As Boolean = False
    Public refresha_dymo As Boolean = False
    Public refresha_pos As Boolean = False
    Public refresha_zebra As Boolean = False
    Public refresha_interfaccia As Boolean = False
    Public primoAvvio As Boolean = True
    Public printer_settings As ImmediateNetworkPrinterSettings
    Public e As ESCPOS_NET.Emitters.EPSON
    Public serial_printer As ESCPOS_NET.SerialPrinter
    Public totale_lordo_scontrino As Double = 0
    Public prezzo_finale_riga As Double = 0
    Public prezzo_riga As Double = 0
    Public valore_sconto As Double
    ''' <summary>
    ''' Every byte buffer starts as a zero-length array rather than Nothing, so reading Length (0)
    ''' or copying from it before it is filled does not throw.
    ''' </summary>
    Public dati_middle() As Byte = {}
    Public dati_end_middle() As Byte = {}
    Public dati_aliquota_imponibile_imposta() As Byte = {}
    Public scritta_scadenze() As Byte = {}
    Public dati_pagamenti() As Byte = {}
    Public dati_pagamenti_ordine() As Byte = {}
    Public dati_scadenze() As Byte = {}
    Public dati_scadenze_write() As Byte = {}
    Public dati_importo_residuo() As Byte = {}
    Public coordinate_bancarie() As Byte = {}
    Public coordinate_bancarie_write() As Byte = {}
    Public scritta_coordinate_bancarie() As Byte = {}
    Public descrizione_iva_write() As Byte = {}
    Public dati_punti_end() As Byte = {}
    Public dati_barcode_end() As Byte = {}
    Public dati_messaggi_cortesia() As Byte = {}
    Public dati_ragione() As Byte = {}
    Public dati_num_ordine() As Byte = {}
    Public pag_mod_imp() As Byte = {}
    Public dati_logo() As Byte = {}
    Public dati_distinta() As Byte = {}
    Public scritta_resa_dest() As Byte = {}
    Public dati_card_final() As Byte = {}
    Public descrizione_iva As String = ""
    Public str_prezzo As String = ""
    Public strTotComplessivo As String = "TOTALE COMPLESSIVO"
    Public strTotQuantita As String = "Totale quantità "
    Public strTotQuantitaOrdinata As String = "Totale quantità ordinata "
    Public strIva As String = "DI CUI IVA"
    Public string_imponibile As String = ""
    Public string_imposta As String = ""
    Public string_tipo_documento As String = ""
    Public destinatario() As String = {}
    Public destinazione() As String = {}
    Public mittente() As String = {}
    Public list_card() As String = {}
    Public doc As Documento
    Public ord As ordineDortador
    Public pck As packingListDortador
    ''' <summary>
    ''' Both fields read DymoPrinter.Instance when the form is constructed. Because they are typed
    ''' Object, calls made through them are not checked against the SDK's members at compile time.
    ''' </summary>
    Public Printers As Object = DymoPrinter.Instance
    Public dymoSDKPrinter As Object = DymoPrinter.Instance
    Public dymoSDKLabel As Interfaces.IDymoLabel
    Public labelXml128 As String
    Public labelXml128Saldo As String
    Public labelXmlEan8 As String
    Public labelXmlEan8Saldo As String
    Public labelXmlEan13 As String
    Public labelXmlEan13Saldo As String
    Public template_xml As String
    Public LabelObjectBarcode As Interfaces.ILabelObject
    Public LabelObjectCodice As Interfaces.ILabelObject
    Public LabelObjectTesto1 As Interfaces.ILabelObject
    Public LabelObjectTesto2 As Interfaces.ILabelObject
    Public LabelObjectTestoPrezzo1 As Interfaces.ILabelObject
    Public LabelObjectTestoPrezzoSaldo As Interfaces.ILabelObject
    Public LabelObjectSeriale As Interfaces.ILabelObject
    Public LabelObjectCodiceser As Interfaces.ILabelObject
    Public strErroreDymo As String = ""
    Public strErroreTermica As String = ""
    Public strErroreCassa As String = ""
    Public strErrorePos As String = ""
    Public strErroreZebra As String = ""
    Public updates As Boolean = True
    Public app_path As String = System.Windows.Forms.Application.CommonAppDataPath + "\"
    ''' <summary>
    ''' The WebClient is created with the form, while the HttpClient on the next line stays Nothing
    ''' until some other code assigns it.
    ''' </summary>
    Public webclient As New WebClient
    Public client As HttpClient
    Public responseEpson As String = ""
    Public responseRCH As String = ""
    ''' <summary>
    ''' These counters start at the Integer default of 0 until other members update them.
    ''' </summary>
    Public lastIdDocumentoOlivetti As Integer
    Public lastIdDocumentoDitron As Integer
    Public lastIdDocumentoRCH As Integer
    Public lastIdDocumentoWPOS As Integer

    ''' <summary>
    ''' Field initializers run before this body, so paths such as app_path already hold their values
    ''' when InitializeComponent is called.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form's Dispose still runs even if disposing the
        ' component container throws.
        Try
            ' Managed components are released only on an explicit dispose. AndAlso skips the call
            ' when no container was ever created, which avoids a null dereference.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
