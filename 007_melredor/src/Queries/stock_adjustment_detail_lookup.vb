' Holds one row of a read-only query that joins stock adjustment headers to their detail lines and
' to the warehouse, branch, GL account, employee, stock item and unit names. A row is filled by
' _FromSQLReader from a data reader, or by _FromDictionary from a name-to-value map, and
' _ToDictionary writes the same 21 names back out. Both loaders write the backing fields directly,
' so loading raises no PropertyHasChanged calls, while the public setters raise one only when the
' value really differs. There is no table or primary key behind the row. Three computed properties
' derive cost figures from the loaded decimals.
Imports AppCore

Namespace Queries
''' <summary>
''' Passes itself as the generic argument of DDBaseGeneric, and overrides its table, key, load and
''' SQL members to describe a query-only row rather than a table record.
''' </summary>
Public Class stock_adjustment_detail_lookup
	Inherits DDBaseGeneric(Of stock_adjustment_detail_lookup)

		''' <summary>
		''' Multiplies the detail line's cost price by its quantity difference and passes the
		''' product to Utils.SmartRound with 2. For example, costprice 12.50 and quantitydiff -3
		''' give -37.50 before that call. A header with no detail line loads both values as 0, so
		''' the result is based on 0.
		''' </summary>
		Public ReadOnly Property AdjustmentCostQty() As Decimal
			Get
				Return Utils.SmartRound(Me.costprice * Me.quantitydiff, 2)
			End Get
		End Property

		''' <summary>
		''' Multiplies the cost price difference from CostpriceDiff by the on-hand quantity, then
		''' passes the product to Utils.SmartRound with 2. For example, costprice 12.50,
		''' current_costprice 10.00 and onhand 40 give 2.50 * 40 = 100.00. It changes whenever any
		''' of those three fields changes, and raises no change notification of its own.
		''' </summary>
		Public ReadOnly Property AdjustmentCostCostPriceChange() As Decimal
			Get
				Return Utils.SmartRound(Me.CostpriceDiff * Me.onhand, 2)
			End Get
		End Property

		''' <summary>
		''' Computes a plain subtraction with no rounding. For example, 12.50 - 10.00 = 2.50. A
		''' negative result means costprice is below current_costprice.
		''' AdjustmentCostCostPriceChange builds on this value, so changing the sign here flips that
		''' figure as well.
		''' </summary>
		Public ReadOnly Property CostpriceDiff() As Decimal
			Get
				Return Me.costprice - Me.current_costprice
			End Get
		End Property


