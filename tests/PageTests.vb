Imports System.Text.RegularExpressions
Imports Fennoren.Web.Help
Imports Npgsql

' Through the host that "./run test" starts.
Public Class PageTests
    ''' <summary>
    ''' Downloads the page afresh on every call, so each call reflects the StoreOption rows as they
    ''' stand at that moment.
    ''' </summary>
    Private Shared Function GetPage() As String
        Return New Net.WebClient().DownloadString("http://127.0.0.1:8080/WebForm1.aspx")
    End Function

    ''' <summary>
    ''' Gives the inner HTML of each select element on the page, in page order. The lazy match stops
    ''' at the first closing tag, so there is one entry per combo box.
    ''' </summary>
    Private Shared Function FormatLists() As String()
        Return Regex.Matches(GetPage(), "<select>(.*?)</select>").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    ''' <summary>
    ''' Runs sql on its own connection with no transaction, so the change takes effect at once and
    ''' the page host sees it.
    ''' </summary>
    Private Shared Sub Execute(sql As String)
        Using con = Helper.GetConnection()
            con.Open()
            Call New NpgsqlCommand(sql, con).ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub ShowsSampleIndentPrint()
        Dim page = GetPage()
        For Each part In {"Fennoren Fresh" & vbNewLine & "12 Second Avenue," & vbNewLine & "Anna Nagar," & vbNewLine & "Chennai-600040",
                          "<td>Indent</td>", ": IA/ ANN/ 1", ": 07/21/2015", ": Anna Nagar", ": Central Warehouse", ": Urgent before weekend",
                          "Basmati Rice 5kg", "Sunflower Oil 1L", "Toor Dal 1kg"}
            Assert.Contains(part, page)
        Next
        ' The stub viewer writes one tr of class DetailBand per row, so this counts the sample
        ' indent's detail lines.
        Assert.Equal(20, Regex.Matches(page, "class=""DetailBand""").Count)
    End Sub

    <Fact>
    Public Sub ExportOptionCutsBothToolbarsToPdf()
        Execute("INSERT INTO StoreOption VALUES (2, 'AllowUserExport', '1')")
        ' The Finally removes every option row of store 2, so the next check sees the page without
        ' the export option even if the assertion fails.
        Try
            Assert.Equal({"<option value=""pdf"">Pdf</option>", "<option value=""pdf"">Pdf</option>"}, FormatLists())
        Finally
            Execute("DELETE FROM StoreOption WHERE StoreCode = 2")
        End Try
        ' With the option gone, each combo box should list its five formats again.
        Assert.All(FormatLists(), Sub(list) Assert.Equal(5, Regex.Matches(list, "<option").Count))
    End Sub
End Class
