Public Class ddTable
    Public tblname As String
    Public _primarykeycolumn As ddColumn
    ''' <summary>
    ''' Indexes declared with Index (not the ones Firebird makes for keys).
    ''' </summary>
    Public _indexes As New List(Of ddIndex)
    ''' <summary>
    ''' Full CREATE OR ALTER TRIGGER / VIEW / PROCEDURE statements run after all tables exist.
    ''' </summary>
    Public _triggers As New List(Of String)
    Private ReadOnly _columns As New List(Of ddColumn)

    Public Sub New(name As String)
        tblname = name
    End Sub

    Public ReadOnly Property Columns As List(Of ddColumn)
        Get
            Return _columns
        End Get
    End Property

    Public Function PrimaryKey(name As String, type As ddTypes) As ddColumn
        Dim c = Column(name, type)
        c._primarykey = True
        c.NotNull = True
        If type = ddTypes.aInteger OrElse type = ddTypes.LongInteger OrElse type = ddTypes.aSmallInt Then
            c.generatorName = ddSync.ShortName(tblname.ToUpper & "_GEN")
        End If
        _primarykeycolumn = c
        Return c
    End Function

    Public Function Column(name As String, type As ddTypes) As ddColumn
        Dim c As New ddColumn(name, type)
        _columns.Add(c)
        Return c
    End Function

    Public Function Index(name As String, ParamArray columns() As String) As ddIndex
        Dim i As New ddIndex With {.name = name, .columns = columns.ToList}
        _indexes.Add(i)
        Return i
    End Function

    Public Function Trigger(sql As String) As ddTable
        _triggers.Add(sql)
        Return Me
    End Function

    Public Function getColByName(name As String) As ddColumn
        Return _columns.FirstOrDefault(Function(c) String.Equals(c._colname, name, StringComparison.OrdinalIgnoreCase))
    End Function

    Public Function ContainsColumn(name As String) As Boolean
        Return getColByName(name) IsNot Nothing
    End Function
End Class

Public Class ddIndex
    Public name As String
    Public columns As List(Of String)
    Public unique As Boolean
    Public descending As Boolean
End Class
