Imports System.Configuration
Imports System.Data
Imports MySql.Data.MySqlClient

Namespace POSMySQL.POSControl

    Public Class CDBUtil

        Public Function EstablishConnection() As MySqlConnection
            ' Returns an already opened connection built from the Inventory connection string; the
            ' caller owns it and must close it, as the report page does in Finally.
            Dim objCnn As New MySqlConnection(ConfigurationManager.ConnectionStrings("Inventory").ConnectionString)
            objCnn.Open()
            Return objCnn
        End Function

        ' Runs a query whose values go in as @p0, @p1, ... in the order given, and returns its rows.
        Public Function List(ByVal strSQL As String, ByVal objCnn As MySqlConnection, ByVal ParamArray values() As Object) As DataTable
            Dim objCmd As New MySqlCommand(strSQL, objCnn)
            For i As Integer = 0 To values.Length - 1
                objCmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim dtResult As New DataTable
            Using objReader As MySqlDataReader = objCmd.ExecuteReader()
                ' Load reads every row before the reader is disposed, so the table stays usable
                ' after the connection closes; values beyond the placeholders in the text are
                ' bound and ignored.
                dtResult.Load(objReader)
            End Using
            Return dtResult
        End Function

    End Class

End Namespace
