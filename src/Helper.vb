Imports System.Configuration
Imports Npgsql

Namespace Global.Fennoren.Web.Help
    Public Class Helper
        ''' <summary>A new, unopened connection from the "Indent" connection string of the config.</summary>
        Public Shared Function GetConnection() As Data.Common.DbConnection
            Return New NpgsqlConnection(ConfigurationManager.ConnectionStrings("Indent").ConnectionString)
        End Function

        ''' <summary>The store's value of the option paramKey, read through con and trans; "0" where it has none.</summary>
        Public Shared Function GetOptionValue4ParamKey(ByVal paramKey As String, ByVal storeCode As Integer, ByVal con As Data.Common.DbConnection, ByVal trans As Data.Common.DbTransaction) As String
            Dim cmd As New NpgsqlCommand("SELECT ParamValue FROM StoreOption WHERE StoreCode = @StoreCode AND ParamKey = @ParamKey", con, trans)
            cmd.Parameters.AddWithValue("StoreCode", storeCode)
            cmd.Parameters.AddWithValue("ParamKey", paramKey)
            Return If(cmd.ExecuteScalar(), "0").ToString()
        End Function
    End Class
End Namespace
