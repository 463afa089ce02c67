Imports System.Text
Imports Npgsql
Imports NpgsqlTypes

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' The conditions of a RetrieveAsDt call. Each Add is "field operator value" followed by its
    ''' joiner (And, Or or blank) to the next condition.
    ''' </summary>
    Public Class Criteria
        Private ReadOnly _conditions As New List(Of Tuple(Of String, String, Object, String))

        Public Sub Add(ByVal field As String, ByVal [operator] As String, ByVal value As Object, ByVal joiner As String)
            _conditions.Add(Tuple.Create(field, [operator], value, joiner))
        End Sub

        Public Sub Clear()
            _conditions.Clear()
        End Sub

        ''' <summary>
        ''' Appends the conditions to the command as its WHERE clause. Each value is a parameter;
        ''' text is sent untyped, so PostgreSQL reads it as the type of the column it is compared with.
        ''' </summary>
        Friend Sub ApplyTo(ByVal command As NpgsqlCommand)
            If _conditions.Count = 0 Then Return
            Dim where As New StringBuilder(" WHERE")
            For Each condition In _conditions
                Dim parameter As New NpgsqlParameter("c" & command.Parameters.Count, If(condition.Item3, DBNull.Value))
                If TypeOf condition.Item3 Is String Then parameter.NpgsqlDbType = NpgsqlDbType.Unknown
                command.Parameters.Add(parameter)
                where.Append(" " & condition.Item1 & " " & condition.Item2 & " @" & parameter.ParameterName & " " & condition.Item4)
            Next
            command.CommandText &= where.ToString()
        End Sub
    End Class
End Namespace
