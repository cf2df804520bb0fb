Option Strict Off
Option Explicit On

Imports System
Imports System.Reflection.MethodBase
Imports System.Text
Imports System.Collections.Generic

Namespace Queries
Public Class gl_sum_range
    Inherits DDBaseGeneric(Of gl_sum_range)

    <Global.System.Runtime.Serialization.IgnoreDataMember()>
    Public ReadOnly Property __qhash() As String
        Get
            Return "f7aadcd8a75e5a4c956383c4752d8e490aea2c8f"
        End Get
    End Property

    <Global.System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property

    <Global.System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)
        End Set
    End Property

    <Global.System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property


    Private _debit As Decimal
    <Global.System.Runtime.Serialization.DataMember()>
    Public Overridable Property debit() As Decimal
        Get
            Return _debit
        End Get
        Set(ByVal value As Decimal)
            Dim haschanged As Boolean = False
            If (Not _debit = value) Then
                haschanged = True
            End If
            If haschanged = True Then
                _debit = value
                PropertyHasChanged("debit")
            End If
        End Set
    End Property
    Private _credit As Decimal
    <Global.System.Runtime.Serialization.DataMember()>
    Public Overridable Property credit() As Decimal
        Get
            Return _credit
        End Get
        Set(ByVal value As Decimal)
            Dim haschanged As Boolean = False
            If (Not _credit = value) Then
                haschanged = True
            End If
            If haschanged = True Then
                _credit = value
                PropertyHasChanged("credit")
            End If
        End Set
    End Property
    Private _description As String
    <Global.System.Runtime.Serialization.DataMember()>
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            Dim haschanged As Boolean = False
            If value Is Nothing Then
                If _description IsNot Nothing Then haschanged = True
            Else
                If Not value.Equals(_description) Then haschanged = True
            End If
            If haschanged = True Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private _parentaccno As System.Nullable(Of Integer)
    <Global.System.Runtime.Serialization.DataMember()>
    Public Overridable Property parentaccno() As System.Nullable(Of Integer)
        Get
            Return _parentaccno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            Dim haschanged As Boolean = False
            If Not value.HasValue Then
                If _parentaccno.HasValue Then haschanged = True

            Else
                If Not value.Equals(_parentaccno) Then haschanged = True
            End If
            If haschanged = True Then
                _parentaccno = value
                PropertyHasChanged("parentaccno")
            End If
        End Set
    End Property
    Private _accountno As System.Nullable(Of Integer)
    <Global.System.Runtime.Serialization.DataMember()>
    Public Overridable Property accountno() As System.Nullable(Of Integer)
        Get
            Return _accountno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            Dim haschanged As Boolean = False
            If Not value.HasValue Then
                If _accountno.HasValue Then haschanged = True

            Else
                If Not value.Equals(_accountno) Then haschanged = True
            End If
            If haschanged = True Then
                _accountno = value
                PropertyHasChanged("accountno")
            End If
        End Set
    End Property
    Private _acctype As String
    <Global.System.Runtime.Serialization.DataMember()>
    Public Overridable Property acctype() As String
        Get
            Return _acctype
        End Get
        Set(ByVal value As String)
            Dim haschanged As Boolean = False
            If value Is Nothing Then
                If _acctype IsNot Nothing Then haschanged = True
            Else
                If Not value.Equals(_acctype) Then haschanged = True
            End If
            If haschanged = True Then
                _acctype = value
                PropertyHasChanged("acctype")
            End If
        End Set
    End Property
    Private _c_path As String
    <Global.System.Runtime.Serialization.DataMember()>
    Public Overridable Property c_path() As String
        Get
            Return _c_path
        End Get
        Set(ByVal value As String)
            Dim haschanged As Boolean = False
            If value Is Nothing Then
                If _c_path IsNot Nothing Then haschanged = True
            Else
                If Not value.Equals(_c_path) Then haschanged = True
            End If
            If haschanged = True Then
                _c_path = value
                PropertyHasChanged("c_path")
            End If
        End Set
    End Property
    Private _acctype_description As String
    <Global.System.Runtime.Serialization.DataMember()>
    Public Overridable Property acctype_description() As String
        Get
            Return _acctype_description
        End Get
        Set(ByVal value As String)
            Dim haschanged As Boolean = False
            If value Is Nothing Then
                If _acctype_description IsNot Nothing Then haschanged = True
            Else
                If Not value.Equals(_acctype_description) Then haschanged = True
            End If
            If haschanged = True Then
                _acctype_description = value
                PropertyHasChanged("acctype_description")
            End If
        End Set
    End Property
    Private _acctype_accountingtype As String
    <Global.System.Runtime.Serialization.DataMember()>
    Public Overridable Property acctype_accountingtype() As String
        Get
            Return _acctype_accountingtype
        End Get
        Set(ByVal value As String)
            Dim haschanged As Boolean = False
            If value Is Nothing Then
                If _acctype_accountingtype IsNot Nothing Then haschanged = True
            Else
                If Not value.Equals(_acctype_accountingtype) Then haschanged = True
            End If
            If haschanged = True Then
                _acctype_accountingtype = value
                PropertyHasChanged("acctype_accountingtype")
            End If
        End Set
    End Property
    Private _acctype_sorter As System.Nullable(Of Integer)
    <Global.System.Runtime.Serialization.DataMember()>
    Public Overridable Property acctype_sorter() As System.Nullable(Of Integer)
        Get
            Return _acctype_sorter
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            Dim haschanged As Boolean = False
            If Not value.HasValue Then
                If _acctype_sorter.HasValue Then haschanged = True

            Else
                If Not value.Equals(_acctype_sorter) Then haschanged = True
            End If
            If haschanged = True Then
                _acctype_sorter = value
                PropertyHasChanged("acctype_sorter")
            End If
        End Set
    End Property
    Private _accountcode As String
    <Global.System.Runtime.Serialization.DataMember()>
    Public Overridable Property accountcode() As String
        Get
            Return _accountcode
        End Get
        Set(ByVal value As String)
            Dim haschanged As Boolean = False
            If value Is Nothing Then
                If _accountcode IsNot Nothing Then haschanged = True
            Else
                If Not value.Equals(_accountcode) Then haschanged = True
            End If
            If haschanged = True Then
                _accountcode = value
                PropertyHasChanged("accountcode")
            End If
        End Set
    End Property

    Private Shared Function _Fields() As Dictionary(Of String, Type)

        Dim frm As New Dictionary(Of String, Type)(11)
        frm("debit") = GetType(Decimal)
        frm("credit") = GetType(Decimal)
        frm("description") = GetType(String)
        frm("parentaccno") = GetType(System.Nullable(Of Integer))
        frm("accountno") = GetType(System.Nullable(Of Integer))
        frm("acctype") = GetType(String)
        frm("c_path") = GetType(String)
        frm("acctype_description") = GetType(String)
        frm("acctype_accountingtype") = GetType(String)
        frm("acctype_sorter") = GetType(System.Nullable(Of Integer))
        frm("accountcode") = GetType(String)
        Return frm
    End Function

    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)

        Dim ofld As Object = Nothing

        If dict.TryGetValue("debit", ofld) Then
            If ofld Is DBNull.Value Then
                _debit = Nothing
            Else
                _debit = ofld


            End If
        End If
        If dict.TryGetValue("credit", ofld) Then
            If ofld Is DBNull.Value Then
                _credit = Nothing
            Else
                _credit = ofld


            End If
        End If
        If dict.TryGetValue("description", ofld) Then
            If ofld Is DBNull.Value Then
                _description = Nothing
            Else
                _description = ofld


            End If
        End If
        If dict.TryGetValue("parentaccno", ofld) Then
            If ofld Is DBNull.Value Then
                _parentaccno = Nothing
            Else
                _parentaccno = CType(ofld, Global.System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("accountno", ofld) Then
            If ofld Is DBNull.Value Then
                _accountno = Nothing
            Else
                _accountno = CType(ofld, Global.System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("acctype", ofld) Then
            If ofld Is DBNull.Value Then
                _acctype = Nothing
            Else
                _acctype = ofld


            End If
        End If
        If dict.TryGetValue("c_path", ofld) Then
            If ofld Is DBNull.Value Then
                _c_path = Nothing
            Else
                _c_path = ofld


            End If
        End If
        If dict.TryGetValue("acctype_description", ofld) Then
            If ofld Is DBNull.Value Then
                _acctype_description = Nothing
            Else
                _acctype_description = ofld


            End If
        End If
        If dict.TryGetValue("acctype_accountingtype", ofld) Then
            If ofld Is DBNull.Value Then
                _acctype_accountingtype = Nothing
            Else
                _acctype_accountingtype = ofld


            End If
        End If
        If dict.TryGetValue("acctype_sorter", ofld) Then
            If ofld Is DBNull.Value Then
                _acctype_sorter = Nothing
            Else
                _acctype_sorter = CType(ofld, Global.System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("accountcode", ofld) Then
            If ofld Is DBNull.Value Then
                _accountcode = Nothing
            Else
                _accountcode = ofld


            End If
        End If
    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)

        Dim fld As New Dictionary(Of String, Object)(11)
        fld("debit") = _debit
        fld("credit") = _credit
        fld("description") = _description
        fld("parentaccno") = _parentaccno
        fld("accountno") = _accountno
        fld("acctype") = _acctype
        fld("c_path") = _c_path
        fld("acctype_description") = _acctype_description
        fld("acctype_accountingtype") = _acctype_accountingtype
        fld("acctype_sorter") = _acctype_sorter
        fld("accountcode") = _accountcode
        Return fld

    End Function

    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))

        Dim ocol As Integer = 0

        If (colidx.TryGetValue("debit", ocol)) Then
            If reader.IsDBNull(ocol) Then
                _debit = Nothing
            Else
                _debit = reader.GetDecimal(ocol)
            End If
        End If

        If (colidx.TryGetValue("credit", ocol)) Then
            If reader.IsDBNull(ocol) Then
                _credit = Nothing
            Else
                _credit = reader.GetDecimal(ocol)
            End If
        End If

        If (colidx.TryGetValue("description", ocol)) Then
            If reader.IsDBNull(ocol) Then
                _description = Nothing
            Else
                _description = reader.GetString(ocol)
            End If
        End If

        If (colidx.TryGetValue("parentaccno", ocol)) Then
            If reader.IsDBNull(ocol) Then
                _parentaccno = Nothing
            Else
                _parentaccno = reader.GetInt32(ocol)
            End If
        End If

        If (colidx.TryGetValue("accountno", ocol)) Then
            If reader.IsDBNull(ocol) Then
                _accountno = Nothing
            Else
                _accountno = reader.GetInt32(ocol)
            End If
        End If

        If (colidx.TryGetValue("acctype", ocol)) Then
            If reader.IsDBNull(ocol) Then
                _acctype = Nothing
            Else
                _acctype = reader.GetString(ocol)
            End If
        End If

        If (colidx.TryGetValue("c_path", ocol)) Then
            If reader.IsDBNull(ocol) Then
                _c_path = Nothing
            Else
                _c_path = reader.GetString(ocol)
            End If
        End If

        If (colidx.TryGetValue("acctype_description", ocol)) Then
            If reader.IsDBNull(ocol) Then
                _acctype_description = Nothing
            Else
                _acctype_description = reader.GetString(ocol)
            End If
        End If

        If (colidx.TryGetValue("acctype_accountingtype", ocol)) Then
            If reader.IsDBNull(ocol) Then
                _acctype_accountingtype = Nothing
            Else
                _acctype_accountingtype = reader.GetString(ocol)
            End If
        End If

        If (colidx.TryGetValue("acctype_sorter", ocol)) Then
            If reader.IsDBNull(ocol) Then
                _acctype_sorter = Nothing
            Else
                _acctype_sorter = reader.GetInt32(ocol)
            End If
        End If

        If (colidx.TryGetValue("accountcode", ocol)) Then
            If reader.IsDBNull(ocol) Then
                _accountcode = Nothing
            Else
                _accountcode = reader.GetString(ocol)
            End If
        End If

    End Sub

    <Global.System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            Dim xsql As New XElement(XNamespace.Get("") + "sql")
            xsql.Add(New XCData("SELECT
  coalesce(Sum(GL_SUMMARY_DAY.DEBIT),0) AS debit,
  coalesce(Sum(GL_SUMMARY_DAY.CREDIT),0) AS credit,
  GLACCOUNT.DESCRIPTION AS DESCRIPTION,
  GLACCOUNT.PARENTACCNO AS PARENTACCNO,
  GLACCOUNT.ACCOUNTNO AS ACCOUNTNO,
  GLACCOUNT.ACCTYPE AS ACCTYPE,
  GLACCOUNT.C_PATH AS C_PATH,
  GLACCTYPE.DESCRIPTION as ACCTYPE_DESCRIPTION,
  glacctype.ACCOUNTINGTYPE as acctype_ACCOUNTINGTYPE,
  GLACCTYPE.SORTER as acctype_sorter,
  GLACCOUNT.ACCOUNTCODE  
FROM
  GLACCOUNT
  LEFT JOIN GLACCTYPE ON GLACCOUNT.ACCTYPE = GLACCTYPE.ACCTYPE
  left join GL_SUMMARY_DAY 
       on  GLACCOUNT.ACCOUNTNO = GL_SUMMARY_DAY.ACCOUNTNO 
       and
       (
           (GL_SUMMARY_DAY.GLDATE >= @date_from AND GL_SUMMARY_DAY.GLDATE <= @date_to) or GL_SUMMARY_DAY.GLDATE is null
       )
GROUP BY
  GLACCOUNT.DESCRIPTION,
  GLACCOUNT.PARENTACCNO,
  GLACCOUNT.ACCOUNTNO,
  GLACCOUNT.ACCTYPE,
  GLACCOUNT.C_PATH,
  GLACCTYPE.DESCRIPTION,
  glacctype.ACCOUNTINGTYPE,
  GLACCTYPE.SORTER,
  GLACCOUNT.ACCOUNTCODE
ORDER BY
GLACCTYPE.SORTER
               "))
            Return xsql.Value
        End Get
    End Property

    <Global.System.Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            Dim xsql As New XElement(XNamespace.Get("") + "sql")
            xsql.Add(New XCData("SELECT count(*) FROM (SELECT
  coalesce(Sum(GL_SUMMARY_DAY.DEBIT),0) AS debit,
  coalesce(Sum(GL_SUMMARY_DAY.CREDIT),0) AS credit,
  GLACCOUNT.DESCRIPTION AS DESCRIPTION,
  GLACCOUNT.PARENTACCNO AS PARENTACCNO,
  GLACCOUNT.ACCOUNTNO AS ACCOUNTNO,
  GLACCOUNT.ACCTYPE AS ACCTYPE,
  GLACCOUNT.C_PATH AS C_PATH,
  GLACCTYPE.DESCRIPTION as ACCTYPE_DESCRIPTION,
  glacctype.ACCOUNTINGTYPE as acctype_ACCOUNTINGTYPE,
  GLACCTYPE.SORTER as acctype_sorter,
  GLACCOUNT.ACCOUNTCODE  
FROM
  GLACCOUNT
  LEFT JOIN GLACCTYPE ON GLACCOUNT.ACCTYPE = GLACCTYPE.ACCTYPE
  left join GL_SUMMARY_DAY 
       on  GLACCOUNT.ACCOUNTNO = GL_SUMMARY_DAY.ACCOUNTNO 
       and
       (
           (GL_SUMMARY_DAY.GLDATE >= @date_from AND GL_SUMMARY_DAY.GLDATE <= @date_to) or GL_SUMMARY_DAY.GLDATE is null
       )
GROUP BY
  GLACCOUNT.DESCRIPTION,
  GLACCOUNT.PARENTACCNO,
  GLACCOUNT.ACCOUNTNO,
  GLACCOUNT.ACCTYPE,
  GLACCOUNT.C_PATH,
  GLACCTYPE.DESCRIPTION,
  glacctype.ACCOUNTINGTYPE,
  GLACCTYPE.SORTER,
  GLACCOUNT.ACCOUNTCODE
ORDER BY
GLACCTYPE.SORTER
               )"))
            Return xsql.Value
        End Get
    End Property

End Class
End Namespace
