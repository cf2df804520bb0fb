Imports System.Runtime.Serialization

Namespace Queries

    Public Class customer_dtorder_lookup
        Inherits DDBaseGeneric(Of customer_dtorder_lookup)

        Private _bankname As String
        Private _bankbranchname As String
        Private _branchcode As String
        Private _branchcodelength As System.Nullable(Of Integer)
        Private _accountno As String
        Private _dbcode As String
        Private _name As String
        Private _scandtorder As Boolean
        Private _has_dtorder As Boolean
        Private _custno As System.Nullable(Of Integer)
        Private _bankbranchno As System.Nullable(Of Integer)
        Private _bankno As System.Nullable(Of Integer)
        Private _banktypedesc As String
        Private _banktypeno As System.Nullable(Of Integer)

        <IgnoreDataMember>
        Public ReadOnly Property __qhash As String
            Get
                Return "52edb35ca69dba82479df7b6e82ae0c063179459"
            End Get
        End Property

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
        Public Overridable Property bankname As String
            Get
                Return _bankname
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _bankname IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_bankname) Then
                    changed = True
                End If
                If changed Then
                    _bankname = value
                    PropertyHasChanged("bankname")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property bankbranchname As String
            Get
                Return _bankbranchname
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _bankbranchname IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_bankbranchname) Then
                    changed = True
                End If
                If changed Then
                    _bankbranchname = value
                    PropertyHasChanged("bankbranchname")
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
        Public Overridable Property branchcodelength As System.Nullable(Of Integer)
            Get
                Return _branchcodelength
            End Get
            Set(value As System.Nullable(Of Integer))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _branchcodelength.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_branchcodelength) Then
                    changed = True
                End If
                If changed Then
                    _branchcodelength = value
                    PropertyHasChanged("branchcodelength")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property accountno As String
            Get
                Return _accountno
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _accountno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_accountno) Then
                    changed = True
                End If
                If changed Then
                    _accountno = value
                    PropertyHasChanged("accountno")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property dbcode As String
            Get
                Return _dbcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _dbcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_dbcode) Then
                    changed = True
                End If
                If changed Then
                    _dbcode = value
                    PropertyHasChanged("dbcode")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property name As String
            Get
                Return _name
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _name IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_name) Then
                    changed = True
                End If
                If changed Then
                    _name = value
                    PropertyHasChanged("name")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property scandtorder As Boolean
            Get
                Return _scandtorder
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                If _scandtorder <> value Then
                    changed = True
                End If
                If changed Then
                    _scandtorder = value
                    PropertyHasChanged("scandtorder")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property has_dtorder As Boolean
            Get
                Return _has_dtorder
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                If _has_dtorder <> value Then
                    changed = True
                End If
                If changed Then
                    _has_dtorder = value
                    PropertyHasChanged("has_dtorder")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property custno As System.Nullable(Of Integer)
            Get
                Return _custno
            End Get
            Set(value As System.Nullable(Of Integer))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _custno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_custno) Then
                    changed = True
                End If
                If changed Then
                    _custno = value
                    PropertyHasChanged("custno")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property bankbranchno As System.Nullable(Of Integer)
            Get
                Return _bankbranchno
            End Get
            Set(value As System.Nullable(Of Integer))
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

        <DataMember>
        Public Overridable Property bankno As System.Nullable(Of Integer)
            Get
                Return _bankno
            End Get
            Set(value As System.Nullable(Of Integer))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _bankno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_bankno) Then
                    changed = True
                End If
                If changed Then
                    _bankno = value
                    PropertyHasChanged("bankno")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property banktypedesc As String
            Get
                Return _banktypedesc
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _banktypedesc IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_banktypedesc) Then
                    changed = True
                End If
                If changed Then
                    _banktypedesc = value
                    PropertyHasChanged("banktypedesc")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property banktypeno As System.Nullable(Of Integer)
            Get
                Return _banktypeno
            End Get
            Set(value As System.Nullable(Of Integer))
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _banktypeno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_banktypeno) Then
                    changed = True
                End If
                If changed Then
                    _banktypeno = value
                    PropertyHasChanged("banktypeno")
                End If
            End Set
        End Property


