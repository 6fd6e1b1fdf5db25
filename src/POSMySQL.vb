Namespace POSMySQL.POSControl
    Public Class CDBUtil
        Public Function EstablishConnection() As MySqlConnection
            ' The connection is opened here and handed back still open. The caller owns it and
            ' must close it.
            Dim objCnn As New MySqlConnection(ConfigurationManager.ConnectionStrings("POSMySQL").ConnectionString)
            objCnn.Open()
            Return objCnn
        End Function
        Public Function List(ByVal strSQL As String, ByVal objCnn As MySqlConnection, ByVal ParamArray values() As Object) As DataTable
            Dim objCmd As New MySqlCommand(strSQL, objCnn)
            ' Values bind by position: the first value becomes @p0, the second @p1, and so on.
            ' Callers must pass them in the order the SQL numbers its placeholders.
            For i As Integer = 0 To values.Length - 1
                objCmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Dim dtResult As New DataTable
            Dim objAdapter As New MySqlDataAdapter(objCmd)
            objAdapter.Fill(dtResult)
            Return dtResult
        End Function
    End Class
End Namespace
