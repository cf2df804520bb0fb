' Part of the Inv_Invoice data object. It holds change-tracked fields for the delivery address,
' customer code, VAT and discount amounts, the due, pay and email dates, and the paid and freehand
' flags, plus links to a sales order, GL account, tax system, warehouse and project. Every
' property setter passes the incoming value through PropertyModify, compares the result with the
' backing field, and normally stores it and calls PropertyHasChanged only when they differ. Each
' link pairs a nullable Integer key field with a lazily loaded object field. The key setters check
' that the key exists and drop the held object, the object getters load on demand in __AutoLoad
' mode, and the set methods write object and key together. Loading needs _ddx assigned first;
' without it, load calls throw unless __AutoLoad is set, in which case they return and leave the
' object empty.
Imports melredor.DD.Account
Imports melredor.DD.Stock

Imports melredor.DD.GL
Imports melredor.DD.Common
Imports melredor.DD.Quote

Imports System
Imports System.ComponentModel  
Imports System.Linq.Expressions 
Imports System.Runtime.Serialization
Imports Newtonsoft.Json


Namespace DD.Invoice

 Partial Public Class Inv_Invoice
        Inherits DDbase
        

        ''' <summary>
        ''' Drops only the held sales order object; _salesorderno stays, so a later loadSalesorder
        ''' fetches the same record again from the context.
        ''' </summary>
        Public Sub unloadSalesorder()
            _Salesorder = Nothing
        End Sub

		''' <summary>
		''' Fills _Salesorder from _salesorderno through the _ddx context. reload forces a fetch
		''' even when an object is already held, and cached picks ddx.LoadCached instead of
		''' ddx.Load.
		''' </summary>
		Public Sub loadSalesorder(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False) 
            Dim ddx as MelreDorContext = _ddx
            ' A missing context is tolerated only in auto-load mode, where the call returns
            ' quietly and leaves _Salesorder as it was. Otherwise it throws, so a caller cannot
            ' mistake "never loaded" for "no sales order".
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadSalesorder") 
                End If
            End If 


            ' With no key there is nothing to fetch, so any held object is cleared to keep object
            ' and key consistent.
            If Not _salesorderno.HasValue Then
                _Salesorder = Nothing
                Exit Sub
            End If
            ' A held object is reused only when reload is False and its __primarykey still equals
            ' _salesorderno. For example, with key 42 and held object 42 the method exits here;
            ' after the key moves to 43 it falls through and fetches record 43.
            If Not _Salesorder Is Nothing Then
                If reload = False Then
                    If Not _Salesorder Is Nothing Then
                        If _Salesorder.__primarykey <> _salesorderno Then
                           'primary key has changed - reload
                        Else
                            Exit Sub
                        End If 
                   End If
                End If
            End If

            If cached Then
                _Salesorder = ddx.LoadCached(Of Global.melredor.Quote.Qu_Sales_Order)(_salesorderno)
            Else
                _Salesorder = ddx.Load(Of Global.melredor.Quote.Qu_Sales_Order)(_salesorderno)
            End If
 
		End Sub
 
		''' <summary>
		''' Stores the given sales order and keeps _salesorderno in step with it. The change
		''' notification depends on the key comparison below whenever the object passed in is not
		''' Nothing.
		''' </summary>
		Public Sub setSalesorder(ob As Global.melredor.Quote.Qu_Sales_Order)
            Dim changed As Boolean
            ' This reference check only pre-sets changed. When the object passed in is not
            ' Nothing, the key comparison further down overrides it either way.
            If isloadedSalesorder() Then
                If Salesorder Is ob Then
                    changed = False 'whats the point, no change, don't set - STILL SET IT BEFORE IM FORCED TO RETURN
                Else
                    changed = True 
                End If
            Else
                changed = True 
            End If

			' The object is stored before any key check, so even a call that ends with changed =
			' False replaces the held reference.
			_Salesorder = ob

			If ob Is Nothing Then
                _salesorderno = Nothing
            Else
                ' _salesorderno is nullable, so when it is empty this comparison yields Nothing,
                ' which If treats as False. The Else branch then copies the key and flags a
                ' change. Equal keys give changed = False even for a different instance, because
                ' only the key is notified.
                If _salesorderno = ob.__primarykey Then
                    changed = False 'makes it easier for _Salesorder to be explicitely loaded all the time as changed is variable even when the key has not changed - can't check as _Salesorder doesn't exist any more - equally this would prevent us detecting if we are changing the  type of the class by setting the key to another class type for clashing keys.
                Else
                    _salesorderno = ob.__primarykey
                    changed = True
                End If
			End If

			' Only the key name is announced, so listeners see a swap to another object with the
			' same key as no change.
			If changed Then PropertyHasChanged("salesorderno")

		End Sub
		
		''' <summary>
		''' Free-text address with no length limit. PropertyModify's result replaces the incoming
		''' value before the comparison. String.Equals is ordinal and case-sensitive, so changing
		''' "Main St" to "main st" counts as a change.
		''' </summary>
		<DataMember> _
		Public Overridable Property customer_delivery_address() As String
			Get
				Return _customer_delivery_address
			End Get
			Set(ByVal Value As String)
				Dim changed As Boolean = False
				Value = PropertyModify("customer_delivery_address", Value)
                ' Nothing over Nothing is not a change; Nothing over any text clears the field and
                ' notifies.
                If Value Is Nothing Then
					If Not _customer_delivery_address is Nothing Then
					    changed = True
					End If
                
				ElseIf Not Value.Equals(_customer_delivery_address) Then
               	    changed = True
				End If
				If changed Then
					_customer_delivery_address = Value
					PropertyHasChanged("customer_delivery_address")
				End If 
			End Set
		End Property
		
		''' <summary>
		''' Customer code text with the same compare-then-store flow as the address, plus a
		''' 255-character cap.
		''' </summary>
		<DataMember> _
		Public Overridable Property customer_code() As String
			Get
				Return _customer_code
			End Get
			Set(ByVal Value As String)
				Dim changed As Boolean = False
				' An input longer than 255 characters is cut to its first 255 and changed is
				' forced True before PropertyModify runs. A 300-character input is therefore
				' always stored and notified, even when its first 255 characters already equal
				' customer_code.
				If Value isnot Nothing andalso Value.Length > 255 Then
					Value = Value.Substring(0, 255)
					changed = True
				End If
				Value = PropertyModify("customer_code", Value)
                If Value Is Nothing Then
					If Not _customer_code is Nothing Then
					    changed = True
					End If
                
				ElseIf Not Value.Equals(_customer_code) Then
               	    changed = True
				End If
				If changed Then
					_customer_code = Value
					PropertyHasChanged("customer_code")
				End If 
			End Set
		End Property
		
		''' <summary>
		''' VAT amount. It is clamped into the range from main.MinValuePrecisionScale(12, 2) to
		''' main.MaxValuePrecisionScale(12, 2), then modified, then compared.
		''' </summary>
		<DataMember> _
		Public Overridable Property due_vat() As Decimal
			Get
				Return _due_vat
			End Get
			Set(ByVal Value As Decimal)
				Dim changed As Boolean = False
				' Clamping is skipped only while an attached context has _loading set, so values
				' read in during loading are kept exactly as they arrive. With no context at all,
				' out-of-range values are always clamped.
				If Value > main.MaxValuePrecisionScale(12, 2) Then
					if _ddx is nothing orelse _ddx._loading=false then Value = main.MaxValuePrecisionScale(12, 2)
				End If
				If Value < main.MinValuePrecisionScale(12, 2) then
					if _ddx is nothing orelse _ddx._loading=false then Value = main.MinValuePrecisionScale(12, 2)
				End If
				Value = PropertyModify("due_vat", Value)
				' Decimal equality ignores scale, so setting 5.00 over a stored 5.0 is not a
				' change and keeps the old value.
				If  NOT _due_vat = Value  Then
					changed = True
				End If
				If changed Then
					_due_vat = Value
					PropertyHasChanged("due_vat")
				End If 
			End Set
		End Property
		
		''' <summary>
		''' Follows the due_vat sequence. The clamp runs before PropertyModify, so a value returned
		''' by PropertyModify is stored without being clamped again.
		''' </summary>
		<DataMember> _
		Public Overridable Property total_discount_line() As Decimal
			Get
				Return _total_discount_line
			End Get
			Set(ByVal Value As Decimal)
				Dim changed As Boolean = False
				If Value > main.MaxValuePrecisionScale(12, 2) Then
					if _ddx is nothing orelse _ddx._loading=false then Value = main.MaxValuePrecisionScale(12, 2)
				End If
				If Value < main.MinValuePrecisionScale(12, 2) then
					if _ddx is nothing orelse _ddx._loading=false then Value = main.MinValuePrecisionScale(12, 2)
				End If
				Value = PropertyModify("total_discount_line", Value)
				If  NOT _total_discount_line = Value  Then
					changed = True
				End If
				If changed Then
					_total_discount_line = Value
					PropertyHasChanged("total_discount_line")
				End If 
			End Set
		End Property
		
		''' <summary>
		''' Follows the due_vat sequence: clamp unless loading, modify, then store and notify only
		''' on a numeric difference.
		''' </summary>
		<DataMember> _
		Public Overridable Property total_discount_amt() As Decimal
			Get
				Return _total_discount_amt
			End Get
			Set(ByVal Value As Decimal)
				Dim changed As Boolean = False
				If Value > main.MaxValuePrecisionScale(12, 2) Then
					if _ddx is nothing orelse _ddx._loading=false then Value = main.MaxValuePrecisionScale(12, 2)
				End If
				If Value < main.MinValuePrecisionScale(12, 2) then
					if _ddx is nothing orelse _ddx._loading=false then Value = main.MinValuePrecisionScale(12, 2)
				End If
				Value = PropertyModify("total_discount_amt", Value)
				If  NOT _total_discount_amt = Value  Then
					changed = True
				End If
				If changed Then
					_total_discount_amt = Value
					PropertyHasChanged("total_discount_amt")
				End If 
			End Set
		End Property
		
		''' <summary>
		''' Follows the due_vat sequence with the same bounds, so this value is held within the (12,
		''' 2) range rather than a 0 to 100 range.
		''' </summary>
		<DataMember> _
		Public Overridable Property total_discount_perc() As Decimal
			Get
				Return _total_discount_perc
			End Get
			Set(ByVal Value As Decimal)
				Dim changed As Boolean = False
				If Value > main.MaxValuePrecisionScale(12, 2) Then
					if _ddx is nothing orelse _ddx._loading=false then Value = main.MaxValuePrecisionScale(12, 2)
				End If
				If Value < main.MinValuePrecisionScale(12, 2) then
					if _ddx is nothing orelse _ddx._loading=false then Value = main.MinValuePrecisionScale(12, 2)
				End If
				Value = PropertyModify("total_discount_perc", Value)
				If  NOT _total_discount_perc = Value  Then
					changed = True
				End If
				If changed Then
					_total_discount_perc = Value
					PropertyHasChanged("total_discount_perc")
				End If 
			End Set
		End Property
		
		''' <summary>
		''' Nullable Date equality compares the full date and time, so moving the same day by one
		''' second counts as a change. Setting Nothing over an existing date clears it and notifies.
		''' </summary>
		<DataMember> _
		Public Overridable Property due_date() As System.Nullable(Of Date)
			Get
				Return _due_date
			End Get
			Set(ByVal Value As System.Nullable(Of Date))
				Dim changed As Boolean = False
				Value = PropertyModify("due_date", Value)
                If Value is Nothing Then
					If Not _due_date Is Nothing Then
					    changed = True
					End If
                
				ElseIf Not Value.Equals(_due_date) Then
                	changed = True
				End If
				If changed Then
					_due_date = Value
					PropertyHasChanged("due_date")
				End If 
			End Set
		End Property
		
		''' <summary>
		''' Same nullable date handling as due_date: Nothing over Nothing is ignored, and any tick
		''' difference is a change.
		''' </summary>
		<DataMember> _
		Public Overridable Property pay_date() As System.Nullable(Of Date)
			Get
				Return _pay_date
			End Get
			Set(ByVal Value As System.Nullable(Of Date))
				Dim changed As Boolean = False
				Value = PropertyModify("pay_date", Value)
                If Value is Nothing Then
					If Not _pay_date Is Nothing Then
					    changed = True
					End If
                
				ElseIf Not Value.Equals(_pay_date) Then
                	changed = True
				End If
				If changed Then
					_pay_date = Value
					PropertyHasChanged("pay_date")
				End If 
			End Set
		End Property
		
		''' <summary>
		''' A plain flag. PropertyModify may flip the value, and only a real difference from
		''' _is_paid is stored and notified.
		''' </summary>
		<DataMember> _
		Public Overridable Property is_paid() As Boolean
			Get
				Return _is_paid
			End Get
			Set(ByVal Value As Boolean)
				Dim changed As Boolean = False
				Value = PropertyModify("is_paid", Value)
				If Not (_is_paid = Value) Then
					changed = True
				End If
				If changed Then
					_is_paid = Value
					PropertyHasChanged("is_paid")
				End If 
			End Set
		End Property
		
		''' <summary>
		''' Same nullable date handling as due_date, applied to the email sent timestamp.
		''' </summary>
		<DataMember> _
		Public Overridable Property sent_email_date() As System.Nullable(Of Date)
			Get
				Return _sent_email_date
			End Get
			Set(ByVal Value As System.Nullable(Of Date))
				Dim changed As Boolean = False
				Value = PropertyModify("sent_email_date", Value)
                If Value is Nothing Then
					If Not _sent_email_date Is Nothing Then
					    changed = True
					End If
                
				ElseIf Not Value.Equals(_sent_email_date) Then
                	changed = True
				End If
				If changed Then
					_sent_email_date = Value
					PropertyHasChanged("sent_email_date")
				End If 
			End Set
		End Property
		
		''' <summary>
		''' Key of the linked GL account. A key of 0 is turned into Nothing before PropertyModify,
		''' so 0 and Nothing both mean no account. For example, setting 0 when the key is empty
		''' becomes Nothing, Equals returns True, and nothing is raised.
		''' </summary>
		<DataMember> _
		Public Overridable Property directbank_bankglaccno() As System.Nullable(Of Integer)
			Get
				Return _directbank_bankglaccno
			End Get
			Set(ByVal Value As System.Nullable(Of Integer))
				' When Value is Nothing, this comparison yields Nothing, which If treats as False,
				' so an empty key passes through unchanged.
				If Value = 0 Then Value = Nothing 
                Dim changed As Boolean = False
                Value = PropertyModify("directbank_bankglaccno", Value)

                ' Nullable Equals treats two empty keys as equal and an empty key against a value
                ' as different.
                If Not _directbank_bankglaccno.Equals(Value) Then changed = True
                If changed Then
                        ' The existence check runs only with a context, a non-empty key, _loading
                        ' False and __checkForeignExists True. The throw happens before any field
                        ' is touched, so a rejected key leaves both the key and the held account
                        ' unchanged.
                        If Not _ddx Is Nothing AndAlso  Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.GL.Glaccount)(value) Then
                            throw New DatabaseNotFoundException(string.Format("GLACCOUNT #{0} Does Not Exist In Database [Inv_Invoice]", value))
                        End If
                        ' The held account belongs to the old key, so it is dropped first. The
                        ' next Directbank_Bankglacc access then loads the account for the new key.
                        _Directbank_Bankglacc = Nothing
                        _directbank_bankglaccno = Value
                        PropertyHasChanged("directbank_bankglaccno")
                    End If 
			End Set 
		End Property
		
	
		''' <summary>
		''' Lazy accessor that returns Nothing for an empty key without loading. With no object
		''' held, auto-load mode calls loadDirectbank_Bankglacc, which returns without loading when
		''' _ddx is not set, so the result can still be Nothing while a key exists. Outside
		''' auto-load mode, access before loading throws. It is excluded from data-contract and
		''' Json.NET serialization, so only the key travels.
		''' </summary>
		<System.ComponentModel.Browsable(True)> <System.Runtime.Serialization.IgnoreDataMember> <Newtonsoft.Json.JsonIgnore> Public Overridable ReadOnly Property Directbank_Bankglacc() As Global.melredor.GL.Glaccount
			Get		
				If _directbank_bankglaccno is Nothing Then Return Nothing
				If _Directbank_Bankglacc Is Nothing Then
					If __AutoLoad Then
						loadDirectbank_Bankglacc()
					Else
						throw new System.exception("Attempted to access Directbank_Bankglacc before calling loadDirectbank_Bankglacc [GLACCOUNT]")
					End If
				End If
				Return _Directbank_Bankglacc
			End Get
			
		End Property 
		
		''' <summary>
		''' Gives the key as plain text, e.g. 1205 becomes "1205", or Nothing when there is no key.
		''' </summary>
		Public ReadOnly Property directbank_bankglaccno_NiceID() as String
			Get
				If directbank_bankglaccno Is Nothing Then Return Nothing 
				Return CType(directbank_bankglaccno, Integer).Tostring
			End Get
		End Property

		''' <summary>
		''' Reports only whether an account object is held, not whether its key still matches
		''' directbank_bankglaccno.
		''' </summary>
		Public Function isloadedDirectbank_Bankglacc() as Boolean
			If _Directbank_Bankglacc Is Nothing  Then return False
			Return true
		End Function

		''' <summary>
		''' Clears the held account but keeps the key, so the next getter access reloads it in
		''' auto-load mode or throws otherwise.
		''' </summary>
		Public Sub unloadDirectbank_Bankglacc()
			_Directbank_Bankglacc = Nothing
		End Sub
		
		''' <summary>
		''' Same flow as loadSalesorder: require or tolerate a missing context, clear on an empty
		''' key, reuse a held object whose key still matches, and otherwise fetch by key, cached or
		''' not.
		''' </summary>
		Public Sub loadDirectbank_Bankglacc( optional reload As Boolean = False, Optional ByVal cached As Boolean = False)
			 Dim ddx as MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadDirectbank_Bankglacc") 
                End If
            End If
            If _directbank_bankglaccno Is Nothing Then
				_Directbank_Bankglacc = Nothing
                Exit Sub
            End If
            ' Both conditions are needed: a held object with reload True is refetched, and a held
            ' object with a stale key is refetched as well.
            If Not _Directbank_Bankglacc Is Nothing AndAlso reload = false Then
                    If Not _Directbank_Bankglacc Is Nothing Then
                        If _Directbank_Bankglacc.__primarykey <> _directbank_bankglaccno Then
                           'primary key has changed - reload
                        Else
                            Exit Sub
                        End If 
                   End If
            End If
            If cached Then
                _Directbank_Bankglacc = ddx.LoadCached(Of Global.melredor.GL.Glaccount)(_directbank_bankglaccno)
            Else
                _Directbank_Bankglacc = ddx.Load(Of Global.melredor.GL.Glaccount)(_directbank_bankglaccno)
            End If
            Exit Sub 
		End Sub
		
		
		''' <summary>
		''' Unlike setSalesorder, an empty key is tested explicitly before comparing. Assigning an
		''' account when no key is set always copies its __primarykey and notifies.
		''' </summary>
		Public Sub setDirectbank_Bankglacc(ob As Global.melredor.GL.Glaccount)
			Dim changed As Boolean 
			If isloadedDirectbank_Bankglacc() Then
				' isloaded guarantees an object is held, so this getter returns it without
				' loading. The exception is an empty key, where it returns Nothing and the
				' comparison only matches when the object passed in is Nothing.
				If Directbank_Bankglacc Is ob Then
                    changed = False 'whats the point, no change, don't set - STILL SET IT BEFORE IM FORCED TO RETURN
				Else
					changed = True
				End If
			Else
                changed = True 
			End If 
			' The object is stored before the key is reconciled, so a failure later in this method
			' cannot leave the old object held.
			_Directbank_Bankglacc = ob
			If ob Is Nothing Then
               	_directbank_bankglaccno = Nothing
            Else
				If _directbank_bankglaccno Is Nothing Then
                    _directbank_bankglaccno = ob.__primarykey
                    changed = True
                Else
                    ' Matching keys mean the same record, so the notification is suppressed even
                    ' when the object passed in is a different instance.
                    If _directbank_bankglaccno = ob.__primarykey Then
                        changed = False 'makes it easier for _Directbank_Bankglacc to be explicitely loaded all the time as changed is variable even when the key has not changed - can't check as _Directbank_Bankglacc doesn't exist any more - equally this would prevent us detecting if we are changing the  type of the class by setting the key to another class type for clashing keys.
                    Else
                        _directbank_bankglaccno = ob.__primarykey
                        changed = True
                    End If
				End If
			End If
			If changed Then
				PropertyHasChanged("directbank_bankglaccno")
			End If 
		End Sub
		
		''' <summary>
		''' Tax system key, handled like directbank_bankglaccno: 0 becomes Nothing, and a real
		''' change is checked for existence, drops the held object and notifies.
		''' </summary>
		<DataMember> _
		Public Overridable Property taxsystemno() As System.Nullable(Of Integer)
			Get
				Return _taxsystemno
			End Get
			Set(ByVal Value As System.Nullable(Of Integer))
				If Value = 0 Then Value = Nothing 
                Dim changed As Boolean = False
                Value = PropertyModify("taxsystemno", Value)

                If Not _taxsystemno.Equals(Value) Then changed = True
                If changed Then
                        ' Rejected keys throw before _Taxsystem or _taxsystemno is touched. While
                        ' the context is loading, or with __checkForeignExists off, no lookup is
                        ' made at all.
                        If Not _ddx Is Nothing AndAlso  Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Tax_System)(value) Then
                            throw New DatabaseNotFoundException(string.Format("C_TAX_SYSTEM #{0} Does Not Exist In Database [Inv_Invoice]", value))
                        End If
                        _Taxsystem = Nothing
                        _taxsystemno = Value
                        PropertyHasChanged("taxsystemno")
                    End If 
			End Set 
		End Property
		
	
		''' <summary>
		''' Lazy tax system accessor. An empty key gives Nothing; otherwise it loads in auto-load
		''' mode or throws if loadTaxsystem has not been called.
		''' </summary>
		<NewtonSoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember> <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property Taxsystem() As Global.melredor.Common.C_Tax_System
			Get		
				If _taxsystemno is Nothing Then Return Nothing
				If _Taxsystem Is Nothing Then
					If __AutoLoad Then
						loadTaxsystem()
					Else
						throw new System.exception("Attempted to access Taxsystem before calling loadTaxsystem [C_TAX_SYSTEM]")
					End If
				End If
				Return _Taxsystem
			End Get
			
		End Property 
		
		''' <summary>
		''' Text form of taxsystemno, or Nothing when no tax system is linked.
		''' </summary>
		Public ReadOnly Property taxsystemno_NiceID() as String
			Get
				If taxsystemno Is Nothing Then Return Nothing 
				Return CType(taxsystemno, Integer).Tostring
			End Get
		End Property

		''' <summary>
		''' True only while a tax system object is held, whatever the current key.
		''' </summary>
		Public Function isloadedTaxsystem() as Boolean
			If _Taxsystem Is Nothing  Then return False
			Return true
		End Function

		Public Sub unloadTaxsystem()
			_Taxsystem = Nothing
		End Sub
		
		''' <summary>
		''' Fetches the tax system for _taxsystemno, reusing a held object only when reload is False
		''' and its key still matches.
		''' </summary>
		Public Sub loadTaxsystem( optional reload As Boolean = False, Optional ByVal cached As Boolean = False)
			 Dim ddx as MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadTaxsystem") 
                End If
            End If
            ' An empty key clears any held tax system so the object never outlives its key.
            If _taxsystemno Is Nothing Then
				_Taxsystem = Nothing
                Exit Sub
            End If
            If Not _Taxsystem Is Nothing AndAlso reload = false Then
                    If Not _Taxsystem Is Nothing Then
                        If _Taxsystem.__primarykey <> _taxsystemno Then
                           'primary key has changed - reload
                        Else
                            Exit Sub
                        End If 
                   End If
            End If
            If cached Then
                _Taxsystem = ddx.LoadCached(Of Global.melredor.Common.C_Tax_System)(_taxsystemno)
            Else
                _Taxsystem = ddx.Load(Of Global.melredor.Common.C_Tax_System)(_taxsystemno)
            End If
            Exit Sub 
		End Sub
		
		
		''' <summary>
		''' Stores the tax system object and keeps _taxsystemno in step with it. The notification is
		''' raised only when the key is filled or moves, or when the object passed in is Nothing and
		''' the earlier reference check found a difference.
		''' </summary>
		Public Sub setTaxsystem(ob As Global.melredor.Common.C_Tax_System)
			Dim changed As Boolean 
			If isloadedTaxsystem() Then
				If Taxsystem Is ob Then
                    changed = False 'whats the point, no change, don't set - STILL SET IT BEFORE IM FORCED TO RETURN
				Else
					changed = True
				End If
			Else
                changed = True 
			End If 
			_Taxsystem = ob
			If ob Is Nothing Then
               	_taxsystemno = Nothing
            Else
				If _taxsystemno Is Nothing Then
                    _taxsystemno = ob.__primarykey
                    changed = True
                Else
                    ' Equal keys suppress the notification. A different key is copied and
                    ' announced under "taxsystemno", the name listeners watch.
                    If _taxsystemno = ob.__primarykey Then
                        changed = False 'makes it easier for _Taxsystem to be explicitely loaded all the time as changed is variable even when the key has not changed - can't check as _Taxsystem doesn't exist any more - equally this would prevent us detecting if we are changing the  type of the class by setting the key to another class type for clashing keys.
                    Else
                        _taxsystemno = ob.__primarykey
                        changed = True
                    End If
				End If
			End If
			If changed Then
				PropertyHasChanged("taxsystemno")
			End If 
		End Sub
		
		''' <summary>
		''' A plain flag with the same modify-then-compare path as is_paid.
		''' </summary>
		<DataMember> _
		Public Overridable Property use_freehand_detail() As Boolean
			Get
				Return _use_freehand_detail
			End Get
			Set(ByVal Value As Boolean)
				Dim changed As Boolean = False
				Value = PropertyModify("use_freehand_detail", Value)
				If Not (_use_freehand_detail = Value) Then
					changed = True
				End If
				If changed Then
					_use_freehand_detail = Value
					PropertyHasChanged("use_freehand_detail")
				End If 
			End Set
		End Property
		
		''' <summary>
		''' Unbounded text compared ordinally, like customer_delivery_address; the same text again
		''' raises nothing.
		''' </summary>
		<DataMember> _
		Public Overridable Property freehand_detail_description() As String
			Get
				Return _freehand_detail_description
			End Get
			Set(ByVal Value As String)
				Dim changed As Boolean = False
				Value = PropertyModify("freehand_detail_description", Value)
                If Value Is Nothing Then
					If Not _freehand_detail_description is Nothing Then
					    changed = True
					End If
                
				ElseIf Not Value.Equals(_freehand_detail_description) Then
               	    changed = True
				End If
				If changed Then
					_freehand_detail_description = Value
					PropertyHasChanged("freehand_detail_description")
				End If 
			End Set
		End Property
		
		''' <summary>
		''' Sending warehouse key, with 0 read as no warehouse and an existence check against
		''' Stock_Warehouse on a real change.
		''' </summary>
		<DataMember> _
		Public Overridable Property sending_warehouseno() As System.Nullable(Of Integer)
			Get
				Return _sending_warehouseno
			End Get
			Set(ByVal Value As System.Nullable(Of Integer))
				If Value = 0 Then Value = Nothing 
                Dim changed As Boolean = False
                Value = PropertyModify("sending_warehouseno", Value)

                If Not _sending_warehouseno.Equals(Value) Then changed = True
                If changed Then
                        ' The lookup is skipped for an empty key, without a context, during
                        ' loading, or when __checkForeignExists is off.
                        If Not _ddx Is Nothing AndAlso  Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stock_Warehouse)(value) Then
                            throw New DatabaseNotFoundException(string.Format("STOCK_WAREHOUSE #{0} Does Not Exist In Database [Inv_Invoice]", value))
                        End If
                        ' The warehouse object for the old key is discarded so Sending_Warehouse
                        ' reloads for the new one.
                        _Sending_Warehouse = Nothing
                        _sending_warehouseno = Value
                        PropertyHasChanged("sending_warehouseno")
                    End If 
			End Set 
		End Property
		
	
		''' <summary>
		''' Lazy warehouse accessor that auto-loads or throws like Directbank_Bankglacc. It is kept
		''' out of serialization.
		''' </summary>
		<System.Runtime.Serialization.IgnoreDataMember> <System.ComponentModel.Browsable(True)> <NewtonSoft.Json.JsonIgnore()> Public Overridable ReadOnly Property Sending_Warehouse() As Global.melredor.Stock.Stock_Warehouse
			Get		
				If _sending_warehouseno is Nothing Then Return Nothing
				If _Sending_Warehouse Is Nothing Then
					If __AutoLoad Then
						loadSending_Warehouse()
					Else
						throw new System.exception("Attempted to access Sending_Warehouse before calling loadSending_Warehouse [STOCK_WAREHOUSE]")
					End If
				End If
				Return _Sending_Warehouse
			End Get
			
		End Property 
		
		''' <summary>
		''' Text form of sending_warehouseno, or Nothing when none is set.
		''' </summary>
		Public ReadOnly Property sending_warehouseno_NiceID() as String
			Get
				If sending_warehouseno Is Nothing Then Return Nothing 
				Return CType(sending_warehouseno, Integer).Tostring
			End Get
		End Property

		''' <summary>
		''' Shows only whether a warehouse object is held; it does not compare keys.
		''' </summary>
		Public Function isloadedSending_Warehouse() as Boolean
			If _Sending_Warehouse Is Nothing  Then return False
			Return true
		End Function

		''' <summary>
		''' Drops the held warehouse and keeps the key, so the object can be fetched again later.
		''' </summary>
		Public Sub unloadSending_Warehouse()
			_Sending_Warehouse = Nothing
		End Sub
		
		''' <summary>
		''' Fetches the warehouse for _sending_warehouseno. A held object with a matching key is
		''' kept unless reload is True.
		''' </summary>
		Public Sub loadSending_Warehouse( optional reload As Boolean = False, Optional ByVal cached As Boolean = False)
			 Dim ddx as MelreDorContext = _ddx
            If ddx Is Nothing Then
                If __AutoLoad Then
                    Exit Sub
                Else
                    Throw New System.Exception("_ddx DataContext not set - loadSending_Warehouse") 
                End If
            End If
            ' No key means no warehouse, so any held object is cleared and nothing is fetched.
            If _sending_warehouseno Is Nothing Then
				_Sending_Warehouse = Nothing
                Exit Sub
            End If
            If Not _Sending_Warehouse Is Nothing AndAlso reload = false Then
                    If Not _Sending_Warehouse Is Nothing Then
                        If _Sending_Warehouse.__primarykey <> _sending_warehouseno Then
                           'primary key has changed - reload
                        Else
                            Exit Sub
                        End If 
                   End If
            End If
            If cached Then
                _Sending_Warehouse = ddx.LoadCached(Of Global.melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
            Else
                _Sending_Warehouse = ddx.Load(Of Global.melredor.Stock.Stock_Warehouse)(_sending_warehouseno)
            End If
            Exit Sub 
		End Sub
		
		
		''' <summary>
		''' Sets the warehouse object and key together. The object is always stored, but
		''' "sending_warehouseno" is raised only when the key is newly filled, moves, or is cleared
		''' after a differing reference.
		''' </summary>
		Public Sub setSending_Warehouse(ob As Global.melredor.Stock.Stock_Warehouse)
			Dim changed As Boolean 
			If isloadedSending_Warehouse() Then
				If Sending_Warehouse Is ob Then
                    changed = False 'whats the point, no change, don't set - STILL SET IT BEFORE IM FORCED TO RETURN
				Else
					changed = True
				End If
			Else
                changed = True 
			End If 
			_Sending_Warehouse = ob
			If ob Is Nothing Then
               	_sending_warehouseno = Nothing
            Else
				If _sending_warehouseno Is Nothing Then
                    _sending_warehouseno = ob.__primarykey
                    changed = True
                Else
                    ' Equal keys mean no notification even for a new instance, because listeners
                    ' only watch the key.
                    If _sending_warehouseno = ob.__primarykey Then
                        changed = False 'makes it easier for _Sending_Warehouse to be explicitely loaded all the time as changed is variable even when the key has not changed - can't check as _Sending_Warehouse doesn't exist any more - equally this would prevent us detecting if we are changing the  type of the class by setting the key to another class type for clashing keys.
                    Else
                        _sending_warehouseno = ob.__primarykey
                        changed = True
                    End If
				End If
			End If
			If changed Then
				PropertyHasChanged("sending_warehouseno")
			End If 
		End Sub
		
		''' <summary>
		''' Project key handled like the other keys: 0 becomes Nothing, and a real change is checked
		''' against C_Projects, drops _Project and notifies.
		''' </summary>
		<DataMember> _
		Public Overridable Property projectno() As System.Nullable(Of Integer)
			Get
				Return _projectno
			End Get
			Set(ByVal Value As System.Nullable(Of Integer))
				If Value = 0 Then Value = Nothing 
                Dim changed As Boolean = False
                Value = PropertyModify("projectno", Value)

                If Not _projectno.Equals(Value) Then changed = True
                If changed Then
                        ' A missing project throws before any state changes, so the invoice keeps
                        ' its previous project key and object.
                        If Not _ddx Is Nothing AndAlso  Not value Is Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Projects)(value) Then
                            throw New DatabaseNotFoundException(string.Format("C_PROJECTS #{0} Does Not Exist In Database [Inv_Invoice]", value))
                        End If
                        _Project = Nothing
                        _projectno = Value
                        PropertyHasChanged("projectno")
                    End If 
			End Set 
		End Property
		
	
		''' <summary>
		''' Lazy project accessor. In auto-load mode it calls loadProject with reload and cached
		''' both False, so a held matching object is reused and a fresh one comes from ddx.Load, not
		''' the cache.
		''' </summary>
		<NewtonSoft.Json.JsonIgnore()> <System.Runtime.Serialization.IgnoreDataMember> <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property Project() As Global.melredor.Common.C_Projects
			Get		
				If _projectno is Nothing Then Return Nothing
				If _Project Is Nothing Then
					If __AutoLoad Then
						loadProject(False, False)
					Else
						throw new System.exception("Attempted to access Project before calling loadProject [C_PROJECTS]")
					End If
				End If
				Return _Project
			End Get
			
		End Property 
		
		''' <summary>
		''' Text form of projectno, e.g. 7 gives "7", or Nothing when no project is linked.
		''' </summary>
		Public ReadOnly Property projectno_NiceID() as String
			Get
				If projectno Is Nothing Then Return Nothing 
				Return CType(projectno, Integer).Tostring
			End Get
		End Property

		''' <summary>
		''' True only while a project object is held. It does not check that the object matches
		''' projectno.
		''' </summary>
		Public Function isloadedProject() as Boolean
			If _Project Is Nothing  Then return False
			Return true
		End Function

		''' <summary>
		''' Clears the held project but keeps projectno, so the Project getter fetches it again when
		''' next read in auto-load mode.
		''' </summary>
		Public Sub unloadProject()
			_Project = Nothing
		End Sub
		
		
        End Class 

End Namespace 
