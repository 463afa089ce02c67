Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' Runs SQL on the OP database of the connection string "CAS". The values of a statement are
    ''' always parameters, named @p0, @p1, ... in the order they are given.
    ''' </summary>
    Friend Module DataAccess
        Friend Function Connect() As NpgsqlConnection
            Dim connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
            connection.Open()
            Return connection
        End Function

        Private Function NewCommand(ByVal connection As NpgsqlConnection, ByVal sql As String, ByVal values() As Object) As NpgsqlCommand
            Dim command As New NpgsqlCommand(sql, connection)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
            Next
            Return command
        End Function

        Friend Function Fill(ByVal command As NpgsqlCommand) As DataTable
            Dim table As New DataTable
            Using adapter As New NpgsqlDataAdapter(command)
                adapter.Fill(table)
            End Using
            Return table
        End Function

        Friend Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Using connection = Connect()
                Return GetTable(connection, sql, values)
            End Using
        End Function

        Friend Function GetTable(ByVal connection As NpgsqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Return Fill(NewCommand(connection, sql, values))
        End Function

        ''' <summary>The first column of the first row, or DBNull when there is no row.</summary>
        Friend Function GetValue(ByVal sql As String, ByVal ParamArray values() As Object) As Object
            Using connection = Connect()
                Return GetValue(connection, sql, values)
            End Using
        End Function

        Friend Function GetValue(ByVal connection As NpgsqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As Object
            Return If(NewCommand(connection, sql, values).ExecuteScalar(), DBNull.Value)
        End Function

        Friend Function Execute(ByVal connection As NpgsqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As Integer
            Return NewCommand(connection, sql, values).ExecuteNonQuery()
        End Function

        ''' <summary>The rows of a query whose WHERE clause cris adds.</summary>
        Friend Function Retrieve(ByVal sql As String, ByVal cris As Criteria) As DataTable
            Using connection = Connect(), command As New NpgsqlCommand(sql, connection)
                cris.ApplyTo(command)
                Return Fill(command)
            End Using
        End Function
    End Module
End Namespace
