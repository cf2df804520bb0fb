' Represents one row of a stock query that joins each active item with one of its unit-price rows
' and with its group, bin location, status, supplier and earliest open order date, and moves that
' row between three forms. _FromSQLReader and _FromDictionary write the 68 backing fields
' directly, so loading never goes through the property setters, and _ToDictionary reads the same
' fields back out under the names that _Fields pairs with their types. After loading, each change
' made through a property stores the value and calls PropertyHasChanged only when it differs from
' the stored one. TransferFromWarehouseLevel is the one method that rewrites loaded data: it moves
' the local stock figures to one warehouse while the global_ copies keep the item totals.
' __SQL_Select_All supplies the text whose column aliases the reader path looks up by name.
Imports System.Runtime.Serialization

Namespace Queries

    ''' <summary>
    ''' One row of the invoice stock lookup: an active stock item joined with one of its unit-price
    ''' rows and its group, bin, status and supplier. It is filled from __SQL_Select_All through
    ''' _FromSQLReader or from a dictionary, and its local stock figures can be replaced with those
    ''' of one warehouse level.
    ''' </summary>
    Public Class invoice_stock_lookup
        Inherits DDBaseGeneric(Of invoice_stock_lookup)

        ''' <summary>
        ''' Backing fields, one for each DataMember property. The three loaders read and write these
        ''' directly, so a value placed here by _FromSQLReader or _FromDictionary never passes
        ''' through a setter and never reaches PropertyHasChanged. Nullable types are used only
        ''' where a missing column value has to stay distinguishable; every Decimal and Boolean
        ''' field turns a missing value into 0 or False.
        ''' </summary>
        Private _stcode As String
        Private _description1 As String
        Private _barcode As String
        Private _stockgroup As String
        Private _stockno As Integer?
        ''' <summary>
        ''' The _inc and _exc fields pair up by level number, pr1_inc with pr1_exc up to pr10_inc
        ''' with pr10_exc, and each is read from the STOCK_UNIT_PRICE column of the same name.
        ''' Nothing in the class derives one member of a pair from the other, so they can drift
        ''' apart once a caller sets one of them.
        ''' </summary>
        Private _pr1_inc As Decimal
        Private _pr2_inc As Decimal
        Private _pr3_inc As Decimal
        Private _pr4_inc As Decimal
        Private _pr5_inc As Decimal
        Private _pr6_inc As Decimal
        Private _pr7_inc As Decimal
        Private _pr8_inc As Decimal
        Private _pr9_inc As Decimal
        Private _pr10_inc As Decimal
        Private _pr1_exc As Decimal
        Private _pr2_exc As Decimal
        Private _pr3_exc As Decimal
        Private _pr4_exc As Decimal
        Private _pr5_exc As Decimal
        Private _pr6_exc As Decimal
        Private _pr7_exc As Decimal
        Private _pr8_exc As Decimal
        Private _pr9_exc As Decimal
        Private _pr10_exc As Decimal
        Private _unit_name As String
        Private _priceno As Integer?
        Private _mu10 As Decimal
        Private _gp10 As Decimal
        ''' <summary>
        ''' The special dates, the two special prices and both special flags come from the same
        ''' unit-price row as the price levels. A special entered for one unit therefore shows only
        ''' on that unit's record and not on the records for the item's other units.
        ''' </summary>
        Private _special_begin As Date?
        Private _special_end As Date?
        Private _special_exc As Decimal
        Private _special_inc As Decimal
        Private _special_while_stocklasts As Boolean
        Private _special_active As Boolean
        ''' <summary>
        ''' _onorder, _reorderlevel and _stockmargin come from STMASTER rather than from the
        ''' unit-price row, so they hold the same values on every unit record of one item and are
        ''' not scaled to the unit named in _unit_name.
        ''' </summary>
        Private _onorder As Decimal
        Private _reorderlevel As Decimal
        Private _stockmargin As Decimal
        Private _buying_unitno As Integer?
        Private _binloc As String
        Private _supplierstno As String
        Private _description2 As String
        Private _supplistprice As Decimal
        Private _stockgroupno As Integer?
        Private _selected As Boolean
        Private _visible_sales As Boolean
        Private _status As String
        ''' <summary>
        ''' Each global_ field sits next to its local twin, and the query fills both members of a
        ''' pair from the same STMASTER column, so immediately after a reader load the two hold
        ''' equal values. They separate only when TransferFromWarehouseLevel or a setter changes the
        ''' local one.
        ''' </summary>
        Private _global_instock As Decimal
        Private _instock As Decimal
        Private _global_stock_available As Decimal
        Private _stock_available As Decimal
        Private _global_stock_reserved As Decimal
        Private _stock_reserved As Decimal
        Private _global_confirmed_demand As Decimal
        Private _confirmed_demand As Decimal
        Private _global_stock_unreserved As Decimal
        Private _stock_unreserved As Decimal
        Private _is_mainunit As Boolean
        Private _supplier As String
        Private _supplierno As Integer?
        Private _serviceitem As Boolean
        Private _nsiitem As Boolean
        Private _datebought As Date?
        Private _brand_name As String
        Private _is_web As Boolean
        Private _bom As Boolean
        Private _min_eta As Date?
        Private _weight As Decimal

        ''' <summary>
        ''' Replaces the local stock figures with those of a single warehouse level row. The global_
        ''' figures keep the totals loaded by the query. When rowlvl is Nothing, the item is treated
        ''' as having no stock in that warehouse and every local figure becomes 0.
        ''' </summary>
        Public Sub TransferFromWarehouseLevel(ByVal rowlvl As Stock.Stock_Warehouse_Level)

            ' The assignments below go through the property setters, which call PropertyHasChanged
            ' only for values that actually differ. Any further stock assignment belongs between
            ' SuspendPropertyChangeEvent and ResumePropertyChangeEvent with the others.
            SuspendPropertyChangeEvent()

            ' With no level row, all local figures drop to 0 instead of keeping the item totals,
            ' while the global_ figures still show those totals. A caller can then tell stock that
            ' is absent from this warehouse apart from stock that is absent everywhere by
            ' comparing, for example, instock 0 with global_instock 12.
            If rowlvl Is Nothing Then
                Me.instock = 0
                Me.stock_available = 0
                Me.stock_reserved = 0
                Me.stock_unreserved = 0
                ' confirmed_demand is zeroed along with instock, which keeps the usual relation
                ' intact for this branch: stock_unreserved is 0 and equals instock minus
                ' confirmed_demand, 0 minus 0.
                Me.confirmed_demand = 0
                Me.stock_unreserved = 0
            Else
                Me.instock = rowlvl.quantity_on_hand
                ' quantity_available is copied as the level row holds it and is not recomputed
                ' from on-hand and reserved quantities, so stock_available keeps whatever relation
                ' the level row has between those figures.
                Me.stock_available = rowlvl.quantity_available
                Me.stock_reserved = rowlvl.quantity_reserved
                ' After this assignment confirmed_demand holds the warehouse's own demand and can
                ' differ from global_confirmed_demand. With 4 confirmed in this warehouse and 9
                ' across the item, the record reads confirmed_demand 4 and global_confirmed_demand
                ' 9.
                Me.confirmed_demand = rowlvl.quantity_confirmed_demand
                ' Unreserved is on hand less confirmed demand, the same formula as
                ' STOCK_UNRESERVED in the query; quantity_reserved plays no part in it. With 10 on
                ' hand and 4 confirmed, stock_unreserved becomes 6. It goes negative when demand
                ' exceeds stock.
                Me.stock_unreserved = rowlvl.quantity_on_hand - rowlvl.quantity_confirmed_demand
            End If

            ' Both branches of the If fall through to this call and neither has an early exit, so
            ' each SuspendPropertyChangeEvent at the top is paired with exactly one
            ' ResumePropertyChangeEvent whichever branch ran.
            ResumePropertyChangeEvent()

        End Sub

        ''' <summary>
        ''' IgnoreDataMember keeps this and the other double-underscore members out of data-contract
        ''' serialization, while the 68 DataMember properties are written.
        ''' </summary>
        <IgnoreDataMember>
        Public ReadOnly Property __qhash As String
            Get
                ' Every instance returns the same fixed string; nothing in this class recomputes
                ' it from the query text.
                Return "eaabc375ad503908e301c6ba618b056c8faa87d9"
            End Get
        End Property

        ''' <summary>
        ''' This record is tied to no table. __table is Nothing and __primarykey always reads
        ''' Nothing.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __table As String
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' The setter discards the value, so assigning a key has no effect and the getter keeps
        ''' returning Nothing.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(ByVal value As Object)
            End Set
        End Property

        ''' <summary>
        ''' No key column is named, in keeping with __primarykey.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' String setters compare with String.Equals, which is ordinal and case-sensitive. Changing
        ''' "ab" to "AB" counts as a change and raises PropertyHasChanged, while assigning the same
        ''' text again raises nothing. Nothing over Nothing is no change; "" over Nothing is one.
        ''' </summary>
        <DataMember>
        Public Overridable Property stcode As String
            Get
                ' stcode is STMASTER.STCODE. Because the query yields one record for each
                ' unit-price row, code that keys a lookup or a dictionary on stcode alone will
                ' meet several records with the same value for one item.
                Return _stcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                ' The Nothing case is tested first because calling Equals on a Nothing value would
                ' fail. A Nothing argument therefore counts as a change only when a string is
                ' currently stored, and the ElseIf branch is reached only with a real string.
                If value Is Nothing Then
                    If _stcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_stcode) Then
                    changed = True
                End If
                If changed Then
                    ' The field is written before PropertyHasChanged is called, so any handler
                    ' that reads stcode during the notification already sees the new value. Every
                    ' setter in this class keeps that same order.
                    _stcode = value
                    ' The string passed here is the only link between the notification and the
                    ' property. It must match the property name exactly, so renaming the property
                    ' without updating this literal would report a name that no longer exists.
                    PropertyHasChanged("stcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' description1 is STMASTER.DESCRIPTION1, loaded and set independently of description2;
        ''' neither setter touches the other, and an empty or missing column loads as Nothing rather
        ''' than as an empty string.
        ''' </summary>
        <DataMember>
        Public Overridable Property description1 As String
            Get
                Return _description1
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _description1 IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_description1) Then
                    changed = True
                End If
                If changed Then
                    _description1 = value
                    PropertyHasChanged("description1")
                End If
            End Set
        End Property

        ''' <summary>
        ''' barcode is STMASTER.BARCODE. No trimming, validation or case change happens in the
        ''' setter or in either loader, so the text arrives exactly as the reader or the dictionary
        ''' supplies it, and two barcodes differing only in case count as different.
        ''' </summary>
        <DataMember>
        Public Overridable Property barcode As String
            Get
                Return _barcode
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _barcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_barcode) Then
                    changed = True
                End If
                If changed Then
                    _barcode = value
                    PropertyHasChanged("barcode")
                End If
            End Set
        End Property

        ''' <summary>
        ''' stockgroup is the group's DISPLAY_TEXT and stockgroupno its GROUPNO. Both are empty when
        ''' the item's group does not match.
        ''' </summary>
        <DataMember>
        Public Overridable Property stockgroup As String
            Get
                Return _stockgroup
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _stockgroup IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_stockgroup) Then
                    changed = True
                End If
                If changed Then
                    _stockgroup = value
                    PropertyHasChanged("stockgroup")
                End If
            End Set
        End Property

        ''' <summary>
        ''' For Integer? the setter treats no value over no value as unchanged. Any other
        ''' difference, including a value over no value or no value over a value, stores the new
        ''' value and raises PropertyHasChanged once.
        ''' </summary>
        <DataMember>
        Public Overridable Property stockno As Integer?
            Get
                Return _stockno
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                ' HasValue is checked first because an empty value has nothing to compare. In the
                ' ElseIf below, value has a value and _stockno is boxed for Equals; an empty
                ' _stockno boxes to Nothing, which no integer equals, so a value over no value is
                ' always a change.
                If Not value.HasValue Then
                    If _stockno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_stockno) Then
                    changed = True
                End If
                If changed Then
                    _stockno = value
                    PropertyHasChanged("stockno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Decimal setters use numeric equality, so 12.5 and 12.50 are equal. Assigning 12.50 over
        ''' 12.5 raises nothing and keeps the stored 12.5 with its scale. pr1_inc to pr10_inc and
        ''' pr1_exc to pr10_exc all come from the same unit-price row, so all ten levels belong to
        ''' the unit named in unit_name.
        ''' </summary>
        <DataMember>
        Public Overridable Property pr1_inc As Decimal
            Get
                Return _pr1_inc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                ' Decimal cannot be Nothing, so unlike the String and Integer? setters no null
                ' branch is needed. Assigning 0 over a stored 0 is no change, and that includes a
                ' price whose NULL column was loaded as 0.
                If _pr1_inc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr1_inc = value
                    PropertyHasChanged("pr1_inc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' pr2_inc is STOCK_UNIT_PRICE.PR2_INC. It loads as 0 both when the column is NULL and when
        ''' the item has no unit-price row at all, since the LEFT JOIN then supplies NULL for every
        ''' price column of that record.
        ''' </summary>
        <DataMember>
        Public Overridable Property pr2_inc As Decimal
            Get
                Return _pr2_inc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr2_inc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr2_inc = value
                    PropertyHasChanged("pr2_inc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The levels are separate properties rather than an array, so code that picks a level by
        ''' number has to map 3 to pr3_inc itself; the class offers no indexed lookup over the ten
        ''' levels.
        ''' </summary>
        <DataMember>
        Public Overridable Property pr3_inc As Decimal
            Get
                Return _pr3_inc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr3_inc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr3_inc = value
                    PropertyHasChanged("pr3_inc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setter accepts any Decimal, including negative values and values above the other
        ''' levels; there is no range or ordering check here or in either loader, so pr4_inc can be
        ''' lower than pr3_inc.
        ''' </summary>
        <DataMember>
        Public Overridable Property pr4_inc As Decimal
            Get
                Return _pr4_inc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr4_inc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr4_inc = value
                    PropertyHasChanged("pr4_inc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' pr5_inc and pr5_exc are independent fields. Setting pr5_inc to 115 leaves pr5_exc at its
        ''' loaded value, since no setter derives one level or one pair member from another.
        ''' </summary>
        <DataMember>
        Public Overridable Property pr5_inc As Decimal
            Get
                Return _pr5_inc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr5_inc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr5_inc = value
                    PropertyHasChanged("pr5_inc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' pr6_inc through pr9_inc follow pr1_inc line for line; only the field and the name passed
        ''' to PropertyHasChanged differ, so a copied block must have both changed together or the
        ''' notification will name the wrong property.
        ''' </summary>
        <DataMember>
        Public Overridable Property pr6_inc As Decimal
            Get
                Return _pr6_inc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr6_inc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr6_inc = value
                    PropertyHasChanged("pr6_inc")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property pr7_inc As Decimal
            Get
                Return _pr7_inc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr7_inc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr7_inc = value
                    PropertyHasChanged("pr7_inc")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property pr8_inc As Decimal
            Get
                Return _pr8_inc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr8_inc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr8_inc = value
                    PropertyHasChanged("pr8_inc")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property pr9_inc As Decimal
            Get
                Return _pr9_inc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr9_inc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr9_inc = value
                    PropertyHasChanged("pr9_inc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' pr10_inc shares the number 10 with mu10 and gp10, but the class computes none of them
        ''' from the others; changing mu10 leaves pr10_inc and pr10_exc as they were.
        ''' </summary>
        <DataMember>
        Public Overridable Property pr10_inc As Decimal
            Get
                Return _pr10_inc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr10_inc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr10_inc = value
                    PropertyHasChanged("pr10_inc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Each _exc property follows its _inc partner in type, loading and change rules. A caller
        ''' that edits both members of one level gets two notifications, in the order the two
        ''' setters are called.
        ''' </summary>
        <DataMember>
        Public Overridable Property pr1_exc As Decimal
            Get
                Return _pr1_exc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr1_exc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr1_exc = value
                    PropertyHasChanged("pr1_exc")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property pr2_exc As Decimal
            Get
                Return _pr2_exc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr2_exc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr2_exc = value
                    PropertyHasChanged("pr2_exc")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property pr3_exc As Decimal
            Get
                Return _pr3_exc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr3_exc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr3_exc = value
                    PropertyHasChanged("pr3_exc")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property pr4_exc As Decimal
            Get
                Return _pr4_exc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr4_exc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr4_exc = value
                    PropertyHasChanged("pr4_exc")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property pr5_exc As Decimal
            Get
                Return _pr5_exc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr5_exc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr5_exc = value
                    PropertyHasChanged("pr5_exc")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property pr6_exc As Decimal
            Get
                Return _pr6_exc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr6_exc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr6_exc = value
                    PropertyHasChanged("pr6_exc")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property pr7_exc As Decimal
            Get
                Return _pr7_exc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr7_exc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr7_exc = value
                    PropertyHasChanged("pr7_exc")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property pr8_exc As Decimal
            Get
                Return _pr8_exc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr8_exc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr8_exc = value
                    PropertyHasChanged("pr8_exc")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property pr9_exc As Decimal
            Get
                Return _pr9_exc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr9_exc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr9_exc = value
                    PropertyHasChanged("pr9_exc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' pr10_exc is the last of the twenty price properties. The setters never compare an _exc
        ''' level with its _inc partner, so a pr10_exc higher than pr10_inc is stored without
        ''' complaint.
        ''' </summary>
        <DataMember>
        Public Overridable Property pr10_exc As Decimal
            Get
                Return _pr10_exc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _pr10_exc <> value Then
                    changed = True
                End If
                If changed Then
                    _pr10_exc = value
                    PropertyHasChanged("pr10_exc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' unit_name is STOCK_UNIT_PRICE.UNIT_NAME. An active item with no unit-price row still
        ''' yields one record, because the join is a LEFT JOIN; on that record unit_name is Nothing,
        ''' priceno is empty and every price level is 0.
        ''' </summary>
        <DataMember>
        Public Overridable Property unit_name As String
            Get
                Return _unit_name
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _unit_name IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_unit_name) Then
                    changed = True
                End If
                If changed Then
                    _unit_name = value
                    PropertyHasChanged("unit_name")
                End If
            End Set
        End Property

        ''' <summary>
        ''' priceno is the unit-price row's PRICENO, which the query compares with the item's main
        ''' unit to produce is_mainunit. It has no value for an item with no unit-price row.
        ''' </summary>
        <DataMember>
        Public Overridable Property priceno As Integer?
            Get
                Return _priceno
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _priceno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_priceno) Then
                    changed = True
                End If
                If changed Then
                    _priceno = value
                    PropertyHasChanged("priceno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' mu10 holds STOCK_UNIT_PRICE.MARKUP10, and gp10 holds the percentage the query derives
        ''' from it. Setting one does not update the other.
        ''' </summary>
        <DataMember>
        Public Overridable Property mu10 As Decimal
            Get
                Return _mu10
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _mu10 <> value Then
                    changed = True
                End If
                If changed Then
                    _mu10 = value
                    PropertyHasChanged("mu10")
                End If
            End Set
        End Property

        ''' <summary>
        ''' gp10 is loaded already rounded to two places; for example, a markup of 25.00 loads as
        ''' 20.00.
        ''' </summary>
        <DataMember>
        Public Overridable Property gp10 As Decimal
            Get
                ' GP10 is MARKUP10 divided by MARKUP10 plus 100, times 100, rounded to two places.
                ' A markup of 50 gives 50 / 150 * 100 = 33.33. When MARKUP10 plus 100 is 0 the iif
                ' divides by 100 instead, so a markup of -100 loads as -100 rather than failing
                ' with a division by zero.
                Return _gp10
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _gp10 <> value Then
                    changed = True
                End If
                If changed Then
                    _gp10 = value
                    PropertyHasChanged("gp10")
                End If
            End Set
        End Property

        ''' <summary>
        ''' special_active is built from both dates with inclusive ends, so a special running from
        ''' the 1st to the 10th is active on the 10th itself. When either date is NULL the
        ''' comparison is unknown and iif yields 0, so a special with an open start or end never
        ''' loads as active.
        ''' </summary>
        <DataMember>
        Public Overridable Property special_begin As Date?
            Get
                Return _special_begin
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _special_begin.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_special_begin) Then
                    changed = True
                End If
                If changed Then
                    _special_begin = value
                    PropertyHasChanged("special_begin")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Date? values are compared with DateTime equality, which looks at the ticks only, so two
        ''' values for the same instant that differ only in Kind count as equal and raise nothing.
        ''' </summary>
        <DataMember>
        Public Overridable Property special_end As Date?
            Get
                Return _special_end
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _special_end.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_special_end) Then
                    changed = True
                End If
                If changed Then
                    _special_end = value
                    PropertyHasChanged("special_end")
                End If
            End Set
        End Property

        ''' <summary>
        ''' special_exc and special_inc are loaded whether or not the special is active; only
        ''' special_active tells whether they apply today.
        ''' </summary>
        <DataMember>
        Public Overridable Property special_exc As Decimal
            Get
                Return _special_exc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _special_exc <> value Then
                    changed = True
                End If
                If changed Then
                    _special_exc = value
                    PropertyHasChanged("special_exc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' special_inc pairs with special_exc the way the price levels pair up; the two are loaded
        ''' side by side from the unit-price row and neither setter changes the other.
        ''' </summary>
        <DataMember>
        Public Overridable Property special_inc As Decimal
            Get
                Return _special_inc
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _special_inc <> value Then
                    changed = True
                End If
                If changed Then
                    _special_inc = value
                    PropertyHasChanged("special_inc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Boolean setters raise PropertyHasChanged only when the flag actually flips.
        ''' </summary>
        <DataMember>
        Public Overridable Property special_while_stocklasts As Boolean
            Get
                ' special_while_stocklasts is read as stored and plays no part in computing
                ' special_active, so a record can carry this flag set while special_active is
                ' False, and it is never compared with any stock figure in this class.
                Return _special_while_stocklasts
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _special_while_stocklasts <> value Then
                    changed = True
                End If
                If changed Then
                    _special_while_stocklasts = value
                    PropertyHasChanged("special_while_stocklasts")
                End If
            End Set
        End Property

        ''' <summary>
        ''' special_active is computed at load from the special dates. Changing special_begin or
        ''' special_end on the record does not recompute it.
        ''' </summary>
        <DataMember>
        Public Overridable Property special_active As Boolean
            Get
                Return _special_active
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _special_active <> value Then
                    changed = True
                End If
                If changed Then
                    _special_active = value
                    PropertyHasChanged("special_active")
                End If
            End Set
        End Property

        ''' <summary>
        ''' onorder is STMASTER.ONORDER, a whole-item figure. It is the same on every unit record of
        ''' the item, is not scaled to unit_name, and keeps its loaded value when
        ''' TransferFromWarehouseLevel moves the local figures to one warehouse.
        ''' </summary>
        <DataMember>
        Public Overridable Property onorder As Decimal
            Get
                Return _onorder
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _onorder <> value Then
                    changed = True
                End If
                If changed Then
                    _onorder = value
                    PropertyHasChanged("onorder")
                End If
            End Set
        End Property

        ''' <summary>
        ''' reorderlevel feeds stockmargin in the query: with INSTOCK 12 and REORDERLEVEL 5,
        ''' stockmargin loads as 7. That subtraction has no coalesce, so when either column is NULL
        ''' the result is NULL and stockmargin loads as 0.
        ''' </summary>
        <DataMember>
        Public Overridable Property reorderlevel As Decimal
            Get
                Return _reorderlevel
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _reorderlevel <> value Then
                    changed = True
                End If
                If changed Then
                    _reorderlevel = value
                    PropertyHasChanged("reorderlevel")
                End If
            End Set
        End Property

        ''' <summary>
        ''' stockmargin is loaded as instock minus reorderlevel, but the setters keep these fields
        ''' independent. TransferFromWarehouseLevel changes instock without touching stockmargin.
        ''' </summary>
        <DataMember>
        Public Overridable Property stockmargin As Decimal
            Get
                Return _stockmargin
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _stockmargin <> value Then
                    changed = True
                End If
                If changed Then
                    _stockmargin = value
                    PropertyHasChanged("stockmargin")
                End If
            End Set
        End Property

        ''' <summary>
        ''' buying_unitno is STMASTER.BUYING_UNITNO and is not matched against priceno anywhere in
        ''' the query; only MAIN_UNITNO takes part in is_mainunit, so no record is flagged as the
        ''' buying unit.
        ''' </summary>
        <DataMember>
        Public Overridable Property buying_unitno As Integer?
            Get
                Return _buying_unitno
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _buying_unitno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_buying_unitno) Then
                    changed = True
                End If
                If changed Then
                    _buying_unitno = value
                    PropertyHasChanged("buying_unitno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' binloc is the description of the bin location joined on STMASTER.BIN. An item with no
        ''' matching bin location has Nothing.
        ''' </summary>
        <DataMember>
        Public Overridable Property binloc As String
            Get
                Return _binloc
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _binloc IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_binloc) Then
                    changed = True
                End If
                If changed Then
                    _binloc = value
                    PropertyHasChanged("binloc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' supplierstno is STMASTER.SUPPLIERSTNO, stored as text. It is independent of supplierno,
        ''' which is the column joined to the creditor table, and nothing here checks that the two
        ''' agree.
        ''' </summary>
        <DataMember>
        Public Overridable Property supplierstno As String
            Get
                Return _supplierstno
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _supplierstno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_supplierstno) Then
                    changed = True
                End If
                If changed Then
                    _supplierstno = value
                    PropertyHasChanged("supplierstno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' description2 is STMASTER.DESCRIPTION2; it follows the same string rules as description1,
        ''' and assigning one leaves the other untouched.
        ''' </summary>
        <DataMember>
        Public Overridable Property description2 As String
            Get
                Return _description2
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _description2 IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_description2) Then
                    changed = True
                End If
                If changed Then
                    _description2 = value
                    PropertyHasChanged("description2")
                End If
            End Set
        End Property

        ''' <summary>
        ''' supplistprice comes from STMASTER, not from the unit-price row, so it is the same on
        ''' every unit record of one item while the ten price levels differ from record to record.
        ''' </summary>
        <DataMember>
        Public Overridable Property supplistprice As Decimal
            Get
                Return _supplistprice
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _supplistprice <> value Then
                    changed = True
                End If
                If changed Then
                    _supplistprice = value
                    PropertyHasChanged("supplistprice")
                End If
            End Set
        End Property

        ''' <summary>
        ''' stockgroupno is STGROUPS.GROUPNO from the joined group row, not STMASTER.GROUPNO. An
        ''' item whose group number points at no group therefore loads stockgroupno empty even
        ''' though STMASTER holds a number for it.
        ''' </summary>
        <DataMember>
        Public Overridable Property stockgroupno As Integer?
            Get
                Return _stockgroupno
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _stockgroupno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_stockgroupno) Then
                    changed = True
                End If
                If changed Then
                    _stockgroupno = value
                    PropertyHasChanged("stockgroupno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' selected is always False when loaded from the query and changes only in memory.
        ''' </summary>
        <DataMember>
        Public Overridable Property selected As Boolean
            Get
                Return _selected
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _selected <> value Then
                    changed = True
                End If
                If changed Then
                    _selected = value
                    PropertyHasChanged("selected")
                End If
            End Set
        End Property

        ''' <summary>
        ''' visible_sales is STOCK_UNIT_PRICE.VISIBLE_SALES, so it can differ between the unit
        ''' records of one item, and it loads as False for an item with no unit-price row.
        ''' </summary>
        <DataMember>
        Public Overridable Property visible_sales As Boolean
            Get
                Return _visible_sales
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _visible_sales <> value Then
                    changed = True
                End If
                If changed Then
                    _visible_sales = value
                    PropertyHasChanged("visible_sales")
                End If
            End Set
        End Property

        ''' <summary>
        ''' status is STOCK_STATUS.name joined on STMASTER.STATUSNO. The status number itself is not
        ''' loaded, so only the name is available, and it is Nothing when no status row matches.
        ''' </summary>
        <DataMember>
        Public Overridable Property status As String
            Get
                Return _status
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _status IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_status) Then
                    changed = True
                End If
                If changed Then
                    _status = value
                    PropertyHasChanged("status")
                End If
            End Set
        End Property

        ''' <summary>
        ''' global_instock and the other global_ figures hold STMASTER's totals.
        ''' TransferFromWarehouseLevel never touches them, so they keep their loaded values while
        ''' the plain figures may move to one warehouse.
        ''' </summary>
        <DataMember>
        Public Overridable Property global_instock As Decimal
            Get
                Return _global_instock
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _global_instock <> value Then
                    changed = True
                End If
                If changed Then
                    _global_instock = value
                    PropertyHasChanged("global_instock")
                End If
            End Set
        End Property

        ''' <summary>
        ''' instock starts as the STMASTER total and becomes one warehouse's quantity on hand after
        ''' TransferFromWarehouseLevel.
        ''' </summary>
        <DataMember>
        Public Overridable Property instock As Decimal
            Get
                Return _instock
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _instock <> value Then
                    changed = True
                End If
                If changed Then
                    _instock = value
                    PropertyHasChanged("instock")
                End If
            End Set
        End Property

        ''' <summary>
        ''' global_stock_available and stock_available both load STMASTER.STOCK_AVAILABLE.
        ''' TransferFromWarehouseLevel later overwrites only stock_available with the level row's
        ''' quantity_available, so this global figure is the one to read for the item-wide quantity.
        ''' </summary>
        <DataMember>
        Public Overridable Property global_stock_available As Decimal
            Get
                Return _global_stock_available
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _global_stock_available <> value Then
                    changed = True
                End If
                If changed Then
                    _global_stock_available = value
                    PropertyHasChanged("global_stock_available")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property stock_available As Decimal
            Get
                Return _stock_available
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _stock_available <> value Then
                    changed = True
                End If
                If changed Then
                    _stock_available = value
                    PropertyHasChanged("stock_available")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property global_stock_reserved As Decimal
            Get
                Return _global_stock_reserved
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _global_stock_reserved <> value Then
                    changed = True
                End If
                If changed Then
                    _global_stock_reserved = value
                    PropertyHasChanged("global_stock_reserved")
                End If
            End Set
        End Property

        ''' <summary>
        ''' stock_reserved is one of the figures TransferFromWarehouseLevel rewrites. With
        ''' STOCK_RESERVED 6 for the item and a level row reserving 2, the record reads
        ''' global_stock_reserved 6 and stock_reserved 2 after the transfer.
        ''' </summary>
        <DataMember>
        Public Overridable Property stock_reserved As Decimal
            Get
                Return _stock_reserved
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _stock_reserved <> value Then
                    changed = True
                End If
                If changed Then
                    _stock_reserved = value
                    PropertyHasChanged("stock_reserved")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A NULL confirmed_demand column loads as 0 in this field and in confirmed_demand. The
        ''' query also coalesces it to 0 inside the unreserved formula, so the loaded unreserved
        ''' figures stay consistent with the loaded demand.
        ''' </summary>
        <DataMember>
        Public Overridable Property global_confirmed_demand As Decimal
            Get
                Return _global_confirmed_demand
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _global_confirmed_demand <> value Then
                    changed = True
                End If
                If changed Then
                    _global_confirmed_demand = value
                    PropertyHasChanged("global_confirmed_demand")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property confirmed_demand As Decimal
            Get
                Return _confirmed_demand
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _confirmed_demand <> value Then
                    changed = True
                End If
                If changed Then
                    _confirmed_demand = value
                    PropertyHasChanged("confirmed_demand")
                End If
            End Set
        End Property

        ''' <summary>
        ''' global_stock_unreserved is coalesce(INSTOCK, 0) minus coalesce(confirmed_demand, 0).
        ''' With INSTOCK NULL and a demand of 3 it loads as -3, whereas stockmargin for the same
        ''' item loads as 0 because its subtraction has no coalesce.
        ''' </summary>
        <DataMember>
        Public Overridable Property global_stock_unreserved As Decimal
            Get
                Return _global_stock_unreserved
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _global_stock_unreserved <> value Then
                    changed = True
                End If
                If changed Then
                    _global_stock_unreserved = value
                    PropertyHasChanged("global_stock_unreserved")
                End If
            End Set
        End Property

        ''' <summary>
        ''' stock_unreserved equals instock minus confirmed_demand both as loaded and as set by
        ''' TransferFromWarehouseLevel. Setting either of those properties directly does not update
        ''' it.
        ''' </summary>
        <DataMember>
        Public Overridable Property stock_unreserved As Decimal
            Get
                Return _stock_unreserved
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _stock_unreserved <> value Then
                    changed = True
                End If
                If changed Then
                    _stock_unreserved = value
                    PropertyHasChanged("stock_unreserved")
                End If
            End Set
        End Property

        ''' <summary>
        ''' is_mainunit marks the unit-price row of the item's main unit. Rows for the item's other
        ''' units carry False and the same stcode.
        ''' </summary>
        <DataMember>
        Public Overridable Property is_mainunit As Boolean
            Get
                ' When the item has no unit-price row, PRICENO is NULL, the test PRICENO =
                ' MAIN_UNITNO is unknown and iif returns 0. Such a record has is_mainunit False
                ' even though it is the only record for that item.
                Return _is_mainunit
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _is_mainunit <> value Then
                    changed = True
                End If
                If changed Then
                    _is_mainunit = value
                    PropertyHasChanged("is_mainunit")
                End If
            End Set
        End Property

        ''' <summary>
        ''' supplier is the creditor's trading name joined on supplierno. supplierno can have a
        ''' value while supplier is Nothing when no creditor matches.
        ''' </summary>
        <DataMember>
        Public Overridable Property supplier As String
            Get
                Return _supplier
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _supplier IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_supplier) Then
                    changed = True
                End If
                If changed Then
                    _supplier = value
                    PropertyHasChanged("supplier")
                End If
            End Set
        End Property

        ''' <summary>
        ''' supplierno is STMASTER.SUPPLIERNO, and CRMASTER is joined on it only to fetch the
        ''' trading name. Changing supplierno in memory does not refresh supplier, so the two can
        ''' disagree until the record is loaded again.
        ''' </summary>
        <DataMember>
        Public Overridable Property supplierno As Integer?
            Get
                Return _supplierno
            End Get
            Set(ByVal value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _supplierno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_supplierno) Then
                    changed = True
                End If
                If changed Then
                    _supplierno = value
                    PropertyHasChanged("supplierno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' serviceitem, nsiitem, is_web and bom are STMASTER flags that no other column is computed
        ''' from; TransferFromWarehouseLevel leaves them alone, so they change only through their
        ''' setters or a fresh load.
        ''' </summary>
        <DataMember>
        Public Overridable Property serviceitem As Boolean
            Get
                Return _serviceitem
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _serviceitem <> value Then
                    changed = True
                End If
                If changed Then
                    _serviceitem = value
                    PropertyHasChanged("serviceitem")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property nsiitem As Boolean
            Get
                Return _nsiitem
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _nsiitem <> value Then
                    changed = True
                End If
                If changed Then
                    _nsiitem = value
                    PropertyHasChanged("nsiitem")
                End If
            End Set
        End Property

        ''' <summary>
        ''' datebought is STMASTER.DATEBOUGHT as stored; unlike the special dates, the query never
        ''' compares it with CURRENT_DATE, so no flag on the record depends on it.
        ''' </summary>
        <DataMember>
        Public Overridable Property datebought As Date?
            Get
                Return _datebought
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _datebought.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_datebought) Then
                    changed = True
                End If
                If changed Then
                    _datebought = value
                    PropertyHasChanged("datebought")
                End If
            End Set
        End Property

        ''' <summary>
        ''' brand_name is read straight from STMASTER.BRAND_NAME as text; no brand table is joined,
        ''' so no brand number accompanies it on the record.
        ''' </summary>
        <DataMember>
        Public Overridable Property brand_name As String
            Get
                Return _brand_name
            End Get
            Set(ByVal value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _brand_name IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_brand_name) Then
                    changed = True
                End If
                If changed Then
                    _brand_name = value
                    PropertyHasChanged("brand_name")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property is_web As Boolean
            Get
                Return _is_web
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _is_web <> value Then
                    changed = True
                End If
                If changed Then
                    _is_web = value
                    PropertyHasChanged("is_web")
                End If
            End Set
        End Property

        <DataMember>
        Public Overridable Property bom As Boolean
            Get
                Return _bom
            End Get
            Set(ByVal value As Boolean)
                Dim changed As Boolean = False
                If _bom <> value Then
                    changed = True
                End If
                If changed Then
                    _bom = value
                    PropertyHasChanged("bom")
                End If
            End Set
        End Property

        ''' <summary>
        ''' min_eta has no value when the item has no placed, uncancelled, unarrived order still
        ''' awaiting quantity.
        ''' </summary>
        <DataMember>
        Public Overridable Property min_eta As Date?
            Get
                ' The subquery takes Min over every qualifying order line for this stockno, so an
                ' item on three open orders due on different days loads the earliest of the three.
                ' A line counts while QUANTITY exceeds QUANTITY_ARRIVED: ordering 10 with 4
                ' arrived keeps it in, and once 10 have arrived it drops out.
                Return _min_eta
            End Get
            Set(ByVal value As Date?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _min_eta.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_min_eta) Then
                    changed = True
                End If
                If changed Then
                    _min_eta = value
                    PropertyHasChanged("min_eta")
                End If
            End Set
        End Property

        ''' <summary>
        ''' weight is STMASTER.MASS_KG, and a NULL value loads as 0.
        ''' </summary>
        <DataMember>
        Public Overridable Property weight As Decimal
            Get
                Return _weight
            End Get
            Set(ByVal value As Decimal)
                Dim changed As Boolean = False
                If _weight <> value Then
                    changed = True
                End If
                If changed Then
                    _weight = value
                    PropertyHasChanged("weight")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Lists each property name with its .NET type. The nullable types mark the only columns
        ''' that can hold no value; Decimal and Boolean columns load NULL as 0 or False. A new
        ''' dictionary is built on every call.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' Holds the same 68 names as _ToDictionary.
            Dim fields As New Dictionary(Of String, Type)(68)
            ' The types listed mirror the backing fields exactly. A field whose type changes, say
            ' from Decimal to Decimal?, needs its entry changed here as well, or the type this
            ' dictionary reports and the value the other members store will disagree.
            fields("stcode") = GetType(String)
            fields("description1") = GetType(String)
            fields("barcode") = GetType(String)
            fields("stockgroup") = GetType(String)
            ' GetType(Integer?) yields the Nullable(Of Integer) type rather than Integer, so a
            ' consumer of this dictionary can tell the optional columns from the others with
            ' Nullable.GetUnderlyingType, which returns Nothing for the non-nullable entries.
            fields("stockno") = GetType(Integer?)
            fields("pr1_inc") = GetType(Decimal)
            fields("pr2_inc") = GetType(Decimal)
            fields("pr3_inc") = GetType(Decimal)
            fields("pr4_inc") = GetType(Decimal)
            fields("pr5_inc") = GetType(Decimal)
            fields("pr6_inc") = GetType(Decimal)
            fields("pr7_inc") = GetType(Decimal)
            fields("pr8_inc") = GetType(Decimal)
            fields("pr9_inc") = GetType(Decimal)
            fields("pr10_inc") = GetType(Decimal)
            fields("pr1_exc") = GetType(Decimal)
            fields("pr2_exc") = GetType(Decimal)
            fields("pr3_exc") = GetType(Decimal)
            fields("pr4_exc") = GetType(Decimal)
            fields("pr5_exc") = GetType(Decimal)
            fields("pr6_exc") = GetType(Decimal)
            fields("pr7_exc") = GetType(Decimal)
            fields("pr8_exc") = GetType(Decimal)
            fields("pr9_exc") = GetType(Decimal)
            fields("pr10_exc") = GetType(Decimal)
            fields("unit_name") = GetType(String)
            fields("priceno") = GetType(Integer?)
            fields("mu10") = GetType(Decimal)
            fields("gp10") = GetType(Decimal)
            fields("special_begin") = GetType(Date?)
            fields("special_end") = GetType(Date?)
            fields("special_exc") = GetType(Decimal)
            fields("special_inc") = GetType(Decimal)
            fields("special_while_stocklasts") = GetType(Boolean)
            fields("special_active") = GetType(Boolean)
            fields("onorder") = GetType(Decimal)
            fields("reorderlevel") = GetType(Decimal)
            fields("stockmargin") = GetType(Decimal)
            fields("buying_unitno") = GetType(Integer?)
            fields("binloc") = GetType(String)
            fields("supplierstno") = GetType(String)
            fields("description2") = GetType(String)
            fields("supplistprice") = GetType(Decimal)
            fields("stockgroupno") = GetType(Integer?)
            fields("selected") = GetType(Boolean)
            fields("visible_sales") = GetType(Boolean)
            fields("status") = GetType(String)
            fields("global_instock") = GetType(Decimal)
            fields("instock") = GetType(Decimal)
            fields("global_stock_available") = GetType(Decimal)
            fields("stock_available") = GetType(Decimal)
            fields("global_stock_reserved") = GetType(Decimal)
            fields("stock_reserved") = GetType(Decimal)
            fields("global_confirmed_demand") = GetType(Decimal)
            fields("confirmed_demand") = GetType(Decimal)
            fields("global_stock_unreserved") = GetType(Decimal)
            fields("stock_unreserved") = GetType(Decimal)
            fields("is_mainunit") = GetType(Boolean)
            fields("supplier") = GetType(String)
            fields("supplierno") = GetType(Integer?)
            fields("serviceitem") = GetType(Boolean)
            fields("nsiitem") = GetType(Boolean)
            fields("datebought") = GetType(Date?)
            fields("brand_name") = GetType(String)
            fields("is_web") = GetType(Boolean)
            fields("bom") = GetType(Boolean)
            fields("min_eta") = GetType(Date?)
            fields("weight") = GetType(Decimal)
            Return fields
        End Function

        ''' <summary>
        ''' Sets fields straight from dict without raising PropertyHasChanged. A key absent from
        ''' dict leaves its field unchanged. DBNull becomes Nothing for String, Integer? and Date?
        ''' fields, 0 for Decimal fields and False for Boolean fields.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            ' val is reused for every key and is read only after TryGetValue has returned True.
            Dim val As Object = Nothing
            ' Keys are matched with dict's own comparer. With the default comparer the lower-case
            ' names used here must be matched exactly, so an entry keyed "STCODE" is not found and
            ' _stcode keeps its earlier value.
            If dict.TryGetValue("stcode", val) Then
                If val Is DBNull.Value Then
                    _stcode = Nothing
                Else
                    ' A plain Nothing, as opposed to DBNull, also ends up as Nothing, since
                    ' CStr(Nothing) is Nothing. Likewise CDec(Nothing) is 0 and CBool(Nothing) is
                    ' False. Output from _ToDictionary, which stores an empty nullable as Nothing,
                    ' therefore loads back unchanged.
                    _stcode = CStr(val)
                End If
            End If
            If dict.TryGetValue("description1", val) Then
                If val Is DBNull.Value Then
                    _description1 = Nothing
                Else
                    _description1 = CStr(val)
                End If
            End If
            If dict.TryGetValue("barcode", val) Then
                If val Is DBNull.Value Then
                    _barcode = Nothing
                Else
                    _barcode = CStr(val)
                End If
            End If
            If dict.TryGetValue("stockgroup", val) Then
                If val Is DBNull.Value Then
                    _stockgroup = Nothing
                Else
                    _stockgroup = CStr(val)
                End If
            End If
            If dict.TryGetValue("stockno", val) Then
                If val Is DBNull.Value Then
                    _stockno = Nothing
                Else
                    _stockno = CType(val, Integer?)
                End If
            End If
            If dict.TryGetValue("pr1_inc", val) Then
                If val Is DBNull.Value Then
                    _pr1_inc = Nothing
                Else
                    ' CDec accepts any convertible value and parses a string with the current
                    ' culture. A value that cannot be converted throws. Fields assigned before it
                    ' are then already set, and those after it keep their earlier values.
                    _pr1_inc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr2_inc", val) Then
                If val Is DBNull.Value Then
                    _pr2_inc = Nothing
                Else
                    _pr2_inc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr3_inc", val) Then
                If val Is DBNull.Value Then
                    _pr3_inc = Nothing
                Else
                    _pr3_inc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr4_inc", val) Then
                If val Is DBNull.Value Then
                    _pr4_inc = Nothing
                Else
                    _pr4_inc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr5_inc", val) Then
                If val Is DBNull.Value Then
                    _pr5_inc = Nothing
                Else
                    _pr5_inc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr6_inc", val) Then
                If val Is DBNull.Value Then
                    _pr6_inc = Nothing
                Else
                    _pr6_inc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr7_inc", val) Then
                If val Is DBNull.Value Then
                    _pr7_inc = Nothing
                Else
                    _pr7_inc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr8_inc", val) Then
                If val Is DBNull.Value Then
                    _pr8_inc = Nothing
                Else
                    _pr8_inc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr9_inc", val) Then
                If val Is DBNull.Value Then
                    _pr9_inc = Nothing
                Else
                    _pr9_inc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr10_inc", val) Then
                If val Is DBNull.Value Then
                    _pr10_inc = Nothing
                Else
                    _pr10_inc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr1_exc", val) Then
                If val Is DBNull.Value Then
                    _pr1_exc = Nothing
                Else
                    _pr1_exc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr2_exc", val) Then
                If val Is DBNull.Value Then
                    _pr2_exc = Nothing
                Else
                    _pr2_exc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr3_exc", val) Then
                If val Is DBNull.Value Then
                    _pr3_exc = Nothing
                Else
                    _pr3_exc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr4_exc", val) Then
                If val Is DBNull.Value Then
                    _pr4_exc = Nothing
                Else
                    _pr4_exc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr5_exc", val) Then
                If val Is DBNull.Value Then
                    _pr5_exc = Nothing
                Else
                    _pr5_exc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr6_exc", val) Then
                If val Is DBNull.Value Then
                    _pr6_exc = Nothing
                Else
                    _pr6_exc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr7_exc", val) Then
                If val Is DBNull.Value Then
                    _pr7_exc = Nothing
                Else
                    _pr7_exc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr8_exc", val) Then
                If val Is DBNull.Value Then
                    _pr8_exc = Nothing
                Else
                    _pr8_exc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr9_exc", val) Then
                If val Is DBNull.Value Then
                    _pr9_exc = Nothing
                Else
                    _pr9_exc = CDec(val)
                End If
            End If
            If dict.TryGetValue("pr10_exc", val) Then
                If val Is DBNull.Value Then
                    _pr10_exc = Nothing
                Else
                    _pr10_exc = CDec(val)
                End If
            End If
            If dict.TryGetValue("unit_name", val) Then
                If val Is DBNull.Value Then
                    _unit_name = Nothing
                Else
                    _unit_name = CStr(val)
                End If
            End If
            ' CType keeps the target as Integer?, so a boxed Integer, as _ToDictionary produces,
            ' unboxes straight into priceno and a Nothing entry leaves it without a value.
            If dict.TryGetValue("priceno", val) Then
                If val Is DBNull.Value Then
                    _priceno = Nothing
                Else
                    _priceno = CType(val, Integer?)
                End If
            End If
            If dict.TryGetValue("mu10", val) Then
                If val Is DBNull.Value Then
                    _mu10 = Nothing
                Else
                    _mu10 = CDec(val)
                End If
            End If
            If dict.TryGetValue("gp10", val) Then
                If val Is DBNull.Value Then
                    _gp10 = Nothing
                Else
                    _gp10 = CDec(val)
                End If
            End If
            If dict.TryGetValue("special_begin", val) Then
                If val Is DBNull.Value Then
                    _special_begin = Nothing
                Else
                    _special_begin = CType(val, Date?)
                End If
            End If
            If dict.TryGetValue("special_end", val) Then
                If val Is DBNull.Value Then
                    _special_end = Nothing
                Else
                    _special_end = CType(val, Date?)
                End If
            End If
            If dict.TryGetValue("special_exc", val) Then
                If val Is DBNull.Value Then
                    _special_exc = Nothing
                Else
                    _special_exc = CDec(val)
                End If
            End If
            If dict.TryGetValue("special_inc", val) Then
                If val Is DBNull.Value Then
                    _special_inc = Nothing
                Else
                    _special_inc = CDec(val)
                End If
            End If
            If dict.TryGetValue("special_while_stocklasts", val) Then
                If val Is DBNull.Value Then
                    _special_while_stocklasts = False
                Else
                    ' CBool turns any nonzero number into True and 0 into False, so a dictionary
                    ' holding the query's 1 and 0 flags loads them as True and False just as a
                    ' Boolean entry would.
                    _special_while_stocklasts = CBool(val)
                End If
            End If
            If dict.TryGetValue("special_active", val) Then
                If val Is DBNull.Value Then
                    _special_active = False
                Else
                    _special_active = CBool(val)
                End If
            End If
            If dict.TryGetValue("onorder", val) Then
                If val Is DBNull.Value Then
                    _onorder = Nothing
                Else
                    _onorder = CDec(val)
                End If
            End If
            If dict.TryGetValue("reorderlevel", val) Then
                If val Is DBNull.Value Then
                    _reorderlevel = Nothing
                Else
                    _reorderlevel = CDec(val)
                End If
            End If
            ' stockmargin is restored as it is stored, not recomputed from instock and
            ' reorderlevel, so a dictionary whose three values disagree loads them disagreeing.
            If dict.TryGetValue("stockmargin", val) Then
                If val Is DBNull.Value Then
                    _stockmargin = Nothing
                Else
                    _stockmargin = CDec(val)
                End If
            End If
            If dict.TryGetValue("buying_unitno", val) Then
                If val Is DBNull.Value Then
                    _buying_unitno = Nothing
                Else
                    _buying_unitno = CType(val, Integer?)
                End If
            End If
            If dict.TryGetValue("binloc", val) Then
                If val Is DBNull.Value Then
                    _binloc = Nothing
                Else
                    _binloc = CStr(val)
                End If
            End If
            If dict.TryGetValue("supplierstno", val) Then
                If val Is DBNull.Value Then
                    _supplierstno = Nothing
                Else
                    _supplierstno = CStr(val)
                End If
            End If
            If dict.TryGetValue("description2", val) Then
                If val Is DBNull.Value Then
                    _description2 = Nothing
                Else
                    _description2 = CStr(val)
                End If
            End If
            If dict.TryGetValue("supplistprice", val) Then
                If val Is DBNull.Value Then
                    _supplistprice = Nothing
                Else
                    _supplistprice = CDec(val)
                End If
            End If
            If dict.TryGetValue("stockgroupno", val) Then
                If val Is DBNull.Value Then
                    _stockgroupno = Nothing
                Else
                    _stockgroupno = CType(val, Integer?)
                End If
            End If
            ' selected is read like any other flag, so a dictionary produced by _ToDictionary
            ' restores an in-memory selection that the query itself never supplies.
            If dict.TryGetValue("selected", val) Then
                If val Is DBNull.Value Then
                    _selected = False
                Else
                    _selected = CBool(val)
                End If
            End If
            If dict.TryGetValue("visible_sales", val) Then
                If val Is DBNull.Value Then
                    _visible_sales = False
                Else
                    _visible_sales = CBool(val)
                End If
            End If
            If dict.TryGetValue("status", val) Then
                If val Is DBNull.Value Then
                    _status = Nothing
                Else
                    _status = CStr(val)
                End If
            End If
            If dict.TryGetValue("global_instock", val) Then
                If val Is DBNull.Value Then
                    _global_instock = Nothing
                Else
                    _global_instock = CDec(val)
                End If
            End If
            ' instock takes whatever value the dictionary carries. A dictionary taken after
            ' TransferFromWarehouseLevel restores that warehouse's figure rather than the STMASTER
            ' total, while global_instock restores the total.
            If dict.TryGetValue("instock", val) Then
                If val Is DBNull.Value Then
                    _instock = Nothing
                Else
                    _instock = CDec(val)
                End If
            End If
            If dict.TryGetValue("global_stock_available", val) Then
                If val Is DBNull.Value Then
                    _global_stock_available = Nothing
                Else
                    _global_stock_available = CDec(val)
                End If
            End If
            If dict.TryGetValue("stock_available", val) Then
                If val Is DBNull.Value Then
                    _stock_available = Nothing
                Else
                    _stock_available = CDec(val)
                End If
            End If
            If dict.TryGetValue("global_stock_reserved", val) Then
                If val Is DBNull.Value Then
                    _global_stock_reserved = Nothing
                Else
                    _global_stock_reserved = CDec(val)
                End If
            End If
            If dict.TryGetValue("stock_reserved", val) Then
                If val Is DBNull.Value Then
                    _stock_reserved = Nothing
                Else
                    _stock_reserved = CDec(val)
                End If
            End If
            If dict.TryGetValue("global_confirmed_demand", val) Then
                If val Is DBNull.Value Then
                    _global_confirmed_demand = Nothing
                Else
                    _global_confirmed_demand = CDec(val)
                End If
            End If
            If dict.TryGetValue("confirmed_demand", val) Then
                If val Is DBNull.Value Then
                    _confirmed_demand = Nothing
                Else
                    _confirmed_demand = CDec(val)
                End If
            End If
            If dict.TryGetValue("global_stock_unreserved", val) Then
                If val Is DBNull.Value Then
                    _global_stock_unreserved = Nothing
                Else
                    _global_stock_unreserved = CDec(val)
                End If
            End If
            If dict.TryGetValue("stock_unreserved", val) Then
                If val Is DBNull.Value Then
                    _stock_unreserved = Nothing
                Else
                    _stock_unreserved = CDec(val)
                End If
            End If
            If dict.TryGetValue("is_mainunit", val) Then
                If val Is DBNull.Value Then
                    _is_mainunit = False
                Else
                    _is_mainunit = CBool(val)
                End If
            End If
            If dict.TryGetValue("supplier", val) Then
                If val Is DBNull.Value Then
                    _supplier = Nothing
                Else
                    _supplier = CStr(val)
                End If
            End If
            If dict.TryGetValue("supplierno", val) Then
                If val Is DBNull.Value Then
                    _supplierno = Nothing
                Else
                    _supplierno = CType(val, Integer?)
                End If
            End If
            If dict.TryGetValue("serviceitem", val) Then
                If val Is DBNull.Value Then
                    _serviceitem = False
                Else
                    _serviceitem = CBool(val)
                End If
            End If
            If dict.TryGetValue("nsiitem", val) Then
                If val Is DBNull.Value Then
                    _nsiitem = False
                Else
                    _nsiitem = CBool(val)
                End If
            End If
            If dict.TryGetValue("datebought", val) Then
                If val Is DBNull.Value Then
                    _datebought = Nothing
                Else
                    _datebought = CType(val, Date?)
                End If
            End If
            If dict.TryGetValue("brand_name", val) Then
                If val Is DBNull.Value Then
                    _brand_name = Nothing
                Else
                    _brand_name = CStr(val)
                End If
            End If
            If dict.TryGetValue("is_web", val) Then
                If val Is DBNull.Value Then
                    _is_web = False
                Else
                    _is_web = CBool(val)
                End If
            End If
            If dict.TryGetValue("bom", val) Then
                If val Is DBNull.Value Then
                    _bom = False
                Else
                    _bom = CBool(val)
                End If
            End If
            If dict.TryGetValue("min_eta", val) Then
                If val Is DBNull.Value Then
                    _min_eta = Nothing
                Else
                    _min_eta = CType(val, Date?)
                End If
            End If
            ' weight is the last key read. When every key is present all 68 fields are replaced;
            ' when dict is empty nothing changes and the record keeps all its earlier values.
            If dict.TryGetValue("weight", val) Then
                If val Is DBNull.Value Then
                    _weight = Nothing
                Else
                    _weight = CDec(val)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns every field under its property name, boxed as it is. An empty Integer? or Date?
        ''' becomes Nothing, not DBNull, and Decimal and Boolean fields always hold a value. The
        ''' keys match those read by _FromDictionary and listed by _Fields.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' The capacity of 68 equals the number of fields. A new column has to be added here,
            ' in _Fields, in both loaders and in both query texts.
            Dim result As New Dictionary(Of String, Object)(68)
            ' Values are taken from the fields, not through the Overridable property getters, so a
            ' subclass that overrides a getter does not change what is written here.
            result("stcode") = _stcode
            result("description1") = _description1
            result("barcode") = _barcode
            result("stockgroup") = _stockgroup
            ' Assigning an Integer? to an Object boxes the Integer when a value is present and
            ' stores Nothing when it is empty, which is how empty nullables come out as Nothing in
            ' this dictionary.
            result("stockno") = _stockno
            ' A boxed Decimal keeps its scale, so a price loaded as 12.50 is written as 12.50 and
            ' not as 12.5.
            result("pr1_inc") = _pr1_inc
            result("pr2_inc") = _pr2_inc
            result("pr3_inc") = _pr3_inc
            result("pr4_inc") = _pr4_inc
            result("pr5_inc") = _pr5_inc
            result("pr6_inc") = _pr6_inc
            result("pr7_inc") = _pr7_inc
            result("pr8_inc") = _pr8_inc
            result("pr9_inc") = _pr9_inc
            result("pr10_inc") = _pr10_inc
            result("pr1_exc") = _pr1_exc
            result("pr2_exc") = _pr2_exc
            result("pr3_exc") = _pr3_exc
            result("pr4_exc") = _pr4_exc
            result("pr5_exc") = _pr5_exc
            result("pr6_exc") = _pr6_exc
            result("pr7_exc") = _pr7_exc
            result("pr8_exc") = _pr8_exc
            result("pr9_exc") = _pr9_exc
            result("pr10_exc") = _pr10_exc
            result("unit_name") = _unit_name
            result("priceno") = _priceno
            result("mu10") = _mu10
            result("gp10") = _gp10
            result("special_begin") = _special_begin
            result("special_end") = _special_end
            result("special_exc") = _special_exc
            result("special_inc") = _special_inc
            result("special_while_stocklasts") = _special_while_stocklasts
            result("special_active") = _special_active
            result("onorder") = _onorder
            result("reorderlevel") = _reorderlevel
            result("stockmargin") = _stockmargin
            result("buying_unitno") = _buying_unitno
            result("binloc") = _binloc
            result("supplierstno") = _supplierstno
            result("description2") = _description2
            result("supplistprice") = _supplistprice
            result("stockgroupno") = _stockgroupno
            result("selected") = _selected
            result("visible_sales") = _visible_sales
            result("status") = _status
            result("global_instock") = _global_instock
            result("instock") = _instock
            result("global_stock_available") = _global_stock_available
            result("stock_available") = _stock_available
            result("global_stock_reserved") = _global_stock_reserved
            result("stock_reserved") = _stock_reserved
            result("global_confirmed_demand") = _global_confirmed_demand
            result("confirmed_demand") = _confirmed_demand
            result("global_stock_unreserved") = _global_stock_unreserved
            result("stock_unreserved") = _stock_unreserved
            result("is_mainunit") = _is_mainunit
            result("supplier") = _supplier
            result("supplierno") = _supplierno
            result("serviceitem") = _serviceitem
            result("nsiitem") = _nsiitem
            result("datebought") = _datebought
            result("brand_name") = _brand_name
            result("is_web") = _is_web
            result("bom") = _bom
            result("min_eta") = _min_eta
            result("weight") = _weight
            ' The dictionary is built with the default comparer, so its keys are case-sensitive
            ' for any code that reads from it.
            Return result
        End Function

        ''' <summary>
        ''' Fills fields directly from the current reader row, so no PropertyHasChanged is raised.
        ''' colidx maps a column name to its ordinal. A name that is absent is skipped and its field
        ''' keeps whatever it held before, so a reused record can still carry that value from an
        ''' earlier row.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            ' idx is overwritten by each TryGetValue and is read only when that lookup succeeded.
            Dim idx As Integer = 0
            ' Keys are looked up in lower case, while the query's aliases are unquoted and
            ' Firebird reports unquoted names in upper case. colidx therefore has to be built
            ' case-insensitively, or from lowered names, for any column to be found.
            If colidx.TryGetValue("stcode", idx) Then
                ' IsDBNull is checked before each typed getter because those getters are not meant
                ' for NULL values. This check is what lets a NULL column become Nothing, 0 or
                ' False instead of reaching GetString or its siblings.
                If reader.IsDBNull(idx) Then
                    _stcode = Nothing
                Else
                    ' GetString returns the text as the provider gives it; no trimming or case
                    ' change is applied here or later in the method.
                    _stcode = reader.GetString(idx)
                End If
            End If
            ' Each column is found by name through colidx, so the order of the columns in the
            ' query does not matter; only the names colidx carries and the ordinals they map to
            ' are used.
            If colidx.TryGetValue("description1", idx) Then
                If reader.IsDBNull(idx) Then
                    _description1 = Nothing
                Else
                    _description1 = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("barcode", idx) Then
                If reader.IsDBNull(idx) Then
                    _barcode = Nothing
                Else
                    _barcode = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("stockgroup", idx) Then
                If reader.IsDBNull(idx) Then
                    _stockgroup = Nothing
                Else
                    _stockgroup = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("stockno", idx) Then
                If reader.IsDBNull(idx) Then
                    ' Integer? and Date? fields keep NULL as no value, unlike the Decimal and
                    ' Boolean fields.
                    _stockno = Nothing
                Else
                    _stockno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("pr1_inc", idx) Then
                If reader.IsDBNull(idx) Then
                    ' A NULL decimal column stores Nothing, which for Decimal is 0. A missing
                    ' price therefore cannot be told apart from a price of 0 once loaded.
                    _pr1_inc = Nothing
                Else
                    _pr1_inc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr2_inc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr2_inc = Nothing
                Else
                    _pr2_inc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr3_inc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr3_inc = Nothing
                Else
                    _pr3_inc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr4_inc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr4_inc = Nothing
                Else
                    _pr4_inc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr5_inc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr5_inc = Nothing
                Else
                    _pr5_inc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr6_inc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr6_inc = Nothing
                Else
                    _pr6_inc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr7_inc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr7_inc = Nothing
                Else
                    _pr7_inc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr8_inc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr8_inc = Nothing
                Else
                    _pr8_inc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr9_inc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr9_inc = Nothing
                Else
                    _pr9_inc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr10_inc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr10_inc = Nothing
                Else
                    _pr10_inc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr1_exc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr1_exc = Nothing
                Else
                    _pr1_exc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr2_exc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr2_exc = Nothing
                Else
                    _pr2_exc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr3_exc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr3_exc = Nothing
                Else
                    _pr3_exc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr4_exc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr4_exc = Nothing
                Else
                    _pr4_exc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr5_exc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr5_exc = Nothing
                Else
                    _pr5_exc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr6_exc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr6_exc = Nothing
                Else
                    _pr6_exc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr7_exc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr7_exc = Nothing
                Else
                    _pr7_exc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr8_exc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr8_exc = Nothing
                Else
                    _pr8_exc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr9_exc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr9_exc = Nothing
                Else
                    _pr9_exc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("pr10_exc", idx) Then
                If reader.IsDBNull(idx) Then
                    _pr10_exc = Nothing
                Else
                    _pr10_exc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("unit_name", idx) Then
                If reader.IsDBNull(idx) Then
                    _unit_name = Nothing
                Else
                    _unit_name = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("priceno", idx) Then
                If reader.IsDBNull(idx) Then
                    _priceno = Nothing
                Else
                    _priceno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("mu10", idx) Then
                If reader.IsDBNull(idx) Then
                    _mu10 = Nothing
                Else
                    _mu10 = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("gp10", idx) Then
                If reader.IsDBNull(idx) Then
                    _gp10 = Nothing
                Else
                    _gp10 = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("special_begin", idx) Then
                If reader.IsDBNull(idx) Then
                    _special_begin = Nothing
                Else
                    ' GetDateTime keeps any time-of-day part the column holds. special_active,
                    ' however, was computed in the query against CURRENT_DATE and is not
                    ' recomputed from this value.
                    _special_begin = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("special_end", idx) Then
                If reader.IsDBNull(idx) Then
                    _special_end = Nothing
                Else
                    _special_end = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("special_exc", idx) Then
                If reader.IsDBNull(idx) Then
                    _special_exc = Nothing
                Else
                    _special_exc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("special_inc", idx) Then
                If reader.IsDBNull(idx) Then
                    _special_inc = Nothing
                Else
                    _special_inc = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("special_while_stocklasts", idx) Then
                If reader.IsDBNull(idx) Then
                    ' NULL flags load as False.
                    _special_while_stocklasts = False
                Else
                    _special_while_stocklasts = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("special_active", idx) Then
                If reader.IsDBNull(idx) Then
                    ' The query builds special_active with iif(..., 1, 0), so this column is never
                    ' NULL. The same holds for is_mainunit, and selected is always 0.
                    _special_active = False
                Else
                    _special_active = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("onorder", idx) Then
                If reader.IsDBNull(idx) Then
                    _onorder = Nothing
                Else
                    _onorder = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("reorderlevel", idx) Then
                If reader.IsDBNull(idx) Then
                    _reorderlevel = Nothing
                Else
                    _reorderlevel = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("stockmargin", idx) Then
                If reader.IsDBNull(idx) Then
                    _stockmargin = Nothing
                Else
                    _stockmargin = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("buying_unitno", idx) Then
                If reader.IsDBNull(idx) Then
                    _buying_unitno = Nothing
                Else
                    _buying_unitno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("binloc", idx) Then
                If reader.IsDBNull(idx) Then
                    _binloc = Nothing
                Else
                    _binloc = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("supplierstno", idx) Then
                If reader.IsDBNull(idx) Then
                    _supplierstno = Nothing
                Else
                    _supplierstno = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("description2", idx) Then
                If reader.IsDBNull(idx) Then
                    _description2 = Nothing
                Else
                    _description2 = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("supplistprice", idx) Then
                If reader.IsDBNull(idx) Then
                    _supplistprice = Nothing
                Else
                    _supplistprice = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("stockgroupno", idx) Then
                If reader.IsDBNull(idx) Then
                    _stockgroupno = Nothing
                Else
                    _stockgroupno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("selected", idx) Then
                If reader.IsDBNull(idx) Then
                    _selected = False
                Else
                    ' selected comes from the constant 0 column, so a record reused for another
                    ' row starts unselected again even if it had been selected in memory before.
                    _selected = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("visible_sales", idx) Then
                If reader.IsDBNull(idx) Then
                    _visible_sales = False
                Else
                    _visible_sales = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("status", idx) Then
                If reader.IsDBNull(idx) Then
                    _status = Nothing
                Else
                    _status = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("global_instock", idx) Then
                If reader.IsDBNull(idx) Then
                    _global_instock = Nothing
                Else
                    _global_instock = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("instock", idx) Then
                If reader.IsDBNull(idx) Then
                    _instock = Nothing
                Else
                    _instock = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("global_stock_available", idx) Then
                If reader.IsDBNull(idx) Then
                    _global_stock_available = Nothing
                Else
                    _global_stock_available = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("stock_available", idx) Then
                If reader.IsDBNull(idx) Then
                    _stock_available = Nothing
                Else
                    _stock_available = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("global_stock_reserved", idx) Then
                If reader.IsDBNull(idx) Then
                    _global_stock_reserved = Nothing
                Else
                    _global_stock_reserved = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("stock_reserved", idx) Then
                If reader.IsDBNull(idx) Then
                    _stock_reserved = Nothing
                Else
                    _stock_reserved = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("global_confirmed_demand", idx) Then
                If reader.IsDBNull(idx) Then
                    _global_confirmed_demand = Nothing
                Else
                    _global_confirmed_demand = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("confirmed_demand", idx) Then
                If reader.IsDBNull(idx) Then
                    _confirmed_demand = Nothing
                Else
                    _confirmed_demand = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("global_stock_unreserved", idx) Then
                If reader.IsDBNull(idx) Then
                    _global_stock_unreserved = Nothing
                Else
                    _global_stock_unreserved = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("stock_unreserved", idx) Then
                If reader.IsDBNull(idx) Then
                    _stock_unreserved = Nothing
                Else
                    _stock_unreserved = reader.GetDecimal(idx)
                End If
            End If
            If colidx.TryGetValue("is_mainunit", idx) Then
                If reader.IsDBNull(idx) Then
                    _is_mainunit = False
                Else
                    _is_mainunit = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("supplier", idx) Then
                If reader.IsDBNull(idx) Then
                    _supplier = Nothing
                Else
                    _supplier = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("supplierno", idx) Then
                If reader.IsDBNull(idx) Then
                    _supplierno = Nothing
                Else
                    _supplierno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("serviceitem", idx) Then
                If reader.IsDBNull(idx) Then
                    _serviceitem = False
                Else
                    _serviceitem = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("nsiitem", idx) Then
                If reader.IsDBNull(idx) Then
                    _nsiitem = False
                Else
                    _nsiitem = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("datebought", idx) Then
                If reader.IsDBNull(idx) Then
                    _datebought = Nothing
                Else
                    _datebought = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("brand_name", idx) Then
                If reader.IsDBNull(idx) Then
                    _brand_name = Nothing
                Else
                    _brand_name = reader.GetString(idx)
                End If
            End If
            If colidx.TryGetValue("is_web", idx) Then
                If reader.IsDBNull(idx) Then
                    _is_web = False
                Else
                    _is_web = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("bom", idx) Then
                If reader.IsDBNull(idx) Then
                    _bom = False
                Else
                    _bom = reader.GetBoolean(idx)
                End If
            End If
            If colidx.TryGetValue("min_eta", idx) Then
                If reader.IsDBNull(idx) Then
                    _min_eta = Nothing
                Else
                    _min_eta = reader.GetDateTime(idx)
                End If
            End If
            If colidx.TryGetValue("weight", idx) Then
                If reader.IsDBNull(idx) Then
                    _weight = Nothing
                Else
                    ' A name present in colidx must refer to a column that actually exists in the
                    ' reader's current result set; an ordinal outside it makes IsDBNull fail, and
                    ' fields assigned earlier in the method are then already overwritten.
                    _weight = reader.GetDecimal(idx)
                End If
            End If
        End Sub

        ''' <summary>
        ''' The LEFT JOINs keep an item even when its group, unit prices, bin, status or supplier is
        ''' missing; only STMASTER.ISACTIVE = 1 removes rows. A missing join fills its columns with
        ''' NULL, which the loaders turn into Nothing, 0 or False. The text sits in the CDATA
        ''' section of an XML literal and .Value returns it unchanged, so characters such as &lt;
        ''' and &amp; need no escaping.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                ' The query returns one row for each STOCK_UNIT_PRICE row of each active item. An
                ' item sold in several units therefore appears several times, with the same stcode
                ' and stockno on each row. is_mainunit flags the row whose PRICENO equals
                ' STMASTER.MAIN_UNITNO.
                Return <sql><![CDATA[SELECT
  STMASTER.STCODE AS STCODE,
  STMASTER.DESCRIPTION1 AS DESCRIPTION1,
  STMASTER.BARCODE AS BARCODE,
  STGROUPS.DISPLAY_TEXT AS STOCKGROUP,
  STMASTER.STOCKNO AS STOCKNO,          
  STOCK_UNIT_PRICE.PR1_INC AS PR1_INC,
  STOCK_UNIT_PRICE.PR2_INC AS PR2_INC,
  STOCK_UNIT_PRICE.PR3_INC AS PR3_INC,
  STOCK_UNIT_PRICE.PR4_INC AS PR4_INC,
  STOCK_UNIT_PRICE.PR5_INC AS PR5_INC,
  STOCK_UNIT_PRICE.PR6_INC AS PR6_INC,
  STOCK_UNIT_PRICE.PR7_INC AS PR7_INC,
  STOCK_UNIT_PRICE.PR8_INC AS PR8_INC,
  STOCK_UNIT_PRICE.PR9_INC AS PR9_INC,
  STOCK_UNIT_PRICE.PR10_INC AS PR10_INC,
  STOCK_UNIT_PRICE.PR1_EXC AS PR1_EXC,
  STOCK_UNIT_PRICE.PR2_EXC AS PR2_EXC,
  STOCK_UNIT_PRICE.PR3_EXC AS PR3_EXC,
  STOCK_UNIT_PRICE.PR4_EXC AS PR4_EXC,
  STOCK_UNIT_PRICE.PR5_EXC AS PR5_EXC,
  STOCK_UNIT_PRICE.PR6_EXC AS PR6_EXC,
  STOCK_UNIT_PRICE.PR7_EXC AS PR7_EXC,
  STOCK_UNIT_PRICE.PR8_EXC AS PR8_EXC,
  STOCK_UNIT_PRICE.PR9_EXC AS PR9_EXC,
  STOCK_UNIT_PRICE.PR10_EXC AS PR10_EXC,
  STOCK_UNIT_PRICE.UNIT_NAME AS UNIT_NAME,
  STOCK_UNIT_PRICE.PRICENO AS PRICENO,
  STOCK_UNIT_PRICE.MARKUP10 as MU10,
  round(STOCK_UNIT_PRICE.MARKUP10 / iif((STOCK_UNIT_PRICE.MARKUP10 + 100)=0,100,(STOCK_UNIT_PRICE.MARKUP10 + 100)) * 100,2) as GP10,
  
  STOCK_UNIT_PRICE.SPECIAL_BEGIN,
  STOCK_UNIT_PRICE.SPECIAL_END,
  STOCK_UNIT_PRICE.SPECIAL_EXC,
  STOCK_UNIT_PRICE.SPECIAL_INC,    
  STOCK_UNIT_PRICE.special_while_stocklasts,
  iif(CURRENT_DATE >= STOCK_UNIT_PRICE.SPECIAL_begin AND CURRENT_DATE <= STOCK_UNIT_PRICE.SPECIAL_END,1,0) as SPECIAL_ACTIVE,
  
  STMASTER.ONORDER AS ONORDER,
  STMASTER.REORDERLEVEL AS REORDERLEVEL,
  STMASTER.INSTOCK - STMASTER.REORDERLEVEL AS STOCKMARGIN,
  STMASTER.BUYING_UNITNO,
  STBINLOCATIONS.DESCRIPTION AS BinLoc,
  STMASTER.SUPPLIERSTNO,
  STMASTER.DESCRIPTION2, 
  STMASTER.SUPPLISTPRICE,  
  STGROUPS.GROUPNO as stockgroupno,
  0 as selected,
  STOCK_UNIT_PRICE.VISIBLE_SALES,
  STOCK_STATUS.name as status,
  STMASTER.INSTOCK as global_INSTOCK,
  STMASTER.INSTOCK as INSTOCK,
  
  STMASTER.STOCK_AVAILABLE as global_STOCK_AVAILABLE,   
 STMASTER.STOCK_AVAILABLE as STOCK_AVAILABLE,  
  
  STMASTER.STOCK_RESERVED as global_STOCK_RESERVED, 
  STMASTER.STOCK_RESERVED as STOCK_RESERVED,     
  
  stmaster.confirmed_demand as global_confirmed_demand,                                                        
  stmaster.confirmed_demand as confirmed_demand,
  
  coalesce(STMASTER.INSTOCK,0)-coalesce(stmaster.confirmed_demand,0) as global_STOCK_UNRESERVED,
  coalesce(STMASTER.INSTOCK,0)-coalesce(stmaster.confirmed_demand,0) as STOCK_UNRESERVED,  
  
  iif(STOCK_UNIT_PRICE.PRICENO = STMASTER.MAIN_UNITNO,1,0) as is_mainunit,
  CRMASTER.NAMETRADING as Supplier,
  stmaster.supplierno,
  STMASTER.SERVICEITEM,
  STMASTER.NSIITEM,
  stmaster.datebought,
  STMASTER.BRAND_NAME,
  STMASTER.IS_WEB,                    
  STMASTER.bom,
  (SELECT
      Min(ST_ORDER.ESTIMATED_TIME_ARRIVAL) AS min_eta
    FROM
      ST_ORDER
      INNER JOIN ST_ORDER_DETAIL ON ST_ORDER_DETAIL.ORDERNO = ST_ORDER.ORDERNO
    WHERE
      ST_ORDER.IS_ORDERED = 1 AND
      ST_ORDER.IS_CANCELLED = 0 AND
      ST_ORDER.IS_ARRIVED = 0 AND
      ST_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO AND
      ST_ORDER_DETAIL.QUANTITY > ST_ORDER_DETAIL.QUANTITY_ARRIVED) AS min_eta ,
      STMASTER.MASS_KG as weight    
FROM
  STMASTER               
  LEFT JOIN STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
  LEFT JOIN STOCK_UNIT_PRICE ON STOCK_UNIT_PRICE.STOCKNO = STMASTER.STOCKNO
  LEFT JOIN STBINLOCATIONS ON STMASTER.BIN = STBINLOCATIONS.GROUPNO
  left join STOCK_STATUS on STOCK_STATUS.STOCKSTATUSNO = STMASTER.STATUSNO
  left join CRMASTER on CRMASTER.CREDITORNO=stmaster.supplierno 
WHERE
  STMASTER.ISACTIVE = 1
]]></sql>.Value
            End Get
        End Property

        ''' <summary>
        ''' An item with three unit-price rows adds 3 to this count, and an active item with none
        ''' adds 1, because the LEFT JOIN still yields one row for it. The inner query keeps every
        ''' column only because the text is copied whole; count(*) reads none of them.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                ' The count wraps the whole select text, so it counts unit-price rows rather than
                ' distinct items. Any change to the text of __SQL_Select_All has to be copied
                ' here, or the count and the rows fetched will disagree.
                Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  STMASTER.STCODE AS STCODE,
  STMASTER.DESCRIPTION1 AS DESCRIPTION1,
  STMASTER.BARCODE AS BARCODE,
  STGROUPS.DISPLAY_TEXT AS STOCKGROUP,
  STMASTER.STOCKNO AS STOCKNO,          
  STOCK_UNIT_PRICE.PR1_INC AS PR1_INC,
  STOCK_UNIT_PRICE.PR2_INC AS PR2_INC,
  STOCK_UNIT_PRICE.PR3_INC AS PR3_INC,
  STOCK_UNIT_PRICE.PR4_INC AS PR4_INC,
  STOCK_UNIT_PRICE.PR5_INC AS PR5_INC,
  STOCK_UNIT_PRICE.PR6_INC AS PR6_INC,
  STOCK_UNIT_PRICE.PR7_INC AS PR7_INC,
  STOCK_UNIT_PRICE.PR8_INC AS PR8_INC,
  STOCK_UNIT_PRICE.PR9_INC AS PR9_INC,
  STOCK_UNIT_PRICE.PR10_INC AS PR10_INC,
  STOCK_UNIT_PRICE.PR1_EXC AS PR1_EXC,
  STOCK_UNIT_PRICE.PR2_EXC AS PR2_EXC,
  STOCK_UNIT_PRICE.PR3_EXC AS PR3_EXC,
  STOCK_UNIT_PRICE.PR4_EXC AS PR4_EXC,
  STOCK_UNIT_PRICE.PR5_EXC AS PR5_EXC,
  STOCK_UNIT_PRICE.PR6_EXC AS PR6_EXC,
  STOCK_UNIT_PRICE.PR7_EXC AS PR7_EXC,
  STOCK_UNIT_PRICE.PR8_EXC AS PR8_EXC,
  STOCK_UNIT_PRICE.PR9_EXC AS PR9_EXC,
  STOCK_UNIT_PRICE.PR10_EXC AS PR10_EXC,
  STOCK_UNIT_PRICE.UNIT_NAME AS UNIT_NAME,
  STOCK_UNIT_PRICE.PRICENO AS PRICENO,
  STOCK_UNIT_PRICE.MARKUP10 as MU10,
  round(STOCK_UNIT_PRICE.MARKUP10 / iif((STOCK_UNIT_PRICE.MARKUP10 + 100)=0,100,(STOCK_UNIT_PRICE.MARKUP10 + 100)) * 100,2) as GP10,
  
  STOCK_UNIT_PRICE.SPECIAL_BEGIN,
  STOCK_UNIT_PRICE.SPECIAL_END,
  STOCK_UNIT_PRICE.SPECIAL_EXC,
  STOCK_UNIT_PRICE.SPECIAL_INC,    
  STOCK_UNIT_PRICE.special_while_stocklasts,
  iif(CURRENT_DATE >= STOCK_UNIT_PRICE.SPECIAL_begin AND CURRENT_DATE <= STOCK_UNIT_PRICE.SPECIAL_END,1,0) as SPECIAL_ACTIVE,
  
  STMASTER.ONORDER AS ONORDER,
  STMASTER.REORDERLEVEL AS REORDERLEVEL,
  STMASTER.INSTOCK - STMASTER.REORDERLEVEL AS STOCKMARGIN,
  STMASTER.BUYING_UNITNO,
  STBINLOCATIONS.DESCRIPTION AS BinLoc,
  STMASTER.SUPPLIERSTNO,
  STMASTER.DESCRIPTION2, 
  STMASTER.SUPPLISTPRICE,  
  STGROUPS.GROUPNO as stockgroupno,
  0 as selected,
  STOCK_UNIT_PRICE.VISIBLE_SALES,
  STOCK_STATUS.name as status,
  STMASTER.INSTOCK as global_INSTOCK,
  STMASTER.INSTOCK as INSTOCK,
  
  STMASTER.STOCK_AVAILABLE as global_STOCK_AVAILABLE,   
 STMASTER.STOCK_AVAILABLE as STOCK_AVAILABLE,  
  
  STMASTER.STOCK_RESERVED as global_STOCK_RESERVED, 
  STMASTER.STOCK_RESERVED as STOCK_RESERVED,     
  
  stmaster.confirmed_demand as global_confirmed_demand,                                                        
  stmaster.confirmed_demand as confirmed_demand,
  
  coalesce(STMASTER.INSTOCK,0)-coalesce(stmaster.confirmed_demand,0) as global_STOCK_UNRESERVED,
  coalesce(STMASTER.INSTOCK,0)-coalesce(stmaster.confirmed_demand,0) as STOCK_UNRESERVED,  
  
  iif(STOCK_UNIT_PRICE.PRICENO = STMASTER.MAIN_UNITNO,1,0) as is_mainunit,
  CRMASTER.NAMETRADING as Supplier,
  stmaster.supplierno,
  STMASTER.SERVICEITEM,
  STMASTER.NSIITEM,
  stmaster.datebought,
  STMASTER.BRAND_NAME,
  STMASTER.IS_WEB,                    
  STMASTER.bom,
  (SELECT
      Min(ST_ORDER.ESTIMATED_TIME_ARRIVAL) AS min_eta
    FROM
      ST_ORDER
      INNER JOIN ST_ORDER_DETAIL ON ST_ORDER_DETAIL.ORDERNO = ST_ORDER.ORDERNO
    WHERE
      ST_ORDER.IS_ORDERED = 1 AND
      ST_ORDER.IS_CANCELLED = 0 AND
      ST_ORDER.IS_ARRIVED = 0 AND
      ST_ORDER_DETAIL.STOCKNO = STMASTER.STOCKNO AND
      ST_ORDER_DETAIL.QUANTITY > ST_ORDER_DETAIL.QUANTITY_ARRIVED) AS min_eta ,
      STMASTER.MASS_KG as weight    
FROM
  STMASTER               
  LEFT JOIN STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
  LEFT JOIN STOCK_UNIT_PRICE ON STOCK_UNIT_PRICE.STOCKNO = STMASTER.STOCKNO
  LEFT JOIN STBINLOCATIONS ON STMASTER.BIN = STBINLOCATIONS.GROUPNO
  left join STOCK_STATUS on STOCK_STATUS.STOCKSTATUSNO = STMASTER.STATUSNO
  left join CRMASTER on CRMASTER.CREDITORNO=stmaster.supplierno 
WHERE
  STMASTER.ISACTIVE = 1
)]]></sql>.Value
            End Get
        End Property

    End Class
End Namespace
