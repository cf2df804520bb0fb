Imports Newtonsoft.Json
Imports System.Xml.Serialization

Namespace Queries
Public Class GL_CashJournal_Lookup
    Inherits DDBaseGeneric(Of GL_CashJournal_Lookup)

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public ReadOnly Property __qhash() As String
        Get
            Return "04b1139b4051adca32bc6f7fb5a956c60bb6b243"
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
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

    Private _journalno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property journalno() As System.Nullable(Of Integer)
        Get
            Return _journalno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _journalno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(_journalno) Then
                changed = True
            End If
            If changed Then
                _journalno = value
                PropertyHasChanged("journalno")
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
            If Not _completed.Equals(value) Then
                changed = True
            End If
            If changed Then
                _completed = value
                PropertyHasChanged("completed")
            End If
        End Set
    End Property


    Private _is_approved As Boolean
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property is_approved() As Boolean
        Get
            Return _is_approved
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            If Not _is_approved.Equals(value) Then
                changed = True
            End If
            If changed Then
                _is_approved = value
                PropertyHasChanged("is_approved")
            End If
        End Set
    End Property


    Private _jtype As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property jtype() As String
        Get
            Return _jtype
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not (_jtype Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_jtype) Then
                changed = True
            End If
            If changed Then
                _jtype = value
                PropertyHasChanged("jtype")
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


    Private _glaccount_descr As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property glaccount_descr() As String
        Get
            Return _glaccount_descr
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not (_glaccount_descr Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_glaccount_descr) Then
                changed = True
            End If
            If changed Then
                _glaccount_descr = value
                PropertyHasChanged("glaccount_descr")
            End If
        End Set
    End Property


    Private _employeecode As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property employeecode() As String
        Get
            Return _employeecode
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not (_employeecode Is Nothing) Then
                    changed = True
                End If
            ElseIf Not value.Equals(_employeecode) Then
                changed = True
            End If
            If changed Then
                _employeecode = value
                PropertyHasChanged("employeecode")
            End If
        End Set
    End Property

    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As new Dictionary(Of String, Type)(10)
		d("journalno") = GetType(System.Nullable(Of Integer))
		d("description") = GetType(String)
		d("completed") = GetType(Boolean)
		d("is_approved") = GetType(Boolean)
		d("jtype") = GetType(String)
		d("editdate") = GetType(System.Nullable(Of Date))
		d("project_name") = GetType(String)
		d("branch_name") = GetType(String)
		d("glaccount_descr") = GetType(String)
		d("employeecode") = GetType(String)
        Return d
    End Function

    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = false)
        Dim o As Object = Nothing
        If dict.TryGetValue("journalno", o) Then
            If o Is DBNull.Value Then
                _journalno = Nothing
            Else
                _journalno = CType(o,System.Nullable(Of Integer))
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
                _completed = Nothing
            Else
                _completed = CType(o,Boolean)
            End If
        End If
        If dict.TryGetValue("is_approved", o) Then
            If o Is DBNull.Value Then
                _is_approved = Nothing
            Else
                _is_approved = CType(o,Boolean)
            End If
        End If
        If dict.TryGetValue("jtype", o) Then
            If o Is DBNull.Value Then
                _jtype = Nothing
            Else
                _jtype = CType(o,String)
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
        If dict.TryGetValue("glaccount_descr", o) Then
            If o Is DBNull.Value Then
                _glaccount_descr = Nothing
            Else
                _glaccount_descr = CType(o,String)
            End If
        End If
        If dict.TryGetValue("employeecode", o) Then
            If o Is DBNull.Value Then
                _employeecode = Nothing
            Else
                _employeecode = CType(o,String)
            End If
        End If
    End Sub

    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(10)
		d("journalno") = _journalno
		d("description") = _description
		d("completed") = _completed
		d("is_approved") = _is_approved
		d("jtype") = _jtype
		d("editdate") = _editdate
		d("project_name") = _project_name
		d("branch_name") = _branch_name
		d("glaccount_descr") = _glaccount_descr
		d("employeecode") = _employeecode
        Return d
    End Function

    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("journalno",i) Then
            If reader.IsDBNull(i) Then
                _journalno = Nothing
            Else
                _journalno = reader.GetInt32(i)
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
        If colidx.TryGetValue("is_approved",i) Then
            If reader.IsDBNull(i) Then
                _is_approved = Nothing
            Else
                _is_approved = reader.GetBoolean(i)
            End If 
        End If
        If colidx.TryGetValue("jtype",i) Then
            If reader.IsDBNull(i) Then
                _jtype = Nothing
            Else
                _jtype = reader.GetString(i)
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
        If colidx.TryGetValue("glaccount_descr",i) Then
            If reader.IsDBNull(i) Then
                _glaccount_descr = Nothing
            Else
                _glaccount_descr = reader.GetString(i)
            End If 
        End If
        If colidx.TryGetValue("employeecode",i) Then
            If reader.IsDBNull(i) Then
                _employeecode = Nothing
            Else
                _employeecode = reader.GetString(i)
            End If 
        End If
    End Sub

