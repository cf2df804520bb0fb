' Holds one bank-branch row that pairs a branch's code, name and number with its bank's
' description. It is read from a fixed join and has no table or key of its own. Rows load through
' _FromSQLReader or _FromDictionary, which set the backing fields directly without change
' notification. Afterwards the setters notify only on a real change, and _ToDictionary returns the
' four fields under the same names. The select and count texts repeat one query body and must
' change together.
Imports System.Runtime.Serialization

Namespace Queries
Public Class common_bank_branch
    Inherits DDBaseGeneric(Of common_bank_branch)

    ''' <summary>
    ''' All four fields are nullable, so a NULL column loads as Nothing and none is forced to a
    ''' default.
    ''' </summary>
    Private _description As String
    Private _branchcode As String
    Private _branchname As String
    Private _bankbranchno As Integer?

    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            Return "ac042b6be4a88e4fb0f4d81abec86a89c2901b01"
        End Get
    End Property

    ''' <summary>
    ''' No table backs this row, so Nothing is returned. The key members below are empty too, and
    ''' the key setter discards its value.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property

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
    Public Overridable Property description As String
        Get
            Return _description
        End Get
        Set(value As String)
            ' A cleared or differing value marks a change. String comparison is ordinal and
            ' case-sensitive, so "Main" to "MAIN" notifies while "Main" to "Main" does not.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _description IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_description) Then
                changed = True
            End If
            If changed Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property branchcode As String
        Get
            Return _branchcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _branchcode IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_branchcode) Then
                changed = True
            End If
            If changed Then
                _branchcode = value
                PropertyHasChanged("branchcode")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property branchname As String
        Get
            Return _branchname
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _branchname IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_branchname) Then
                changed = True
            End If
            If changed Then
                _branchname = value
                PropertyHasChanged("branchname")
            End If
        End Set
    End Property

    <DataMember>
    Public Overridable Property bankbranchno As Integer?
        Get
            Return _bankbranchno
        End Get
        Set(value As Integer?)
            ' The number counts as changed when it goes from a value to Nothing or to a different
            ' number; Nothing over Nothing stays silent.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _bankbranchno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_bankbranchno) Then
                changed = True
            End If
            If changed Then
                _bankbranchno = value
                PropertyHasChanged("bankbranchno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps the four column names to their CLR types, using the same keys as the load and export
    ''' methods.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim fields As New Dictionary(Of String, Type)(4)
        fields("description") = GetType(String)
        fields("branchcode") = GetType(String)
        fields("branchname") = GetType(String)
        fields("bankbranchno") = GetType(Integer?)
        Return fields
    End Function

    ''' <summary>
    ''' Only keys present in dict are applied, so absent keys keep their current values.
    ''' DBNull.Value clears a field, and strings convert with CStr. The branch number must arrive
    ''' boxed as an Integer, or DirectCast throws.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        Dim fieldValue As Object = Nothing
        If dict.TryGetValue("description", fieldValue) Then
            If fieldValue Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CStr(fieldValue)
            End If
        End If
        If dict.TryGetValue("branchcode", fieldValue) Then
            If fieldValue Is DBNull.Value Then
                _branchcode = Nothing
            Else
                _branchcode = CStr(fieldValue)
            End If
        End If
        If dict.TryGetValue("branchname", fieldValue) Then
            If fieldValue Is DBNull.Value Then
                _branchname = Nothing
            Else
                _branchname = CStr(fieldValue)
            End If
        End If
        If dict.TryGetValue("bankbranchno", fieldValue) Then
            If fieldValue Is DBNull.Value Then
                _bankbranchno = Nothing
            Else
                _bankbranchno = DirectCast(fieldValue, Integer?)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exports the fields under their column names; an empty bankbranchno is stored as Nothing, not
    ''' as DBNull.Value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim result As New Dictionary(Of String, Object)(4)
        result("description") = _description
        result("branchcode") = _branchcode
        result("branchname") = _branchname
        result("bankbranchno") = _bankbranchno
        Return result
    End Function

    ''' <summary>
    ''' Columns missing from colidx are skipped. Each present column is tested for NULL before the
    ''' typed read, and GetInt32 needs bankbranchno to be a 32-bit integer column.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                _description = Nothing
            Else
                _description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("branchcode", idx) Then
            If reader.IsDBNull(idx) Then
                _branchcode = Nothing
            Else
                _branchcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("branchname", idx) Then
            If reader.IsDBNull(idx) Then
                _branchname = Nothing
            Else
                _branchname = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("bankbranchno", idx) Then
            If reader.IsDBNull(idx) Then
                _bankbranchno = Nothing
            Else
                _bankbranchno = reader.GetInt32(idx)
            End If
        End If
    End Sub

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' The inner join gives one row per branch, carrying its bank's description. Banks with
            ' no branches, and branches whose BANKNO matches no bank, are left out. Rows come back
            ' in no set order, since there is no order by.
            Return <sql><![CDATA[SELECT
  C_BANKS.DESCRIPTION,
  C_BANKBRANCHES.BRANCHCODE,
  C_BANKBRANCHES.BRANCHNAME,
  C_BANKBRANCHES.BANKBRANCHNO
FROM
  C_BANKS
  INNER JOIN C_BANKBRANCHES ON C_BANKBRANCHES.BANKNO = C_BANKS.BANKNO]]></sql>.Value
        End Get
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' Counts the same join by wrapping the select as a derived table, so the two texts
            ' must be kept identical.
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  C_BANKS.DESCRIPTION,
  C_BANKBRANCHES.BRANCHCODE,
  C_BANKBRANCHES.BRANCHNAME,
  C_BANKBRANCHES.BANKBRANCHNO
FROM
  C_BANKS
  INNER JOIN C_BANKBRANCHES ON C_BANKBRANCHES.BANKNO = C_BANKS.BANKNO)]]></sql>.Value
        End Get
    End Property
End Class
End Namespace
