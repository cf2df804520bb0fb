' Represents one row of the INV_TILL_TRANSACTION table as an entity built on DDbase. A row holds
' per-method payment amounts, a total and a payout, cheque and bank text, two dates, and nullable
' keys to ten related records. Each public setter first normalises its input: decimals are
' clamped, strings truncated, and a zero key turned into Nothing. It then passes the value through
' PropertyModify, checks a changed foreign key through _ddx when allowed, and only then stores it
' and calls PropertyHasChanged. Each related record is cached in a private field beside its key;
' the navigation, load, unload and set members keep that cache in step with the key. The
' serialization members fill or dump the backing fields straight from a dictionary or data reader,
' so none of the setter rules or notifications run on those paths.
Imports melredor.Invoice
Imports melredor.Common

Namespace DD.Invoice

    ''' <summary>
    ''' Serializable and DataContract let the entity cross process boundaries. Scalar properties
    ''' carry DataMember, while navigation properties carry IgnoreDataMember and JsonIgnore, so a
    ''' serialized instance holds only the numeric keys and never a loaded related object.
    ''' </summary>
    <System.Serializable> _
    <System.Runtime.Serialization.DataContract()> _
    Public Class Inv_Till_Transaction
        Inherits DDbase

#Region "Scalar Properties"
        ''' <summary>
        ''' Primary key value, exposed to the base class through __primarykey. It is a plain
        ''' Integer, so an instance that has not been given a key reads as 0 rather than Nothing.
        ''' </summary>
        Private _tilltransno As Integer
        ''' <summary>
        ''' Payment amounts per method. The setters keep these within the bounds from Main for
        ''' precision 12 and scale 2. The reader path only caps them from above, and the dictionary
        ''' path does not bound them at all.
        ''' </summary>
        Private _amount_cash As Decimal
        Private _amount_cheque As Decimal
        Private _amount_creditcard As Decimal
        Private _amount_debitcard As Decimal
        Private _amount_directbank As Decimal
        Private _amount_voucher As Decimal
        Private _amount_other As Decimal
        ''' <summary>
        ''' Each nullable key field is followed by a cache field for the related object. The key is
        ''' what gets persisted and serialized. The cache stays Nothing until a load or set method
        ''' fills it, and every setter-driven key change empties it again.
        ''' </summary>
        Private _auditno As Integer?
        ''' <summary>
        ''' Cache for the related audit record. The Audit property reads it, and loadAudit or
        ''' setAudit fills it.
        ''' </summary>
        Private _Audit As melredor.Common.C_Audit_Trail = Nothing
        Private _cashupno As Integer?
        Private _Cashup As melredor.Invoice.Inv_Cashup_Main = Nothing
        ''' <summary>
        ''' Cheque number text; the chequeno setter keeps it to at most 50 characters.
        ''' </summary>
        Private _chequeno As String
        Private _creditnoteno As Integer?
        Private _Creditnote As melredor.Invoice.Inv_Creditnote = Nothing
        Private _dbpaymentno As Integer?
        Private _Dbpayment As melredor.Customer.Dbpayment = Nothing
        Private _invoiceno As Integer?
        Private _Invoice As melredor.Invoice.Inv_Invoice = Nothing
        Private _tillno As Integer?
        Private _Till As melredor.Invoice.Inv_Tillno = Nothing
        ''' <summary>
        ''' Stored total. Nothing in this class adds the per-method amounts together, so it can
        ''' differ from their sum if callers do not keep it aligned.
        ''' </summary>
        Private _total As Decimal
        ''' <summary>
        ''' Transaction date. It is nullable, has no range handling, and is compared to new values
        ''' with Equals, so the time of day counts.
        ''' </summary>
        Private _transaction_date As Date?
        Private _edit_datetime As Date?
        Private _edit_userno As Integer?
        Private _Edit_User As melredor.Employee.Employees = Nothing
        Private _custno As Integer?
        Private _Cust As melredor.Customer.Dbmaster = Nothing
        ''' <summary>
        ''' Bank branch text, capped at 255 characters by its setter, the same limit that
        ''' customer_name and note use.
        ''' </summary>
        Private _bankbranchcode As String
        ''' <summary>
        ''' Free-text customer name. It is kept on its own and is not derived from, or checked
        ''' against, the Cust record reached through custno.
        ''' </summary>
        Private _customer_name As String
        Private _branchno As Integer?
        Private _Branch As melredor.Common.C_Branches = Nothing
        Private _projectno As Integer?
        Private _Project As melredor.Common.C_Projects = Nothing
        ''' <summary>
        ''' Payout amount, bounded by the same precision 12, scale 2 limits as the other decimal
        ''' fields.
        ''' </summary>
        Private _amount_payout As Decimal
        Private _note As String
#End Region

#Region "DDBase overridables"
        ''' <summary>
        ''' Table name that the base class uses for this entity. It is excluded from data contracts
        ''' so it never shows up as a field.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table As String
            Get
                Return "INV_TILL_TRANSACTION"
            End Get
        End Property
        ''' <summary>
        ''' Primary key as Object for generic base-class code. Both accessors route through the
        ''' tilltransno property, so a base-class write goes through PropertyModify and raises the
        ''' same change notification as a direct assignment.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides Property __primarykey As Object
            Get
                Return tilltransno
            End Get
            Set(ByVal value As Object)
                ' The Object value is implicitly converted to Integer here; a value that cannot
                ' convert raises an exception at this point.
                tilltransno = value
            End Set
        End Property
        ''' <summary>
        ''' Column name of the key. It matches the "tilltransno" entry used by _FromDictionary,
        ''' _ToDictionary and _FromSQLReader.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "tilltransno"
            End Get
        End Property
#End Region

