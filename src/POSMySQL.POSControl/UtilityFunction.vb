Imports MySql.Data.MySqlClient

Namespace POSMySQL.POSControl

    Public Class FormatClass
        Public MaterialQtyFormat As String
    End Class

    Public Class UtilityFunction

        ' Sets the material quantity format from the number of quantity decimals kept in the database.
        Public Sub FormatParam(ByVal formatObject As FormatClass, ByVal langID As Integer, ByVal objCnn As MySqlConnection)
            Dim qtyDecimal As Integer = New CDBUtil().List("SELECT QtyDecimal FROM ProgramSetting", objCnn).Rows(0)("QtyDecimal")
            formatObject.MaterialQtyFormat = "#,##0" & If(qtyDecimal > 0, "." & New String("0"c, qtyDecimal), "")
        End Sub

    End Class

End Namespace
