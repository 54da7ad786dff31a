''' <summary>
''' Carries a single group of values as a plain mutable object: a rate with its ID, several amounts
''' (Imponibile, Imposta, ImpostaDetraibile, Detrabibile, ValoreIvato), text labels and codes, and a
''' Reparto number. Each property only reads or writes its own backing field. Nothing is validated,
''' rounded or calculated, so no amount here is derived from another. Whoever fills the object must
''' keep Imposta, ImpostaDetraibile and ValoreIvato consistent with Imponibile and Aliquota.
''' Instances are built empty through the parameterless constructor and then filled one property at
''' a time.
''' </summary>
Public Class ElementoIva
    Private _Aliquota As Double
    Private _IDAliquota As Int32
    Private _Imponibile As Double
    Private _Imposta As Double
    Private _ImpostaDetraibile As Double
    ''' <summary>
    ''' Separate from _ImpostaDetraibile: the two fields are not linked, so setting one leaves the
    ''' other unchanged.
    ''' </summary>
    Private _Detrabibile As Double
    Private _Etichetta As String
    Private _Descrizione As String
    Private _Codice As String
    Private _CodiceEsportazione As String
    Private _Reparto As Int32
    Private _ValoreIvato As Double

    Public Property Aliquota() As Double
        Get
            Return _Aliquota
        End Get
        Set(ByVal value As Double)
            _Aliquota = value
        End Set
    End Property

    Public Property IDAliquota() As Int32
        Get
            Return _IDAliquota
        End Get
        Set(ByVal value As Int32)
            _IDAliquota = value
        End Set
    End Property

    Public Property Imponibile() As Double
        Get
            Return _Imponibile
        End Get
        Set(ByVal value As Double)
            _Imponibile = value
        End Set
    End Property

    Public Property Imposta() As Double
        Get
            Return _Imposta
        End Get
        Set(ByVal value As Double)
            _Imposta = value
        End Set
    End Property

    Public Property ImpostaDetraibile() As Double
        Get
            Return _ImpostaDetraibile
        End Get
        Set(ByVal value As Double)
            _ImpostaDetraibile = value
        End Set
    End Property

    Public Property Detrabibile() As Double
        Get
            Return _Detrabibile
        End Get
        Set(ByVal value As Double)
            _Detrabibile = value
        End Set
    End Property

    Public Property Etichetta() As String
        Get
            Return _Etichetta
        End Get
        Set(ByVal value As String)
            _Etichetta = value
        End Set
    End Property

    Public Property Descrizione() As String
        Get
            Return _Descrizione
        End Get
        Set(ByVal value As String)
            _Descrizione = value
        End Set
    End Property

    Public Property Codice() As String
        Get
            Return _Codice
        End Get
        Set(ByVal value As String)
            _Codice = value
        End Set
    End Property

    Public Property CodiceEsportazione() As String
        Get
            Return _CodiceEsportazione
        End Get
        Set(ByVal value As String)
            _CodiceEsportazione = value
        End Set
    End Property

    Public Property Reparto() As Int32
        Get
            Return _Reparto
        End Get
        Set(ByVal value As Int32)
            _Reparto = value
        End Set
    End Property

    Public Property ValoreIvato() As Double
        Get
            Return _ValoreIvato
        End Get
        Set(ByVal value As Double)
            _ValoreIvato = value
        End Set
    End Property

    ''' <summary>
    ''' Assigns nothing. Numeric properties start at 0 and every String property starts as Nothing
    ''' rather than an empty string, so readers must handle Nothing until a value is assigned.
    ''' </summary>
    Public Sub New()
    End Sub
End Class