#Region "NiceID Properties - used to return more human readable values for ID properties"
        ''' <summary>
        ''' Text form of the primary key. It has no empty case, so an instance without a key yields
        ''' "0".
        ''' </summary>
        Public ReadOnly Property tilltransno_NiceID As String
            Get
                Return tilltransno.ToString
            End Get
        End Property
        ''' <summary>
        ''' Returns Nothing rather than an empty string when no audit key is set. Callers can
        ''' therefore tell an absent link from a present one: key 42 gives "42", an empty key gives
        ''' Nothing.
        ''' </summary>
        Public ReadOnly Property auditno_NiceID As String
            Get
                If Not auditno.HasValue Then Return Nothing
                Return auditno.ToString
            End Get
        End Property
        ''' <summary>
        ''' Same shape as the audit form: cashup key text, or Nothing when unset.
        ''' </summary>
        Public ReadOnly Property cashupno_NiceID As String
            Get
                If Not cashupno.HasValue Then Return Nothing
                Return cashupno.ToString
            End Get
        End Property
        ''' <summary>
        ''' Credit note key as text. The setter maps a zero key to Nothing, so this never returns
        ''' "0" after a property assignment, but it can after a dictionary or reader load.
        ''' </summary>
        Public ReadOnly Property creditnoteno_NiceID As String
            Get
                If Not creditnoteno.HasValue Then Return Nothing
                Return creditnoteno.ToString
            End Get
        End Property
        Public ReadOnly Property dbpaymentno_NiceID As String
            Get
                If Not dbpaymentno.HasValue Then Return Nothing
                Return dbpaymentno.ToString
            End Get
        End Property
        Public ReadOnly Property invoiceno_NiceID As String
            Get
                If Not invoiceno.HasValue Then Return Nothing
                Return invoiceno.ToString
            End Get
        End Property
        Public ReadOnly Property tillno_NiceID As String
            Get
                If Not tillno.HasValue Then Return Nothing
                Return tillno.ToString
            End Get
        End Property
        ''' <summary>
        ''' Employee key of the last editor as text, or Nothing when unset.
        ''' </summary>
        Public ReadOnly Property edit_userno_NiceID As String
            Get
                If Not edit_userno.HasValue Then Return Nothing
                Return edit_userno.ToString
            End Get
        End Property
        ''' <summary>
        ''' Customer key as text. This is independent of customer_name, which may hold a name even
        ''' when no key is set.
        ''' </summary>
        Public ReadOnly Property custno_NiceID As String
            Get
                If Not custno.HasValue Then Return Nothing
                Return custno.ToString
            End Get
        End Property
        Public ReadOnly Property branchno_NiceID As String
            Get
                If Not branchno.HasValue Then Return Nothing
                Return branchno.ToString
            End Get
        End Property
        Public ReadOnly Property projectno_NiceID As String
            Get
                If Not projectno.HasValue Then Return Nothing
                Return projectno.ToString
            End Get
        End Property
#End Region

#Region "Scalar Property Handlers"
        ''' <summary>
        ''' Primary key setter. Unlike the foreign keys, a zero is kept as zero, and there is no
        ''' range or existence check. Only the PropertyModify result is compared and stored.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property tilltransno As Integer
            Get
                Return _tilltransno
            End Get
            Set(ByVal value As Integer)
                Dim changed As Boolean = False
                ' PropertyModify's return value replaces the input before comparison. Change
                ' detection and the stored value therefore both reflect whatever it returns, not
                ' what the caller passed.
                value = PropertyModify("tilltransno", value)
                ' Assigning the current key again is a no-op and raises no notification. Setting
                ' 17 while already 17 leaves changed False.
                If Me._tilltransno <> value Then
                    changed = True
                End If
                If changed Then
                    Me._tilltransno = value
                    Me.PropertyHasChanged("tilltransno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Cash amount setter: clamp to the bounds, pass through PropertyModify, then store and
        ''' notify only if the value differs.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_cash As Decimal
            Get
                Return _amount_cash
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                ' Values above the maximum for precision 12, scale 2 are pulled down to that
                ' maximum. This happens when there is no context or the context is not loading;
                ' while _ddx._loading is set the raw value is kept, so loaded data is not
                ' rewritten.
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                ' Lower bound, applied under the same condition as the upper bound. A value below
                ' the minimum becomes the minimum unless a load is in progress.
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                ' PropertyModify runs after clamping, so it sees the bounded value. Whatever it
                ' returns is stored without being clamped again.
                value = PropertyModify("amount_cash", value)
                ' Decimal comparison ignores scale. With 12.5 stored, setting 12.50 counts as
                ' unchanged, so neither the field nor the notification is touched.
                If Me._amount_cash <> value Then
                    changed = True
                End If
                If changed Then
                    Me._amount_cash = value
                    Me.PropertyHasChanged("amount_cash")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Cheque amount setter, using the same clamp, modify and compare steps as amount_cash. It
        ''' is independent of the chequeno text field.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_cheque As Decimal
            Get
                Return _amount_cheque
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_cheque", value)
                If Me._amount_cheque <> value Then
                    changed = True
                End If
                If changed Then
                    Me._amount_cheque = value
                    Me.PropertyHasChanged("amount_cheque")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Credit card amount setter; the bounds, the loading exception and the change check are
        ''' those of the cash amount.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_creditcard As Decimal
            Get
                Return _amount_creditcard
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_creditcard", value)
                If Me._amount_creditcard <> value Then
                    changed = True
                End If
                If changed Then
                    Me._amount_creditcard = value
                    Me.PropertyHasChanged("amount_creditcard")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Debit card amount setter with the shared precision 12, scale 2 bounds.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_debitcard As Decimal
            Get
                Return _amount_debitcard
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_debitcard", value)
                If Me._amount_debitcard <> value Then
                    changed = True
                End If
                If changed Then
                    Me._amount_debitcard = value
                    Me.PropertyHasChanged("amount_debitcard")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Direct bank amount setter with the shared bounds and change handling.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_directbank As Decimal
            Get
                Return _amount_directbank
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_directbank", value)
                If Me._amount_directbank <> value Then
                    changed = True
                End If
                If changed Then
                    Me._amount_directbank = value
                    Me.PropertyHasChanged("amount_directbank")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Voucher amount setter with the shared bounds and change handling.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_voucher As Decimal
            Get
                Return _amount_voucher
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_voucher", value)
                If Me._amount_voucher <> value Then
                    changed = True
                End If
                If changed Then
                    Me._amount_voucher = value
                    Me.PropertyHasChanged("amount_voucher")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Other-method amount setter, following the same clamp-then-modify order.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_other As Decimal
            Get
                Return _amount_other
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_other", value)
                If Me._amount_other <> value Then
                    changed = True
                End If
                If changed Then
                    Me._amount_other = value
                    Me.PropertyHasChanged("amount_other")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Audit key setter. The steps are: map zero to Nothing, pass through PropertyModify,
        ''' detect a change, optionally verify that the target row exists, drop the cached object,
        ''' store the key, notify. Only a real change reaches the existence check, so reassigning
        ''' the same key never queries the database.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property auditno As Integer?
            Get
                Return _auditno
            End Get
            Set(ByVal value As Integer?)
                Dim nullvar As Integer?
                ' Zero means "no link". Setting 0 stores Nothing. Setting Nothing leaves it
                ' Nothing, because comparing an empty Integer? with 0 yields Nothing, which If
                ' treats as False. Setting 5 keeps 5.
                If (value = 0) Then
                    value = nullvar
                End If
                Dim changed As Boolean = False
                ' PropertyModify sees the already-normalised value. If it returns 0, that 0 is
                ' stored as is, since the zero check has already run.
                value = PropertyModify("auditno", value)
                ' Nothing against Nothing is no change, and Nothing against a stored key is a
                ' change. Otherwise Equals compares the two Integer? values, so 5 against 5 is no
                ' change and 5 against 7 is a change.
                If value Is Nothing Then
                    If Me._auditno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._auditno) Then
                    changed = True
                End If
                If changed Then
                    ' The existence check needs a context, a non-empty new key, no load in
                    ' progress, and __checkForeignExists. Clearing the key therefore never queries
                    ' the database. The check uses And rather than AndAlso, so
                    ' __checkForeignExists is read even while loading.
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        If Not _ddx.Exists(Of melredor.Common.C_Audit_Trail)(value) Then
                            ' Thrown before any field is written, so a rejected key leaves the old
                            ' key, the old cached object and the change state untouched.
                            Throw New DatabaseNotFoundException(String.Format("C_AUDIT_TRAIL #{0} Does Not Exist In Database [Inv_Till_Transaction]", value))
                        End If
                    End If
                    ' The cache is dropped before the new key is stored. With key 5 and its object
                    ' loaded, setting 7 empties the cache, so the next Audit access loads row 7
                    ' instead of returning the object for row 5.
                    Me._Audit = Nothing
                    Me._auditno = value
                    Me.PropertyHasChanged("auditno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Cashup key setter, with the same zero mapping, PropertyModify call, existence check
        ''' against Inv_Cashup_Main, cache reset and notification order as auditno.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property cashupno As Integer?
            Get
                Return _cashupno
            End Get
            Set(ByVal value As Integer?)
                Dim nullvar As Integer?
                If (value = 0) Then
                    value = nullvar
                End If
                Dim changed As Boolean = False
                value = PropertyModify("cashupno", value)
                If value Is Nothing Then
                    If Me._cashupno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._cashupno) Then
                    changed = True
                End If
                If changed Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        ' Existence is checked for the cashup type specifically. A failure names
                        ' INV_CASHUP_MAIN and the key in the exception message.
                        If Not _ddx.Exists(Of melredor.Invoice.Inv_Cashup_Main)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("INV_CASHUP_MAIN #{0} Does Not Exist In Database [Inv_Till_Transaction]", value))
                        End If
                    End If
                    Me._Cashup = Nothing
                    Me._cashupno = value
                    Me.PropertyHasChanged("cashupno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Cheque number setter. Strings longer than 50 characters are truncated before
        ''' PropertyModify runs.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property chequeno As String
            Get
                Return _chequeno
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                ' A 60-character input keeps its first 50 characters. changed is forced True here,
                ' so a truncated assignment always notifies, even when the cut value equals the
                ' one already stored.
                If value IsNot Nothing AndAlso value.Length > 50 Then
                    value = value.Substring(0, 50)
                    changed = True
                End If
                value = PropertyModify("chequeno", value)
                ' String.Equals compares ordinally, so "abc" against "ABC" counts as a change,
                ' while Nothing against Nothing does not.
                If value Is Nothing Then
                    If Me._chequeno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._chequeno) Then
                    changed = True
                End If
                If changed Then
                    Me._chequeno = value
                    Me.PropertyHasChanged("chequeno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Credit note key setter, following the auditno steps against Inv_Creditnote. A failed
        ''' check leaves the previous key and cached credit note in place.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property creditnoteno As Integer?
            Get
                Return _creditnoteno
            End Get
            Set(ByVal value As Integer?)
                Dim nullvar As Integer?
                If (value = 0) Then
                    value = nullvar
                End If
                Dim changed As Boolean = False
                value = PropertyModify("creditnoteno", value)
                If value Is Nothing Then
                    If Me._creditnoteno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._creditnoteno) Then
                    changed = True
                End If
                If changed Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        If Not _ddx.Exists(Of melredor.Invoice.Inv_Creditnote)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("INV_CREDITNOTE #{0} Does Not Exist In Database [Inv_Till_Transaction]", value))
                        End If
                    End If
                    Me._Creditnote = Nothing
                    Me._creditnoteno = value
                    Me.PropertyHasChanged("creditnoteno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Customer payment key setter, checked against Dbpayment. Zero becomes Nothing and skips
        ''' the existence query.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property dbpaymentno As Integer?
            Get
                Return _dbpaymentno
            End Get
            Set(ByVal value As Integer?)
                Dim nullvar As Integer?
                If (value = 0) Then
                    value = nullvar
                End If
                Dim changed As Boolean = False
                value = PropertyModify("dbpaymentno", value)
                If value Is Nothing Then
                    If Me._dbpaymentno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._dbpaymentno) Then
                    changed = True
                End If
                If changed Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        If Not _ddx.Exists(Of melredor.Customer.Dbpayment)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("DBPAYMENT #{0} Does Not Exist In Database [Inv_Till_Transaction]", value))
                        End If
                    End If
                    Me._Dbpayment = Nothing
                    Me._dbpaymentno = value
                    Me.PropertyHasChanged("dbpaymentno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Invoice key setter, checked against Inv_Invoice. A successful change empties the cached
        ''' Invoice so the navigation property reloads for the new number.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property invoiceno As Integer?
            Get
                Return _invoiceno
            End Get
            Set(ByVal value As Integer?)
                Dim nullvar As Integer?
                If (value = 0) Then
                    value = nullvar
                End If
                Dim changed As Boolean = False
                value = PropertyModify("invoiceno", value)
                If value Is Nothing Then
                    If Me._invoiceno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._invoiceno) Then
                    changed = True
                End If
                If changed Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        If Not _ddx.Exists(Of melredor.Invoice.Inv_Invoice)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("INV_INVOICE #{0} Does Not Exist In Database [Inv_Till_Transaction]", value))
                        End If
                    End If
                    Me._Invoice = Nothing
                    Me._invoiceno = value
                    Me.PropertyHasChanged("invoiceno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Till key setter, checked against Inv_Tillno, with the same zero-to-Nothing mapping and
        ''' cache reset.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property tillno As Integer?
            Get
                Return _tillno
            End Get
            Set(ByVal value As Integer?)
                Dim nullvar As Integer?
                If (value = 0) Then
                    value = nullvar
                End If
                Dim changed As Boolean = False
                value = PropertyModify("tillno", value)
                If value Is Nothing Then
                    If Me._tillno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._tillno) Then
                    changed = True
                End If
                If changed Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        If Not _ddx.Exists(Of melredor.Invoice.Inv_Tillno)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("INV_TILLNO #{0} Does Not Exist In Database [Inv_Till_Transaction]", value))
                        End If
                    End If
                    Me._Till = Nothing
                    Me._tillno = value
                    Me.PropertyHasChanged("tillno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Total setter. It bounds and stores only the value given; none of the per-method amount
        ''' setters update it, so callers must set it themselves.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property total As Decimal
            Get
                Return _total
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("total", value)
                If Me._total <> value Then
                    changed = True
                End If
                If changed Then
                    Me._total = value
                    Me.PropertyHasChanged("total")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Date setter. No truncation or range rule applies, only PropertyModify and the change
        ''' check.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property transaction_date As Date?
            Get
                Return _transaction_date
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                value = PropertyModify("transaction_date", value)
                ' A stored date with a value against an incoming Nothing counts as a change. Two
                ' non-empty values are compared by Equals, so the same day at a different time is
                ' a change.
                If value Is Nothing Then
                    If Me._transaction_date.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._transaction_date) Then
                    changed = True
                End If
                If changed Then
                    Me._transaction_date = value
                    Me.PropertyHasChanged("transaction_date")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Edit timestamp setter, with the same Nothing and Equals handling as transaction_date.
        ''' Nothing here fills it in automatically.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property edit_datetime As Date?
            Get
                Return _edit_datetime
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                value = PropertyModify("edit_datetime", value)
                If value Is Nothing Then
                    If Me._edit_datetime.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._edit_datetime) Then
                    changed = True
                End If
                If changed Then
                    Me._edit_datetime = value
                    Me.PropertyHasChanged("edit_datetime")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Editor key setter, checked against Employees. Setting 0 clears the link instead of
        ''' pointing at an employee numbered 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property edit_userno As Integer?
            Get
                Return _edit_userno
            End Get
            Set(ByVal value As Integer?)
                Dim nullvar As Integer?
                If (value = 0) Then
                    value = nullvar
                End If
                Dim changed As Boolean = False
                value = PropertyModify("edit_userno", value)
                If value Is Nothing Then
                    If Me._edit_userno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._edit_userno) Then
                    changed = True
                End If
                If changed Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        If Not _ddx.Exists(Of melredor.Employee.Employees)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Inv_Till_Transaction]", value))
                        End If
                    End If
                    Me._Edit_User = Nothing
                    Me._edit_userno = value
                    Me.PropertyHasChanged("edit_userno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Customer key setter, checked against Dbmaster. Changing it does not touch customer_name.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property custno As Integer?
            Get
                Return _custno
            End Get
            Set(ByVal value As Integer?)
                Dim nullvar As Integer?
                If (value = 0) Then
                    value = nullvar
                End If
                Dim changed As Boolean = False
                value = PropertyModify("custno", value)
                If value Is Nothing Then
                    If Me._custno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._custno) Then
                    changed = True
                End If
                If changed Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        If Not _ddx.Exists(Of melredor.Customer.Dbmaster)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Inv_Till_Transaction]", value))
                        End If
                    End If
                    Me._Cust = Nothing
                    Me._custno = value
                    Me.PropertyHasChanged("custno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Bank branch text setter. Input longer than 255 characters is cut to 255 and always
        ''' raises a notification.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property bankbranchcode As String
            Get
                Return _bankbranchcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
                value = PropertyModify("bankbranchcode", value)
                If value Is Nothing Then
                    If Me._bankbranchcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._bankbranchcode) Then
                    changed = True
                End If
                If changed Then
                    Me._bankbranchcode = value
                    Me.PropertyHasChanged("bankbranchcode")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Customer name setter. It is capped at 255 characters and compared ordinally, so a change
        ''' of case alone counts as an edit.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property customer_name As String
            Get
                Return _customer_name
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
                value = PropertyModify("customer_name", value)
                If value Is Nothing Then
                    If Me._customer_name IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._customer_name) Then
                    changed = True
                End If
                If changed Then
                    Me._customer_name = value
                    Me.PropertyHasChanged("customer_name")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Branch key setter, checked against C_Branches, with the usual zero mapping and cache
        ''' reset.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property branchno As Integer?
            Get
                Return _branchno
            End Get
            Set(ByVal value As Integer?)
                Dim nullvar As Integer?
                If (value = 0) Then
                    value = nullvar
                End If
                Dim changed As Boolean = False
                value = PropertyModify("branchno", value)
                If value Is Nothing Then
                    If Me._branchno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._branchno) Then
                    changed = True
                End If
                If changed Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        If Not _ddx.Exists(Of melredor.Common.C_Branches)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Inv_Till_Transaction]", value))
                        End If
                    End If
                    Me._Branch = Nothing
                    Me._branchno = value
                    Me.PropertyHasChanged("branchno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Project key setter, checked against C_Projects. A failed lookup throws before the key or
        ''' cache changes.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property projectno As Integer?
            Get
                Return _projectno
            End Get
            Set(ByVal value As Integer?)
                Dim nullvar As Integer?
                If (value = 0) Then
                    value = nullvar
                End If
                Dim changed As Boolean = False
                value = PropertyModify("projectno", value)
                If value Is Nothing Then
                    If Me._projectno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._projectno) Then
                    changed = True
                End If
                If changed Then
                    If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        If Not _ddx.Exists(Of melredor.Common.C_Projects)(value) Then
                            Throw New DatabaseNotFoundException(String.Format("C_PROJECTS #{0} Does Not Exist In Database [Inv_Till_Transaction]", value))
                        End If
                    End If
                    Me._Project = Nothing
                    Me._projectno = value
                    Me.PropertyHasChanged("projectno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Payout amount setter with the shared precision 12, scale 2 bounds. It is not linked to
        ''' total.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property amount_payout As Decimal
            Get
                Return _amount_payout
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If value > Main.MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(12, 2)
                    End If
                End If
                If value < Main.MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(12, 2)
                    End If
                End If
                value = PropertyModify("amount_payout", value)
                If Me._amount_payout <> value Then
                    changed = True
                End If
                If changed Then
                    Me._amount_payout = value
                    Me.PropertyHasChanged("amount_payout")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Note setter, truncated to 255 characters. Truncation forces a notification just as for
        ''' the other text fields.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()> _
        Public Overridable Property note As String
            Get
                Return _note
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value IsNot Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    changed = True
                End If
                value = PropertyModify("note", value)
                If value Is Nothing Then
                    If Me._note IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(Me._note) Then
                    changed = True
                End If
                If changed Then
                    Me._note = value
                    Me.PropertyHasChanged("note")
                End If
            End Set
        End Property
#End Region

#Region "Non-Scalar Property Handlers"

#Region "One-to-One/Many Relationships"

        'Audit Property Handlers
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overridable ReadOnly Property Audit As melredor.Common.C_Audit_Trail
            Get
                ' With no audit key this returns Nothing at once, without touching the cache. With
                ' a key and an empty cache it either auto-loads or throws, so callers without
                ' __AutoLoad must call loadAudit first.
                If Not _auditno.HasValue Then Return Nothing
                If _Audit Is Nothing Then
                    ' loadAudit returns quietly when __AutoLoad is on but _ddx is Nothing. In that
                    ' case this getter returns Nothing even though a key is set.
                    If __AutoLoad Then
                        loadAudit()
                    Else
                        Throw New Exception("Attempted to access Audit before calling loadAudit [C_AUDIT_TRAIL]")
                    End If
                End If
                ' A cached object is returned without comparing its key to _auditno. After a
                ' dictionary or reader load changes the key, the previous object is still returned
                ' until it is unloaded or reloaded.
                Return _Audit
            End Get
        End Property
        ''' <summary>
        ''' Reports only whether an object is cached, not whether it matches the current key.
        ''' </summary>
        Public Function isloadedAudit() As Boolean
            If _Audit Is Nothing Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Drops the cached object but keeps the key, so the next Audit access loads again or
        ''' throws, depending on __AutoLoad.
        ''' </summary>
        Public Sub unloadAudit()
            _Audit = Nothing
        End Sub
        ''' <summary>
        ''' Loads the audit record for the current key through the context. It skips the query when
        ''' the cached object already has that key and reload is False; cached selects LoadCached
        ''' over Load.
        ''' </summary>
        Public Sub loadAudit(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            'do not reload if the object is already loaded with the right value and reload is turned off
            Dim ddx = _ddx
            ' Without a context there is nothing to load from. Under auto-load this is a silent
            ' return so the getter does not throw; otherwise it is an error.
            If ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadAudit")
            End If
            ' No key means no related object, so any stale cache is cleared before returning.
            If Not _auditno.HasValue Then
                _Audit = Nothing
                Exit Sub
            End If
            If _Audit IsNot Nothing Then
                If Not reload Then
                    If _Audit IsNot Nothing Then
                        ' The cached object's primary key is compared with _auditno. A match ends
                        ' the call without a query, while a mismatch falls through to a fresh
                        ' load.
                        If _Audit.__primarykey = _auditno Then Exit Sub
                    End If
                End If
            End If
            ' cached chooses LoadCached instead of Load. Either result is stored unchanged,
            ' including Nothing if the context finds no row.
            If cached Then
                _Audit = ddx.LoadCached(Of melredor.Common.C_Audit_Trail)(_auditno)
            Else
                _Audit = ddx.Load(Of melredor.Common.C_Audit_Trail)(_auditno)
            End If
        End Sub
        'directly set the Audit object
        Public Sub setAudit(ByVal ob As melredor.Common.C_Audit_Trail)
            ' Sets the audit object directly and copies its key into _auditno. This bypasses
            ' PropertyModify, the zero mapping and the existence check. A notification is raised
            ' only when the object is new and the key actually changes.
            Dim change As Boolean
            ' When an object is cached, change starts True only if the new object is a different
            ' instance. This calls the Audit getter, which returns Nothing when _auditno is empty.
            If isloadedAudit() Then
                If Audit IsNot ob Then
                    change = True
                Else
                    change = False
                End If
            Else
                change = True
            End If
            ' The cache is replaced before the key is synchronised, so the object and key always
            ' end up describing the same record.
            _Audit = ob
            ' Passing Nothing clears both cache and key. change keeps its earlier value, so
            ' clearing an unloaded link always notifies.
            If ob Is Nothing Then
                _auditno = Nothing
            Else
                ' When the new object's key equals the current key, no notification is raised even
                ' if the instance differs. With _auditno 5 and a fresh object whose key is 5,
                ' change becomes False.
                If _auditno IsNot Nothing AndAlso _auditno = ob.__primarykey Then
                    change = False
                Else
                    ' The object's key is taken as is. A key of 0 is stored as 0 here, whereas the
                    ' auditno setter would turn it into Nothing.
                    _auditno = ob.__primarykey
                    change = True
                End If
            End If
            ' The notification names the key property, since the key is the persisted field that
            ' changed.
            If change Then
                Me.PropertyHasChanged("auditno")
            End If
        End Sub

        'Cashup Property Handlers
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overridable ReadOnly Property Cashup As melredor.Invoice.Inv_Cashup_Main
            Get
                ' Cashup navigation getter, with the same order as Audit: empty key gives Nothing,
                ' an empty cache auto-loads or throws.
                If Not _cashupno.HasValue Then Return Nothing
                If _Cashup Is Nothing Then
                    If __AutoLoad Then
                        loadCashup()
                    Else
                        Throw New Exception("Attempted to access Cashup before calling loadCashup [INV_CASHUP_MAIN]")
                    End If
                End If
                Return _Cashup
            End Get
        End Property
        ''' <summary>
        ''' True whenever a cashup object is cached, whatever key it carries.
        ''' </summary>
        Public Function isloadedCashup() As Boolean
            If _Cashup Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadCashup()
            _Cashup = Nothing
        End Sub
        ''' <summary>
        ''' Loads the cashup record for _cashupno, reusing a cached object whose key matches unless
        ''' reload is requested.
        ''' </summary>
        Public Sub loadCashup(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            'do not reload if the object is already loaded with the right value and reload is turned off
            Dim ddx = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadCashup")
            End If
            If Not _cashupno.HasValue Then
                _Cashup = Nothing
                Exit Sub
            End If
            ' Reuse requires both an existing object and a matching key. Passing reload True
            ' forces a new query even when they match.
            If _Cashup IsNot Nothing Then
                If Not reload Then
                    If _Cashup IsNot Nothing Then
                        If _Cashup.__primarykey = _cashupno Then Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Cashup = ddx.LoadCached(Of melredor.Invoice.Inv_Cashup_Main)(_cashupno)
            Else
                _Cashup = ddx.Load(Of melredor.Invoice.Inv_Cashup_Main)(_cashupno)
            End If
        End Sub
        'directly set the Cashup object
        Public Sub setCashup(ByVal ob As melredor.Invoice.Inv_Cashup_Main)
            ' Direct setter for the cashup object. It keeps _cashupno equal to the object's key
            ' and notifies on cashupno only when that key changes.
            Dim change As Boolean
            If isloadedCashup() Then
                If Cashup IsNot ob Then
                    change = True
                Else
                    change = False
                End If
            Else
                change = True
            End If
            _Cashup = ob
            If ob Is Nothing Then
                _cashupno = Nothing
            Else
                ' The same key with a different instance is treated as no change, so a reloaded
                ' copy of the same cashup does not raise a notification.
                If _cashupno IsNot Nothing AndAlso _cashupno = ob.__primarykey Then
                    change = False
                Else
                    _cashupno = ob.__primarykey
                    change = True
                End If
            End If
            If change Then
                Me.PropertyHasChanged("cashupno")
            End If
        End Sub

        'Creditnote Property Handlers
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overridable ReadOnly Property Creditnote As melredor.Invoice.Inv_Creditnote
            Get
                ' Credit note getter. It never queries while _creditnoteno is empty.
                If Not _creditnoteno.HasValue Then Return Nothing
                If _Creditnote Is Nothing Then
                    If __AutoLoad Then
                        loadCreditnote()
                    Else
                        Throw New Exception("Attempted to access Creditnote before calling loadCreditnote [INV_CREDITNOTE]")
                    End If
                End If
                Return _Creditnote
            End Get
        End Property
        Public Function isloadedCreditnote() As Boolean
            If _Creditnote Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadCreditnote()
            _Creditnote = Nothing
        End Sub
        ''' <summary>
        ''' Loads the credit note for _creditnoteno. A missing context throws unless __AutoLoad is
        ''' on, in which case it returns quietly.
        ''' </summary>
        Public Sub loadCreditnote(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            'do not reload if the object is already loaded with the right value and reload is turned off
            Dim ddx = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadCreditnote")
            End If
            If Not _creditnoteno.HasValue Then
                _Creditnote = Nothing
                Exit Sub
            End If
            If _Creditnote IsNot Nothing Then
                If Not reload Then
                    If _Creditnote IsNot Nothing Then
                        If _Creditnote.__primarykey = _creditnoteno Then Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Creditnote = ddx.LoadCached(Of melredor.Invoice.Inv_Creditnote)(_creditnoteno)
            Else
                _Creditnote = ddx.Load(Of melredor.Invoice.Inv_Creditnote)(_creditnoteno)
            End If
        End Sub
        'directly set the Creditnote object
        Public Sub setCreditnote(ByVal ob As melredor.Invoice.Inv_Creditnote)
            ' Direct credit note setter. Passing Nothing clears _creditnoteno; passing an object
            ' copies its key without an existence check.
            Dim change As Boolean
            If isloadedCreditnote() Then
                If Creditnote IsNot ob Then
                    change = True
                Else
                    change = False
                End If
            Else
                change = True
            End If
            _Creditnote = ob
            If ob Is Nothing Then
                _creditnoteno = Nothing
            Else
                If _creditnoteno IsNot Nothing AndAlso _creditnoteno = ob.__primarykey Then
                    change = False
                Else
                    _creditnoteno = ob.__primarykey
                    change = True
                End If
            End If
            If change Then
                Me.PropertyHasChanged("creditnoteno")
            End If
        End Sub

        'Dbpayment Property Handlers
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overridable ReadOnly Property Dbpayment As melredor.Customer.Dbpayment
            Get
                ' Customer payment getter, using the same lazy-load or throw rule as the other
                ' navigation properties.
                If Not _dbpaymentno.HasValue Then Return Nothing
                If _Dbpayment Is Nothing Then
                    If __AutoLoad Then
                        loadDbpayment()
                    Else
                        Throw New Exception("Attempted to access Dbpayment before calling loadDbpayment [DBPAYMENT]")
                    End If
                End If
                Return _Dbpayment
            End Get
        End Property
        Public Function isloadedDbpayment() As Boolean
            If _Dbpayment Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadDbpayment()
            _Dbpayment = Nothing
        End Sub
        ''' <summary>
        ''' Loads the Dbpayment row for _dbpaymentno. cached picks the cached load path on the
        ''' context.
        ''' </summary>
        Public Sub loadDbpayment(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            'do not reload if the object is already loaded with the right value and reload is turned off
            Dim ddx = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadDbpayment")
            End If
            If Not _dbpaymentno.HasValue Then
                _Dbpayment = Nothing
                Exit Sub
            End If
            If _Dbpayment IsNot Nothing Then
                If Not reload Then
                    If _Dbpayment IsNot Nothing Then
                        If _Dbpayment.__primarykey = _dbpaymentno Then Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Dbpayment = ddx.LoadCached(Of melredor.Customer.Dbpayment)(_dbpaymentno)
            Else
                _Dbpayment = ddx.Load(Of melredor.Customer.Dbpayment)(_dbpaymentno)
            End If
        End Sub
        'directly set the Dbpayment object
        Public Sub setDbpayment(ByVal ob As melredor.Customer.Dbpayment)
            ' Direct customer payment setter. It notifies on dbpaymentno when the key moves, for
            ' example from 3 to 8, but not when it stays 3.
            Dim change As Boolean
            If isloadedDbpayment() Then
                If Dbpayment IsNot ob Then
                    change = True
                Else
                    change = False
                End If
            Else
                change = True
            End If
            _Dbpayment = ob
            If ob Is Nothing Then
                _dbpaymentno = Nothing
            Else
                If _dbpaymentno IsNot Nothing AndAlso _dbpaymentno = ob.__primarykey Then
                    change = False
                Else
                    _dbpaymentno = ob.__primarykey
                    change = True
                End If
            End If
            If change Then
                Me.PropertyHasChanged("dbpaymentno")
            End If
        End Sub

        'Invoice Property Handlers
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overridable ReadOnly Property Invoice As melredor.Invoice.Inv_Invoice
            Get
                ' Invoice getter. With __AutoLoad off, reading it before loadInvoice throws, even
                ' when the key is set.
                If Not _invoiceno.HasValue Then Return Nothing
                If _Invoice Is Nothing Then
                    If __AutoLoad Then
                        loadInvoice()
                    Else
                        Throw New Exception("Attempted to access Invoice before calling loadInvoice [INV_INVOICE]")
                    End If
                End If
                Return _Invoice
            End Get
        End Property
        Public Function isloadedInvoice() As Boolean
            If _Invoice Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadInvoice()
            _Invoice = Nothing
        End Sub
        ''' <summary>
        ''' Loads the invoice for _invoiceno, skipping the query when the cached invoice already
        ''' carries that number and reload is False.
        ''' </summary>
        Public Sub loadInvoice(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            'do not reload if the object is already loaded with the right value and reload is turned off
            Dim ddx = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadInvoice")
            End If
            If Not _invoiceno.HasValue Then
                _Invoice = Nothing
                Exit Sub
            End If
            If _Invoice IsNot Nothing Then
                If Not reload Then
                    If _Invoice IsNot Nothing Then
                        If _Invoice.__primarykey = _invoiceno Then Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Invoice = ddx.LoadCached(Of melredor.Invoice.Inv_Invoice)(_invoiceno)
            Else
                _Invoice = ddx.Load(Of melredor.Invoice.Inv_Invoice)(_invoiceno)
            End If
        End Sub
        'directly set the Invoice object
        Public Sub setInvoice(ByVal ob As melredor.Invoice.Inv_Invoice)
            ' Direct invoice setter, keeping _invoiceno and the cached invoice in agreement. It
            ' bypasses the invoiceno setter's existence check.
            Dim change As Boolean
            If isloadedInvoice() Then
                If Invoice IsNot ob Then
                    change = True
                Else
                    change = False
                End If
            Else
                change = True
            End If
            _Invoice = ob
            If ob Is Nothing Then
                _invoiceno = Nothing
            Else
                If _invoiceno IsNot Nothing AndAlso _invoiceno = ob.__primarykey Then
                    change = False
                Else
                    _invoiceno = ob.__primarykey
                    change = True
                End If
            End If
            If change Then
                Me.PropertyHasChanged("invoiceno")
            End If
        End Sub

        'Till Property Handlers
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overridable ReadOnly Property Till As melredor.Invoice.Inv_Tillno
            Get
                ' Till getter, which returns Nothing for an unset till key.
                If Not _tillno.HasValue Then Return Nothing
                If _Till Is Nothing Then
                    If __AutoLoad Then
                        loadTill()
                    Else
                        Throw New Exception("Attempted to access Till before calling loadTill [INV_TILLNO]")
                    End If
                End If
                Return _Till
            End Get
        End Property
        Public Function isloadedTill() As Boolean
            If _Till Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadTill()
            _Till = Nothing
        End Sub
        ''' <summary>
        ''' Loads the till record for _tillno. The cached object is reused only if its key still
        ''' matches.
        ''' </summary>
        Public Sub loadTill(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            'do not reload if the object is already loaded with the right value and reload is turned off
            Dim ddx = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadTill")
            End If
            If Not _tillno.HasValue Then
                _Till = Nothing
                Exit Sub
            End If
            If _Till IsNot Nothing Then
                If Not reload Then
                    If _Till IsNot Nothing Then
                        If _Till.__primarykey = _tillno Then Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Till = ddx.LoadCached(Of melredor.Invoice.Inv_Tillno)(_tillno)
            Else
                _Till = ddx.Load(Of melredor.Invoice.Inv_Tillno)(_tillno)
            End If
        End Sub
        'directly set the Till object
        Public Sub setTill(ByVal ob As melredor.Invoice.Inv_Tillno)
            ' Direct till setter. Nothing clears the key; an object with a new key replaces it and
            ' notifies on tillno.
            Dim change As Boolean
            If isloadedTill() Then
                If Till IsNot ob Then
                    change = True
                Else
                    change = False
                End If
            Else
                change = True
            End If
            _Till = ob
            If ob Is Nothing Then
                _tillno = Nothing
            Else
                If _tillno IsNot Nothing AndAlso _tillno = ob.__primarykey Then
                    change = False
                Else
                    _tillno = ob.__primarykey
                    change = True
                End If
            End If
            If change Then
                Me.PropertyHasChanged("tillno")
            End If
        End Sub

        'Edit_User Property Handlers
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overridable ReadOnly Property Edit_User As melredor.Employee.Employees
            Get
                ' Editor getter. It loads the employee for _edit_userno on demand or throws when
                ' auto-load is off.
                If Not _edit_userno.HasValue Then Return Nothing
                If _Edit_User Is Nothing Then
                    If __AutoLoad Then
                        loadEdit_User()
                    Else
                        Throw New Exception("Attempted to access Edit_User before calling loadEdit_User [EMPLOYEES]")
                    End If
                End If
                Return _Edit_User
            End Get
        End Property
        Public Function isloadedEdit_User() As Boolean
            If _Edit_User Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadEdit_User()
            _Edit_User = Nothing
        End Sub
        ''' <summary>
        ''' Loads the Employees row for _edit_userno through the context, choosing the cached path
        ''' on request.
        ''' </summary>
        Public Sub loadEdit_User(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            'do not reload if the object is already loaded with the right value and reload is turned off
            Dim ddx = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadEdit_User")
            End If
            If Not _edit_userno.HasValue Then
                _Edit_User = Nothing
                Exit Sub
            End If
            If _Edit_User IsNot Nothing Then
                If Not reload Then
                    If _Edit_User IsNot Nothing Then
                        If _Edit_User.__primarykey = _edit_userno Then Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Edit_User = ddx.LoadCached(Of melredor.Employee.Employees)(_edit_userno)
            Else
                _Edit_User = ddx.Load(Of melredor.Employee.Employees)(_edit_userno)
            End If
        End Sub
        'directly set the Edit_User object
        Public Sub setEdit_User(ByVal ob As melredor.Employee.Employees)
            ' Direct editor setter. It copies the employee's key into _edit_userno and notifies
            ' only when the key differs.
            Dim change As Boolean
            If isloadedEdit_User() Then
                If Edit_User IsNot ob Then
                    change = True
                Else
                    change = False
                End If
            Else
                change = True
            End If
            _Edit_User = ob
            If ob Is Nothing Then
                _edit_userno = Nothing
            Else
                If _edit_userno IsNot Nothing AndAlso _edit_userno = ob.__primarykey Then
                    change = False
                Else
                    _edit_userno = ob.__primarykey
                    change = True
                End If
            End If
            If change Then
                Me.PropertyHasChanged("edit_userno")
            End If
        End Sub

        'Cust Property Handlers
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overridable ReadOnly Property Cust As melredor.Customer.Dbmaster
            Get
                ' Customer getter. It reads the Dbmaster record for _custno and is independent of
                ' customer_name.
                If Not _custno.HasValue Then Return Nothing
                If _Cust Is Nothing Then
                    If __AutoLoad Then
                        loadCust()
                    Else
                        Throw New Exception("Attempted to access Cust before calling loadCust [DBMASTER]")
                    End If
                End If
                Return _Cust
            End Get
        End Property
        Public Function isloadedCust() As Boolean
            If _Cust Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadCust()
            _Cust = Nothing
        End Sub
        ''' <summary>
        ''' Loads the Dbmaster row for _custno. An empty key clears the cache instead of querying.
        ''' </summary>
        Public Sub loadCust(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            'do not reload if the object is already loaded with the right value and reload is turned off
            Dim ddx = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadCust")
            End If
            If Not _custno.HasValue Then
                _Cust = Nothing
                Exit Sub
            End If
            If _Cust IsNot Nothing Then
                If Not reload Then
                    If _Cust IsNot Nothing Then
                        If _Cust.__primarykey = _custno Then Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Cust = ddx.LoadCached(Of melredor.Customer.Dbmaster)(_custno)
            Else
                _Cust = ddx.Load(Of melredor.Customer.Dbmaster)(_custno)
            End If
        End Sub
        'directly set the Cust object
        Public Sub setCust(ByVal ob As melredor.Customer.Dbmaster)
            ' Direct customer setter, keeping _custno aligned with the object. customer_name is
            ' left as it is.
            Dim change As Boolean
            If isloadedCust() Then
                If Cust IsNot ob Then
                    change = True
                Else
                    change = False
                End If
            Else
                change = True
            End If
            _Cust = ob
            If ob Is Nothing Then
                _custno = Nothing
            Else
                If _custno IsNot Nothing AndAlso _custno = ob.__primarykey Then
                    change = False
                Else
                    _custno = ob.__primarykey
                    change = True
                End If
            End If
            If change Then
                Me.PropertyHasChanged("custno")
            End If
        End Sub

        'Branch Property Handlers
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overridable ReadOnly Property Branch As melredor.Common.C_Branches
            Get
                ' Branch getter, with the usual empty-key, cache and auto-load handling.
                If Not _branchno.HasValue Then Return Nothing
                If _Branch Is Nothing Then
                    If __AutoLoad Then
                        loadBranch()
                    Else
                        Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                    End If
                End If
                Return _Branch
            End Get
        End Property
        Public Function isloadedBranch() As Boolean
            If _Branch Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadBranch()
            _Branch = Nothing
        End Sub
        ''' <summary>
        ''' Loads the C_Branches row for _branchno, reusing a cached object with the same key.
        ''' </summary>
        Public Sub loadBranch(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            'do not reload if the object is already loaded with the right value and reload is turned off
            Dim ddx = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadBranch")
            End If
            If Not _branchno.HasValue Then
                _Branch = Nothing
                Exit Sub
            End If
            If _Branch IsNot Nothing Then
                If Not reload Then
                    If _Branch IsNot Nothing Then
                        If _Branch.__primarykey = _branchno Then Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Branch = ddx.LoadCached(Of melredor.Common.C_Branches)(_branchno)
            Else
                _Branch = ddx.Load(Of melredor.Common.C_Branches)(_branchno)
            End If
        End Sub
        'directly set the Branch object
        Public Sub setBranch(ByVal ob As melredor.Common.C_Branches)
            ' Direct branch setter. The same key with a different instance gives no notification
            ' on branchno.
            Dim change As Boolean
            If isloadedBranch() Then
                If Branch IsNot ob Then
                    change = True
                Else
                    change = False
                End If
            Else
                change = True
            End If
            _Branch = ob
            If ob Is Nothing Then
                _branchno = Nothing
            Else
                If _branchno IsNot Nothing AndAlso _branchno = ob.__primarykey Then
                    change = False
                Else
                    _branchno = ob.__primarykey
                    change = True
                End If
            End If
            If change Then
                Me.PropertyHasChanged("branchno")
            End If
        End Sub

        'Project Property Handlers
        <System.ComponentModel.Browsable(True), Newtonsoft.Json.JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()> _
        Public Overridable ReadOnly Property Project As melredor.Common.C_Projects
            Get
                ' Project getter, lazily loading C_Projects for _projectno.
                If Not _projectno.HasValue Then Return Nothing
                If _Project Is Nothing Then
                    If __AutoLoad Then
                        loadProject()
                    Else
                        Throw New Exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
                    End If
                End If
                Return _Project
            End Get
        End Property
        Public Function isloadedProject() As Boolean
            If _Project Is Nothing Then Return False
            Return True
        End Function
        Public Sub unloadProject()
            _Project = Nothing
        End Sub
        ''' <summary>
        ''' Loads the project for _projectno. reload True forces a query even when the cached
        ''' project matches.
        ''' </summary>
        Public Sub loadProject(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            'do not reload if the object is already loaded with the right value and reload is turned off
            Dim ddx = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then Return
                Throw New Exception("_ddx DataContext not set - loadProject")
            End If
            If Not _projectno.HasValue Then
                _Project = Nothing
                Exit Sub
            End If
            If _Project IsNot Nothing Then
                If Not reload Then
                    If _Project IsNot Nothing Then
                        If _Project.__primarykey = _projectno Then Exit Sub
                    End If
                End If
            End If
            If cached Then
                _Project = ddx.LoadCached(Of melredor.Common.C_Projects)(_projectno)
            Else
                _Project = ddx.Load(Of melredor.Common.C_Projects)(_projectno)
            End If
        End Sub
        'directly set the Project object
        Public Sub setProject(ByVal ob As melredor.Common.C_Projects)
            ' Direct project setter. It clears or copies the key and notifies on projectno when it
            ' changes.
            Dim change As Boolean
            If isloadedProject() Then
                If Project IsNot ob Then
                    change = True
                Else
                    change = False
                End If
            Else
                change = True
            End If
            _Project = ob
            If ob Is Nothing Then
                _projectno = Nothing
            Else
                If _projectno IsNot Nothing AndAlso _projectno = ob.__primarykey Then
                    change = False
                Else
                    _projectno = ob.__primarykey
                    change = True
                End If
            End If
            If change Then
                Me.PropertyHasChanged("projectno")
            End If
        End Sub

#End Region

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Builds a fresh map from each field name to its expected type on every call. The
        ''' navigation names are listed alongside their keys, typed as Integer?, so the map covers
        ''' both the key and the related-object spelling of each link.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim d As New Dictionary(Of String, Type)(26)
            d.Add("tilltransno", GetType(Integer))
            d.Add("amount_cash", GetType(Decimal))
            d.Add("amount_cheque", GetType(Decimal))
            d.Add("amount_creditcard", GetType(Decimal))
            d.Add("amount_debitcard", GetType(Decimal))
            d.Add("amount_directbank", GetType(Decimal))
            d.Add("amount_voucher", GetType(Decimal))
            d.Add("amount_other", GetType(Decimal))
            d.Add("auditno", GetType(Integer?))
            d.Add("Audit", GetType(Integer?))
            d.Add("cashupno", GetType(Integer?))
            d.Add("Cashup", GetType(Integer?))
            d.Add("chequeno", GetType(String))
            d.Add("creditnoteno", GetType(Integer?))
            d.Add("Creditnote", GetType(Integer?))
            d.Add("dbpaymentno", GetType(Integer?))
            d.Add("Dbpayment", GetType(Integer?))
            d.Add("invoiceno", GetType(Integer?))
            d.Add("Invoice", GetType(Integer?))
            d.Add("tillno", GetType(Integer?))
            d.Add("Till", GetType(Integer?))
            d.Add("total", GetType(Decimal))
            d.Add("transaction_date", GetType(Date?))
            d.Add("edit_datetime", GetType(Date?))
            d.Add("edit_userno", GetType(Integer?))
            d.Add("Edit_User", GetType(Integer?))
            d.Add("custno", GetType(Integer?))
            d.Add("Cust", GetType(Integer?))
            d.Add("bankbranchcode", GetType(String))
            d.Add("customer_name", GetType(String))
            d.Add("branchno", GetType(Integer?))
            d.Add("Branch", GetType(Integer?))
            d.Add("projectno", GetType(Integer?))
            d.Add("Project", GetType(Integer?))
            d.Add("amount_payout", GetType(Decimal))
            d.Add("note", GetType(String))
            Return d
        End Function
        ''' <summary>
        ''' Hands the field-type map and the incoming dictionary to the base SanitizeDictionary and
        ''' returns its result. _FromDictionary uses it when sanitize is True.
        ''' </summary>
        Public Overloads Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function
        ''' <summary>
        ''' Fills the backing fields straight from a dictionary, so no clamping, truncation, zero
        ''' mapping, existence check, PropertyModify or PropertyHasChanged runs. Keys that are
        ''' absent leave their fields unchanged, which allows partial updates.
        ''' </summary>
        Public Overrides Overloads Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            ' Sanitizing is opt-in. Without it the values are assigned as given and rely on
            ' implicit conversion from Object.
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim val As Object = Nothing
            If dict.TryGetValue("tilltransno", val) Then
                ' DBNull clears the field. For this Integer key, assigning Nothing stores 0.
                If val Is DBNull.Value Then
                    _tilltransno = Nothing
                Else
                    _tilltransno = val
                End If
            End If
            ' Amounts are stored as received, with no bounds applied, unlike the property setters.
            ' DBNull becomes 0.
            If dict.TryGetValue("amount_cash", val) Then
                If val Is DBNull.Value Then
                    _amount_cash = Nothing
                Else
                    _amount_cash = val
                End If
            End If
            If dict.TryGetValue("amount_cheque", val) Then
                If val Is DBNull.Value Then
                    _amount_cheque = Nothing
                Else
                    _amount_cheque = val
                End If
            End If
            If dict.TryGetValue("amount_creditcard", val) Then
                If val Is DBNull.Value Then
                    _amount_creditcard = Nothing
                Else
                    _amount_creditcard = val
                End If
            End If
            If dict.TryGetValue("amount_debitcard", val) Then
                If val Is DBNull.Value Then
                    _amount_debitcard = Nothing
                Else
                    _amount_debitcard = val
                End If
            End If
            If dict.TryGetValue("amount_directbank", val) Then
                If val Is DBNull.Value Then
                    _amount_directbank = Nothing
                Else
                    _amount_directbank = val
                End If
            End If
            If dict.TryGetValue("amount_voucher", val) Then
                If val Is DBNull.Value Then
                    _amount_voucher = Nothing
                Else
                    _amount_voucher = val
                End If
            End If
            If dict.TryGetValue("amount_other", val) Then
                If val Is DBNull.Value Then
                    _amount_other = Nothing
                Else
                    _amount_other = val
                End If
            End If
            ' Key fields are written without emptying the matching cache. An object already loaded
            ' for the old key stays cached until loadAudit notices the mismatch or unloadAudit
            ' runs.
            If dict.TryGetValue("auditno", val) Then
                If val Is DBNull.Value Then
                    _auditno = Nothing
                Else
                    _auditno = val
                End If
            End If
            If dict.TryGetValue("cashupno", val) Then
                If val Is DBNull.Value Then
                    _cashupno = Nothing
                Else
                    _cashupno = val
                End If
            End If
            ' Text arrives untruncated here, so a cheque number longer than 50 characters is kept
            ' in full.
            If dict.TryGetValue("chequeno", val) Then
                If val Is DBNull.Value Then
                    _chequeno = Nothing
                Else
                    _chequeno = val
                End If
            End If
            If dict.TryGetValue("creditnoteno", val) Then
                If val Is DBNull.Value Then
                    _creditnoteno = Nothing
                Else
                    _creditnoteno = val
                End If
            End If
            If dict.TryGetValue("dbpaymentno", val) Then
                If val Is DBNull.Value Then
                    _dbpaymentno = Nothing
                Else
                    _dbpaymentno = val
                End If
            End If
            If dict.TryGetValue("invoiceno", val) Then
                If val Is DBNull.Value Then
                    _invoiceno = Nothing
                Else
                    _invoiceno = val
                End If
            End If
            If dict.TryGetValue("tillno", val) Then
                If val Is DBNull.Value Then
                    _tillno = Nothing
                Else
                    _tillno = val
                End If
            End If
            ' The total is taken as given and not recomputed from the per-method amounts.
            If dict.TryGetValue("total", val) Then
                If val Is DBNull.Value Then
                    _total = Nothing
                Else
                    _total = val
                End If
            End If
            ' Dates become empty on DBNull; otherwise the value is converted implicitly to Date?.
            If dict.TryGetValue("transaction_date", val) Then
                If val Is DBNull.Value Then
                    _transaction_date = Nothing
                Else
                    _transaction_date = val
                End If
            End If
            If dict.TryGetValue("edit_datetime", val) Then
                If val Is DBNull.Value Then
                    _edit_datetime = Nothing
                Else
                    _edit_datetime = val
                End If
            End If
            If dict.TryGetValue("edit_userno", val) Then
                If val Is DBNull.Value Then
                    _edit_userno = Nothing
                Else
                    _edit_userno = val
                End If
            End If
            If dict.TryGetValue("custno", val) Then
                If val Is DBNull.Value Then
                    _custno = Nothing
                Else
                    _custno = val
                End If
            End If
            If dict.TryGetValue("bankbranchcode", val) Then
                If val Is DBNull.Value Then
                    _bankbranchcode = Nothing
                Else
                    _bankbranchcode = val
                End If
            End If
            If dict.TryGetValue("customer_name", val) Then
                If val Is DBNull.Value Then
                    _customer_name = Nothing
                Else
                    _customer_name = val
                End If
            End If
            If dict.TryGetValue("branchno", val) Then
                If val Is DBNull.Value Then
                    _branchno = Nothing
                Else
                    _branchno = val
                End If
            End If
            If dict.TryGetValue("projectno", val) Then
                If val Is DBNull.Value Then
                    _projectno = Nothing
                Else
                    _projectno = val
                End If
            End If
            If dict.TryGetValue("amount_payout", val) Then
                If val Is DBNull.Value Then
                    _amount_payout = Nothing
                Else
                    _amount_payout = val
                End If
            End If
            If dict.TryGetValue("note", val) Then
                If val Is DBNull.Value Then
                    _note = Nothing
                Else
                    _note = val
                End If
            End If
        End Sub
        ''' <summary>
        ''' Dumps only the scalar backing fields under the names _FromDictionary reads, so the
        ''' output can be fed straight back in. The navigation names listed in _Fields are not
        ''' written.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim d As New Dictionary(Of String, Object)(26)
            d.Add("tilltransno", _tilltransno)
            d.Add("amount_cash", _amount_cash)
            d.Add("amount_cheque", _amount_cheque)
            d.Add("amount_creditcard", _amount_creditcard)
            d.Add("amount_debitcard", _amount_debitcard)
            d.Add("amount_directbank", _amount_directbank)
            d.Add("amount_voucher", _amount_voucher)
            d.Add("amount_other", _amount_other)
            ' An empty nullable key is added as Nothing rather than DBNull. Reading it back with
            ' _FromDictionary leaves the key empty.
            d.Add("auditno", _auditno)
            d.Add("cashupno", _cashupno)
            d.Add("chequeno", _chequeno)
            d.Add("creditnoteno", _creditnoteno)
            d.Add("dbpaymentno", _dbpaymentno)
            d.Add("invoiceno", _invoiceno)
            d.Add("tillno", _tillno)
            d.Add("total", _total)
            d.Add("transaction_date", _transaction_date)
            d.Add("edit_datetime", _edit_datetime)
            d.Add("edit_userno", _edit_userno)
            d.Add("custno", _custno)
            d.Add("bankbranchcode", _bankbranchcode)
            d.Add("customer_name", _customer_name)
            d.Add("branchno", _branchno)
            d.Add("projectno", _projectno)
            d.Add("amount_payout", _amount_payout)
            d.Add("note", _note)
            Return d
        End Function
        ''' <summary>
        ''' Fills the backing fields from a data reader. colidx maps column names to ordinals, and
        ''' columns missing from it are skipped, so a partial select leaves other fields as they
        ''' were. Setters and notifications are bypassed.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim ord As Integer = 0
            If colidx.TryGetValue("tilltransno", ord) Then
                ' A database NULL clears the field; for this non-nullable key that means 0.
                If reader.IsDBNull(ord) Then
                    _tilltransno = Nothing
                Else
                    ' GetInt32 expects an integer-compatible column, and a mismatched column type
                    ' makes the reader throw.
                    _tilltransno = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("amount_cash", ord) Then
                If reader.IsDBNull(ord) Then
                    _amount_cash = Nothing
                Else
                    ' Only the upper bound is applied here. A value above the maximum for
                    ' precision 12, scale 2 is lowered to it, while a value below the minimum is
                    ' kept.
                    _amount_cash = Math.Min(reader.GetDecimal(ord), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_cheque", ord) Then
                If reader.IsDBNull(ord) Then
                    _amount_cheque = Nothing
                Else
                    _amount_cheque = Math.Min(reader.GetDecimal(ord), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_creditcard", ord) Then
                If reader.IsDBNull(ord) Then
                    _amount_creditcard = Nothing
                Else
                    _amount_creditcard = Math.Min(reader.GetDecimal(ord), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_debitcard", ord) Then
                If reader.IsDBNull(ord) Then
                    _amount_debitcard = Nothing
                Else
                    _amount_debitcard = Math.Min(reader.GetDecimal(ord), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_directbank", ord) Then
                If reader.IsDBNull(ord) Then
                    _amount_directbank = Nothing
                Else
                    _amount_directbank = Math.Min(reader.GetDecimal(ord), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_voucher", ord) Then
                If reader.IsDBNull(ord) Then
                    _amount_voucher = Nothing
                Else
                    _amount_voucher = Math.Min(reader.GetDecimal(ord), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("amount_other", ord) Then
                If reader.IsDBNull(ord) Then
                    _amount_other = Nothing
                Else
                    _amount_other = Math.Min(reader.GetDecimal(ord), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("auditno", ord) Then
                If reader.IsDBNull(ord) Then
                    _auditno = Nothing
                Else
                    ' Foreign keys are read as stored, with no zero mapping, so a database 0
                    ' becomes key 0 rather than Nothing. The cached related object is not cleared.
                    _auditno = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("cashupno", ord) Then
                If reader.IsDBNull(ord) Then
                    _cashupno = Nothing
                Else
                    _cashupno = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("chequeno", ord) Then
                If reader.IsDBNull(ord) Then
                    _chequeno = Nothing
                Else
                    ' Strings are read in full. The 50 and 255 character limits enforced by the
                    ' setters do not apply to rows loaded here.
                    _chequeno = reader.GetString(ord)
                End If
            End If
            If colidx.TryGetValue("creditnoteno", ord) Then
                If reader.IsDBNull(ord) Then
                    _creditnoteno = Nothing
                Else
                    _creditnoteno = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("dbpaymentno", ord) Then
                If reader.IsDBNull(ord) Then
                    _dbpaymentno = Nothing
                Else
                    _dbpaymentno = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("invoiceno", ord) Then
                If reader.IsDBNull(ord) Then
                    _invoiceno = Nothing
                Else
                    _invoiceno = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("tillno", ord) Then
                If reader.IsDBNull(ord) Then
                    _tillno = Nothing
                Else
                    _tillno = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("total", ord) Then
                If reader.IsDBNull(ord) Then
                    _total = Nothing
                Else
                    ' The total receives the same upper cap as the individual amounts and is
                    ' otherwise the stored value.
                    _total = Math.Min(reader.GetDecimal(ord), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("transaction_date", ord) Then
                If reader.IsDBNull(ord) Then
                    _transaction_date = Nothing
                Else
                    ' Dates are read with GetDateTime and keep their time of day.
                    _transaction_date = reader.GetDateTime(ord)
                End If
            End If
            If colidx.TryGetValue("edit_datetime", ord) Then
                If reader.IsDBNull(ord) Then
                    _edit_datetime = Nothing
                Else
                    _edit_datetime = reader.GetDateTime(ord)
                End If
            End If
            If colidx.TryGetValue("edit_userno", ord) Then
                If reader.IsDBNull(ord) Then
                    _edit_userno = Nothing
                Else
                    _edit_userno = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("custno", ord) Then
                If reader.IsDBNull(ord) Then
                    _custno = Nothing
                Else
                    _custno = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("bankbranchcode", ord) Then
                If reader.IsDBNull(ord) Then
                    _bankbranchcode = Nothing
                Else
                    _bankbranchcode = reader.GetString(ord)
                End If
            End If
            If colidx.TryGetValue("customer_name", ord) Then
                If reader.IsDBNull(ord) Then
                    _customer_name = Nothing
                Else
                    _customer_name = reader.GetString(ord)
                End If
            End If
            If colidx.TryGetValue("branchno", ord) Then
                If reader.IsDBNull(ord) Then
                    _branchno = Nothing
                Else
                    _branchno = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("projectno", ord) Then
                If reader.IsDBNull(ord) Then
                    _projectno = Nothing
                Else
                    _projectno = reader.GetInt32(ord)
                End If
            End If
            If colidx.TryGetValue("amount_payout", ord) Then
                If reader.IsDBNull(ord) Then
                    _amount_payout = Nothing
                Else
                    ' The payout is capped from above in the same way as the other amounts.
                    _amount_payout = Math.Min(reader.GetDecimal(ord), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If
            If colidx.TryGetValue("note", ord) Then
                If reader.IsDBNull(ord) Then
                    _note = Nothing
                Else
                    ' The note is read without the 255-character truncation that its setter
                    ' applies.
                    _note = reader.GetString(ord)
                End If
            End If
        End Sub
#End Region

    End Class

End Namespace
