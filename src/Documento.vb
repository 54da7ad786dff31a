''' <summary>
''' Holds one commercial document in memory: its header, its lines, payments, due dates and a VAT
''' summary, plus the nested types that describe lines, payments, discounts, product records and
''' their variants. Most members are plain properties. The logic sits in GetElementoIva, which
''' searches the VAT summary, and in Riga, which works out line totals from one of three price tiers
''' times the quantity. The class also declares the integer codes stored in tipoDocumento and the
''' two price-mode codes. Nested types refer to each other: Riga.anagrafica points to an Anagrafica,
''' and Anagrafica carries discounts, a Saldo and variant lists.
''' </summary>
Public Class Documento
    Public Property barcode As String

    Public Property IDDocumento As Integer

    Public Property IDUtente As Integer

    Public Property IDRagione As Integer

    Public Property strRagione As String

    Public Property IDCliente As Integer

    Public Property IDDestinazione As Integer


    Public Property premiDisponibili As Integer

    Public Property strCliente As String


    Public Property cliente As Cliente

    Public Property strNumero As String

    Public Property tipoDocumento As Integer

    Public Property stato As Integer

    Public Property destinatario As String

    Public Property destinazione As String

    Public Property ragioneSociale As String

    Public Property coordinateBancarie As String

    Public Property messaggi As List(Of String)

    Public Property formatoMessaggi As List(Of Integer)

    Public Property righe As List(Of Riga)

    Public Property pagamenti As List(Of Pagamento)

    Public Property scadenze As List(Of scadenza)

    Public Property IDLavorante As Integer

    Public Property strLavorante As String

    Public Property cfDaStampare As String

    Public Property dataDoc As Date

    Public Property arrotondamento As Integer

    Public Property totaleXml As Double

    Public Property IDCoupon As Integer

    ''' <summary>
    ''' GetElementoIva searches this list. It has no initializer, so it must be assigned before that
    ''' call.
    ''' </summary>
    Public Property riepilogoIva As List(Of ElementoIva)

    ''' <summary>
    ''' Riga's price methods accept only the exact strings "prza", "przb" and "przc". If this value
    ''' is passed to them, any other text makes them return 0.
    ''' </summary>
    Public Property qualePrezzo As String

    Public Property comePrezzi As Integer

    Public Property totaleNetto As Double

    Public Property totaleIvato As Double

    Public Property totaleDovuto As Double

    Public Property totaleQt As Double

    Public Property logoBase64 As String

    ''' <summary>
    ''' Scans riepilogoIva in order and returns the first entry whose IDAliquota equals id_iva, so a
    ''' duplicate id never wins over an earlier one. It returns Nothing when nothing matches or the
    ''' list is empty. Callers must test the result before using it. If riepilogoIva is Nothing, the
    ''' For Each throws a NullReferenceException instead of returning Nothing.
    ''' </summary>
    Public Function GetElementoIva(id_iva As Integer) As ElementoIva
        For Each aliq In Me.riepilogoIva
            If aliq.IDAliquota = id_iva Then
                Return aliq
            End If
        Next
        Return Nothing
    End Function


    ''' <summary>
    ''' One line of the document. It keeps three price tiers, each with a gross value and a net
    ''' (…Netto) value, plus the quantity and VAT data. The methods below turn a tier into a line
    ''' total.
    ''' </summary>
    Public Class Riga
        Public Property IDRiga As Integer

        Public Property numeroLinea As Integer

        Public Property IDDocumento As Integer

        Public Property IDAnagrafica As Integer

        Public Property IDAnagraficaVariante As Integer

        Public Property IDArticolo As Integer


        ''' <summary>
        ''' The three tiers prza, przb and przc are read by GetPrezzoIvato. Their net counterparts
        ''' przaNetto, przbNetto and przcNetto are read by GetPrezzoNetto. A tier's gross and net
        ''' fields are set separately, and nothing here keeps them consistent.
        ''' </summary>
        Public Property prza As Double

        Public Property przb As Double

        Public Property przc As Double

        Public Property przaNetto As Double

        Public Property przbNetto As Double

        Public Property przcNetto As Double

        ''' <summary>
        ''' Not read by any method in this class. The line totals below use przc, not this rounded
        ''' value.
        ''' </summary>
        Public Property przcIvatoArrotondato As Double


        ''' <summary>
        ''' Multiplier in both GetPrezzoIvato and GetPrezzoNetto. A negative quantity therefore
        ''' yields a negative line total, and zero yields zero.
        ''' </summary>
        Public Property qt As Double

        Public Property iva As Double

        Public Property IDIva As Integer

        Public Property scontoperc As Double

        Public Property tipoArticolo As Integer

        Public Property taglia As String

        Public Property colore As String

        Public Property seriale As String

        Public Property descrizioneScontrino As String

        Public Property codice As String

        Public Property segnalato As Boolean

        Public Property sottoscorta As Boolean

        Public Property reso As Boolean

        Public Property premio As Boolean

        Public Property promozione As Boolean

        Public Property saldo As Boolean

        Public Property ordinamento As Integer

        Public Property ordinamento2 As Integer

        Public Property anagrafica As Anagrafica

        Public Property strDescLR As String

        Public Property IDDocRif As Integer

        Public Property IDRigaDocRif As Integer

        Public Property tipoDocRif As Integer

        Public Property descrizioneDocRif As String

        Public Property scadenza As Date

        Public Property rinnovotacito As Boolean

        Public Property durata As Integer


        Public Property riferimentoOrdinamentoDDT As Integer

        ''' <summary>
        ''' Chooses a gross tier by exact string match and multiplies it by qt. For example, przb =
        ''' 12.5 with qt = 3 gives 37.5. Any other selector, including Nothing or a different letter
        ''' case, falls through and returns 0 instead of failing.
        ''' </summary>
        Public Function GetPrezzoIvato(qualeprezzo As String) As Double
            If qualeprezzo = "prza" Then
                Return prza * qt
            ElseIf qualeprezzo = "przb" Then
                Return przb * qt
            ElseIf qualeprezzo = "przc" Then
                Return przc * qt
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Same selection as GetPrezzoIvato but on the net fields. For example, "prza" with
        ''' przaNetto = 10 and qt = 2 gives 20, and an unrecognised selector gives 0.
        ''' </summary>
        Public Function GetPrezzoNetto(qualeprezzo As String) As Double
            If qualeprezzo = "prza" Then
                Return przaNetto * qt
            ElseIf qualeprezzo = "przb" Then
                Return przbNetto * qt
            ElseIf qualeprezzo = "przc" Then
                Return przcNetto * qt
            End If
            Return 0
        End Function

        ''' <summary>
        ''' Returns the amount of the discount, not the discounted price, and reads no instance
        ''' field. For example, price 80 at 15 gives 80 * 15 / 100 = 12, which the caller subtracts.
        ''' A zero percentage short-circuits to 0, and a negative percentage produces a negative
        ''' amount.
        ''' </summary>
        Public Function CalcolaValoreSconto(perc_sconto As Double, prezzo As Double) As Double
            If perc_sconto = 0 Then
                Return 0
            Else
                Return prezzo * perc_sconto / 100
            End If
        End Function

        ''' <summary>
        ''' Returns the net price itself when aliquota is zero or negative, so a zero-rate line
        ''' keeps its price. With a positive rate it adds the rate to the net price: 100 net at 22
        ''' gives 100 * 122 / 100 = 122.
        ''' </summary>
        Public Function CalcolaPrezzoIvato(prezzo_netto As Double, aliquota As Double) As Double
            If aliquota > 0 Then
                Return prezzo_netto * (100 + aliquota) / 100
            Else
                Return prezzo_netto
            End If
        End Function

    End Class

    ''' <summary>
    ''' One payment recorded against the document: the amount in importo, the payment method as both
    ''' an id and a text label, and a paid flag.
    ''' </summary>
    Public Class Pagamento
        Public Property IDModalita As Integer

        Public Property importo As Double

        Public Property IDCassa As Integer

        Public Property IDCc As Integer

        Public Property strModalita As String

        Public Property pagato As Boolean
    End Class

    ''' <summary>
    ''' A discount entry tied to a price list through IDListino. It holds a fixed value (Valore), up
    ''' to three percentages and a type code, with the same value fields as ArrSaldoListini.
    ''' </summary>
    Public Class ArrSconti
        Public Property ID As Integer

        Public Property Etichetta As String

        Public Property NomeCompleto As String
        Public Property IDCategoria As Integer

        Public Property franchising As Boolean


        Public Property IDListino As Integer

        Public Property Valore As Double

        Public Property Perc1 As Double

        Public Property Perc2 As Double

        Public Property Perc3 As Double

        Public Property tipo As Integer

        Public Property prezzo As Double
    End Class

    ''' <summary>
    ''' Holds IDDeposito and two personalization members. The members after the first have no As
    ''' clause, so they are typed Object and accept any value.
    ''' </summary>
    Public Class _1
        Public Property IDDeposito As Integer
        Public Property personalizzazione1
        Public Property personalizzazione2
    End Class

    ''' <summary>
    ''' Holds a single property of the class _1. Its members match anagraficaPersonalizzazione,
    ''' except that the two personalization fields are Object here rather than String.
    ''' </summary>
    Public Class DizionarioPersonalizzazioni
        Public Property _1 As _1
    End Class

    ''' <summary>
    ''' Holds a single String property named _2.
    ''' </summary>
    Public Class DizionarioEcommerce
        Public Property _2 As String
    End Class

    Public Class DictVarianti
    End Class

    ''' <summary>
    ''' A per-price-list entry of a Saldo. It has the same tipo, valore and perc1 to perc3 fields as
    ''' ArrSconti, plus IDSaldo to link it back to its Saldo.
    ''' </summary>
    Public Class ArrSaldoListini
        Public Property ID As Integer
        Public Property IDSaldo As Integer
        Public Property IDListino As Integer
        Public Property tipo As Integer
        Public Property valore As Double
        Public Property perc1 As Double
        Public Property perc2 As Double
        Public Property perc3 As Double
    End Class

    ''' <summary>
    ''' Covers the period from inizio to fine for one product or product variant, with its
    ''' per-price-list rules in arrSaldoListini. That list has no initializer, so a new Saldo starts
    ''' with it set to Nothing.
    ''' </summary>
    Public Class Saldo
        Public Property IDAnagrafica As Integer
        Public Property IDAnagraficaVariante As Integer

        Public Property IDSaldo As Integer

        Public Property inizio As Date
        Public Property fine As Date

        Public Property arrSaldoListini As List(Of ArrSaldoListini)
    End Class

    ''' <summary>
    ''' A product record. It combines identification, stock quantities (giacenza, disponibilita,
    ''' inArrivo), the same three price tiers as Riga, discount entries, category ids and labels,
    ''' and variant data.
    ''' </summary>
    Public Class Anagrafica

        Public Property ID As Integer

        Public Property codice As String

        Public Property tipoCod As Integer

        Public Property venditaTouch As Boolean

        Public Property virtuale As Boolean

        Public Property prezziDinamici As Boolean

        Public Property unitaDiMusura As String

        Public Property tags As String

        Public Property giacenza As Double

        Public Property disponibilita As Double

        Public Property inArrivo As Double

        Public Property arrCodiciAggiuntivi As List(Of String)

        Public Property IDRaggruppamentoTouch As Integer

        Public Property arrSconti As List(Of ArrSconti)

        Public Property arrProvv As List(Of Object)

        Public Property arrFoto As List(Of String)

        Public Property opzionale1 As String

        Public Property opzionale2 As String

        Public Property opzionale3 As String

        ''' <summary>
        ''' From opzionale4 through opzionale25 the properties have no As clause and are Object,
        ''' unlike the String-typed opzionale1 to opzionale3. Assignments to them are not
        ''' type-checked.
        ''' </summary>
        Public Property opzionale4

        Public Property opzionale5

        Public Property opzionale6

        Public Property opzionale7

        Public Property opzionale8

        Public Property opzionale9

        Public Property opzionale10

        Public Property opzionale11

        Public Property opzionale12

        Public Property opzionale13

        Public Property opzionale14

        Public Property opzionale15

        Public Property opzionale16

        Public Property opzionale17

        Public Property opzionale18

        Public Property opzionale19

        Public Property opzionale20

        Public Property opzionale21

        Public Property opzionale22

        Public Property opzionale23

        Public Property opzionale24

        Public Property opzionale25

        Public Property prza As Double

        Public Property przb As Double

        Public Property przc As Double

        Public Property iva As Double

        Public Property IDIva As Integer

        Public Property qtInCreazione As Integer

        Public Property punti As Double

        Public Property IDCategoriaSconto As Integer

        Public Property IDCategoriaProvv As Integer

        Public Property tipoArt As Integer

        Public Property del As Boolean

        Public Property durata As Integer

        Public Property rinnovo As Boolean

        Public Property foto As String

        Public Property sottoscorta As Double

        Public Property IDOperazione As Integer

        Public Property IDFornitore As Integer

        Public Property tipoforn As Integer

        Public Property dortadorShopDataInserimento As Date

        Public Property IDAttributo As Integer

        Public Property altezza As Double

        Public Property larghezza As Double

        Public Property profondita As Double

        Public Property peso As Double

        Public Property tipoServ As Integer

        Public Property riordino As Double

        Public Property IDCollegamento As Integer

        Public Property IDConto As Integer

        Public Property ecommerce As Boolean

        Public Property dortadorShop As Boolean

        Public Property dortadorShopInEvidenza As Boolean

        Public Property descrizioneHtml

        Public Property byteFoto As Integer

        Public Property IDGruppoTaglie As Integer

        Public Property inCreazione As Boolean

        Public Property inCreazioneIDUtente As Integer

        Public Property tipoArtCreazione As Integer

        ''' <summary>
        ''' Integer-keyed map whose values are anagraficaPersonalizzazione. It has no initializer,
        ''' so it is Nothing until assigned.
        ''' </summary>
        Public Property dizionarioPersonalizzazioni As Dictionary(Of Integer, anagraficaPersonalizzazione)

        Public Property dizionarioEcommerce As Dictionary(Of Integer, String)

        Public Property IDCategoria1 As Integer

        Public Property IDCategoria2 As Integer

        Public Property IDCategoria3 As Integer

        Public Property IDCategoria4 As Integer

        Public Property IDCategoria5 As Integer

        Public Property IDCategoria6 As Integer

        Public Property IDCategoria7 As Integer

        Public Property IDCategoria8 As Integer

        Public Property IDCategoria9 As Integer

        Public Property IDCategoria10 As Integer

        Public Property categoria1str As String

        Public Property categoria2str As String

        ''' <summary>
        ''' From categoria3str onward the labels are Object, while categoria1str and categoria2str
        ''' are String.
        ''' </summary>
        Public Property categoria3str

        Public Property categoria4str

        Public Property categoria5str

        Public Property categoria6str

        Public Property categoria7str

        Public Property categoria8str

        Public Property categoria9str

        Public Property categoria10str

        Public Property IDContoAcquisto As Integer

        Public Property IDContoVendita As Integer

        Public Property TipoCodFE

        ''' <summary>
        ''' Maps an integer key to a list of integers. Both the map and lista_varianti start as
        ''' Nothing on this class.
        ''' </summary>
        Public Property dict_varianti As Dictionary(Of Integer, List(Of Integer))

        Public Property lista_varianti As List(Of anagrafica_variante)

        ''' <summary>
        ''' These dictionary and grid members (dizionarioCodici through dizionarioRiordino) are
        ''' untyped Object. The compiler does not check what is stored in them.
        ''' </summary>
        Public Property dizionarioCodici

        Public Property righeColori

        Public Property colonneTaglie

        Public Property coloriBloccati

        Public Property dizionarioGiacenze

        Public Property dizionarioQtCarico

        Public Property dizionarioSottoScorta

        Public Property dizionarioRiordino

        Public Property saldo As Saldo

        Public Property fuoriProduzione As Boolean

        Public Property agenteVisualizza As Boolean


    End Class

    ''' <summary>
    ''' A personalization record. Both constructors fill every field, so a new instance never holds
    ''' Nothing strings. The parameterless form sets IDDeposito to -1 rather than 0.
    ''' </summary>
    Public Class anagraficaPersonalizzazione
        Public Property IDDeposito As Integer
        Public Property personalizzazione1 As String
        Public Property personalizzazione2 As String

        Public Sub New()
            Me.IDDeposito = -1
            Me.personalizzazione1 = ""
            Me.personalizzazione2 = ""
        End Sub

        Public Sub New(IDDeposito As Integer, personalizzazione1 As String, personalizzazione2 As String)
            Me.IDDeposito = IDDeposito
            Me.personalizzazione1 = personalizzazione1
            Me.personalizzazione2 = personalizzazione2
        End Sub


    End Class

    ''' <summary>
    ''' Every property is Private and the class has no methods or parameterised constructor. Code
    ''' outside it cannot set these values directly, so an instance keeps the initializer values
    ''' shown.
    ''' </summary>
    Public Class anagrafica_variante
        Private Property IDAnagraficaVariante As Integer = 0
        Private Property codice As String = Nothing
        Private Property tipoCod = Nothing
        Private Property tipoCodiceFE As String = Nothing
        ''' <summary>
        ''' From przA through riordino the properties are untyped Object initialised to Nothing. The
        ''' matching Anagrafica fields are Double and default to 0.
        ''' </summary>
        Private Property przA = Nothing
        Private Property przB = Nothing
        Private Property przC = Nothing
        Private Property altezza = Nothing
        Private Property larghezza = Nothing
        Private Property profondita = Nothing
        Private Property peso = Nothing
        Private Property IDAttributo = Nothing
        Private Property sottoscorta = Nothing
        Private Property riordino = Nothing
        Private Property giacenza As Double = 0
        Private Property disponibilita As Double = 0
        Private Property inArrivo As Double = 0
        ''' <summary>
        ''' The collections and the Saldo are created up front, so these members are never Nothing
        ''' on a new instance. The inner Saldo's own arrSaldoListini is still Nothing.
        ''' </summary>
        Private Property lista_valori_varianti As List(Of anagrafica_variante_valore) = New List(Of anagrafica_variante_valore)
        Private Property arrSconti As List(Of Object) = New List(Of Object)
        Private Property arrProvv As List(Of Object) = New List(Of Object)
        Private Property saldo As Saldo = New Saldo
        Private Property dizionarioPersonalizzazioni As Dictionary(Of Integer, anagraficaPersonalizzazione) = New Dictionary(Of Integer, anagraficaPersonalizzazione)
        Private Property arrFoto As List(Of String) = New List(Of String)
    End Class

    ''' <summary>
    ''' A variant/value pair with private fields that only the constructors set. The parameterless
    ''' form zeroes both ids and leaves the four strings as Nothing.
    ''' </summary>
    Public Class anagrafica_variante_valore
        Private Property IDVariante As Integer
        Private Property IDVarianteValore As Integer
        Private Property strVariante As String
        Private Property strVarianteEcommerce As String
        Private Property strVarianteValore As String
        Private Property strVarianteValoreEcommerce As String

        Public Sub New()
            Me.IDVariante = 0
            Me.IDVarianteValore = 0
        End Sub

        ''' <summary>
        ''' The parameters alternate between ids and labels: IDVariante and its two labels come
        ''' first, then IDVarianteValore and its two labels. Swapping arguments of the same type
        ''' would not be caught by the compiler.
        ''' </summary>
        Public Sub New(IDVariante As Integer, strVariante As String, strVarianteEcommerce As String, IDVarianteValore As Integer, strVarianteValore As String, strVarianteValoreEcommerce As String)
            Me.IDVariante = IDVariante
            Me.strVariante = strVariante
            Me.strVarianteEcommerce = strVarianteEcommerce
            Me.IDVarianteValore = IDVarianteValore
            Me.strVarianteValore = strVarianteValore
            Me.strVarianteValoreEcommerce = strVarianteValoreEcommerce
        End Sub
    End Class

    ''' <summary>
    ''' PREZZI_IVATI (1) and PREZZI_NETTI (2) are the two price-mode codes declared here.
    ''' </summary>
    Public Const PREZZI_IVATI = 1

    Public Const PREZZI_NETTI = 2

    ''' <summary>
    ''' Values for tipoDocumento. The list is not in numeric order: 13 and 14 are declared last, and
    ''' 72 to 76 follow 29. Check every existing value before adding a new code so that no two share
    ''' a number.
    ''' </summary>
    Public Const TIPO_DOCUMENTO_NOTA_CRED = 1

    Public Const TIPO_DOCUMENTO_FATT_PASS = 2

    Public Const TIPO_DOCUMENTO_FATTURA = 3

    Public Const TIPO_DOCUMENTO_DDT = 4

    Public Const TIPO_DOCUMENTO_SCONTRINO = 5

    Public Const TIPO_DOCUMENTO_ALTRO = 6

    Public Const TIPO_DOCUMENTO_ORDINE = 7

    Public Const TIPO_DOCUMENTO_CARICO = 8

    Public Const TIPO_DOCUMENTO_DANNEGGIAMENTI = 9

    Public Const TIPO_DOCUMENTO_RESO = 10

    Public Const TIPO_DOCUMENTO_SCAMBIO = 11

    Public Const TIPO_DOCUMENTO_DDT_PASS = 12

    Public Const TIPO_DOCUMENTO_NOTA_CRED_PASS = 15

    Public Const TIPO_DOCUMENTO_RESO_A_FORN = 16

    Public Const TIPO_DOCUMENTO_PRIMA_NOTA = 17

    Public Const TIPO_DOCUMENTO_PREVENTIVO = 18

    Public Const TIPO_DOCUMENTO_STAMPA_ETICHETTE = 19

    Public Const TIPO_DOCUMENTO_AGENDA = 20

    Public Const TIPO_DOCUMENTO_RESO_FRANCHISOR = 21

    Public Const TIPO_DOCUMENTO_RICEVUTA_FISCALE = 22

    Public Const TIPO_DOCUMENTO_VENDITA_SENZA_DOC = 23

    Public Const TIPO_DOCUMENTO_RESO_CLI_SENZA_DOC = 24

    Public Const TIPO_DOCUMENTO_VERIFICA_INVENTARIO = 25

    Public Const TIPO_DOCUMENTO_NOTA_CRED_SEMPLIFICATA = 26

    Public Const TIPO_DOCUMENTO_CORRISPETTIVO = 28

    Public Const TIPO_DOCUMENTO_RESO_CORRISPETTIVO = 29

    Public Const TIPO_DOCUMENTO_GIFT_CARD = 72

    Public Const TIPO_DOCUMENTO_IMPOSTA_CODICI_AGGIUNTIVI = 73

    Public Const TIPO_DOCUMENTO_PACKING_LIST = 74

    Public Const TIPO_DOCUMENTO_AUTORIZZAZIONE = 75

    Public Const TIPO_DOCUMENTO_DISTINTA = 76

    ''' <summary>
    ''' These two codes fill the numbers between TIPO_DOCUMENTO_DDT_PASS (12) and
    ''' TIPO_DOCUMENTO_NOTA_CRED_PASS (15).
    ''' </summary>
    Public Const TIPO_DOCUMENTO_RATA_ATT = 13

    Public Const TIPO_DOCUMENTO_MAILING_LIST = 14

    ''' <summary>
    ''' A String constant whose value is the same text as its name.
    ''' </summary>
    Public Const TAX_RITENUTA As String = "TAX_RITENUTA"

End Class

''' <summary>
''' The document kinds that the thermal printout lays out as invoices, delivery notes, quotes and
''' orders, each on its TIPO_DOCUMENTO_ code.
''' </summary>
Public Enum tipi_docs
    ''' <summary>
    ''' Each member takes its value from the Documento constant, so the enum stays equal to the
    ''' stored codes. For example, bolla is 4 and preordini is 7, and casting tipoDocumento to
    ''' tipi_docs matches directly.
    ''' </summary>
    fatturaAccompagnatoria = Documento.TIPO_DOCUMENTO_FATT_PASS
    fatturaImmediata = Documento.TIPO_DOCUMENTO_FATTURA
    bolla = Documento.TIPO_DOCUMENTO_DDT
    trasferimento = Documento.TIPO_DOCUMENTO_DDT_PASS
    preventivo = Documento.TIPO_DOCUMENTO_PREVENTIVO
    preordini = Documento.TIPO_DOCUMENTO_ORDINE
End Enum
