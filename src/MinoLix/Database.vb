Imports System.Configuration
Imports MySqlConnector

Namespace MinoLix.Web

    Friend Module Database

        ''' <summary>
        ''' Runs a stored procedure of the site's database and returns the rows it selects. The
        ''' parameters come as pairs of name and value; Nothing is sent as NULL.
        ''' </summary>
        Function Run(ByVal procedureName As String, ByVal ParamArray nameValuePairs() As Object) As DataTable
            Using connection As New MySqlConnection(ConfigurationManager.ConnectionStrings("MinoLix").ConnectionString)
                Using command As New MySqlCommand(procedureName, connection)
                    command.CommandType = CommandType.StoredProcedure
                    For i As Integer = 0 To nameValuePairs.Length - 1 Step 2
                        command.Parameters.AddWithValue(CStr(nameValuePairs(i)), If(nameValuePairs(i + 1), DBNull.Value))
                    Next

                    connection.Open()
                    Dim rows As New DataTable()
                    Using reader As MySqlDataReader = command.ExecuteReader()
                        rows.Load(reader)
                    End Using
                    Return rows
                End Using
            End Using
        End Function

    End Module

End Namespace