#Region "support code"

        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As New Dictionary(Of String, Type)(14)
            dict("bankname") = GetType(String)
            dict("bankbranchname") = GetType(String)
            dict("branchcode") = GetType(String)
            dict("branchcodelength") = GetType(System.Nullable(Of Integer))
            dict("accountno") = GetType(String)
            dict("dbcode") = GetType(String)
            dict("name") = GetType(String)
            dict("scandtorder") = GetType(Boolean)
            dict("has_dtorder") = GetType(Boolean)
            dict("custno") = GetType(System.Nullable(Of Integer))
            dict("bankbranchno") = GetType(System.Nullable(Of Integer))
            dict("bankno") = GetType(System.Nullable(Of Integer))
            dict("banktypedesc") = GetType(String)
            dict("banktypeno") = GetType(System.Nullable(Of Integer))
            Return dict
        End Function

        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

            Dim obj As Object = Nothing

            If dict.TryGetValue("bankname", obj) Then
                If obj Is DBNull.Value Then
                    Me._bankname = Nothing
                Else
                    Me._bankname = CStr(obj)
                End If
            End If

            If dict.TryGetValue("bankbranchname", obj) Then
                If obj Is DBNull.Value Then
                    Me._bankbranchname = Nothing
                Else
                    Me._bankbranchname = CStr(obj)
                End If
            End If

            If dict.TryGetValue("branchcode", obj) Then
                If obj Is DBNull.Value Then
                    Me._branchcode = Nothing
                Else
                    Me._branchcode = CStr(obj)
                End If
            End If

            If dict.TryGetValue("branchcodelength", obj) Then
                If obj Is DBNull.Value Then
                    Me._branchcodelength = Nothing
                Else
                    Me._branchcodelength = CType(obj, System.Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("accountno", obj) Then
                If obj Is DBNull.Value Then
                    Me._accountno = Nothing
                Else
                    Me._accountno = CStr(obj)
                End If
            End If

            If dict.TryGetValue("dbcode", obj) Then
                If obj Is DBNull.Value Then
                    Me._dbcode = Nothing
                Else
                    Me._dbcode = CStr(obj)
                End If
            End If

            If dict.TryGetValue("name", obj) Then
                If obj Is DBNull.Value Then
                    Me._name = Nothing
                Else
                    Me._name = CStr(obj)
                End If
            End If

            If dict.TryGetValue("scandtorder", obj) Then
                If obj Is DBNull.Value Then
                    Me._scandtorder = False
                Else
                    Me._scandtorder = CBool(obj)
                End If
            End If

            If dict.TryGetValue("has_dtorder", obj) Then
                If obj Is DBNull.Value Then
                    Me._has_dtorder = False
                Else
                    Me._has_dtorder = CBool(obj)
                End If
            End If

            If dict.TryGetValue("custno", obj) Then
                If obj Is DBNull.Value Then
                    Me._custno = Nothing
                Else
                    Me._custno = CType(obj, System.Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("bankbranchno", obj) Then
                If obj Is DBNull.Value Then
                    Me._bankbranchno = Nothing
                Else
                    Me._bankbranchno = CType(obj, System.Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("bankno", obj) Then
                If obj Is DBNull.Value Then
                    Me._bankno = Nothing
                Else
                    Me._bankno = CType(obj, System.Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("banktypedesc", obj) Then
                If obj Is DBNull.Value Then
                    Me._banktypedesc = Nothing
                Else
                    Me._banktypedesc = CStr(obj)
                End If
            End If

            If dict.TryGetValue("banktypeno", obj) Then
                If obj Is DBNull.Value Then
                    Me._banktypeno = Nothing
                Else
                    Me._banktypeno = CType(obj, System.Nullable(Of Integer))
                End If
            End If
        End Sub

        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(14)
            dict("bankname") = Me._bankname
            dict("bankbranchname") = Me._bankbranchname
            dict("branchcode") = Me._branchcode
            dict("branchcodelength") = Me._branchcodelength
            dict("accountno") = Me._accountno
            dict("dbcode") = Me._dbcode
            dict("name") = Me._name
            dict("scandtorder") = Me._scandtorder
            dict("has_dtorder") = Me._has_dtorder
            dict("custno") = Me._custno
            dict("bankbranchno") = Me._bankbranchno
            dict("bankno") = Me._bankno
            dict("banktypedesc") = Me._banktypedesc
            dict("banktypeno") = Me._banktypeno
            Return dict
        End Function

        Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))

            Dim idx As Integer = 0

            If colidx.TryGetValue("bankname", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._bankname = Nothing
                Else
                    Me._bankname = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("bankbranchname", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._bankbranchname = Nothing
                Else
                    Me._bankbranchname = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("branchcode", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._branchcode = Nothing
                Else
                    Me._branchcode = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("branchcodelength", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._branchcodelength = Nothing
                Else
                    Me._branchcodelength = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("accountno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._accountno = Nothing
                Else
                    Me._accountno = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("dbcode", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._dbcode = Nothing
                Else
                    Me._dbcode = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("name", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._name = Nothing
                Else
                    Me._name = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("scandtorder", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._scandtorder = False
                Else
                    Me._scandtorder = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("has_dtorder", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._has_dtorder = False
                Else
                    Me._has_dtorder = reader.GetBoolean(idx)
                End If
            End If

            If colidx.TryGetValue("custno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._custno = Nothing
                Else
                    Me._custno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("bankbranchno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._bankbranchno = Nothing
                Else
                    Me._bankbranchno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("bankno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._bankno = Nothing
                Else
                    Me._bankno = reader.GetInt32(idx)
                End If
            End If

            If colidx.TryGetValue("banktypedesc", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._banktypedesc = Nothing
                Else
                    Me._banktypedesc = reader.GetString(idx)
                End If
            End If

            If colidx.TryGetValue("banktypeno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._banktypeno = Nothing
                Else
                    Me._banktypeno = reader.GetInt32(idx)
                End If
            End If

        End Sub

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                Return <sql><![CDATA[SELECT
  C_BANKS.DESCRIPTION AS BankName,
  C_BANKBRANCHES.BRANCHNAME AS BankBranchName,
  C_BANKBRANCHES.BRANCHCODE AS BranchCode, 
  CHAR_LENGTH(C_BANKBRANCHES.BRANCHCODE) as BranchCodeLength,
  DBCRAPPLICATION.BANKACC AS AccountNo,
  DBMASTER.DBCODE,
  DBMASTER.NAME,
  DBMASTER.SCANDTORDER,
  DBMASTER.HAS_DTORDER,
  DBMASTER.CUSTNO,
  DBCRAPPLICATION.BANKBRANCHNO,
  DBCRAPPLICATION.BANK AS BankNo,
  C_BANKACCOUNTYPE.BANKTYPEDESC,
  C_BANKACCOUNTYPE.BANKTYPENO  
FROM
  DBMASTER
  LEFT JOIN DBCRAPPLICATION ON DBMASTER.CUSTNO = DBCRAPPLICATION.CUSTNO
  LEFT JOIN C_BANKBRANCHES ON DBCRAPPLICATION.BANKBRANCHNO = C_BANKBRANCHES.BANKBRANCHNO
  LEFT JOIN C_BANKS ON DBCRAPPLICATION.BANK = C_BANKS.BANKNO
  LEFT JOIN C_BANKACCOUNTYPE ON DBCRAPPLICATION.BANKACCOUNTTYPE = C_BANKACCOUNTYPE.BANKTYPENO
WHERE
  DBMASTER.HAS_DTORDER = 1]]></sql>.Value
            End Get
        End Property

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  C_BANKS.DESCRIPTION AS BankName,
  C_BANKBRANCHES.BRANCHNAME AS BankBranchName,
  C_BANKBRANCHES.BRANCHCODE AS BranchCode, 
  CHAR_LENGTH(C_BANKBRANCHES.BRANCHCODE) as BranchCodeLength,
  DBCRAPPLICATION.BANKACC AS AccountNo,
  DBMASTER.DBCODE,
  DBMASTER.NAME,
  DBMASTER.SCANDTORDER,
  DBMASTER.HAS_DTORDER,
  DBMASTER.CUSTNO,
  DBCRAPPLICATION.BANKBRANCHNO,
  DBCRAPPLICATION.BANK AS BankNo,
  C_BANKACCOUNTYPE.BANKTYPEDESC,
  C_BANKACCOUNTYPE.BANKTYPENO  
FROM
  DBMASTER
  LEFT JOIN DBCRAPPLICATION ON DBMASTER.CUSTNO = DBCRAPPLICATION.CUSTNO
  LEFT JOIN C_BANKBRANCHES ON DBCRAPPLICATION.BANKBRANCHNO = C_BANKBRANCHES.BANKBRANCHNO
  LEFT JOIN C_BANKS ON DBCRAPPLICATION.BANK = C_BANKS.BANKNO
  LEFT JOIN C_BANKACCOUNTYPE ON DBCRAPPLICATION.BANKACCOUNTTYPE = C_BANKACCOUNTYPE.BANKTYPENO
WHERE
  DBMASTER.HAS_DTORDER = 1)]]></sql>.Value
            End Get
        End Property


#End Region

    End Class


End Namespace
