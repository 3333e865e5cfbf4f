''' <summary>
''' The test database: MariaDB started by scripts/db.sh, reached through the libraries with
''' Provider "Oracle". MM_CONNECTION overrides the connection string.
''' </summary>
Public Module Db
    Public ReadOnly Provider As String = "Oracle"
    Public ReadOnly Connection As String = If(Environment.GetEnvironmentVariable("MM_CONNECTION"),
        "Server=127.0.0.1;Port=3307;Database=lanmetec;User ID=mm;Password=mm;Connection Reset=false")

    ''' <summary>Runs SQL directly, for a test's setup and its checks.</summary>
    Public Function Query(ByVal sql As String, ParamArray values() As Object) As DataTable
        Using con As New MySqlConnection(Connection), cmd As New MySqlCommand(sql, con)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            con.Open()
            Dim dt As New DataTable
            Using r As MySqlDataReader = cmd.ExecuteReader()
                dt.Load(r)
            End Using
            Return dt
        End Using
    End Function

    Public Function Scalar(ByVal sql As String, ParamArray values() As Object) As Object
        Dim dt As DataTable = Query(sql, values)
        Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0)(0))
    End Function
End Module
