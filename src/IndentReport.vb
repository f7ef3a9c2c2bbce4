Imports DevExpress.XtraReports.UI

''' <summary>
''' The indent report: the store's title, the indent's header lines, then one detail line per item under column captions.
''' </summary>
Public Class IndentReport
    Inherits XtraReport

    ''' <summary>
    ''' The fields are public so a format can set the title text and fill or bind the cells. Field
    ''' initializers run before the constructor body, so New can already place these controls in
    ''' bands.
    ''' </summary>
    Public lblTitle As New XRLabel
    ''' <summary>
    ''' One As New clause over several names gives each name its own XRTableCell.
    ''' </summary>
    Public cellType, cellIndentNo, cellDate, cellFromStore, cellToStore, cellRemarks, cellSNo, cellCode, CellEANCode, cellItemDesc, cellUnit, cellVat, cellStock, cellQty, cellSentQty, cellPendingQty, cellRate, cellValue, cellStatus As New XRTableCell

    ''' <summary>
    ''' Bands go in the order added: title, two header lines of caption and value pairs, column
    ''' captions, then the detail line. The thirteen column captions line up by position with the
    ''' thirteen detail cells, so adding a column means adding to both.
    ''' </summary>
    Public Sub New()
        AddBand(New ReportHeaderBand, lblTitle)
        AddBand(New ReportHeaderBand, Caption("Type"), cellType, Caption("Indent No"), cellIndentNo, Caption("Date"), cellDate)
        AddBand(New ReportHeaderBand, Caption("From Store"), cellFromStore, Caption("To"), cellToStore, Caption("Remarks"), cellRemarks)
        AddBand(New ReportHeaderBand, Caption("S.No"), Caption("Code"), Caption("EAN Code"), Caption("Item Description"), Caption("Unit"), Caption("VAT"),
                Caption("Stock"), Caption("Qty"), Caption("Sent"), Caption("Pending"), Caption("Rate"), Caption("Value"), Caption("Status"))
        AddBand(New DetailBand, cellSNo, cellCode, CellEANCode, cellItemDesc, cellUnit, cellVat, cellStock, cellQty, cellSentQty, cellPendingQty, cellRate, cellValue, cellStatus)
    End Sub

    Private Sub AddBand(ByVal band As Band, ByVal ParamArray controls() As XRControl)
        band.Controls.AddRange(controls)
        Bands.Add(band)
    End Sub

    ''' <summary>
    ''' Each caption is a new fixed-text label with no binding.
    ''' </summary>
    Private Shared Function Caption(ByVal text As String) As XRLabel
        Return New XRLabel With {.Text = text}
    End Function
End Class