#End Region

#Region " SQL Selects (GENERATED) "

<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overrides ReadOnly Property __SQL_Select_All() As String
     Get
         Return <sql><![CDATA[SELECT
  GL_CASH_JOURNAL.JOURNALNO,
  GL_CASH_JOURNAL.DESCRIPTION,
  GL_CASH_JOURNAL.COMPLETED,
  GL_CASH_JOURNAL.IS_APPROVED,
  GL_CASH_JOURNAL.JTYPE,
  GL_CASH_JOURNAL.EDITDATE,
  C_PROJECTS.PROJECT_NAME,
  C_BRANCHES.BRANCH_NAME,
  GLACCOUNT.C_PATH AS GLAccount_DESCR,
  Min(EMPLOYEES.EMPCODE) AS EmployeeCode
FROM
  GL_CASH_JOURNAL
  LEFT JOIN GL_CASH_JOURNAL_DETAIL ON GL_CASH_JOURNAL_DETAIL.JOURNALNO = GL_CASH_JOURNAL.JOURNALNO
  LEFT JOIN C_PROJECTS ON GL_CASH_JOURNAL.PROJECTNO = C_PROJECTS.PROJECTNO
  INNER JOIN C_BRANCHES ON GL_CASH_JOURNAL.BRANCHNO = C_BRANCHES.BRANCHNO
  LEFT JOIN GLACCOUNT ON GL_CASH_JOURNAL.GLACCOUNTNO = GLACCOUNT.ACCOUNTNO
  LEFT JOIN GLDETAIL ON GL_CASH_JOURNAL_DETAIL.AUDITNO = GLDETAIL.AUDITNO
  LEFT JOIN EMPLOYEES ON GLDETAIL.USEREDIT = EMPLOYEES.EMPNO
GROUP BY
  GL_CASH_JOURNAL.JOURNALNO,
  GL_CASH_JOURNAL.DESCRIPTION,
  GL_CASH_JOURNAL.COMPLETED,
  GL_CASH_JOURNAL.IS_APPROVED,
  GL_CASH_JOURNAL.JTYPE,
  GL_CASH_JOURNAL.EDITDATE,
  C_PROJECTS.PROJECT_NAME,
  C_BRANCHES.BRANCH_NAME,
  GLACCOUNT.C_PATH]]></sql>.Value
     End Get
End Property

<System.Runtime.Serialization.IgnoreDataMember()> _
Public Overrides ReadOnly Property __SQL_Count_All() As String
     Get
         Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  GL_CASH_JOURNAL.JOURNALNO,
  GL_CASH_JOURNAL.DESCRIPTION,
  GL_CASH_JOURNAL.COMPLETED,
  GL_CASH_JOURNAL.IS_APPROVED,
  GL_CASH_JOURNAL.JTYPE,
  GL_CASH_JOURNAL.EDITDATE,
  C_PROJECTS.PROJECT_NAME,
  C_BRANCHES.BRANCH_NAME,
  GLACCOUNT.C_PATH AS GLAccount_DESCR,
  Min(EMPLOYEES.EMPCODE) AS EmployeeCode
FROM
  GL_CASH_JOURNAL
  LEFT JOIN GL_CASH_JOURNAL_DETAIL ON GL_CASH_JOURNAL_DETAIL.JOURNALNO = GL_CASH_JOURNAL.JOURNALNO
  LEFT JOIN C_PROJECTS ON GL_CASH_JOURNAL.PROJECTNO = C_PROJECTS.PROJECTNO
  INNER JOIN C_BRANCHES ON GL_CASH_JOURNAL.BRANCHNO = C_BRANCHES.BRANCHNO
  LEFT JOIN GLACCOUNT ON GL_CASH_JOURNAL.GLACCOUNTNO = GLACCOUNT.ACCOUNTNO
  LEFT JOIN GLDETAIL ON GL_CASH_JOURNAL_DETAIL.AUDITNO = GLDETAIL.AUDITNO
  LEFT JOIN EMPLOYEES ON GLDETAIL.USEREDIT = EMPLOYEES.EMPNO
GROUP BY
  GL_CASH_JOURNAL.JOURNALNO,
  GL_CASH_JOURNAL.DESCRIPTION,
  GL_CASH_JOURNAL.COMPLETED,
  GL_CASH_JOURNAL.IS_APPROVED,
  GL_CASH_JOURNAL.JTYPE,
  GL_CASH_JOURNAL.EDITDATE,
  C_PROJECTS.PROJECT_NAME,
  C_BRANCHES.BRANCH_NAME,
  GLACCOUNT.C_PATH)]]></sql>.Value
     End Get
End Property

#End Region

End Class
End Namespace
