Namespace Global.Fennoren.Shopaid.Interfaces
    ''' <summary>
    ''' An indent print format: the page sets the transaction and the open connection, then calls CreatePrint for its report.
    ''' </summary>
    Public Interface IIndentPrint
        Property StoreCode As Integer
        Property RegionCode As Integer
        Property TransactionDate As Date
        Property TransactionNumber As Integer
        Property TransactionSeries As String
        Property IsPending As Boolean
        Property Type As String
        Property Connection As Data.Common.DbConnection
        Function CreatePrint() As Object
    End Interface
End Namespace
