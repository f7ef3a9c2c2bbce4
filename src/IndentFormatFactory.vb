Imports Fennoren.Shopaid.Interfaces

''' <summary>
''' The indent print formats built into this assembly, by name.
''' </summary>
Public Class IndentFormatFactory
    Public Shared Function PlugFormat(ByVal name As String) As IIndentPrint
        Select Case name
            Case "ElteRia"
                Return New ElteRia
        End Select
        Return Nothing
    End Function
End Class