#Region " Properties "


		''' <summary>
		''' Returns a fixed constant string. IgnoreDataMember keeps it out of data contract
		''' serialization, together with the other double-underscore members.
		''' </summary>
		<Runtime.Serialization.IgnoreDataMember()>
		Public ReadOnly Property __qhash() As String
			Get
				Return "e5a1fc17d6e690ffa2d9c476c1f281fa8d9c5b5e"
			End Get
		End Property


		''' <summary>
		''' Returns Nothing because the row has no backing table: its data comes only from the SQL
		''' text in __SQL_Select_All.
		''' </summary>
		<Runtime.Serialization.IgnoreDataMember()>
		Public Overrides ReadOnly Property __table() As String
			Get
				Return Nothing
			End Get
		End Property

		''' <summary>
		''' Has no key, so the getter always yields Nothing and the setter discards any value. Code
		''' that assigns a key and reads it back gets Nothing.
		''' </summary>
		<Runtime.Serialization.IgnoreDataMember()>
		Public Overrides Property __primarykey() As Object
			Get
				Return Nothing
			End Get
			Set(value As Object)
				'do nothing
			End Set
		End Property

		<Runtime.Serialization.IgnoreDataMember()>
		Public Overrides ReadOnly Property __pkcolname() As String
			Get
				Return ""
			End Get
		End Property

		''' <summary>
		''' Filled from STOCK_WAREHOUSE.NAME through a left join. It stays Nothing when the header's
		''' WAREHOUSENO matches no warehouse row.
		''' </summary>
		Dim _warehousename As String
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property warehousename() As String
            Get
                Return Me._warehousename
            End Get
            Set(ByVal value As String)
                ' Sets bypass only on a real change. Nothing to Nothing is no change, a value to
                ' Nothing is a change, and otherwise the strings are compared. Equal values
                ' therefore skip both the store and the PropertyHasChanged call.
                Dim bypass As Boolean = False
                If value Is Nothing Then
                    If Not Me._warehousename Is Nothing Then
                        bypass = True
                    End If
                Else
                    ' String.Equals compares ordinally and case-sensitively, so "Main" replacing
                    ' "main" counts as a change and raises a notification.
                    If Not value.Equals(Me._warehousename) Then
                        bypass = True
                    End If
                End If

                If bypass Then
                    Me._warehousename = value
                    PropertyHasChanged("warehousename")
                End If
            End Set
        End Property

		''' <summary>
		''' Is the header's adjustment number. Every detail line of one adjustment repeats it, and
		''' it is the second sort key of the query.
		''' </summary>
		Dim _stadjno As Nullable(Of Int32)
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property stadjno() As Nullable(Of Int32)
            Get
                Return Me._stadjno
            End Get
            Set(ByVal value As Nullable(Of Int32))
                Dim bypass As Boolean = False
                If Not value.HasValue Then
                    If Me._stadjno.HasValue Then
                        bypass = True
                    End If
                Else
                    ' Nullable.Equals compares against the boxed old value. When the old field is
                    ' Nothing and the new one has a value, Equals returns False, so the first
                    ' assignment of a number always counts as a change.
                    If Not value.Equals(Me._stadjno) Then
                        bypass = True
                    End If
                End If

                If bypass Then
                    Me._stadjno = value
                    PropertyHasChanged("stadjno")
                End If
            End Set
        End Property

		''' <summary>
		''' Holds the header's date and is the first, descending sort key of the query. The newest
		''' adjustments therefore come first.
		''' </summary>
		Dim _datum As Nullable(Of DateTime)
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property datum() As Nullable(Of DateTime)
            Get
                Return Me._datum
            End Get
            Set(ByVal value As Nullable(Of DateTime))
                Dim bypass As Boolean = False
                If Not value.HasValue Then
                    If Me._datum.HasValue Then
                        bypass = True
                    End If
                Else
                    ' DateTime equality compares ticks only. A new value that differs from the old
                    ' one only in DateTimeKind is treated as equal, and neither stored nor
                    ' notified.
                    If Not value.Equals(Me._datum) Then
                        bypass = True
                    End If
                End If

                If bypass Then
                    Me._datum = value
                    PropertyHasChanged("datum")
                End If
            End Set
        End Property

		Dim _auditno As Nullable(Of Int32)
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property auditno() As Nullable(Of Int32)
            Get
                Return Me._auditno
            End Get
            Set(ByVal value As Nullable(Of Int32))
                Dim bypass As Boolean = False
                If Not value.HasValue Then
                    If Me._auditno.HasValue Then
                        bypass = True
                    End If
                Else
                    If Not value.Equals(Me._auditno) Then
                        bypass = True
                    End If
                End If

                If bypass Then
                    Me._auditno = value
                    PropertyHasChanged("auditno")
                End If
            End Set
        End Property

		''' <summary>
		''' Is the raw header column. Unlike warehousename, it keeps its number even when the
		''' warehouse join finds no match.
		''' </summary>
		Dim _warehouseno As Nullable(Of Int32)
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property warehouseno() As Nullable(Of Int32)
            Get
                Return Me._warehouseno
            End Get
            Set(ByVal value As Nullable(Of Int32))
                Dim bypass As Boolean = False
                If Not value.HasValue Then
                    If Me._warehouseno.HasValue Then
                        bypass = True
                    End If
                Else
                    If Not value.Equals(Me._warehouseno) Then
                        bypass = True
                    End If
                End If

                If bypass Then
                    Me._warehouseno = value
                    PropertyHasChanged("warehouseno")
                End If
            End Set
        End Property

		''' <summary>
		''' Comes from C_BRANCHES through the header's BRANCHNO. It is Nothing when the join finds
		''' no branch.
		''' </summary>
		Dim _branch_name As String
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property branch_name() As String
            Get
                Return Me._branch_name
            End Get
            Set(ByVal value As String)
                Dim bypass As Boolean = False
                If value Is Nothing Then
                    If Not Me._branch_name Is Nothing Then
                        bypass = True
                    End If
                Else
                    If Not value.Equals(Me._branch_name) Then
                        bypass = True
                    End If
                End If

                If bypass Then
                    Me._branch_name = value
                    PropertyHasChanged("branch_name")
                End If
            End Set
        End Property

		''' <summary>
		''' Is loaded from GLACCOUNT.C_PATH, not a separate name column, through the header's
		''' ACCOUNTNO.
		''' </summary>
		Dim _glaccountname As String
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property glaccountname() As String
            Get
                Return Me._glaccountname
            End Get
            Set(ByVal value As String)
                Dim bypass As Boolean = False
                If value Is Nothing Then
                    If Not Me._glaccountname Is Nothing Then
                        bypass = True
                    End If
                Else
                    If Not value.Equals(Me._glaccountname) Then
                        bypass = True
                    End If
                End If

                If bypass Then
                    Me._glaccountname = value
                    PropertyHasChanged("glaccountname")
                End If
            End Set
        End Property

		''' <summary>
		''' Comes from the EMPLOYEES table joined under the alias emp_user on the header's EMPNO.
		''' </summary>
		Dim _empcode As String
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property empcode() As String
            Get
                Return Me._empcode
            End Get
            Set(ByVal value As String)
                Dim bypass As Boolean = False
                If value Is Nothing Then
                    If Not Me._empcode Is Nothing Then
                        bypass = True
                    End If
                Else
                    If Not value.Equals(Me._empcode) Then
                        bypass = True
                    End If
                End If

                If bypass Then
                    Me._empcode = value
                    PropertyHasChanged("empcode")
                End If
            End Set
        End Property

		''' <summary>
		''' Is the detail line's DESCRIPTION column under an alias, distinct from item_description,
		''' which comes from the stock master. It is Nothing for a header with no detail lines.
		''' </summary>
		Dim _line_description As String
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property line_description() As String
            Get
                Return Me._line_description
            End Get
            Set(ByVal value As String)
                Dim bypass As Boolean = False
                If value Is Nothing Then
                    If Not Me._line_description Is Nothing Then
                        bypass = True
                    End If
                Else
                    If Not value.Equals(Me._line_description) Then
                        bypass = True
                    End If
                End If

                If bypass Then
                    Me._line_description = value
                    PropertyHasChanged("line_description")
                End If
            End Set
        End Property

		''' <summary>
		''' Is a non-nullable Decimal, so a NULL from the database or dictionary ends up as 0. A
		''' missing detail line therefore cannot be told apart from a real zero quantity here.
		''' </summary>
		Dim _quantity As Decimal
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property quantity() As Decimal
            Get
                Return Me._quantity
            End Get
            Set(ByVal value As Decimal)
                Dim bypass As Boolean = False
                ' Decimal equality ignores scale, so 1.0 replacing 1.00 counts as equal. The
                ' stored value keeps its old scale, and no notification is raised.
                If Not Me._quantity = value Then
                    bypass = True
                End If

                If bypass Then
                    Me._quantity = value
                    PropertyHasChanged("quantity")
                End If
            End Set
        End Property

		''' <summary>
		''' Is the multiplier in AdjustmentCostQty. A NULL loads as 0 and makes that figure 0.
		''' </summary>
		Dim _quantitydiff As Decimal
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property quantitydiff() As Decimal
            Get
                Return Me._quantitydiff
            End Get
            Set(ByVal value As Decimal)
                Dim bypass As Boolean = False
                If Not Me._quantitydiff = value Then
                    bypass = True
                End If

                If bypass Then
                    Me._quantitydiff = value
                    PropertyHasChanged("quantitydiff")
                End If
            End Set
        End Property

		''' <summary>
		''' Is the multiplier in AdjustmentCostCostPriceChange, so the cost price difference is
		''' applied to the whole on-hand quantity rather than to quantitydiff.
		''' </summary>
		Dim _onhand As Decimal
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property onhand() As Decimal
            Get
                Return Me._onhand
            End Get
            Set(ByVal value As Decimal)
                Dim bypass As Boolean = False
                If Not Me._onhand = value Then
                    bypass = True
                End If

                If bypass Then
                    Me._onhand = value
                    PropertyHasChanged("onhand")
                End If
            End Set
        End Property

		''' <summary>
		''' Is the minuend of CostpriceDiff and the price factor of AdjustmentCostQty.
		''' </summary>
		Dim _costprice As Decimal
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property costprice() As Decimal
            Get
                Return Me._costprice
            End Get
            Set(ByVal value As Decimal)
                Dim bypass As Boolean = False
                If Not Me._costprice = value Then
                    bypass = True
                End If

                If bypass Then
                    Me._costprice = value
                    PropertyHasChanged("costprice")
                End If
            End Set
        End Property

		''' <summary>
		''' Is subtracted from costprice in CostpriceDiff. When it equals costprice,
		''' AdjustmentCostCostPriceChange is 0 regardless of onhand.
		''' </summary>
		Dim _current_costprice As Decimal
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property current_costprice() As Decimal
            Get
                Return Me._current_costprice
            End Get
            Set(ByVal value As Decimal)
                Dim bypass As Boolean = False
                If Not Me._current_costprice = value Then
                    bypass = True
                End If

                If bypass Then
                    Me._current_costprice = value
                    PropertyHasChanged("current_costprice")
                End If
            End Set
        End Property

		''' <summary>
		''' Is taken from the detail line, so it keeps its number even when stmaster has no matching
		''' item and item_description and stcode are Nothing.
		''' </summary>
		Dim _stockno As Nullable(Of Int32)
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property stockno() As Nullable(Of Int32)
            Get
                Return Me._stockno
            End Get
            Set(ByVal value As Nullable(Of Int32))
                Dim bypass As Boolean = False
                If Not value.HasValue Then
                    If Me._stockno.HasValue Then
                        bypass = True
                    End If
                Else
                    If Not value.Equals(Me._stockno) Then
                        bypass = True
                    End If
                End If

                If bypass Then
                    Me._stockno = value
                    PropertyHasChanged("stockno")
                End If
            End Set
        End Property

		''' <summary>
		''' Is the stock master's DESCRIPTION1 column under an alias, joined on the detail line's
		''' STOCKNO.
		''' </summary>
		Dim _item_description As String
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property item_description() As String
            Get
                Return Me._item_description
            End Get
            Set(ByVal value As String)
                Dim bypass As Boolean = False
                If value Is Nothing Then
                    If Not Me._item_description Is Nothing Then
                        bypass = True
                    End If
                Else
                    If Not value.Equals(Me._item_description) Then
                        bypass = True
                    End If
                End If

                If bypass Then
                    Me._item_description = value
                    PropertyHasChanged("item_description")
                End If
            End Set
        End Property

		Dim _stcode As String
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property stcode() As String
            Get
                Return Me._stcode
            End Get
            Set(ByVal value As String)
                Dim bypass As Boolean = False
                If value Is Nothing Then
                    If Not Me._stcode Is Nothing Then
                        bypass = True
                    End If
                Else
                    If Not value.Equals(Me._stcode) Then
                        bypass = True
                    End If
                End If

                If bypass Then
                    Me._stcode = value
                    PropertyHasChanged("stcode")
                End If
            End Set
        End Property

		''' <summary>
		''' Is matched by joining the detail line's UNITNO to STOCK_UNIT_PRICE.PRICENO, not to a
		''' unit number column.
		''' </summary>
		Dim _unit_name As String
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property unit_name() As String
            Get
                Return Me._unit_name
            End Get
            Set(ByVal value As String)
                Dim bypass As Boolean = False
                If value Is Nothing Then
                    If Not Me._unit_name Is Nothing Then
                        bypass = True
                    End If
                Else
                    If Not value.Equals(Me._unit_name) Then
                        bypass = True
                    End If
                End If

                If bypass Then
                    Me._unit_name = value
                    PropertyHasChanged("unit_name")
                End If
            End Set
        End Property

		''' <summary>
		''' Is read directly from the detail line's ADJUSTMENTCOST column. It is not computed from
		''' costprice and quantitydiff the way AdjustmentCostQty is.
		''' </summary>
		Dim _adjustmentcost As Decimal
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property adjustmentcost() As Decimal
            Get
                Return Me._adjustmentcost
            End Get
            Set(ByVal value As Decimal)
                Dim bypass As Boolean = False
                If Not Me._adjustmentcost = value Then
                    bypass = True
                End If

                If bypass Then
                    Me._adjustmentcost = value
                    PropertyHasChanged("adjustmentcost")
                End If
            End Set
        End Property

		Dim _lot_reference As String
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property lot_reference() As String
            Get
                Return Me._lot_reference
            End Get
            Set(ByVal value As String)
                Dim bypass As Boolean = False
                If value Is Nothing Then
                    If Not Me._lot_reference Is Nothing Then
                        bypass = True
                    End If
                Else
                    If Not value.Equals(Me._lot_reference) Then
                        bypass = True
                    End If
                End If

                If bypass Then
                    Me._lot_reference = value
                    PropertyHasChanged("lot_reference")
                End If
            End Set
        End Property

		''' <summary>
		''' Like lot_reference, it comes straight from the detail line. It is Nothing when the line
		''' has no lot or the header has no lines.
		''' </summary>
		Dim _lotno As Nullable(Of Int32)
        <Runtime.Serialization.DataMemberAttribute()>
        Public Overridable Property lotno() As Nullable(Of Int32)
            Get
                Return Me._lotno
            End Get
            Set(ByVal value As Nullable(Of Int32))
                Dim bypass As Boolean = False
                If Not value.HasValue Then
                    If Me._lotno.HasValue Then
                        bypass = True
                    End If
                Else
                    If Not value.Equals(Me._lotno) Then
                        bypass = True
                    End If
                End If

                If bypass Then
                    Me._lotno = value
                    PropertyHasChanged("lotno")
                End If
            End Set
        End Property

#End Region

#Region " Members for M:M relations "

#End Region

#Region " SQL Code "

        ''' <summary>
        ''' Maps each of the 21 field names to its CLR type, with nullable wrappers where the field
        ''' is nullable. The names and count must stay in step with _ToDictionary, _FromDictionary
        ''' and the SQL column names. The initial capacity of 21 matches that count.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As New Dictionary(Of String, Type)(21)
            dict("warehousename") = GetType(String)
            dict("stadjno") = GetType(Nullable(Of Int32))
            dict("datum") = GetType(Nullable(Of DateTime))
            dict("auditno") = GetType(Nullable(Of Int32))
            dict("warehouseno") = GetType(Nullable(Of Int32))
            dict("branch_name") = GetType(String)
            dict("glaccountname") = GetType(String)
            dict("empcode") = GetType(String)
            dict("line_description") = GetType(String)
            dict("quantity") = GetType(Decimal)
            dict("quantitydiff") = GetType(Decimal)
            dict("onhand") = GetType(Decimal)
            dict("costprice") = GetType(Decimal)
            dict("current_costprice") = GetType(Decimal)
            dict("stockno") = GetType(Nullable(Of Int32))
            dict("item_description") = GetType(String)
            dict("stcode") = GetType(String)
            dict("unit_name") = GetType(String)
            dict("adjustmentcost") = GetType(Decimal)
            dict("lot_reference") = GetType(String)
            dict("lotno") = GetType(Nullable(Of Int32))
            Return dict
        End Function

		''' <summary>
		''' Copies values from a name-keyed map straight into the backing fields, raising no change
		''' notifications. A key that is absent leaves its field untouched, so a partial dictionary
		''' updates only the fields it names. DBNull.Value clears the field to Nothing, which
		''' becomes 0 for the Decimal fields.
		''' </summary>
		Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
			Dim o As Object = Nothing
			' Reuses the single variable o for every lookup. TryGetValue overwrites it each time,
			' so no value leaks from one key to the next.
			If dict.TryGetValue("warehousename", o) Then
					If Object.ReferenceEquals(o, DBNull.Value) Then
						Me._warehousename = Nothing
					Else
						Me._warehousename = CType(o, String)
					End If
				End If

			
			' The def_ locals are never assigned, so they are always Nothing. A present key with a
			' Nothing value therefore leaves the nullable field empty.
			Dim def_stadjno As Nullable(Of Int32)
			If dict.TryGetValue("stadjno", o) Then
				If Object.ReferenceEquals(o, DBNull.Value) Then
					Me._stadjno = Nothing
				Else
					' Covers both empty forms: a Nothing value takes the always-Nothing default,
					' and DBNull is handled by the branch above. Any other value is converted by
					' CType to the nullable Int32.
					Me._stadjno = CType(If(o Is Nothing, def_stadjno, o), Nullable(Of Int32))
				End If
			End If
				
			Dim def_datum As Nullable(Of DateTime)
			If dict.TryGetValue("datum", o) Then
				If Object.ReferenceEquals(o, DBNull.Value) Then
					Me._datum = Nothing
				Else
					Me._datum = CType(If(o Is Nothing, def_datum, o), Nullable(Of DateTime))
				End If
			End If
				
			Dim def_auditno As Nullable(Of Int32)
			If dict.TryGetValue("auditno", o) Then
				If Object.ReferenceEquals(o, DBNull.Value) Then
					Me._auditno = Nothing
				Else
					Me._auditno = CType(If(o Is Nothing, def_auditno, o), Nullable(Of Int32))
				End If
			End If
				
			Dim def_warehouseno As Nullable(Of Int32)
			If dict.TryGetValue("warehouseno", o) Then
				If Object.ReferenceEquals(o, DBNull.Value) Then
					Me._warehouseno = Nothing
				Else
					Me._warehouseno = CType(If(o Is Nothing, def_warehouseno, o), Nullable(Of Int32))
				End If
			End If
				
			If dict.TryGetValue("branch_name", o) Then
					If Object.ReferenceEquals(o, DBNull.Value) Then
						Me._branch_name = Nothing
					Else
						Me._branch_name = CType(o, String)
					End If
				End If

			If dict.TryGetValue("glaccountname", o) Then
					If Object.ReferenceEquals(o, DBNull.Value) Then
						Me._glaccountname = Nothing
					Else
						Me._glaccountname = CType(o, String)
					End If
				End If

			If dict.TryGetValue("empcode", o) Then
					If Object.ReferenceEquals(o, DBNull.Value) Then
						Me._empcode = Nothing
					Else
						Me._empcode = CType(o, String)
					End If
				End If

			If dict.TryGetValue("line_description", o) Then
					If Object.ReferenceEquals(o, DBNull.Value) Then
						Me._line_description = Nothing
					Else
						Me._line_description = CType(o, String)
					End If
				End If

			' Assigning Nothing to a Decimal stores 0, so a DBNull quantity reads back as 0, not
			' as an empty value.
			If dict.TryGetValue("quantity", o) Then
					If Object.ReferenceEquals(o, DBNull.Value) Then
						Me._quantity = Nothing
					Else
						' CType on a Nothing object also yields 0 for a Decimal. Both empty forms
						' therefore load as zero.
						Me._quantity = CType(o, Decimal)
					End If
				End If

			If dict.TryGetValue("quantitydiff", o) Then
					If Object.ReferenceEquals(o, DBNull.Value) Then
						Me._quantitydiff = Nothing
					Else
						Me._quantitydiff = CType(o, Decimal)
					End If
				End If

			If dict.TryGetValue("onhand", o) Then
					If Object.ReferenceEquals(o, DBNull.Value) Then
						Me._onhand = Nothing
					Else
						Me._onhand = CType(o, Decimal)
					End If
				End If

			If dict.TryGetValue("costprice", o) Then
					If Object.ReferenceEquals(o, DBNull.Value) Then
						Me._costprice = Nothing
					Else
						Me._costprice = CType(o, Decimal)
					End If
				End If

			If dict.TryGetValue("current_costprice", o) Then
					If Object.ReferenceEquals(o, DBNull.Value) Then
						Me._current_costprice = Nothing
					Else
						Me._current_costprice = CType(o, Decimal)
					End If
				End If

			Dim def_stockno As Nullable(Of Int32)
			If dict.TryGetValue("stockno", o) Then
				If Object.ReferenceEquals(o, DBNull.Value) Then
					Me._stockno = Nothing
				Else
					Me._stockno = CType(If(o Is Nothing, def_stockno, o), Nullable(Of Int32))
				End If
			End If
				
			If dict.TryGetValue("item_description", o) Then
					If Object.ReferenceEquals(o, DBNull.Value) Then
						Me._item_description = Nothing
					Else
						Me._item_description = CType(o, String)
					End If
				End If

			If dict.TryGetValue("stcode", o) Then
					If Object.ReferenceEquals(o, DBNull.Value) Then
						Me._stcode = Nothing
					Else
						Me._stcode = CType(o, String)
					End If
				End If

			If dict.TryGetValue("unit_name", o) Then
					If Object.ReferenceEquals(o, DBNull.Value) Then
						Me._unit_name = Nothing
					Else
						Me._unit_name = CType(o, String)
					End If
				End If

			If dict.TryGetValue("adjustmentcost", o) Then
					If Object.ReferenceEquals(o, DBNull.Value) Then
						Me._adjustmentcost = Nothing
					Else
						Me._adjustmentcost = CType(o, Decimal)
					End If
				End If

			If dict.TryGetValue("lot_reference", o) Then
					If Object.ReferenceEquals(o, DBNull.Value) Then
						Me._lot_reference = Nothing
					Else
						Me._lot_reference = CType(o, String)
					End If
				End If

			Dim def_lotno As Nullable(Of Int32)
			If dict.TryGetValue("lotno", o) Then
				If Object.ReferenceEquals(o, DBNull.Value) Then
					Me._lotno = Nothing
				Else
					Me._lotno = CType(If(o Is Nothing, def_lotno, o), Nullable(Of Int32))
				End If
			End If
				
		End Sub

        ''' <summary>
        ''' Returns the backing fields under the same 21 names that _FromDictionary reads, so
        ''' passing the result back into _FromDictionary restores every field. Empty nullables box
        ''' to Nothing rather than DBNull, which _FromDictionary also accepts.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(21)
            dict("warehousename") = Me._warehousename
            ' Boxes a Nullable(Of Int32) as either an Int32 or Nothing, so consumers never see a
            ' boxed Nullable.
            dict("stadjno") = Me._stadjno
            dict("datum") = Me._datum
            dict("auditno") = Me._auditno
            dict("warehouseno") = Me._warehouseno
            dict("branch_name") = Me._branch_name
            dict("glaccountname") = Me._glaccountname
            dict("empcode") = Me._empcode
            dict("line_description") = Me._line_description
            dict("quantity") = Me._quantity
            dict("quantitydiff") = Me._quantitydiff
            dict("onhand") = Me._onhand
            dict("costprice") = Me._costprice
            dict("current_costprice") = Me._current_costprice
            dict("stockno") = Me._stockno
            dict("item_description") = Me._item_description
            dict("stcode") = Me._stcode
            dict("unit_name") = Me._unit_name
            dict("adjustmentcost") = Me._adjustmentcost
            dict("lot_reference") = Me._lot_reference
            dict("lotno") = Me._lotno
            Return dict
        End Function

		''' <summary>
		''' Reads one data-reader row using colidx, which maps column names to ordinals. Only
		''' columns found in colidx are read, and the others keep their current values. Fields are
		''' written directly, so no change notifications fire.
		''' </summary>
		Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String,Integer))
		    Dim idx As Int32 = 0
		
			If colidx.TryGetValue("warehousename", idx) Then
				' Checks IsDBNull before calling any typed getter, because the typed getters
				' cannot return a database NULL.
				If reader.IsDBNull(idx) Then
					Me._warehousename = Nothing
				Else
					Me._warehousename = reader.GetString(idx)
					
				End If
			End If

			If colidx.TryGetValue("stadjno", idx) Then
				If reader.IsDBNull(idx) Then
					Me._stadjno = Nothing
				Else
					' GetInt32 needs the column to be readable as Int32. A provider that returns
					' another numeric type for this column makes the getter throw rather than
					' convert.
					Me._stadjno = reader.GetInt32(idx)
					
				End If
			End If

			If colidx.TryGetValue("datum", idx) Then
				If reader.IsDBNull(idx) Then
					Me._datum = Nothing
				Else
					Me._datum = reader.GetDateTime(idx)
					
				End If
			End If

			If colidx.TryGetValue("auditno", idx) Then
				If reader.IsDBNull(idx) Then
					Me._auditno = Nothing
				Else
					Me._auditno = reader.GetInt32(idx)
					
				End If
			End If

			If colidx.TryGetValue("warehouseno", idx) Then
				If reader.IsDBNull(idx) Then
					Me._warehouseno = Nothing
				Else
					Me._warehouseno = reader.GetInt32(idx)
					
				End If
			End If

			If colidx.TryGetValue("branch_name", idx) Then
				If reader.IsDBNull(idx) Then
					Me._branch_name = Nothing
				Else
					Me._branch_name = reader.GetString(idx)
					
				End If
			End If

			If colidx.TryGetValue("glaccountname", idx) Then
				If reader.IsDBNull(idx) Then
					Me._glaccountname = Nothing
				Else
					Me._glaccountname = reader.GetString(idx)
					
				End If
			End If

			If colidx.TryGetValue("empcode", idx) Then
				If reader.IsDBNull(idx) Then
					Me._empcode = Nothing
				Else
					Me._empcode = reader.GetString(idx)
					
				End If
			End If

			If colidx.TryGetValue("line_description", idx) Then
				If reader.IsDBNull(idx) Then
					Me._line_description = Nothing
				Else
					Me._line_description = reader.GetString(idx)
					
				End If
			End If

			If colidx.TryGetValue("quantity", idx) Then
				If reader.IsDBNull(idx) Then
					' Stores a NULL as 0 in the non-nullable Decimal. The computed cost properties
					' then treat a missing detail line as zero quantities and prices.
					Me._quantity = Nothing
				Else
					Me._quantity = reader.GetDecimal(idx)
					
				End If
			End If

			If colidx.TryGetValue("quantitydiff", idx) Then
				If reader.IsDBNull(idx) Then
					Me._quantitydiff = Nothing
				Else
					Me._quantitydiff = reader.GetDecimal(idx)
					
				End If
			End If

			If colidx.TryGetValue("onhand", idx) Then
				If reader.IsDBNull(idx) Then
					Me._onhand = Nothing
				Else
					Me._onhand = reader.GetDecimal(idx)
					
				End If
			End If

			If colidx.TryGetValue("costprice", idx) Then
				If reader.IsDBNull(idx) Then
					Me._costprice = Nothing
				Else
					Me._costprice = reader.GetDecimal(idx)
					
				End If
			End If

			If colidx.TryGetValue("current_costprice", idx) Then
				If reader.IsDBNull(idx) Then
					Me._current_costprice = Nothing
				Else
					Me._current_costprice = reader.GetDecimal(idx)
					
				End If
			End If

			If colidx.TryGetValue("stockno", idx) Then
				If reader.IsDBNull(idx) Then
					Me._stockno = Nothing
				Else
					Me._stockno = reader.GetInt32(idx)
					
				End If
			End If

			If colidx.TryGetValue("item_description", idx) Then
				If reader.IsDBNull(idx) Then
					Me._item_description = Nothing
				Else
					Me._item_description = reader.GetString(idx)
					
				End If
			End If

			If colidx.TryGetValue("stcode", idx) Then
				If reader.IsDBNull(idx) Then
					Me._stcode = Nothing
				Else
					Me._stcode = reader.GetString(idx)
					
				End If
			End If

			If colidx.TryGetValue("unit_name", idx) Then
				If reader.IsDBNull(idx) Then
					Me._unit_name = Nothing
				Else
					Me._unit_name = reader.GetString(idx)
					
				End If
			End If

			If colidx.TryGetValue("adjustmentcost", idx) Then
				If reader.IsDBNull(idx) Then
					Me._adjustmentcost = Nothing
				Else
					Me._adjustmentcost = reader.GetDecimal(idx)
					
				End If
			End If

			If colidx.TryGetValue("lot_reference", idx) Then
				If reader.IsDBNull(idx) Then
					Me._lot_reference = Nothing
				Else
					Me._lot_reference = reader.GetString(idx)
					
				End If
			End If

			If colidx.TryGetValue("lotno", idx) Then
				If reader.IsDBNull(idx) Then
					Me._lotno = Nothing
				Else
					Me._lotno = reader.GetInt32(idx)
					
				End If
			End If

		End Sub

        ''' <summary>
        ''' Starts from ST_ADJUSTMENT and left-joins the detail lines, so an adjustment with n lines
        ''' yields n rows with repeated header columns, and one with no lines still yields one row
        ''' whose detail columns are NULL. All lookup joins are left joins, so a missing warehouse,
        ''' branch, account, employee, item or unit leaves that name NULL but keeps the row. Rows
        ''' are ordered newest date first, then by descending adjustment number. Lines within one
        ''' adjustment have no defined order.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __SQL_Select_All() As String
            Get
                Return <sql><![CDATA[SELECT
  STOCK_WAREHOUSE.NAME AS warehousename,
  ST_ADJUSTMENT.STADJNO,
  ST_ADJUSTMENT.DATUM,
  ST_ADJUSTMENT.AUDITNO,
  ST_ADJUSTMENT.WAREHOUSENO,
  C_BRANCHES.BRANCH_NAME,
  GLACCOUNT.C_PATH AS glaccountname,
  emp_user.EMPCODE,
  ST_ADJUSTMENT_DETAIL.description as line_description,
  ST_ADJUSTMENT_DETAIL.QUANTITY,
  ST_ADJUSTMENT_DETAIL.QUANTITYDIFF,
  ST_ADJUSTMENT_DETAIL.ONHAND,
  ST_ADJUSTMENT_DETAIL.COSTPRICE,
  ST_ADJUSTMENT_DETAIL.CURRENT_COSTPRICE,    
  ST_ADJUSTMENT_DETAIL.stockno,
  stmaster.DESCRIPTION1 as item_description,
  stmaster.stcode,
  STOCK_UNIT_PRICE.UNIT_NAME,
  ST_ADJUSTMENT_DETAIL.ADJUSTMENTCOST,
  ST_ADJUSTMENT_DETAIL.LOT_REFERENCE,
  ST_ADJUSTMENT_DETAIL.LOTNO
    
FROM
  ST_ADJUSTMENT     
  left join ST_ADJUSTMENT_DETAIL on (ST_ADJUSTMENT_DETAIL.STADJNO = ST_ADJUSTMENT.STADJNO)
  LEFT JOIN STOCK_WAREHOUSE ON ST_ADJUSTMENT.WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO
  LEFT JOIN C_BRANCHES ON ST_ADJUSTMENT.BRANCHNO = C_BRANCHES.BRANCHNO
  LEFT JOIN GLACCOUNT ON ST_ADJUSTMENT.ACCOUNTNO = GLACCOUNT.ACCOUNTNO
  LEFT JOIN EMPLOYEES emp_user ON ST_ADJUSTMENT.EMPNO = emp_user.EMPNO  
  left join stmaster on (ST_ADJUSTMENT_DETAIL.STOCKNO = stmaster.STOCKNO)
  left join STOCK_UNIT_PRICE on (ST_ADJUSTMENT_DETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO)
order by  ST_ADJUSTMENT.DATUM desc,ST_ADJUSTMENT.STADJNO desc]]></sql>.Value
            End Get
        End Property

        ''' <summary>
        ''' Counts the rows of the same query wrapped as a subquery. The total is therefore the
        ''' number of joined rows (detail lines, plus one for each adjustment without lines), not
        ''' the number of adjustments. Any change to the select text above must be repeated here, or
        ''' paging totals and rows will disagree.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __SQL_Count_All() As String
            Get
                Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  STOCK_WAREHOUSE.NAME AS warehousename,
  ST_ADJUSTMENT.STADJNO,
  ST_ADJUSTMENT.DATUM,
  ST_ADJUSTMENT.AUDITNO,
  ST_ADJUSTMENT.WAREHOUSENO,
  C_BRANCHES.BRANCH_NAME,
  GLACCOUNT.C_PATH AS glaccountname,
  emp_user.EMPCODE,
  ST_ADJUSTMENT_DETAIL.description as line_description,
  ST_ADJUSTMENT_DETAIL.QUANTITY,
  ST_ADJUSTMENT_DETAIL.QUANTITYDIFF,
  ST_ADJUSTMENT_DETAIL.ONHAND,
  ST_ADJUSTMENT_DETAIL.COSTPRICE,
  ST_ADJUSTMENT_DETAIL.CURRENT_COSTPRICE,    
  ST_ADJUSTMENT_DETAIL.stockno,
  stmaster.DESCRIPTION1 as item_description,
  stmaster.stcode,
  STOCK_UNIT_PRICE.UNIT_NAME,
  ST_ADJUSTMENT_DETAIL.ADJUSTMENTCOST,
  ST_ADJUSTMENT_DETAIL.LOT_REFERENCE,
  ST_ADJUSTMENT_DETAIL.LOTNO
    
FROM
  ST_ADJUSTMENT     
  left join ST_ADJUSTMENT_DETAIL on (ST_ADJUSTMENT_DETAIL.STADJNO = ST_ADJUSTMENT.STADJNO)
  LEFT JOIN STOCK_WAREHOUSE ON ST_ADJUSTMENT.WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO
  LEFT JOIN C_BRANCHES ON ST_ADJUSTMENT.BRANCHNO = C_BRANCHES.BRANCHNO
  LEFT JOIN GLACCOUNT ON ST_ADJUSTMENT.ACCOUNTNO = GLACCOUNT.ACCOUNTNO
  LEFT JOIN EMPLOYEES emp_user ON ST_ADJUSTMENT.EMPNO = emp_user.EMPNO  
  left join stmaster on (ST_ADJUSTMENT_DETAIL.STOCKNO = stmaster.STOCKNO)
  left join STOCK_UNIT_PRICE on (ST_ADJUSTMENT_DETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO)
order by  ST_ADJUSTMENT.DATUM desc,ST_ADJUSTMENT.STADJNO desc)]]></sql>.Value
            End Get
        End Property

#End Region

    End Class
End Namespace
