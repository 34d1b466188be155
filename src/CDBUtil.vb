Namespace POSMySQL.POSControl

    Public Class CDBUtil

        ' Opens the connection named POSConnection in Web.config.
        Public Function EstablishConnection() As MySqlConnection
            Dim objCnn As New MySqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("POSConnection").ConnectionString)
            objCnn.Open()
            Return objCnn
        End Function

        ' Runs a query, with the values of its parameters, and returns its rows.
        Public Function List(ByVal sql As String, ByVal objCnn As MySqlConnection, ByVal ParamArray parameters() As MySqlParameter) As DataTable
            Dim objCmd As New MySqlCommand(sql, objCnn)
            objCmd.Parameters.AddRange(parameters)
            Dim dt As New DataTable
            Using objAdapter As New MySqlDataAdapter(objCmd)
                objAdapter.Fill(dt)
            End Using
            Return dt
        End Function

    End Class

End Namespace
