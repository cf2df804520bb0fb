' Defines a read query over branch rows and the row type it fills. The query class sets
' _readonly_fast_mode, and its shared All runs a fresh query and returns its List.
' branch_combo_lookup holds BRANCHNO and BRANCH_NAME from C_BRANCHES and supplies its select and
' count SQL. It fills its fields from a dictionary or a data reader, and its setters raise
' PropertyHasChanged only when a value actually changes.
Imports System.Runtime.Serialization

Namespace Queries
Public Class branch_combo_lookup_qry
    Inherits MelreDorQuery(Of branch_combo_lookup)

    Public Sub New(ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Each call builds and runs a new query; nothing is cached between calls.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of branch_combo_lookup)
        Dim q As New branch_combo_lookup_qry(ddx)
        Call q.Run()
        Return q.List
    End Function

End Class

Public Class branch_combo_lookup
    Inherits DDBaseGeneric(Of branch_combo_lookup)

    Private _branchno As Integer?
    Private _branch_name As String

    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            Return "99dcc062e908671e9c39e8d5d1eec887822e42d2"
        End Get
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The setter discards whatever is assigned, so reading back always gives Nothing.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)
        End Set
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    <DataMember>
    Public Overridable Property branchno As Integer?
        Get
            Return _branchno
        End Get
        Set(value As Integer?)
            ' Nothing to Nothing is no change, while 5 to Nothing or 5 to 7 is a change. The field
            ' is updated before PropertyHasChanged, so listeners read the new value.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _branchno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_branchno) Then
                changed = True
            End If
            If changed Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property branch_name As String
        Get
            Return _branch_name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _branch_name IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_branch_name) Then
                changed = True
            End If
            If changed Then
                _branch_name = value
                PropertyHasChanged("branch_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps each column name to its type; the capacity of 2 matches the two columns.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As New Dictionary(Of String, Type)(2)
        fields("branchno") = GetType(Integer?)
        fields("branch_name") = GetType(String)
        Return fields
    End Function

    ''' <summary>
    ''' Writes the fields directly and bypasses the setters, so no PropertyHasChanged is raised.
    ''' Absent keys leave a field as it was, and DBNull becomes Nothing. DirectCast needs a boxed
    ''' Integer, so a Long value would throw InvalidCastException.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        Dim v As Object = Nothing
        If dict.TryGetValue("branchno", v) Then
            If v Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = DirectCast(v, Integer?)
            End If
        End If
        If dict.TryGetValue("branch_name", v) Then
            If v Is DBNull.Value Then
                _branch_name = Nothing
            Else
                _branch_name = CStr(v)
            End If
        End If
    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(2)
        ' Nulls come out as Nothing, not DBNull.
        dict("branchno") = _branchno
        dict("branch_name") = _branch_name
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals. A column missing from it is skipped, and
    ''' GetInt32 expects that column to hold a 32-bit integer.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("branch_name", i) Then
            If reader.IsDBNull(i) Then
                _branch_name = Nothing
            Else
                _branch_name = reader.GetString(i)
            End If
        End If
    End Sub

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            Return <sql><![CDATA[SELECT
  C_BRANCHES.BRANCHNO,
  C_BRANCHES.BRANCH_NAME
FROM
  C_BRANCHES]]></sql>.Value
        End Get
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' Counts by wrapping the full select as a subquery, so the count matches the rows the
            ' select returns.
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  C_BRANCHES.BRANCHNO,
  C_BRANCHES.BRANCH_NAME
FROM
  C_BRANCHES)]]></sql>.Value
        End Get
    End Property

End Class
End Namespace
