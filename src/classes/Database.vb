Namespace Passwordstate

    ' The application's SQLite database, named by the "Database" connection string in web.config.
    Friend Module Database

        ' Runs SQL whose values are passed as parameters @p0, @p1, ... and returns what it selects.
        Function Query(sql As String, ParamArray values() As Object) As DataTable
            Using connection As New SqliteConnection(ConfigurationManager.ConnectionStrings("Database").ConnectionString), command = connection.CreateCommand()
                connection.Open()
                command.CommandText = sql
                For i = 0 To values.Length - 1
                    command.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Dim table As New DataTable
                table.Load(command.ExecuteReader())
                Return table
            End Using
        End Function

        ' The signed-in user, as Common.QuerySessionStatus keeps it in the session.
        Function UserID() As String
            Return HttpContext.Current.Session("UserID")
        End Function

    End Module

End Namespace
