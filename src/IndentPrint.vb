Imports Fennoren.Shopaid.Interfaces
Imports Npgsql

Namespace Global.Fennoren.Print.AbstractIndent
    ''' <summary>
    ''' Base of the indent print formats: holds the transaction and loads its data; each format builds its own report.
    ''' </summary>
    Public MustInherit Class IndentPrint
        Implements IIndentPrint

        ''' <summary>
        ''' Fill binds StoreCode, TransactionSeries, TransactionNumber and TransactionDate to every
        ''' query, so all four must be set before LoadIndentData runs. RegionCode, IsPending and
        ''' Type are not read anywhere in this class.
        ''' </summary>
        Public Property StoreCode As Integer Implements IIndentPrint.StoreCode
        Public Property RegionCode As Integer Implements IIndentPrint.RegionCode
        Public Property TransactionDate As Date Implements IIndentPrint.TransactionDate
        Public Property TransactionNumber As Integer Implements IIndentPrint.TransactionNumber
        Public Property TransactionSeries As String Implements IIndentPrint.TransactionSeries
        Public Property IsPending As Boolean Implements IIndentPrint.IsPending
        Public Property Type As String Implements IIndentPrint.Type
        Public Property Connection As Data.Common.DbConnection Implements IIndentPrint.Connection

        ''' <summary>
        ''' Returns Object, so callers must cast the result. PrintTests takes it as an IndentReport.
        ''' </summary>
        Public MustOverride Function CreatePrint() As Object Implements IIndentPrint.CreatePrint

        ''' <summary>
        ''' Fills DS for the transaction through Connection: "IndentDetail" first, then "Store" and "Indent".
        ''' </summary>
        Protected Sub LoadIndentData(ByVal DS As DataSet)
            ' Detail rows come in Sno order. PendingQty is IndentQuantity minus Sent, and MRPValue
            ' is MRP times IndentQuantity: MRP 40 with quantity 3 gives 120, and with 1 sent, 2
            ' pending. The inner join drops any detail row whose product is not in Product.
            Fill(DS, "IndentDetail", "SELECT d.Sno, p.AlternateProductCodes, p.EANCode, p.ProductName, p.Unit, p.VAT, d.StockInHand, p.MRP, " &
                 "p.MRP * d.IndentQuantity AS MRPValue, d.Remarks, d.IndentQuantity - d.Sent AS PendingQty, d.Sent, d.IndentQuantity " &
                 "FROM IndentDetail d JOIN Product p ON p.ProductCode = d.ProductCode " &
                 "WHERE d.StoreCode = @StoreCode AND d.IndentSeries = @Series AND d.IndentNo = @Number AND d.IndentDate = @Date ORDER BY d.Sno")
            ' This query filters on StoreCode alone. The other three parameters are still bound to
            ' it but go unused.
            Fill(DS, "Store", "SELECT * FROM Store WHERE StoreCode = @StoreCode")
            ' The Warehouse join is a left join, so an indent with no matching warehouse still
            ' gives a row, with a null WarehouseName. The Store join is inner, so an indent whose
            ' store row is missing gives no row at all.
            Fill(DS, "Indent", "SELECT i.IndentDate, s.StoreName, w.WarehouseName, i.Remarks FROM Indent i " &
                 "JOIN Store s ON s.StoreCode = i.StoreCode LEFT JOIN Warehouse w ON w.WarehouseCode = i.WarehouseCode " &
                 "WHERE i.StoreCode = @StoreCode AND i.IndentSeries = @Series AND i.IndentNo = @Number AND i.IndentDate = @Date")
        End Sub

        ''' <summary>
        ''' Fills the named table of DS from sql, with the four transaction values bound by name. An
        ''' adapter's Fill appends to a table that already exists, so running LoadIndentData twice
        ''' on one DataSet doubles its rows.
        ''' </summary>
        Private Sub Fill(ByVal DS As DataSet, ByVal table As String, ByVal sql As String)
            Dim cmd As New NpgsqlCommand(sql, Connection)
            cmd.Parameters.AddWithValue("StoreCode", StoreCode)
            cmd.Parameters.AddWithValue("Series", TransactionSeries)
            cmd.Parameters.AddWithValue("Number", TransactionNumber)
            cmd.Parameters.AddWithValue("Date", TransactionDate)
            Call New NpgsqlDataAdapter(cmd).Fill(DS, table)
        End Sub
    End Class
End Namespace
