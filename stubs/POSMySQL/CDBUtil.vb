' Stand-in for the POS system's own database library (POSMySQL), which can't be had here. It holds
' only the members that the pages call, and runs their SQL as written through MySql.Data.
Namespace POSControl
    Public Class CDBUtil

        ''' <summary>
        ''' Opens a connection to the database of the "POSMySQL" connection string in Web.config. The
        ''' caller closes it.
        ''' </summary>
        Public Function EstablishConnection() As MySqlConnection
            Dim cnn As New MySqlConnection(ConfigurationManager.ConnectionStrings("POSMySQL").ConnectionString)
            cnn.Open()
            Return cnn
        End Function

        ''' <summary>
        ''' Runs a SELECT and returns its rows.
        ''' </summary>
        Public Function List(ByVal query As String, ByVal cnn As MySqlConnection) As DataTable
            Dim table As New DataTable
            Using adapter As New MySqlDataAdapter(query, cnn)
                adapter.Fill(table)
            End Using
            Return table
        End Function

        ''' <summary>
        ''' Runs an INSERT, UPDATE or DELETE.
        ''' </summary>
        Public Sub sqlExecute(ByVal query As String, ByVal cnn As MySqlConnection)
            Using command As New MySqlCommand(query, cnn)
                command.ExecuteNonQuery()
            End Using
        End Sub
    End Class
End Namespace
