''' <summary>
''' Three plain data classes nest into one chain. A scadenza holds a number, a date, an amount, a
''' payment date, a payment state and a reference to a modalitaPagamento, which in turn holds an ID,
''' a text and a list of contoCorrente objects. None of the classes declares a constructor or
''' contains logic, and each property only stores and returns its backing field. Assigning an
''' object-typed property stores the reference, so several scadenza entries can share one
''' modalitaPagamento and see each other's changes to it and to its list.
''' </summary>
Public Class scadenza
    Private _numero As Int32
    Public Property numero() As Int32
        Get
            Return _numero
        End Get
        Set(ByVal value As Int32)
            _numero = value
        End Set
    End Property
    ''' <summary>
    ''' Date is a value type, so an unset date reads as Date.MinValue, which is also what assigning
    ''' Nothing produces; a "no date" check has to compare against that value.
    ''' </summary>
    Private _data As Date
    Public Property data() As Date
        Get
            Return _data
        End Get
        Set(ByVal value As Date)
            _data = value
        End Set
    End Property

    Private _importo As Double
    Public Property importo() As Double
        Get
            Return _importo
        End Get
        Set(ByVal value As Double)
            _importo = value
        End Set
    End Property

    ''' <summary>
    ''' Kept apart from _data: nothing here ties the two dates together or checks that one comes
    ''' after the other.
    ''' </summary>
    Private _dataPagamento As Date
    Public Property dataPagamento() As Date
        Get
            Return _dataPagamento
        End Get
        Set(ByVal value As Date)
            _dataPagamento = value
        End Set
    End Property

    Private _statoPagamento As stato_pagamento_rata
    Public Property statoPagamento() As stato_pagamento_rata
        Get
            Return _statoPagamento
        End Get
        Set(ByVal value As stato_pagamento_rata)
            _statoPagamento = value
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing, so reading modPagamento.contiCorrenti on a fresh scadenza throws
    ''' NullReferenceException until a modalitaPagamento is assigned.
    ''' </summary>
    Private _modPagamento As modalitaPagamento
    Public Property modPagamento() As modalitaPagamento
        Get
            Return _modPagamento
        End Get
        Set(ByVal value As modalitaPagamento)
            _modPagamento = value
        End Set
    End Property

End Class

''' <summary>
''' Stored by reference in scadenza.modPagamento. Note that its own modPagamento property is a
''' String, unlike the property of the same name on scadenza.
''' </summary>
Public Class modalitaPagamento
    Private _IdModPagamento As Int32
    Public Property IdModPagamento() As Int32
        Get
            Return _IdModPagamento
        End Get
        Set(ByVal value As Int32)
            _IdModPagamento = value
        End Set
    End Property
    Private _modPagamento As String
    Public Property modPagamento() As String
        Get
            Return _modPagamento
        End Get
        Set(ByVal value As String)
            _modPagamento = value
        End Set
    End Property
    ''' <summary>
    ''' No constructor creates this list, so it is Nothing until a caller assigns one; calling Add
    ''' on it before that throws NullReferenceException.
    ''' </summary>
    Private _contiCorrenti As List(Of contoCorrente)
    Public Property contiCorrenti() As List(Of contoCorrente)
        Get
            Return _contiCorrenti
        End Get
        Set(ByVal value As List(Of contoCorrente))
            _contiCorrenti = value
        End Set
    End Property
End Class

''' <summary>
''' Despite the get prefix, each member is a read-write property with a setter rather than a method,
''' and values are stored exactly as given.
''' </summary>
Public Class contoCorrente
    Private _getID As Int32
    Private _getIDRagione As Int32
    Private _getEtichetta As String
    Private _getBanca As String
    Private _getBicSwift As String
    Private _getCoordinate As String

    Public Property getID() As Int32
        Get
            Return _getID
        End Get
        Set(ByVal value As Int32)
            _getID = value
        End Set
    End Property
    Public Property getIDRagione() As Int32
        Get
            Return _getIDRagione
        End Get
        Set(ByVal value As Int32)
            _getIDRagione = value
        End Set
    End Property
    Public Property getEtichetta() As String
        Get
            Return _getEtichetta
        End Get
        Set(ByVal value As String)
            _getEtichetta = value
        End Set
    End Property
    Public Property getBanca() As String
        Get
            Return _getBanca
        End Get
        Set(ByVal value As String)
            _getBanca = value
        End Set
    End Property
    Public Property getBicSwift() As String
        Get
            Return _getBicSwift
        End Get
        Set(ByVal value As String)
            _getBicSwift = value
        End Set
    End Property
    Public Property getCoordinate() As String
        Get
            Return _getCoordinate
        End Get
        Set(ByVal value As String)
            _getCoordinate = value
        End Set
    End Property


End Class
