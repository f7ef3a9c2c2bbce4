Imports Fennoren.Indent.Transaction
Imports Fennoren.Shopaid.Interfaces
Imports Fennoren.Web.Help
Imports Npgsql

Public Class PrintTests
    ' Sets the transaction as Page_Load does and prints it through the connection's open transaction.
    Private Shared Function Print(format As IIndentPrint, con As Common.DbConnection, storeCode As Integer, number As Integer) As IndentReport
        ' Only the key fields, Type and Connection are set. RegionCode and IsPending keep their
        ' defaults of 0 and False.
        format.StoreCode = storeCode
        format.TransactionDate = #7/21/2015#
        format.TransactionNumber = number
        format.TransactionSeries = "IA"
        format.Type = "Indent"
        format.Connection = con
        ' Narrowing the Object result to IndentReport throws if a format builds some other report
        ' type.
        Return format.CreatePrint()
    End Function

    ''' <summary>
    ''' Finds the format by assembly and type name through reflection instead of
    ''' IndentFormatFactory. The conversion to IIndentPrint fails if that type does not implement
    ''' it.
    ''' </summary>
    Private Shared Function PagePlugIn() As IIndentPrint
        Return Activator.CreateInstance(Reflection.Assembly.Load("Fennoren.Indent.Transaction.ElteRia").GetType("Fennoren.Indent.Transaction.ElteRia"))
    End Function

    <Fact>
    Public Sub CreatePrintBuildsTitleNumberAndTwentyLines()
        Using con = Helper.GetConnection()
            con.Open()
            ' Every insert runs inside tx, which is never committed, so disposing it rolls all the
            ' test rows back.
            Using tx = con.BeginTransaction()
                ' Stores 90 to 92 cover a full address, empty address parts and null columns. Each
                ' gets indent 5 on the same date Print uses, and only store 90 gets detail rows,
                ' two of them.
                Call New NpgsqlCommand("INSERT INTO Store VALUES (90, 'Ninety', 'Brand', 'NT', 'Line 1', '', 'Line 3', 'Madurai', '625001'), " &
                    "(91, 'No City', 'Brand', 'NC', 'Line 1', '', '', '', '625002'), (92, 'Nulls', NULL, 'NL', 'Line 1', NULL, NULL, 'Madurai', NULL); " &
                    "INSERT INTO Indent VALUES (90, 'IA', 5, '2015-07-21', 1, ''), (91, 'IA', 5, '2015-07-21', 1, ''), (92, 'IA', 5, '2015-07-21', NULL, ''); " &
                    "INSERT INTO IndentDetail VALUES (90, 'IA', 5, '2015-07-21', 1, 101, 1, 2, 0, ''), (90, 'IA', 5, '2015-07-21', 2, 102, 1, 2, 0, '')", con).ExecuteNonQuery()

                ' Only two detail rows exist, yet the test expects twenty in the report's
                ' IndentDetail table, so the format is expected to pad the lines out to twenty.
                Dim report = Print(PagePlugIn(), con, 90, 5)
                Assert.Equal("Brand" & vbNewLine & "Line 1," & vbNewLine & "Line 3," & vbNewLine & "Madurai-625001", report.lblTitle.Text)
                ' The expected number reads series, the store's short code, then the indent
                ' number.
                Assert.Equal(": IA/ NT/ 5", report.cellIndentNo.Text)
                Assert.Equal(20, DirectCast(report.DataSource, DataSet).Tables("IndentDetail").Rows.Count)
                Assert.Equal("Brand" & vbNewLine & "Line 1," & vbNewLine, Print(PagePlugIn(), con, 91, 5).lblTitle.Text)
                ' Database nulls in the store's title columns and an indent with no warehouse are left out.
                Dim nulls = Print(PagePlugIn(), con, 92, 5)
                Assert.Equal("Line 1," & vbNewLine & "Madurai", nulls.lblTitle.Text)
                Assert.Equal("", nulls.cellToStore.Text)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub CreatePrintOfMissingStoreFailsAtStoreStage()
        Using con = Helper.GetConnection()
            con.Open()
            ' Store 99 has no rows at all. The format is expected to raise an ApplicationException
            ' whose message ends with ErrChk : 3.
            Dim ex = Assert.Throws(Of ApplicationException)(Function() Print(PagePlugIn(), con, 99, 1))
            Assert.EndsWith("ErrChk : 3", ex.Message)
        End Using
    End Sub

    <Fact>
    Public Sub PlugFormatGivesBuiltInFormatOfTheName()
        Using con = Helper.GetConnection()
            con.Open()
            ' The factory knows only the name ElteRia; any other name gives Nothing.
            Dim w = IndentFormatFactory.PlugFormat("ElteRia")
            Assert.IsType(Of ElteRia)(w)
            ' Store 2, indent 1 is the indent shown on the sample page, hence the same number
            ' text.
            Assert.Equal(": IA/ ANN/ 1", Print(w, con, 2, 1).cellIndentNo.Text)
        End Using
    End Sub
End Class
