''' <summary>
''' A property bag with no behaviour: every member is an auto-implemented property that holds its
''' type's default (0, Nothing, False or the minimum date) until a caller assigns it.
''' </summary>
Public Class ordineDortador
    Public Property IDOrdine As Integer
    Public Property numero As String
    Public Property etichetta As String
    ''' <summary>
    ''' The square brackets escape the identifier data so it can serve as a property name; callers
    ''' still write .data without brackets.
    ''' </summary>
    Public Property [data] As Date
    Public Property IDMittente As Integer
    Public Property IDDestinatario As Integer
    Public Property tipoMittente As Integer
    Public Property tipoDestinatario As Integer
    Public Property IDCTerzi As Integer
    Public Property tipoTerzo As Integer
    Public Property IDDestinazione As Integer
    Public Property destinazione As String
    Public Property stato As Integer
    Public Property consegna As String
    Public Property corriere As String
    Public Property peso As String
    Public Property colli As String
    Public Property aspetto As String
    Public Property porto As String
    Public Property causale As String
    Public Property note As String
    Public Property noteInvisibili As String
    Public Property tipo As Integer
    Public Property codiceUniversale As String
    ''' <summary>
    ''' No constructor creates these lists, so pagamenti, IDDocumentiCorrelati and oggettiscan are
    ''' Nothing until assigned and must be created before items are added.
    ''' </summary>
    Public Property pagamenti As List(Of pagamentoOrdine)
    Public Property IDDocumentiCorrelati As List(Of Integer)
    Public Property oggettiscan As List(Of oggettoInCarrelloScan)
    Public Property qualeprezzo As String
    Public Property comePrezzi As Integer
    Public Property direzione As Integer
    Public Property IDAgente As Integer
    Public Property IDDepMittente As Integer
    Public Property IDDepDestinatario As Integer
    Public Property IDRagioneMittente As Integer
    Public Property IDRagioneDestinatario As Integer
    Public Property strIntestazione As String
    Public Property strContatto As String
    Public Property totaleIvato As Double
    Public Property totaleNetto As Double
    Public Property totaleStorico As Double
    ''' <summary>
    ''' DateTime and Date name the same System.DateTime type in Visual Basic, so dataScadenza and
    ''' data behave identically.
    ''' </summary>
    Public Property dataScadenza As DateTime
    Public Property logoBase64 As String
End Class

''' <summary>
''' Inherits every ordineDortador property, so an instance can be passed wherever an ordineDortador
''' is expected; it carries both the inherited oggettiscan list and oggettiPackingList, which
''' nothing here links.
''' </summary>
Public Class packingListDortador
    Inherits ordineDortador

    Public Property titoloDistinta As String
    Public Property oggettiPackingList As List(Of oggettoInCarrelloPackinglist)

End Class

''' <summary>
''' Derives from oggettoInCarrelloScan, which is declared further down; Visual Basic allows a base
''' class to appear later in the same file.
''' </summary>
Public Class oggettoInCarrelloPackinglist
    Inherits oggettoInCarrelloScan
    Public Property lotto As String
    Public Property scadenza As DateTime
    Public Property seriale As String
    ''' <summary>
    ''' qtGestita is a Double kept apart from the inherited qt, and nothing here keeps the two in
    ''' step.
    ''' </summary>
    Public Property qtGestita As Double

End Class
Public Class oggettoInCarrelloScan
    Public Property IDAnagrafica As Integer
    Public Property IDAnagraficaVariante As Integer
    Public Property codice As String
    Public Property qt As Double
    Public Property prezzoIvato As Double
    Public Property prezzoNetto As Double
    Public Property descrizione As String
    Public Property fotoPrincipale As String
    Public Property taglia As String
    Public Property colore As String
    Public Property peso As Double
    Public Property IDRiga As Integer
    Public Property qtRimanente As Double
    Public Property qtPreparazione As Double
    Public Property arrSeriali As List(Of String)
    Public Property codiceTC As String
    Public Property tipoArt As Integer
    Public Property iva As Double
    Public Property codiceIva As String
    Public Property scontoperc As Double
    ''' <summary>
    ''' Each LottoPreparazione carries its own qt, and nothing here checks that those amounts add up
    ''' to qt or qtPreparazione.
    ''' </summary>
    Public Property lottiPreparazione As List(Of LottoPreparazione)
    Public Property IDPromozione As Integer
End Class
Public Class pagamentoOrdine
    Public Property ID As Integer
    Public Property IDModalita As Integer
    Public Property strModalita As String
    ''' <summary>
    ''' The nullable members (Integer?, Double?) tell "not set" apart from zero; reading .Value
    ''' while HasValue is False throws, whereas iva and pagato default to 0 and False.
    ''' </summary>
    Public Property IDGruppoScad As Integer?
    Public Property netto As Double?
    Public Property ivato As Double?
    Public Property iva As Double
    Public Property IDDoc As Integer?
    Public Property tipoDoc As Integer?
    Public Property pagato As Boolean
    Public Property descrizioneScadenza As String
End Class
Public Class LottoPreparazione
    Public Property lotto As String
    Public Property scadenza As Date
    Public Property qt As Double
End Class
