' Stand-in for the reporting suite's web controls (no registry serves it): the viewer writes its
' report as a plain HTML table; the toolbar shows its items, the format combo box as a list. No export.
Imports DevExpress.XtraReports.UI

Namespace DevExpress.XtraReports.Web

    Public Class ReportViewer
        Inherits Control

        Public Property Report As XtraReport

        Protected Overrides Sub Render(w As HtmlTextWriter)
            If Report Is Nothing Then Return
            w.Write("<table id=""{0}"" style=""white-space:pre-line"">", ClientID)
            For Each band In Report.Bands
                Dim rows = If(TypeOf band Is DetailBand, DirectCast(Report.DataSource, DataSet).Tables(Report.DataMember).Rows.Count, 1)
                For r = 0 To rows - 1
                    w.Write("<tr class=""{0}"">", band.GetType().Name)
                    For Each c In band.Controls
                        w.Write("<td>{0}</td>", HttpUtility.HtmlEncode(c.GetText(r)))
                    Next
                    w.Write("</tr>")
                Next
            Next
            w.Write("</table>")
        End Sub
    End Class

    Public Class ListElement
        Public Property Text As String
        Public Property Value As String
    End Class

    Public Class ReportToolbarItem
        Public Property ItemKind As String

        Friend Overridable Sub Render(w As HtmlTextWriter)
            ' Each item is a disabled button showing only its ItemKind, so no command works here,
            ' unlike the suite's toolbar, which drives its viewer.
            w.Write("<button type=""button"" disabled>{0}</button>", ItemKind)
        End Sub
    End Class

    Public Class ReportToolbarButton
        Inherits ReportToolbarItem
    End Class

    <ParseChildren(True)>
    Public Class ReportToolbarComboBox
        Inherits ReportToolbarItem

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Elements As New List(Of ListElement)

        Friend Overrides Sub Render(w As HtmlTextWriter)
            w.Write("<select>")
            For Each e In Elements
                w.Write("<option value=""{0}"">{1}</option>", e.Value, e.Text)
            Next
            w.Write("</select>")
        End Sub
    End Class

    <ParseChildren(True)>
    Public Class ReportToolbar
        Inherits Control

        ''' <summary>
        ''' Never read in this stub; nothing links the toolbar to a viewer.
        ''' </summary>
        Public Property ReportViewerID As String
        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public ReadOnly Property Items As New List(Of ReportToolbarItem)

        Protected Overrides Sub Render(w As HtmlTextWriter)
            w.Write("<div id=""{0}"">", ClientID)
            For Each item In Items
                item.Render(w)
            Next
            w.Write("</div>")
        End Sub
    End Class

End Namespace
