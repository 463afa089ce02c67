Imports System.Configuration
Imports System.IO
Imports Npgsql

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The test database: db/schema.sql and db/sample.sql laid anew, and SQL run on it.</summary>
Public Module TestDb
    Public Sub Reset()
        Dim folder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "db")
        Execute("DROP SCHEMA public CASCADE; CREATE SCHEMA public; " &
                File.ReadAllText(Path.Combine(folder, "schema.sql")) & File.ReadAllText(Path.Combine(folder, "sample.sql")))
    End Sub

    ''' <summary>Runs the SQL with @p0, @p1, ... as the values, and returns the first value it selects.</summary>
    Public Function Execute(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Using connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
            connection.Open()
            Using command As New NpgsqlCommand(sql, connection)
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("p" & i, values(i))
                Next
                Return command.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>What a visit conversion changes: the visits, the patients' MRD numbers and the MRD serials.</summary>
    Public Function Snapshot() As String
        Return CStr(Execute("SELECT (SELECT count(*) FROM visit) || ' | ' || (SELECT string_agg(pt_no || '=' || coalesce(ptc_mrdserno, ''), ',' ORDER BY pt_no) FROM patient) || ' | ' || (SELECT string_agg(ms_lastno::text, ',') FROM mrdserial)"))
    End Function
End Module
