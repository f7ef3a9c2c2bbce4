' Stand-in for the reporting suite's report model (no registry serves it): a report of bands whose
' labels and cells carry a Text or take it from a bound "Table.Column" of a DataSet.
Namespace DevExpress.XtraReports.UI

    Public Class XRBinding
        Public Property PropertyName As String
        Public Property DataSource As Object
        Public Property DataMember As String
    End Class

    Public Class XRBindingCollection
        Inherits List(Of XRBinding)

        Public Overloads Sub Add(propertyName As String, dataSource As Object, dataMember As String)
            Add(New XRBinding With {.PropertyName = propertyName, .DataSource = dataSource, .DataMember = dataMember})
        End Sub
    End Class

    Public Class XRControl
        Public Property Text As String = ""
        Public ReadOnly Property DataBindings As New XRBindingCollection

        ''' <summary>The Text, or the bound column's value in the given row of its table.</summary>
        Public Function GetText(row As Integer) As String
            Dim b = DataBindings.Find(Function(x) x.PropertyName = "Text")
            If b Is Nothing Then Return Text
            Dim path = b.DataMember.Split("."c)
            Return Convert.ToString(DirectCast(b.DataSource, DataSet).Tables(path(0)).Rows(row)(path(1)))
        End Function
    End Class

    Public Class XRLabel
        Inherits XRControl
    End Class

    Public Class XRTableCell
        Inherits XRControl
    End Class

    Public MustInherit Class Band
        Public ReadOnly Property Controls As New List(Of XRControl)
    End Class

    Public Class ReportHeaderBand
        Inherits Band
    End Class

    ''' <summary>Repeats once per row of the report's DataMember table.</summary>
    Public Class DetailBand
        Inherits Band
    End Class

    Public Class XtraReport
        Public Property DataSource As Object
        Public Property DataMember As String
        Public ReadOnly Property Bands As New List(Of Band)
    End Class

End Namespace
