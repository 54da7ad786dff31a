''' <summary>
''' Holds the fields of a terminal transaction reply as plain strings, with no parsing or validation
''' of any value.
''' </summary>
Public Class RispostaPagamentoPos

    Property terminalId As String

    Property transactionResult As String

    Property panCard As String

    Property transactionType As String

    Property transactionDatetime As String

    Property cardType As String

    Property idAcquire As String

    Property stanNumber As String

    Property sequentialNumber As String

End Class
