' Builds a parenthesised SQL condition from column and value pairs, together with matching
' Firebird command parameters. Each add call appends a where_clause whose parameter name is the
' column plus the number of parts already added. SQL renders every part and its extra OR values,
' and _AddParameters binds the values under the same names. Both must therefore run over the same
' parts for the names to line up.
Imports FirebirdSql.Data.FirebirdClient

Public Class complex_where_clause
    Private _parts As New List(Of where_clause)
   
    Function add(ByVal whr As String, ByVal v As Object) As complex_where_clause
        Dim parameter As New where_clause
        parameter.column = whr
        parameter.parameter_name = whr & _parts.Count.ToString
        parameter.parameter_value = v
        parameter.sqloperator = "="
        _parts.Add(parameter)
        Return Me
    End Function
    Function addOR(ByVal whr As String, ByVal v As Object) As complex_where_clause
        Dim parameter As New where_clause
        parameter.column = whr
        parameter.parameter_name = whr & _parts.Count.ToString
        parameter.parameter_value = v
        parameter.sqloperator = "="
        _parts.Add(parameter)
        Return Me
    End Function
    ''' <summary>
    ''' Works like the two-argument form, but the caller chooses the operator placed between the
    ''' column and the placeholder.
    ''' </summary>
    Function addOR(ByVal whr As String, ByVal op As String, ByVal v As Object) As complex_where_clause
        Dim parameter As New where_clause
        parameter.column = whr
        parameter.parameter_name = whr & _parts.Count.ToString
        parameter.parameter_value = v
        parameter.sqloperator = op
        _parts.Add(parameter)
        Return Me
    End Function
    Function SQL() As String
        ' No parts give an empty string rather than empty parentheses.
        If _parts.Count = 0 Then
            Return ""
        End If
        Dim andparts As New List(Of String)

        For Each wc As where_clause In _parts
            Dim sqlpart As String
            Dim f As String
            ' parameter_value_format sets where the placeholder goes through {1}; the default
            ' leaves it bare.
            f = "{0} " & wc.sqloperator & " " & wc.parameter_value_format
            If wc.parameter_value Is Nothing Then
                ' Only this Null part uses "is" for "="; the stored operator and the OR values keep
                ' "=". Other operators are kept with a literal Null.
                sqlpart = String.Format("{0} " & If(wc.sqloperator = "=", "is", wc.sqloperator) & " " & wc.parameter_value_format, wc.column, "Null")
            Else
                sqlpart = String.Format(f, wc.column, "@" & wc.parameter_name)
            End If
            Dim or_values2 As New List(Of String)
            or_values2.Add(sqlpart)
            For Each o As Object In wc.or_values
                Dim idx As Integer = wc.or_values.IndexOf(o)
                If o Is Nothing Then
                    sqlpart = String.Format("{0} is null", wc.column)
                Else

                    ' Extra values are named by the parent parameter name plus position, so ID0
                    ' with two OR values uses @ID00 and @ID01.
                    sqlpart = String.Format(f, wc.column, "@" & wc.parameter_name & idx.ToString)
                End If

                or_values2.Add(sqlpart)
            Next
            andparts.Add(String.Join(" OR ", or_values2.ToArray))
        Next
        ' Parts are joined with OR, the same as values inside a part, so the clause matches when
        ' any single comparison does.
        Dim result As String = "(" & String.Join(" OR ", andparts.ToArray) & ")"

        Return result
    End Function


    Sub _AddParameters(cmd As FbCommand)
        For Each wc As where_clause In _parts
            cmd.Parameters.Add(wc.parameter_name, wc.parameter_value)
            For Each v As Object In wc.or_values
                Dim idx As Integer = wc.or_values.IndexOf(v)
                ' Null OR values get no parameter, because SQL writes is null for them.
                If v Is Nothing Then
                Else
                    cmd.Parameters.Add(wc.parameter_name & idx.ToString, v)
                End If
            Next
        Next
    End Sub

    Sub New()
    End Sub
End Class

Public Class where_clause
    Public column As String
    Public parameter_name As String
    Public parameter_value As Object

    ''' <summary>
    ''' Format appended after the operator, where {1} is the parameter placeholder or Null.
    ''' </summary>
    Public parameter_value_format As String = "{1}"
    Public sqloperator As String = "="
    Public or_values As New List(Of Object)
    ''' <summary>
    ''' Adds one more value compared by OR against the same column and returns the clause, so calls
    ''' can be chained.
    ''' </summary>
    Function OrValue(v As Object) As where_clause
        or_values.Add(v)
        Return Me
    End Function
End Class
