' Holds one row of a read-only report that pairs each customer payment with its sales order's
' totals and the employee codes of the order's one or two reps. Rows are filled from a dictionary
' by _FromDictionary or from an open data reader by _FromSQLReader, which reads the result of
' __SQL_Select_All. _ToDictionary turns a row back into a dictionary. All three methods, and
' _Fields, use the same fourteen lower-case column names, so renaming a column means editing each
' of them and the SQL alias together. The fill methods write backing fields directly, while the
' public setters call PropertyHasChanged only when a value really changes.
Imports System.Runtime.Serialization
Imports dddatamodel
Imports DDTable

Namespace Queries
    ''' <summary>
    ''' The class has no backing table or key of its own: __table, __primarykey and __pkcolname
    ''' return Nothing or an empty string, so a row is described only by its column values.
    ''' </summary>
    Public Class salesorder_customerpayments
        Inherits DDBaseGeneric(Of salesorder_customerpayments)

        ''' <summary>
        ''' There is one backing field per result column. Nullable types keep NULL apart from zero
        ''' for keys and the date. The Decimal and Boolean fields have no NULL state, so the loaders
        ''' turn a database NULL into 0 or False.
        ''' </summary>
        Private _paymentno As Integer?
        Private _amttendered As Decimal
        Private _salesorderno As Integer?
        Private _transactiondate As Date?
        Private _repno As Integer?
        Private _rep2no As Integer?
        Private _total_exc As Decimal
        Private _total_inc As Decimal
        Private _deposit_amount_paid As Decimal
        Private _is_cancelled As Boolean
        Private _is_complete As Boolean
        Private _amount_remaining As Decimal
        Private _rep1empcode As String
        Private _rep2empcode As String

        ''' <summary>
        ''' Gives the first rep's share of this payment. The choice depends only on whether rep2no
        ''' holds a value, not on whether a matching employee code was found. For example, with
        ''' amttendered 150.00 and rep2no set, the result is 75.00; with rep2no Nothing, it is the
        ''' full 150.00. Decimal division keeps the extra digit, so 100.01 splits into 50.005 each
        ''' with no rounding.
        ''' </summary>
        Public ReadOnly Property Rep1Total As Decimal
            Get
                If rep2no.HasValue Then
                    Return amttendered / 2
                Else
                    Return amttendered
                End If
            End Get
        End Property

        ''' <summary>
        ''' This is the counterpart of Rep1Total, so the two always add up to amttendered. For
        ''' example, 150.00 with a second rep gives 75.00 here; with no second rep it gives 0.
        ''' </summary>
        Public ReadOnly Property Rep2Total As Decimal
            Get
                If rep2no.HasValue Then
                    Return amttendered / 2
                Else
                    Return 0
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns a fixed string. IgnoreDataMember keeps it, like the other double-underscore
        ''' members, out of serialized output.
        ''' </summary>
        <IgnoreDataMember()>
        Public ReadOnly Property __qhash As String
            Get
                Return "5431d74dc7e74253b921450cd7b623c4b3c35ab6"
            End Get
        End Property

        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __table As String
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The getter always returns Nothing and the setter discards whatever it is given, so
        ''' assigning a key to a row has no effect.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property

        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' A change is detected in three cases. Setting Nothing when a value exists counts as a
        ''' change. Setting a value when the field is Nothing counts, because Equals against an
        ''' empty nullable is False. Setting a different number counts. For example, going from 5 to
        ''' 5, or from Nothing to Nothing, raises no notification.
        ''' </summary>
        <DataMember()>
        Public Overridable Property paymentno As Integer?
            Get
                Return _paymentno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _paymentno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_paymentno) Then
                    changed = True
                End If
                If changed Then
                    _paymentno = value
                    PropertyHasChanged("paymentno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Decimal inequality compares numeric value, not scale, so replacing 10.0 with 10.00 is
        ''' not treated as a change and raises no notification.
        ''' </summary>
        <DataMember()>
        Public Overridable Property amttendered As Decimal
            Get
                Return _amttendered
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _amttendered <> value Then
                    changed = True
                End If
                If changed Then
                    _amttendered = value
                    PropertyHasChanged("amttendered")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Uses the same nullable change test as paymentno. Only the backing field changes; the
        ''' order totals and rep fields on the row are not refreshed.
        ''' </summary>
        <DataMember()>
        Public Overridable Property salesorderno As Integer?
            Get
                Return _salesorderno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _salesorderno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_salesorderno) Then
                    changed = True
                End If
                If changed Then
                    _salesorderno = value
                    PropertyHasChanged("salesorderno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Date equality compares the full date and time, so a value on the same day but at a
        ''' different time still counts as a change.
        ''' </summary>
        <DataMember()>
        Public Overridable Property transactiondate As Date?
            Get
                Return _transactiondate
            End Get
            Set(value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _transactiondate.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_transactiondate) Then
                    changed = True
                End If
                If changed Then
                    _transactiondate = value
                    PropertyHasChanged("transactiondate")
                End If
            End Set
        End Property

        <DataMember()>
        Public Overridable Property repno As Integer?
            Get
                Return _repno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _repno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_repno) Then
                    changed = True
                End If
                If changed Then
                    _repno = value
                    PropertyHasChanged("repno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Changing this value flips how Rep1Total and Rep2Total split the payment. However, the
        ''' only notification raised is "rep2no", never one for the two derived totals.
        ''' </summary>
        <DataMember()>
        Public Overridable Property rep2no As Integer?
            Get
                Return _rep2no
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _rep2no.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_rep2no) Then
                    changed = True
                End If
                If changed Then
                    _rep2no = value
                    PropertyHasChanged("rep2no")
                End If
            End Set
        End Property

        <DataMember()>
        Public Overridable Property total_exc As Decimal
            Get
                Return _total_exc
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _total_exc <> value Then
                    changed = True
                End If
                If changed Then
                    _total_exc = value
                    PropertyHasChanged("total_exc")
                End If
            End Set
        End Property

        <DataMember()>
        Public Overridable Property total_inc As Decimal
            Get
                Return _total_inc
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _total_inc <> value Then
                    changed = True
                End If
                If changed Then
                    _total_inc = value
                    PropertyHasChanged("total_inc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' amount_remaining is not recalculated here. Setting the deposit leaves amount_remaining
        ''' at whatever it held before.
        ''' </summary>
        <DataMember()>
        Public Overridable Property deposit_amount_paid As Decimal
            Get
                Return _deposit_amount_paid
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _deposit_amount_paid <> value Then
                    changed = True
                End If
                If changed Then
                    _deposit_amount_paid = value
                    PropertyHasChanged("deposit_amount_paid")
                End If
            End Set
        End Property

        <DataMember()>
        Public Overridable Property is_cancelled As Boolean
            Get
                Return _is_cancelled
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                If _is_cancelled <> value Then
                    changed = True
                End If
                If changed Then
                    _is_cancelled = value
                    PropertyHasChanged("is_cancelled")
                End If
            End Set
        End Property

        <DataMember()>
        Public Overridable Property is_complete As Boolean
            Get
                Return _is_complete
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                If _is_complete <> value Then
                    changed = True
                End If
                If changed Then
                    _is_complete = value
                    PropertyHasChanged("is_complete")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This value comes from the query as total_inc minus deposit_amount_paid. Setting it
        ''' directly does not touch either source field, so the three can disagree after edits.
        ''' </summary>
        <DataMember()>
        Public Overridable Property amount_remaining As Decimal
            Get
                Return _amount_remaining
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _amount_remaining <> value Then
                    changed = True
                End If
                If changed Then
                    _amount_remaining = value
                    PropertyHasChanged("amount_remaining")
                End If
            End Set
        End Property

        ''' <summary>
        ''' String Equals is an ordinal, case-sensitive comparison. For example, "ab" replacing "AB"
        ''' counts as a change, and so does an empty string replacing Nothing.
        ''' </summary>
        <DataMember()>
        Public Overridable Property rep1empcode As String
            Get
                Return _rep1empcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _rep1empcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_rep1empcode) Then
                    changed = True
                End If
                If changed Then
                    _rep1empcode = value
                    PropertyHasChanged("rep1empcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Follows the same change rule as rep1empcode. The value is Nothing when the order has no
        ''' second rep or the left join found no employee.
        ''' </summary>
        <DataMember()>
        Public Overridable Property rep2empcode As String
            Get
                Return _rep2empcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _rep2empcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_rep2empcode) Then
                    changed = True
                End If
                If changed Then
                    _rep2empcode = value
                    PropertyHasChanged("rep2empcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Maps each column name to the .NET type its property holds, sized for the fourteen
        ''' entries. The names and nullable types mirror those used in _FromDictionary and
        ''' _ToDictionary.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(14)
            fields("paymentno") = GetType(Integer?)
            fields("amttendered") = GetType(Decimal)
            fields("salesorderno") = GetType(Integer?)
            fields("transactiondate") = GetType(Date?)
            fields("repno") = GetType(Integer?)
            fields("rep2no") = GetType(Integer?)
            fields("total_exc") = GetType(Decimal)
            fields("total_inc") = GetType(Decimal)
            fields("deposit_amount_paid") = GetType(Decimal)
            fields("is_cancelled") = GetType(Boolean)
            fields("is_complete") = GetType(Boolean)
            fields("amount_remaining") = GetType(Decimal)
            fields("rep1empcode") = GetType(String)
            fields("rep2empcode") = GetType(String)
            Return fields
        End Function

        ''' <summary>
        ''' A key missing from dict leaves its field unchanged, so a partial dictionary updates only
        ''' the columns it names. Fields are set directly, so no PropertyHasChanged notifications
        ''' fire. A value that the conversion functions cannot convert throws, and fields handled
        ''' before it stay updated. The sanitize parameter is not read here.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            Dim value As Object = Nothing
            If dict.TryGetValue("paymentno", value) Then
                ' Only DBNull.Value means NULL. A plain Nothing value goes through the CType
                ' conversion instead.
                If value Is DBNull.Value Then
                    _paymentno = Nothing
                Else
                    _paymentno = CType(value, Integer?)
                End If
            End If
            If dict.TryGetValue("amttendered", value) Then
                If value Is DBNull.Value Then
                    ' Assigning Nothing to a Decimal stores 0, so a NULL amount cannot be told
                    ' apart from a real zero after loading.
                    _amttendered = Nothing
                Else
                    _amttendered = CDec(value)
                End If
            End If
            If dict.TryGetValue("salesorderno", value) Then
                If value Is DBNull.Value Then
                    _salesorderno = Nothing
                Else
                    _salesorderno = CType(value, Integer?)
                End If
            End If
            If dict.TryGetValue("transactiondate", value) Then
                If value Is DBNull.Value Then
                    _transactiondate = Nothing
                Else
                    _transactiondate = CType(value, Date?)
                End If
            End If
            If dict.TryGetValue("repno", value) Then
                If value Is DBNull.Value Then
                    _repno = Nothing
                Else
                    _repno = CType(value, Integer?)
                End If
            End If
            If dict.TryGetValue("rep2no", value) Then
                If value Is DBNull.Value Then
                    _rep2no = Nothing
                Else
                    _rep2no = CType(value, Integer?)
                End If
            End If
            If dict.TryGetValue("total_exc", value) Then
                If value Is DBNull.Value Then
                    _total_exc = Nothing
                Else
                    _total_exc = CDec(value)
                End If
            End If
            If dict.TryGetValue("total_inc", value) Then
                If value Is DBNull.Value Then
                    _total_inc = Nothing
                Else
                    _total_inc = CDec(value)
                End If
            End If
            If dict.TryGetValue("deposit_amount_paid", value) Then
                If value Is DBNull.Value Then
                    _deposit_amount_paid = Nothing
                Else
                    _deposit_amount_paid = CDec(value)
                End If
            End If
            If dict.TryGetValue("is_cancelled", value) Then
                If value Is DBNull.Value Then
                    ' A NULL flag loads as False, so a NULL is_cancelled reads the same as "not
                    ' cancelled".
                    _is_cancelled = False
                Else
                    _is_cancelled = CBool(value)
                End If
            End If
            If dict.TryGetValue("is_complete", value) Then
                If value Is DBNull.Value Then
                    _is_complete = False
                Else
                    _is_complete = CBool(value)
                End If
            End If
            If dict.TryGetValue("amount_remaining", value) Then
                If value Is DBNull.Value Then
                    _amount_remaining = Nothing
                Else
                    _amount_remaining = CDec(value)
                End If
            End If
            If dict.TryGetValue("rep1empcode", value) Then
                If value Is DBNull.Value Then
                    _rep1empcode = Nothing
                Else
                    _rep1empcode = CStr(value)
                End If
            End If
            If dict.TryGetValue("rep2empcode", value) Then
                If value Is DBNull.Value Then
                    _rep2empcode = Nothing
                Else
                    _rep2empcode = CStr(value)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Builds a fresh dictionary keyed by the same names _FromDictionary reads. A nullable
        ''' field with no value boxes to Nothing, not DBNull.Value, and _FromDictionary handles that
        ''' through its CType path.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(14)
            dict("paymentno") = _paymentno
            dict("amttendered") = _amttendered
            dict("salesorderno") = _salesorderno
            dict("transactiondate") = _transactiondate
            dict("repno") = _repno
            dict("rep2no") = _rep2no
            dict("total_exc") = _total_exc
            dict("total_inc") = _total_inc
            dict("deposit_amount_paid") = _deposit_amount_paid
            dict("is_cancelled") = _is_cancelled
            dict("is_complete") = _is_complete
            dict("amount_remaining") = _amount_remaining
            dict("rep1empcode") = _rep1empcode
            dict("rep2empcode") = _rep2empcode
            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals, and any name not in it is skipped. The
        ''' typed getters expect a matching provider type; for example, GetInt32 expects a 32-bit
        ''' integer column and GetDecimal a decimal one. Fields are written directly, so no change
        ''' notifications fire during the load.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            ' The lookup key is the lower-case column name, so colidx must be keyed the same way
            ' for a column to load.
            If colidx.TryGetValue("paymentno", idx) Then
                If reader.IsDBNull(idx) Then
                    _paymentno = Nothing
                Else
                    _paymentno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("amttendered", idx) Then
                If reader.IsDBNull(idx) Then
                    ' A NULL amount loads as 0, because Nothing converts to the Decimal default.
                    _amttendered = Nothing
                Else
                    _amttendered = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("salesorderno", idx) Then
                If reader.IsDBNull(idx) Then
                    _salesorderno = Nothing
                Else
                    _salesorderno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("transactiondate", idx) Then
                If reader.IsDBNull(idx) Then
                    _transactiondate = Nothing
                Else
                    _transactiondate = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("repno", idx) Then
                If reader.IsDBNull(idx) Then
                    _repno = Nothing
                Else
                    _repno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("rep2no", idx) Then
                If reader.IsDBNull(idx) Then
                    _rep2no = Nothing
                Else
                    _rep2no = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("total_exc", idx) Then
                If reader.IsDBNull(idx) Then
                    _total_exc = Nothing
                Else
                    _total_exc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("total_inc", idx) Then
                If reader.IsDBNull(idx) Then
                    _total_inc = Nothing
                Else
                    _total_inc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("deposit_amount_paid", idx) Then
                If reader.IsDBNull(idx) Then
                    _deposit_amount_paid = Nothing
                Else
                    _deposit_amount_paid = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("is_cancelled", idx) Then
                If reader.IsDBNull(idx) Then
                    ' A NULL flag becomes False here, the same as in _FromDictionary.
                    _is_cancelled = False
                Else
                    _is_cancelled = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("is_complete", idx) Then
                If reader.IsDBNull(idx) Then
                    _is_complete = False
                Else
                    _is_complete = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("amount_remaining", idx) Then
                If reader.IsDBNull(idx) Then
                    _amount_remaining = Nothing
                Else
                    _amount_remaining = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("rep1empcode", idx) Then
                If reader.IsDBNull(idx) Then
                    _rep1empcode = Nothing
                Else
                    _rep1empcode = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("rep2empcode", idx) Then
                If reader.IsDBNull(idx) Then
                    _rep2empcode = Nothing
                Else
                    _rep2empcode = reader.GetString(idx)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns one row per payment that has a sales order. The inner join drops payments whose
        ''' order number matches no order. The two left joins keep the row even when a rep number
        ''' matches no employee, leaving that code NULL. Order totals repeat on every payment of the
        ''' same order, so summing total_inc across rows counts an order once per payment.
        ''' amount_remaining is worked out per order; for example, TOTAL_INC 1200 with
        ''' DEPOSIT_AMOUNT_PAID 300 gives 900. If either value is NULL the result is NULL, which
        ''' loads as 0.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                Return <sql><![CDATA[select 
DBPAYMENT.PAYMENTNO,
DBPAYMENT.AMTTENDERED,
DBPAYMENT.SALESORDERNO,
DBPAYMENT.TRANSACTIONDATE,
QU_SALES_ORDER.REPNO,
QU_SALES_ORDER.REP2NO,
QU_SALES_ORDER.TOTAL_EXC,
QU_SALES_ORDER.TOTAL_inc,
QU_SALES_ORDER.DEPOSIT_AMOUNT_PAID,
QU_SALES_ORDER.IS_CANCELLED,
QU_SALES_ORDER.IS_COMPLETE,
(QU_SALES_ORDER.TOTAL_INC - QU_SALES_ORDER.DEPOSIT_AMOUNT_PAID) as amount_remaining, 
emp_rep1.EMPCODE as rep1empcode, 
emp_rep2.EMPCODE as rep2empcode
from DBPAYMENT
inner join QU_SALES_ORDER on (DBPAYMENT.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO)
left join EMPLOYEES emp_rep1 on (QU_SALES_ORDER.REPNO = emp_rep1.EMPNO)
left join EMPLOYEES emp_rep2 on (QU_SALES_ORDER.REP2NO = emp_rep2.EMPNO)
where DBPAYMENT.SALESORDERNO is not null]]></sql>.Value
            End Get
        End Property

        ''' <summary>
        ''' Counts the rows of the same select by wrapping it as a subquery. Its inner text has to
        ''' stay identical to __SQL_Select_All, or counts and fetched rows will differ.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                Return <sql><![CDATA[SELECT count(*) FROM (select 
DBPAYMENT.PAYMENTNO,
DBPAYMENT.AMTTENDERED,
DBPAYMENT.SALESORDERNO,
DBPAYMENT.TRANSACTIONDATE,
QU_SALES_ORDER.REPNO,
QU_SALES_ORDER.REP2NO,
QU_SALES_ORDER.TOTAL_EXC,
QU_SALES_ORDER.TOTAL_inc,
QU_SALES_ORDER.DEPOSIT_AMOUNT_PAID,
QU_SALES_ORDER.IS_CANCELLED,
QU_SALES_ORDER.IS_COMPLETE,
(QU_SALES_ORDER.TOTAL_INC - QU_SALES_ORDER.DEPOSIT_AMOUNT_PAID) as amount_remaining, 
emp_rep1.EMPCODE as rep1empcode, 
emp_rep2.EMPCODE as rep2empcode
from DBPAYMENT
inner join QU_SALES_ORDER on (DBPAYMENT.SALESORDERNO = QU_SALES_ORDER.SALESORDERNO)
left join EMPLOYEES emp_rep1 on (QU_SALES_ORDER.REPNO = emp_rep1.EMPNO)
left join EMPLOYEES emp_rep2 on (QU_SALES_ORDER.REP2NO = emp_rep2.EMPNO)
where DBPAYMENT.SALESORDERNO is not null)]]></sql>.Value
            End Get
        End Property
    End Class

End Namespace
