' Maps the single result row of a per-day query that compares an asset-account ledger total with
' the cost value of stock movements on the same date. The query in __SQL_Select_All is run with an
' @datum parameter. Its row is loaded through _FromSQLReader or _FromDictionary and written back
' out through _ToDictionary. The class names no table and no primary key, so it only carries query
' results. Its property setters report edits to the base class through PropertyHasChanged.
Imports System.Runtime.Serialization
Imports melredor.Reports
Imports System.Data
Imports BackendServiceClient
Imports System.Linq


Namespace Queries

Public Class health_gl_st_detail_perday_diff
    Inherits melredor.DDBaseGeneric(Of health_gl_st_detail_perday_diff)

    Public Sub New()
        Call MyBase.New()
    End Sub


    ''' <summary>
    ''' Returns a fixed string. Like the other double-underscore members, it is kept out of
    ''' serialization.
    ''' </summary>
    <IgnoreDataMember> _
    Public ReadOnly Property __qhash() As String
        Get
            Return "188b2c22a5e8d42c22588653db5c6aefcfbc9b8f"
        End Get
    End Property

    ''' <summary>
    ''' Returning Nothing means no backing table is named for this object.
    ''' </summary>
    <IgnoreDataMember> _
    Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' The setter discards whatever is assigned and the getter returns Nothing, so no key is ever
    ''' stored.
    ''' </summary>
    <IgnoreDataMember> _
    Overrides Property __primarykey() As Object
        Set(value As Object)
        End Set
        Get
            Return Nothing
        End Get
    End Property

    <IgnoreDataMember> _
    Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property

    Private _gl As System.Decimal
    <DataMember> _
    Public Overridable Property gl() As System.Decimal
        Get
            Return _gl
        End Get
        Set(value As System.Decimal)
            ' All four setters follow this pattern. The field is stored and PropertyHasChanged is
            ' called with the property name only when the new value differs, so assigning an equal
            ' value raises no notification.
            Dim prop_changed As Boolean = False

            If _gl <> value Then
                prop_changed = True
            End If

            If prop_changed Then
                _gl = value
                PropertyHasChanged("gl")
            End If
        End Set
    End Property


    Private _d As System.Decimal
    <DataMember> _
    Public Overridable Property d() As System.Decimal
        Get
            Return _d
        End Get
        Set(value As System.Decimal)
            Dim prop_changed As Boolean = False

            If _d <> value Then
                prop_changed = True
            End If

            If prop_changed Then
                _d = value
                PropertyHasChanged("d")
            End If
        End Set
    End Property


    Private _glddiff As System.Decimal
    <DataMember> _
    Public Overridable Property glddiff() As System.Decimal
        Get
            Return _glddiff
        End Get
        Set(value As System.Decimal)
            Dim prop_changed As Boolean = False

            If _glddiff <> value Then
                prop_changed = True
            End If

            If prop_changed Then
                _glddiff = value
                PropertyHasChanged("glddiff")
            End If
        End Set
    End Property


    Private _datum As System.DateTime
    <DataMember> _
    Public Overridable Property datum() As System.DateTime
        Get
            Return _datum
        End Get
        Set(value As System.DateTime)
            Dim prop_changed As Boolean = False

            If _datum <> value Then
                prop_changed = True
            End If

            If prop_changed Then
                _datum = value
                PropertyHasChanged("datum")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Maps each column name to its .NET type, using the same four names that the dictionary and
    ''' reader methods read and write.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim d As New Dictionary(Of String, System.Type)(4)
        d("gl") = GetType(System.Decimal)
        d("d") = GetType(System.Decimal)
        d("glddiff") = GetType(System.Decimal)
        d("datum") = GetType(System.DateTime)
        Return d
    End Function

    ''' <summary>
    ''' Writes the backing fields directly, so unlike the setters it raises no PropertyHasChanged. A
    ''' missing key leaves its field unchanged. DBNull assigns Nothing, which makes a Decimal zero
    ''' and a DateTime DateTime.MinValue. CDec and CDate throw if a value cannot be converted.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

        Dim outval As Object = Nothing


        If dict.TryGetValue("gl", outval) Then
            If Not outval Is DBNull.Value Then
                _gl = CDec(outval)
            Else
                _gl = Nothing
            End If
        End If

        If dict.TryGetValue("d", outval) Then
            If Not outval Is DBNull.Value Then
                _d = CDec(outval)
            Else
                _d = Nothing
            End If
        End If

        If dict.TryGetValue("glddiff", outval) Then
            If Not outval Is DBNull.Value Then
                _glddiff = CDec(outval)
            Else
                _glddiff = Nothing
            End If
        End If

        If dict.TryGetValue("datum", outval) Then
            If Not outval Is DBNull.Value Then
                _datum = CDate(outval)
            Else
                _datum = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the current field values boxed. A field that was loaded from a null comes out as 0
    ''' or DateTime.MinValue, not as DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)

        Dim dict As New Dictionary(Of String, Object)(4)


        dict("gl") = _gl

        dict("d") = _d

        dict("glddiff") = _glddiff

        dict("datum") = _datum

        Return dict
    End Function


    ''' <summary>
    ''' colidx maps a column name to its ordinal in the reader, and names absent from it are
    ''' skipped. GetDecimal and GetDateTime need the column to already have that type, and the casts
    ''' in the query supply it for D and Datum.
    ''' </summary>
    Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))

        Dim idx As Integer = 0

        If colidx.TryGetValue("gl", idx) Then
            If reader.IsDBNull(idx) Then
                _gl = Nothing
            Else
                _gl = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("d", idx) Then
            If reader.IsDBNull(idx) Then
                _d = Nothing
            Else
                _d = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("glddiff", idx) Then
            If reader.IsDBNull(idx) Then
                _glddiff = Nothing
            Else
                _glddiff = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("datum", idx) Then
            If reader.IsDBNull(idx) Then
                _datum = Nothing
            Else
                _datum = reader.GetDateTime(idx)
            End If
        End If


    End Sub


    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' S sums cost price, cast to decimal(18,2), times quantity over stock rows dated
            ' @datum whose item has SERVICEITEM and NSIITEM both 0. GL sums debit minus credit for
            ' 'AssetI' accounts on @datum, limited to audit numbers that appear in that day's
            ' stock rows. Both are aggregates without GROUP BY, so the cross join yields exactly
            ' one row. Example: GL 1500.00 and D 1450.50 give GLDDIFF 49.50. If a side has no
            ' rows, its sum is NULL and so is GLDDIFF.
            Return <sql><![CDATA[select GL.glvalue as GL,S.stdetail_value as D,(GL.glvalue-S.stdetail_value) as GLDDIFF,cast(@datum as date) as Datum from
(
select 
Sum(cast(STDETAIL.COSTPRICE as decimal(18,2))*STDETAIL.QTY) as stdetail_value               
from STMASTER          
join STDETAIL on (STDETAIL.STOCKNO = STMASTER.STOCKNO) and stdetail.STDATE=@datum
WHERE  SERVICEITEM = 0 and NSIITEM = 0) as S,
(
select sum(debit-credit) as glvalue 
from gldetail join GLACCOUNT on (gldetail.ACCOUNTNO = GLACCOUNT.ACCOUNTNO) 
where acctype='AssetI' and gldetail.GLDATE=@datum AND auditno in (select auditno from stdetail where STDATE=@datum) 
) as GL      ]]></sql>.Value
        End Get
    End Property


    <IgnoreDataMember> _
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' Wraps the select query unchanged, so the count is always 1 for any @datum.
            Return <sql><![CDATA[SELECT count(*) FROM (select GL.glvalue as GL,S.stdetail_value as D,(GL.glvalue-S.stdetail_value) as GLDDIFF,cast(@datum as date) as Datum from
(
select 
Sum(cast(STDETAIL.COSTPRICE as decimal(18,2))*STDETAIL.QTY) as stdetail_value               
from STMASTER          
join STDETAIL on (STDETAIL.STOCKNO = STMASTER.STOCKNO) and stdetail.STDATE=@datum
WHERE  SERVICEITEM = 0 and NSIITEM = 0) as S,
(
select sum(debit-credit) as glvalue 
from gldetail join GLACCOUNT on (gldetail.ACCOUNTNO = GLACCOUNT.ACCOUNTNO) 
where acctype='AssetI' and gldetail.GLDATE=@datum AND auditno in (select auditno from stdetail where STDATE=@datum) 
) as GL      )]]></sql>.Value
        End Get
    End Property

End Class

End Namespace
