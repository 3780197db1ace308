Imports MySql.Data.MySqlClient
''' <summary>
''' What the tests share: the test database of the host's .config (the example's) and the address
''' of the stand-in services that the test command starts.
''' </summary>
Public Module TestEnv
    Public Const ServicesUrl As String = "http://127.0.0.1:18765/"

    ''' <summary>Runs a statement on the test database (for setting up and checking rows).</summary>
    Public Function Sql(sSQL As String, ParamArray pars() As Object) As Object
        Using conn = OpenConn()
            Using cmd As New MySqlCommand(sSQL, conn)
                For i As Integer = 0 To pars.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, pars(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Function OpenConn() As MySqlConnection
        Dim conn As New MySqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("DATEN").ConnectionString)
        conn.Open()
        Return conn
    End Function

    ''' <summary>A new empty folder below the temp folder.</summary>
    Public Function NewFolder() As String
        Dim s As String = IO.Path.Combine(IO.Path.GetTempPath(), "ixt_" & Guid.NewGuid().ToString("N")) & IO.Path.DirectorySeparatorChar
        IO.Directory.CreateDirectory(s)
        Return s
    End Function
End Module
