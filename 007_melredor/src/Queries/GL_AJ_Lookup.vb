' Holds one row of a read-only lookup over adjustment journals, with seven columns exposed as
' change-tracked properties. A row is filled either from a data reader by _FromSQLReader, using a
' map from column name to ordinal, or from a dictionary keyed by name by _FromDictionary. Both
' loaders write the backing fields directly, so loading raises no change notifications.
' _ToDictionary emits the same seven keys that _Fields lists and _FromDictionary reads, so a row
' can round-trip through a dictionary. The SQL properties supply the select text and a count query
' built around it; with no table, key or key column, instances describe query results rather than
' an updatable table.
Imports Newtonsoft.Json
Imports System.Xml.Serialization

Namespace Queries
Public Class GL_AJ_Lookup
    Inherits DDBaseGeneric(Of GL_AJ_Lookup)

    ''' <summary>
    ''' Fixed string returned unchanged; IgnoreDataMember keeps it and the other framework
    ''' properties out of data-contract serialization.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public ReadOnly Property __qhash() As String
        Get
            Return "bd8c5af3bea21da197a355ad7d25d7862414d275"
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            ' A Nothing table together with the empty key column below gives this type no table or
            ' key of its own.
            Return Nothing
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            ' Always Nothing; the empty setter ignores any assigned value, so the key cannot be
            ' set.
            Return Nothing
        End Get
        Set(ByVal value As Object)
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property

#Region " Database Properties (GENERATED) "

    ''' <summary>
    ''' Backing field; both loaders assign it directly, bypassing the setter and its notification.
    ''' </summary>
    Private _employeecode As String
    ''' <summary>
    ''' DataMember marks each column property for data-contract serialization, unlike the
    ''' IgnoreDataMember framework properties above.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property employeecode() As String
        Get
            Return _employeecode
        End Get
        Set(ByVal value As String)
            ' A change is detected by value, not reference: Nothing replacing Nothing is no
            ' change, Nothing replacing a string is, and otherwise String.Equals compares the
            ' text.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not (_employeecode Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_employeecode) Then
                changed = True
            End If
            ' Notification fires only on a real change, so assigning "X" twice raises
            ' PropertyHasChanged once.
            If changed Then
                _employeecode = value
                PropertyHasChanged("employeecode")
            End If
        End Set
    End Property


    Private _ajno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property ajno() As System.Nullable(Of Integer)
        Get
            Return _ajno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            ' An empty Nullable counts as a change only if a value was held; otherwise Equals
            ' compares held values, e.g. 5 against an empty field gives False, so 5 is stored and
            ' notified.
            If Not value.HasValue Then
                If _ajno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_ajno) Then
                changed = True
            End If
            If changed Then
                _ajno = value
                PropertyHasChanged("ajno")
            End If
        End Set
    End Property


    Private _description As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not (_description Is Nothing) Then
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


    Private _completed As Boolean
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property completed() As Boolean
        Get
            Return _completed
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            ' A Boolean has no null state, so a single Equals comparison covers every case.
            If Not _completed.Equals(value) Then
                changed = True
            End If
            If changed Then
                _completed = value
                PropertyHasChanged("completed")
            End If
        End Set
    End Property


    Private _editdate As System.Nullable(Of Date)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property editdate() As System.Nullable(Of Date)
        Get
            Return _editdate
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _editdate.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_editdate) Then
                changed = True
            End If
            If changed Then
                _editdate = value
                PropertyHasChanged("editdate")
            End If
        End Set
    End Property


    Private _project_name As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property project_name() As String
        Get
            Return _project_name
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not (_project_name Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_project_name) Then
                changed = True
            End If
            If changed Then
                _project_name = value
                PropertyHasChanged("project_name")
            End If
        End Set
    End Property


    Private _branch_name As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property branch_name() As String
        Get
            Return _branch_name
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not (_branch_name Is Nothing) Then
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
    ''' Builds a new name-to-type map on each call; its seven keys match those read by
    ''' _FromDictionary and written by _ToDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As new Dictionary(Of String, Type)(7)
		d("employeecode") = GetType(String)
		d("ajno") = GetType(System.Nullable(Of Integer))
		d("description") = GetType(String)
		d("completed") = GetType(Boolean)
		d("editdate") = GetType(System.Nullable(Of Date))
		d("project_name") = GetType(String)
		d("branch_name") = GetType(String)
        Return d
    End Function

    ''' <summary>
    ''' A key absent from dict leaves its field untouched, so a partial dictionary updates only the
    ''' fields it names, while DBNull.Value clears a field.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = false)
        Dim o As Object = Nothing
        If dict.TryGetValue("employeecode", o) Then
            If o Is DBNull.Value Then
                _employeecode = Nothing
            Else
                _employeecode = CType(o,String)
            End If
        End If
        If dict.TryGetValue("ajno", o) Then
            If o Is DBNull.Value Then
                _ajno = Nothing
            Else
                _ajno = CType(o,System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("description", o) Then
            If o Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CType(o,String)
            End If
        End If
        If dict.TryGetValue("completed", o) Then
            If o Is DBNull.Value Then
                ' Nothing converted to Boolean is False, so a DBNull completed value loads as
                ' False, not as a missing value.
                _completed = Nothing
            Else
                _completed = CType(o,Boolean)
            End If
        End If
        If dict.TryGetValue("editdate", o) Then
            If o Is DBNull.Value Then
                _editdate = Nothing
            Else
                _editdate = CType(o,System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("project_name", o) Then
            If o Is DBNull.Value Then
                _project_name = Nothing
            Else
                _project_name = CType(o,String)
            End If
        End If
        If dict.TryGetValue("branch_name", o) Then
            If o Is DBNull.Value Then
                _branch_name = Nothing
            Else
                _branch_name = CType(o,String)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Values go in as stored: an empty Nullable boxes to Nothing and a null string stays Nothing,
    ''' never DBNull.Value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(7)
		d("employeecode") = _employeecode
		d("ajno") = _ajno
		d("description") = _description
		d("completed") = _completed
		d("editdate") = _editdate
		d("project_name") = _project_name
		d("branch_name") = _branch_name
        Return d
    End Function

    ''' <summary>
    ''' colidx gives each column's ordinal in reader; a name it lacks leaves that field unchanged,
    ''' so the result set may omit columns. Each non-null value is read with a typed getter, which
    ''' expects the column to hold that data type.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("employeecode",i) Then
            If reader.IsDBNull(i) Then
                _employeecode = Nothing
            Else
                _employeecode = reader.GetString(i)
            End If 
        End If
        If colidx.TryGetValue("ajno",i) Then
            If reader.IsDBNull(i) Then
                _ajno = Nothing
            Else
                ' The Int32 from the reader widens implicitly into the Nullable field.
                _ajno = reader.GetInt32(i)
            End If 
        End If
        If colidx.TryGetValue("description",i) Then
            If reader.IsDBNull(i) Then
                _description = Nothing
            Else
                _description = reader.GetString(i)
            End If 
        End If
        If colidx.TryGetValue("completed",i) Then
            If reader.IsDBNull(i) Then
                _completed = Nothing
            Else
                _completed = reader.GetBoolean(i)
            End If 
        End If
        If colidx.TryGetValue("editdate",i) Then
            If reader.IsDBNull(i) Then
                _editdate = Nothing
            Else
                _editdate = reader.GetDateTime(i)
            End If 
        End If
        If colidx.TryGetValue("project_name",i) Then
            If reader.IsDBNull(i) Then
                _project_name = Nothing
            Else
                _project_name = reader.GetString(i)
            End If 
        End If
        If colidx.TryGetValue("branch_name",i) Then
            If reader.IsDBNull(i) Then
                _branch_name = Nothing
            Else
                _branch_name = reader.GetString(i)
            End If 
        End If
    End Sub

#End Region

#Region " SQL Selects (GENERATED) "

<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overrides ReadOnly Property __SQL_Select_All() As String
     Get
         ' The employee code comes from the journal's edit user; when that join finds no employee,
         ' the subquery takes the editing employee of one detail line's GL entry, and ROWS 1 keeps
         ' the scalar subquery to a single row. With no ORDER BY, which detail line supplies it is
         ' not fixed. LEFT JOINs keep journals lacking a project, branch or editor, giving null
         ' names. The XML literal's CDATA lets the SQL text need no escaping, and .Value returns
         ' it as plain text.
         Return <sql><![CDATA[SELECT
  coalesce(empedit.empcode,(select EMPLOYEES.empcode
from GL_ADJUSTMENTJOURNAL_DETAIL
LEFT JOIN GLDETAIL ON GL_ADJUSTMENTJOURNAL_DETAIL.AUDITNO = GLDETAIL.AUDITNO
LEFT JOIN EMPLOYEES ON GLDETAIL.USEREDIT = EMPLOYEES.EMPNO
where GL_ADJUSTMENTJOURNAL_DETAIL.AJBATCHNO = GL_ADJUSTMENTJOURNAL.AJNO
rows 1)) as EmployeeCode,
  GL_ADJUSTMENTJOURNAL.AJNO,
  GL_ADJUSTMENTJOURNAL.DESCRIPTION,
  GL_ADJUSTMENTJOURNAL.COMPLETED,
  GL_ADJUSTMENTJOURNAL.EDITDATE,
  C_PROJECTS.PROJECT_NAME,
  C_BRANCHES.BRANCH_NAME
FROM
  GL_ADJUSTMENTJOURNAL
  LEFT JOIN EMPLOYEES as empedit ON GL_ADJUSTMENTJOURNAL.EDITUSER = empedit.EMPNO 
  LEFT JOIN C_PROJECTS ON GL_ADJUSTMENTJOURNAL.PROJECTNO = C_PROJECTS.PROJECTNO
  LEFT JOIN C_BRANCHES ON GL_ADJUSTMENTJOURNAL.BRANCHNO = C_BRANCHES.BRANCHNO  ]]></sql>.Value
     End Get
End Property

<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overrides ReadOnly Property __SQL_Count_All() As String
     Get
         ' Wraps the whole select as a derived table so the count equals the rows __SQL_Select_All
         ' returns; any change to that select must be repeated here to keep the two in step.
         Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  coalesce(empedit.empcode,(select EMPLOYEES.empcode
from GL_ADJUSTMENTJOURNAL_DETAIL
LEFT JOIN GLDETAIL ON GL_ADJUSTMENTJOURNAL_DETAIL.AUDITNO = GLDETAIL.AUDITNO
LEFT JOIN EMPLOYEES ON GLDETAIL.USEREDIT = EMPLOYEES.EMPNO
where GL_ADJUSTMENTJOURNAL_DETAIL.AJBATCHNO = GL_ADJUSTMENTJOURNAL.AJNO
rows 1)) as EmployeeCode,
  GL_ADJUSTMENTJOURNAL.AJNO,
  GL_ADJUSTMENTJOURNAL.DESCRIPTION,
  GL_ADJUSTMENTJOURNAL.COMPLETED,
  GL_ADJUSTMENTJOURNAL.EDITDATE,
  C_PROJECTS.PROJECT_NAME,
  C_BRANCHES.BRANCH_NAME
FROM
  GL_ADJUSTMENTJOURNAL
  LEFT JOIN EMPLOYEES as empedit ON GL_ADJUSTMENTJOURNAL.EDITUSER = empedit.EMPNO 
  LEFT JOIN C_PROJECTS ON GL_ADJUSTMENTJOURNAL.PROJECTNO = C_PROJECTS.PROJECTNO
  LEFT JOIN C_BRANCHES ON GL_ADJUSTMENTJOURNAL.BRANCHNO = C_BRANCHES.BRANCHNO  )]]></sql>.Value
     End Get
End Property

#End Region

End Class
End Namespace
