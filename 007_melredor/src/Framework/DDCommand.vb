Imports FirebirdSql.Data.FirebirdClient

''' <summary>
''' A SQL text with named parameters, run through its context; made by MelreDorContext.NewCommand.
''' </summary>
Public Class DDCommand

    Private ReadOnly _ddx As MelreDorContext
    Private ReadOnly _params As New Dictionary(Of String, Object)

    Public Property CommandText As String

    Friend Sub New(ddx As MelreDorContext)
        _ddx = ddx
    End Sub

    ''' <summary>
    ''' Sets a parameter; the name may carry its leading @.
    ''' </summary>
    Public Sub param(name As String, value As Object)
        _params(name.TrimStart("@"c)) = value
    End Sub

    ''' <summary>
    ''' Yields one T per row while the reader advances, inside the caller's transaction or a read
    ''' transaction of its own that ends with the enumeration.
    ''' </summary>
    Public Iterator Function getEnumerableUsingDataReader(Of T As {DDbase, New})() As IEnumerable(Of T)
        Dim useTransaction As Boolean = Not _ddx.IsTransactionActive
        If useTransaction Then _ddx.BeginRead()
        Try
            Dim cmd As FbCommand = _ddx.SQLCommand(CommandText)
            For Each kv In _params
                cmd.Parameters.Add(New FbParameter(kv.Key, kv.Value))
            Next
            Using dr As FbDataReader = cmd.ExecuteReader
                Dim colmap As New Dictionary(Of String, Integer)(dr.FieldCount)
                For i As Integer = 0 To dr.FieldCount - 1
                    colmap(dr.GetName(i).ToLowerInvariant) = i
                Next
                Do While dr.Read
                    Dim ob As New T
                    ob._ddx = _ddx
                    ob.__LoadingMode = True
                    ob._FromSQLReader(dr, colmap)
                    ob._fromDB = ob._ToDictionary
                    ob.__LoadingMode = False
                    Yield ob
                Loop
            End Using
        Finally
            If useTransaction Then _ddx.EndRead()
        End Try
    End Function

End Class

Partial Public Class MelreDorContext

    Public Function NewCommand() As DDCommand
        Return New DDCommand(Me)
    End Function

    Public Function getSQLScalarValuesLong(sql As String, Optional parameters As Object = Nothing) As List(Of Long)
        Return getSQLScalarValues(sql, parameters).Select(Function(v) CLng(v)).ToList
    End Function

End Class
