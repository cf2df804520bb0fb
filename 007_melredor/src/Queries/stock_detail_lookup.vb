' Holds one stock movement row from STDETAIL, together with the item, unit, employee, supplier,
' warehouse, lot, group, status, bin and ledger account data that a chain of LEFT JOINs attaches
' to it. __SQL_Select_All supplies the select text. A row is loaded either from a data reader's
' current row through _FromSQLReader, given a map of column names to ordinals, or from a
' name-to-value dictionary through _FromDictionary. Both loaders write the private fields
' directly. The public setters compare the old and new value and call PropertyHasChanged only on a
' real change. _ToDictionary writes the fields back out under the same 49 names that _Fields maps
' to types and that the select produces as column aliases.
Imports System.Runtime.Serialization

Namespace Queries
  '''<summary>
  '''Auto-mapped Query Class for the view: stock_detail_lookup
  '''</summary>
Public Class stock_detail_lookup 
  Inherits DDBaseGeneric(Of stock_detail_lookup)

  ''' <summary>
  ''' One record per stock movement row, carrying joined item, unit, employee, supplier, warehouse,
  ''' lot, group, status, bin and ledger account data. Until a load method runs, every field holds
  ''' its type's default: Nothing, 0 or False.
  ''' </summary>
  Public Sub New()
    ' Only the base constructor runs here and no field gets a starting value, so a new record
    ' stays empty until _FromSQLReader, _FromDictionary or the setters fill it.
    MyBase.New()
  End Sub

  ''' <summary>
  ''' A fixed constant that is not computed from the SQL text. Editing __SQL_Select_All leaves this
  ''' value unchanged.
  ''' </summary>
  <IgnoreDataMember>
  Public ReadOnly Property __qhash As String  
    Get
      ' The same fixed string is returned on every read, and nothing in this class reads it back
      ' or compares it with anything.
      Return "67e5581f008e6e7871e04baeb000788719f29485"
    End Get
  End Property

  ''' <summary>
  ''' Always Nothing; the record is filled from the joined query in __SQL_Select_All rather than
  ''' from a single table.
  ''' </summary>
  <IgnoreDataMember>
  Public Overrides ReadOnly Property __table As String  
    Get
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' Always returns Nothing, and the setter discards any value assigned to it. The record has no
  ''' key of its own.
  ''' </summary>
  <IgnoreDataMember>
  Public Overrides Property __primarykey As Object  
    Get
      Return Nothing
    End Get
    Set(value As Object)
    End Set
  End Property  

  ''' <summary>
  ''' IgnoreDataMember keeps this metadata property out of data-contract serialization, as it does
  ''' for __qhash, __table, __primarykey and both SQL properties, so only the column properties
  ''' marked DataMember travel with a serialized record.
  ''' </summary>
  <IgnoreDataMember>
  Public Overrides ReadOnly Property __pkcolname As String
    Get
      ' Unlike __table and __primarykey, which return Nothing, this returns a non-null String of
      ' length zero, so a caller testing it with Is Nothing gets False.
      Return ""
    End Get
  End Property

  ''' <summary>
  ''' Holds the item's description from STMASTER.DESCRIPTION1, which is separate from description,
  ''' taken from the movement row itself. It is Nothing when the movement's STOCKNO finds no item
  ''' row.
  ''' </summary>
  Private _stdescr1 As String
  ''' <summary>
  ''' DataMember marks the property for data-contract serialization under its own name, and every
  ''' column property below carries the same attribute, so the serialized member names match the
  ''' dictionary keys and SQL aliases.
  ''' </summary>
  <DataMember()>
  Public Overridable Property stdescr1 As String
    Get
      Return Me._stdescr1
    End Get
    Set(value As String)
      ' String.Equals compares ordinally and case-sensitively. Changing "abc" to "ABC" counts as a
      ' change, and so does an empty string over Nothing. Assigning the current value again stores
      ' nothing and raises nothing.
      Dim dirty As Boolean = false
      ' The Nothing case is tested first because calling value.Equals on a null reference would
      ' throw. Assigning Nothing over Nothing leaves dirty False, and assigning Nothing over any
      ' stored string, even an empty one, marks a change.
      if value is nothing then
        if Me._stdescr1 IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._stdescr1) then
        dirty = true
      end if

      if dirty then
        Me._stdescr1 = value
        ' The field is already updated when PropertyHasChanged runs. Code it triggers that reads
        ' this property gets the new value.
        Me.PropertyHasChanged("stdescr1")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Movement date from STDETAIL.STDATE. The reader path fills it through GetDateTime, so the
  ''' column has to arrive as a date-time value for a row to load.
  ''' </summary>
  Private _stdate As Nullable(Of DateTime)
  <DataMember()>
  Public Overridable Property stdate As Nullable(Of DateTime)
    Get
      Return Me._stdate
    End Get
    Set(value As Nullable(Of DateTime))
      ' Nullable.Equals treats an empty old value as unequal to any present value, so going from
      ' Nothing to a date counts as a change. DateTime equality looks only at ticks. A date with
      ' the same ticks but a different Kind is not a change and is not stored.
      Dim dirty As Boolean = False
      ' The empty case is handled on its own: clearing the property is a change only when a date
      ' is currently stored, and clearing an already empty field stores nothing and raises
      ' nothing.
      If Not value.HasValue Then
        If Me._stdate.HasValue Then dirty = True
      Else
        If Not value.Equals(Me._stdate) Then dirty = True
      End If

      If dirty Then
        Me._stdate = value
        ' The property name is passed as a plain string that the compiler does not check, so
        ' renaming the property means editing this text, the _Fields and dictionary keys and the
        ' SQL alias together.
        Me.PropertyHasChanged("stdate")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Read straight from STDETAIL.AUDITNO with no join, so it has a value whenever the movement row
  ''' stores one.
  ''' </summary>
  Private _auditno As Nullable(Of Int32)
  <DataMember()>
  Public Overridable Property auditno As Nullable(Of Int32)
    Get
      Return Me._auditno
    End Get
    Set(value As Nullable(Of Int32))
      Dim dirty As Boolean = False
      If Not value.HasValue Then
        If Me._auditno.HasValue Then dirty = True
      Else
        ' Nullable(Of Int32).Equals compares the held integers. Assigning 42 over a stored 42 is
        ' not dirty, while 42 over 41, or over an empty value, sets dirty and raises one
        ' notification.
        If Not value.Equals(Me._auditno) Then dirty = True
      End If

      If dirty Then
        Me._auditno = value
        Me.PropertyHasChanged("auditno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Document number from STDETAIL.DOCREFNO. The select matches it against ST_GOODS_RECEIVING.GRVNO
  ''' or ST_RETURN_TO_SUPPLIER.rtsno according to module_, so the same number points at a different
  ''' document table for each module.
  ''' </summary>
  Private _docrefno As Nullable(Of Int32)
  <DataMember()>
  Public Overridable Property docrefno As Nullable(Of Int32)
    Get
      Return Me._docrefno
    End Get
    Set(value As Nullable(Of Int32))
      Dim dirty As Boolean = False
      If Not value.HasValue Then
        If Me._docrefno.HasValue Then dirty = True
      Else
        If Not value.Equals(Me._docrefno) Then dirty = True
      End If

      If dirty Then
        Me._docrefno = value
        Me.PropertyHasChanged("docrefno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Loaded from STDETAIL.MODULE under the alias module_. The select's GRV and RTS joins test this
  ''' column, so its value decides which supplier columns can be filled.
  ''' </summary>
  Private _module_ As String
  <DataMember()>
  Public Overridable Property module_ As String
    Get
      Return Me._module_
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      ' String.Equals is case-sensitive, so assigning "grv" over a stored "GRV" counts as a change
      ' and the new text is stored exactly as given.
      if value is nothing then
        if Me._module_ IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._module_) then
        dirty = true
      end if

      if dirty then
        Me._module_ = value
        Me.PropertyHasChanged("module_")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Movement quantity from STDETAIL.QTY. The select also uses it to compute qty_pu and
  ''' costprice_ext, but this setter writes only _qty, so those two keep the values they had at load
  ''' time.
  ''' </summary>
  Private _qty As Decimal
  <DataMember()>
  Public Overridable Property qty As Decimal
    Get
      Return Me._qty
    End Get
    Set(value As Decimal)
      ' The <> test compares decimals by value, so assigning 1.00 over a stored 1.0 is not a
      ' change. The field keeps 1.0 with its original scale, and no notification is raised.
      Dim dirty As Boolean = false
      if Me._qty <> value then
        dirty = true
      end if

      if dirty then
        Me._qty = value
        Me.PropertyHasChanged("qty")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Cost price from STDETAIL.COSTPRICE. Like qty, it is an input to costprice_pu and costprice_ext
  ''' in the select, and assigning it here does not recompute either of them.
  ''' </summary>
  Private _costprice As Decimal
  <DataMember()>
  Public Overridable Property costprice As Decimal
    Get
      Return Me._costprice
    End Get
    Set(value As Decimal)
      Dim dirty As Boolean = false
      ' Worked case: with 12.00 stored, assigning 12.50 sets dirty and stores 12.50, while
      ' assigning 12 is equal by value and neither stores nor notifies.
      if Me._costprice <> value then
        dirty = true
      end if

      if dirty then
        Me._costprice = value
        Me.PropertyHasChanged("costprice")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Debit amount from STDETAIL.DEBIT. It is kept apart from credit, and neither the select nor
  ''' this class combines the two into a net figure.
  ''' </summary>
  Private _debit As Decimal
  <DataMember()>
  Public Overridable Property debit As Decimal
    Get
      Return Me._debit
    End Get
    Set(value As Decimal)
      Dim dirty As Boolean = false
      if Me._debit <> value then
        dirty = true
      end if

      if dirty then
        Me._debit = value
        Me.PropertyHasChanged("debit")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Credit amount from STDETAIL.CREDIT. Because the field is a plain Decimal, a NULL column and a
  ''' stored 0 both end up as 0.
  ''' </summary>
  Private _credit As Decimal
  <DataMember()>
  Public Overridable Property credit As Decimal
    Get
      Return Me._credit
    End Get
    Set(value As Decimal)
      Dim dirty As Boolean = false
      if Me._credit <> value then
        dirty = true
      end if

      if dirty then
        Me._credit = value
        Me.PropertyHasChanged("credit")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Taken from STDETAIL.DBCRNO without any join. It stays a Nullable, so an empty column remains
  ''' distinguishable from 0, unlike debit and credit.
  ''' </summary>
  Private _dbcrno As Nullable(Of Int32)
  <DataMember()>
  Public Overridable Property dbcrno As Nullable(Of Int32)
    Get
      Return Me._dbcrno
    End Get
    Set(value As Nullable(Of Int32))
      Dim dirty As Boolean = False
      If Not value.HasValue Then
        If Me._dbcrno.HasValue Then dirty = True
      Else
        If Not value.Equals(Me._dbcrno) Then dirty = True
      End If

      If dirty Then
        Me._dbcrno = value
        Me.PropertyHasChanged("dbcrno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Taken from STDETAIL.VATNO. vatamount is loaded separately from its own column, and nothing in
  ''' this class derives one from the other.
  ''' </summary>
  Private _vatno As Nullable(Of Int32)
  <DataMember()>
  Public Overridable Property vatno As Nullable(Of Int32)
    Get
      Return Me._vatno
    End Get
    Set(value As Nullable(Of Int32))
      Dim dirty As Boolean = False
      If Not value.HasValue Then
        If Me._vatno.HasValue Then dirty = True
      Else
        If Not value.Equals(Me._vatno) Then dirty = True
      End If

      If dirty Then
        Me._vatno = value
        Me.PropertyHasChanged("vatno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Movement text from STDETAIL.DESCRIPTION, not the item's description, which stdescr1 holds.
  ''' Both can be set on the same row with different text.
  ''' </summary>
  Private _description As String
  <DataMember()>
  Public Overridable Property description As String
    Get
      Return Me._description
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._description IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._description) then
        dirty = true
      end if

      if dirty then
        Me._description = value
        Me.PropertyHasChanged("description")
      end if
    End Set
  End Property

  ''' <summary>
  ''' From STDETAIL.REFERENCE. It is stored exactly as the reader or dictionary supplies it, because
  ''' neither loader trims it or changes its case.
  ''' </summary>
  Private _reference As String
  <DataMember()>
  Public Overridable Property reference As String
    Get
      Return Me._reference
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._reference IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._reference) then
        dirty = true
      end if

      if dirty then
        Me._reference = value
        Me.PropertyHasChanged("reference")
      end if
    End Set
  End Property

  ''' <summary>
  ''' From STDETAIL.NOTA. A NULL column loads as Nothing and an empty column loads as an empty
  ''' string, and the setter treats those two as different values.
  ''' </summary>
  Private _nota As String
  <DataMember()>
  Public Overridable Property nota As String
    Get
      Return Me._nota
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._nota IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._nota) then
        dirty = true
      end if

      if dirty then
        Me._nota = value
        Me.PropertyHasChanged("nota")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Edit time from STDETAIL.EDITDATE. Being Nullable, it stays empty when the column is NULL,
  ''' whereas the Decimal and Boolean fields cannot hold an empty value.
  ''' </summary>
  Private _editdate As Nullable(Of DateTime)
  <DataMember()>
  Public Overridable Property editdate As Nullable(Of DateTime)
    Get
      Return Me._editdate
    End Get
    Set(value As Nullable(Of DateTime))
      Dim dirty As Boolean = False
      If Not value.HasValue Then
        If Me._editdate.HasValue Then dirty = True
      Else
        If Not value.Equals(Me._editdate) Then dirty = True
      End If

      If dirty Then
        Me._editdate = value
        Me.PropertyHasChanged("editdate")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Taken from STDETAIL.is_consignment, while is_consignment_item comes from
  ''' STMASTER.IS_CONSIGNMENT. Both source columns have the same name, and the aliases keep them
  ''' apart.
  ''' </summary>
  Private _is_consignment_entry As Boolean
  <DataMember()>
  Public Overridable Property is_consignment_entry As Boolean
    Get
      Return Me._is_consignment_entry
    End Get
    Set(value As Boolean)
      Dim dirty As Boolean = false
      ' A NULL flag already loads as False, so assigning False to a freshly loaded record whose
      ' column was NULL finds no difference and raises nothing.
      if Me._is_consignment_entry <> value then
        dirty = true
      end if

      if dirty then
        Me._is_consignment_entry = value
        Me.PropertyHasChanged("is_consignment_entry")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Comes from STMASTER.IS_CONSIGNMENT. When the movement has no item row, the LEFT JOIN yields
  ''' NULL and the loaders store False, so False here does not prove that an item row exists.
  ''' </summary>
  Private _is_consignment_item As Boolean
  <DataMember()>
  Public Overridable Property is_consignment_item As Boolean
    Get
      Return Me._is_consignment_item
    End Get
    Set(value As Boolean)
      Dim dirty As Boolean = false
      if Me._is_consignment_item <> value then
        dirty = true
      end if

      if dirty then
        Me._is_consignment_item = value
        Me.PropertyHasChanged("is_consignment_item")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Item code from STMASTER.STCODE. It is Nothing when STDETAIL.STOCKNO matches no item row, in
  ''' the same case that leaves stockno empty.
  ''' </summary>
  Private _stcode As String
  <DataMember()>
  Public Overridable Property stcode As String
    Get
      Return Me._stcode
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._stcode IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._stcode) then
        dirty = true
      end if

      if dirty then
        Me._stcode = value
        Me.PropertyHasChanged("stcode")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Taken from STMASTER, not STDETAIL. It is NULL when the movement's STOCKNO has no item row,
  ''' even if STDETAIL.STOCKNO is set.
  ''' </summary>
  Private _stockno As Nullable(Of Int32)
  <DataMember()>
  Public Overridable Property stockno As Nullable(Of Int32)
    Get
      Return Me._stockno
    End Get
    Set(value As Nullable(Of Int32))
      Dim dirty As Boolean = False
      If Not value.HasValue Then
        If Me._stockno.HasValue Then dirty = True
      Else
        ' Worked case: with 7 stored, assigning 7 leaves the field and notification untouched,
        ' while assigning Nothing clears it and raises one notification.
        If Not value.Equals(Me._stockno) Then dirty = True
      End If

      If dirty Then
        Me._stockno = value
        Me.PropertyHasChanged("stockno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Unit name from STOCK_UNIT_PRICE, matched on STDETAIL.UNITNO = PRICENO. When no unit row
  ''' matches, unit_name is Nothing and costprice_pu and qty_pu also come back NULL and load as 0,
  ''' since all three depend on the same join.
  ''' </summary>
  Private _unit_name As String
  <DataMember()>
  Public Overridable Property unit_name As String
    Get
      Return Me._unit_name
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._unit_name IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._unit_name) then
        dirty = true
      end if

      if dirty then
        Me._unit_name = value
        Me.PropertyHasChanged("unit_name")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Employee code from the EMPLOYEES row whose EMPNO equals STDETAIL.USEREDIT. The same table is
  ''' joined a second time as emp_rep for empcode_rep, and the two aliases keep the codes apart.
  ''' </summary>
  Private _empcode_edit As String
  <DataMember()>
  Public Overridable Property empcode_edit As String
    Get
      Return Me._empcode_edit
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._empcode_edit IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._empcode_edit) then
        dirty = true
      end if

      if dirty then
        Me._empcode_edit = value
        Me.PropertyHasChanged("empcode_edit")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Employee code reached through STDETAIL.REPNO and the emp_rep alias. It is Nothing when REPNO
  ''' is NULL or names no employee, independently of empcode_edit.
  ''' </summary>
  Private _empcode_rep As String
  <DataMember()>
  Public Overridable Property empcode_rep As String
    Get
      Return Me._empcode_rep
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._empcode_rep IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._empcode_rep) then
        dirty = true
      end if

      if dirty then
        Me._empcode_rep = value
        Me.PropertyHasChanged("empcode_rep")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Cost per base unit from the select: COSTPRICE divided by the unit's unit_quantity, both cast
  ''' to double precision. For example, 12.00 / 6 gives 2. It is NULL when no STOCK_UNIT_PRICE row
  ''' matches, and a NULL loads as 0.
  ''' </summary>
  Private _costprice_pu As Decimal
  <DataMember()>
  Public Overridable Property costprice_pu As Decimal
    Get
      Return Me._costprice_pu
    End Get
    Set(value As Decimal)
      Dim dirty As Boolean = false
      ' A field that loaded as 0 because no unit row matched compares equal to an assigned 0, so
      ' assigning 0 afterwards raises nothing even though the source value was missing.
      if Me._costprice_pu <> value then
        dirty = true
      end if

      if dirty then
        Me._costprice_pu = value
        Me.PropertyHasChanged("costprice_pu")
      end if
    End Set
  End Property

  ''' <summary>
  ''' QTY multiplied by the unit's unit_quantity in double precision; for example, 3 units of 6 give
  ''' 18. It is NULL when no unit row matches, and a NULL loads as 0.
  ''' </summary>
  Private _qty_pu As Decimal
  <DataMember()>
  Public Overridable Property qty_pu As Decimal
    Get
      Return Me._qty_pu
    End Get
    Set(value As Decimal)
      Dim dirty As Boolean = false
      if Me._qty_pu <> value then
        dirty = true
      end if

      if dirty then
        Me._qty_pu = value
        Me.PropertyHasChanged("qty_pu")
      end if
    End Set
  End Property

  ''' <summary>
  ''' From STDETAIL.DETAILNO. Neither __primarykey nor __pkcolname refers to it, so any code that
  ''' needs to identify the movement row has to read this property itself.
  ''' </summary>
  Private _detailno As Nullable(Of Int32)
  <DataMember()>
  Public Overridable Property detailno As Nullable(Of Int32)
    Get
      Return Me._detailno
    End Get
    Set(value As Nullable(Of Int32))
      Dim dirty As Boolean = False
      If Not value.HasValue Then
        If Me._detailno.HasValue Then dirty = True
      Else
        If Not value.Equals(Me._detailno) Then dirty = True
      End If

      If dirty Then
        Me._detailno = value
        Me.PropertyHasChanged("detailno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' From STDETAIL.VATAMOUNT, loaded as stored. The class does not compute it from vatno, debit,
  ''' credit or costprice.
  ''' </summary>
  Private _vatamount As Decimal
  <DataMember()>
  Public Overridable Property vatamount As Decimal
    Get
      Return Me._vatamount
    End Get
    Set(value As Decimal)
      Dim dirty As Boolean = false
      if Me._vatamount <> value then
        dirty = true
      end if

      if dirty then
        Me._vatamount = value
        Me.PropertyHasChanged("vatamount")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Filled only for rows whose MODULE is 'GRV'; on other rows the conditional join yields NULL.
  ''' supplier_grv_code follows the same rule.
  ''' </summary>
  Private _supplier_grv_name As String
  <DataMember()>
  Public Overridable Property supplier_grv_name As String
    Get
      Return Me._supplier_grv_name
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._supplier_grv_name IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._supplier_grv_name) then
        dirty = true
      end if

      if dirty then
        Me._supplier_grv_name = value
        Me.PropertyHasChanged("supplier_grv_name")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Creditor code reached through ST_GOODS_RECEIVING.SUPPLIERNO. On a 'GRV' row it can still be
  ''' Nothing when the goods-received row exists but its SUPPLIERNO finds no CRMASTER row.
  ''' </summary>
  Private _supplier_grv_code As String
  <DataMember()>
  Public Overridable Property supplier_grv_code As String
    Get
      Return Me._supplier_grv_code
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._supplier_grv_code IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._supplier_grv_code) then
        dirty = true
      end if

      if dirty then
        Me._supplier_grv_code = value
        Me.PropertyHasChanged("supplier_grv_code")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Filled only for rows whose MODULE is 'RTS'; on other rows the conditional join yields NULL.
  ''' supplier_rts_code follows the same rule.
  ''' </summary>
  Private _supplier_rts_name As String
  <DataMember()>
  Public Overridable Property supplier_rts_name As String
    Get
      Return Me._supplier_rts_name
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._supplier_rts_name IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._supplier_rts_name) then
        dirty = true
      end if

      if dirty then
        Me._supplier_rts_name = value
        Me.PropertyHasChanged("supplier_rts_name")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Creditor code reached through ST_RETURN_TO_SUPPLIER.SUPPLIERNO. One MODULE value cannot equal
  ''' both 'GRV' and 'RTS', so at most one of the supplier_grv and supplier_rts pairs holds values
  ''' for a given row.
  ''' </summary>
  Private _supplier_rts_code As String
  <DataMember()>
  Public Overridable Property supplier_rts_code As String
    Get
      Return Me._supplier_rts_code
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._supplier_rts_code IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._supplier_rts_code) then
        dirty = true
      end if

      if dirty then
        Me._supplier_rts_code = value
        Me.PropertyHasChanged("supplier_rts_code")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Taken from ST_GOODS_RECEIVING, so it is set only on 'GRV' rows, like purchase_orderno and
  ''' grn_note.
  ''' </summary>
  Private _supplier_docno As String
  <DataMember()>
  Public Overridable Property supplier_docno As String
    Get
      Return Me._supplier_docno
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._supplier_docno IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._supplier_docno) then
        dirty = true
      end if

      if dirty then
        Me._supplier_docno = value
        Me.PropertyHasChanged("supplier_docno")
      end if
    End Set
  End Property

  ''' <summary>
  ''' ST_GOODS_RECEIVING.ORDERNO. It is empty on every row whose MODULE is not 'GRV', and on 'GRV'
  ''' rows whose DOCREFNO finds no goods-received document.
  ''' </summary>
  Private _purchase_orderno As Nullable(Of Int32)
  <DataMember()>
  Public Overridable Property purchase_orderno As Nullable(Of Int32)
    Get
      Return Me._purchase_orderno
    End Get
    Set(value As Nullable(Of Int32))
      Dim dirty As Boolean = False
      If Not value.HasValue Then
        If Me._purchase_orderno.HasValue Then dirty = True
      Else
        If Not value.Equals(Me._purchase_orderno) Then dirty = True
      End If

      If dirty Then
        Me._purchase_orderno = value
        Me.PropertyHasChanged("purchase_orderno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' ST_GOODS_RECEIVING.NOTE. It follows the same 'GRV'-only rule as supplier_docno and
  ''' purchase_orderno, because all three come from that one join.
  ''' </summary>
  Private _grn_note As String
  <DataMember()>
  Public Overridable Property grn_note As String
    Get
      Return Me._grn_note
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._grn_note IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._grn_note) then
        dirty = true
      end if

      if dirty then
        Me._grn_note = value
        Me.PropertyHasChanged("grn_note")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Warehouse name from STOCK_WAREHOUSE joined on STDETAIL.WAREHOUSENO. warehouseno comes straight
  ''' from STDETAIL, so it can hold a number while this is Nothing because no warehouse row matched.
  ''' </summary>
  Private _warehouse As String
  <DataMember()>
  Public Overridable Property warehouse As String
    Get
      Return Me._warehouse
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._warehouse IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._warehouse) then
        dirty = true
      end if

      if dirty then
        Me._warehouse = value
        Me.PropertyHasChanged("warehouse")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Supplier linked to the item through STMASTER rather than to the document. It can be set for
  ''' any module.
  ''' </summary>
  Private _supplier_stock_name As String
  <DataMember()>
  Public Overridable Property supplier_stock_name As String
    Get
      Return Me._supplier_stock_name
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._supplier_stock_name IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._supplier_stock_name) then
        dirty = true
      end if

      if dirty then
        Me._supplier_stock_name = value
        Me.PropertyHasChanged("supplier_stock_name")
      end if
    End Set
  End Property

  ''' <summary>
  ''' CRCODE of the item's own supplier, found through STMASTER.SUPPLIERNO. It can differ from
  ''' supplier_grv_code on the same row, because the document's supplier and the item's supplier
  ''' come from separate joins.
  ''' </summary>
  Private _supplier_stock_code As String
  <DataMember()>
  Public Overridable Property supplier_stock_code As String
    Get
      Return Me._supplier_stock_code
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._supplier_stock_code IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._supplier_stock_code) then
        dirty = true
      end if

      if dirty then
        Me._supplier_stock_code = value
        Me.PropertyHasChanged("supplier_stock_code")
      end if
    End Set
  End Property

  ''' <summary>
  ''' The select always returns the constant 0 for this column. Any other value has to be assigned
  ''' after loading.
  ''' </summary>
  Private _momentary_onhand As Decimal
  <DataMember()>
  Public Overridable Property momentary_onhand As Decimal
    Get
      Return Me._momentary_onhand
    End Get
    Set(value As Decimal)
      Dim dirty As Boolean = false
      ' After a load from the select, the stored value is 0, so assigning any non-zero figure is a
      ' change and raises a notification, while assigning 0 stores nothing.
      if Me._momentary_onhand <> value then
        dirty = true
      end if

      if dirty then
        Me._momentary_onhand = value
        Me.PropertyHasChanged("momentary_onhand")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Always 0 from the select, like momentary_onhand.
  ''' </summary>
  Private _momentary_avgcost As Decimal
  <DataMember()>
  Public Overridable Property momentary_avgcost As Decimal
    Get
      Return Me._momentary_avgcost
    End Get
    Set(value As Decimal)
      Dim dirty As Boolean = false
      if Me._momentary_avgcost <> value then
        dirty = true
      end if

      if dirty then
        Me._momentary_avgcost = value
        Me.PropertyHasChanged("momentary_avgcost")
      end if
    End Set
  End Property

  ''' <summary>
  ''' COSTPRICE times QTY, for example 12.00 × 3 = 36.00. It is NULL if either side is NULL, and a
  ''' NULL loads as 0.
  ''' </summary>
  Private _costprice_ext As Decimal
  <DataMember()>
  Public Overridable Property costprice_ext As Decimal
    Get
      Return Me._costprice_ext
    End Get
    Set(value As Decimal)
      Dim dirty As Boolean = false
      ' Within this class this field changes only through loading or this setter. Assigning qty or
      ' costprice leaves it at its loaded product.
      if Me._costprice_ext <> value then
        dirty = true
      end if

      if dirty then
        Me._costprice_ext = value
        Me.PropertyHasChanged("costprice_ext")
      end if
    End Set
  End Property

  ''' <summary>
  ''' STGROUPS.DISPLAY_TEXT for the item's group, found through STMASTER.GROUPNO. It is Nothing when
  ''' the item row is missing or when its GROUPNO matches no group.
  ''' </summary>
  Private _stockgroup_display_text As String
  <DataMember()>
  Public Overridable Property stockgroup_display_text As String
    Get
      Return Me._stockgroup_display_text
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._stockgroup_display_text IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._stockgroup_display_text) then
        dirty = true
      end if

      if dirty then
        Me._stockgroup_display_text = value
        Me.PropertyHasChanged("stockgroup_display_text")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Lot number from STDETAIL.LOTNO. lot_reference comes from the STOCK_LOT row with the same
  ''' LOTNO, so the two agree only when that row exists.
  ''' </summary>
  Private _lotno As Nullable(Of Int32)
  <DataMember()>
  Public Overridable Property lotno As Nullable(Of Int32)
    Get
      Return Me._lotno
    End Get
    Set(value As Nullable(Of Int32))
      Dim dirty As Boolean = False
      If Not value.HasValue Then
        If Me._lotno.HasValue Then dirty = True
      Else
        If Not value.Equals(Me._lotno) Then dirty = True
      End If

      If dirty Then
        Me._lotno = value
        Me.PropertyHasChanged("lotno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' STOCK_LOT.LOT_REFERENCE. It is Nothing when lotno is empty or names no lot row.
  ''' </summary>
  Private _lot_reference As String
  <DataMember()>
  Public Overridable Property lot_reference As String
    Get
      Return Me._lot_reference
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._lot_reference IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._lot_reference) then
        dirty = true
      end if

      if dirty then
        Me._lot_reference = value
        Me.PropertyHasChanged("lot_reference")
      end if
    End Set
  End Property

  ''' <summary>
  ''' STDETAIL.WAREHOUSENO, loaded whether or not the warehouse join found a name.
  ''' </summary>
  Private _warehouseno As Nullable(Of Int32)
  <DataMember()>
  Public Overridable Property warehouseno As Nullable(Of Int32)
    Get
      Return Me._warehouseno
    End Get
    Set(value As Nullable(Of Int32))
      Dim dirty As Boolean = False
      If Not value.HasValue Then
        If Me._warehouseno.HasValue Then dirty = True
      Else
        If Not value.Equals(Me._warehouseno) Then dirty = True
      End If

      If dirty Then
        Me._warehouseno = value
        Me.PropertyHasChanged("warehouseno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' STMASTER.SERVICEITEM. False covers both items stored as non-service and movements with no item
  ''' row, because NULL loads as False.
  ''' </summary>
  Private _serviceitem As Boolean
  <DataMember()>
  Public Overridable Property serviceitem As Boolean
    Get
      Return Me._serviceitem
    End Get
    Set(value As Boolean)
      Dim dirty As Boolean = false
      if Me._serviceitem <> value then
        dirty = true
      end if

      if dirty then
        Me._serviceitem = value
        Me.PropertyHasChanged("serviceitem")
      end if
    End Set
  End Property

  ''' <summary>
  ''' STMASTER.NSIITEM, with the same False-when-missing rule as serviceitem, since both come
  ''' through the STMASTER join.
  ''' </summary>
  Private _nsiitem As Boolean
  <DataMember()>
  Public Overridable Property nsiitem As Boolean
    Get
      Return Me._nsiitem
    End Get
    Set(value As Boolean)
      Dim dirty As Boolean = false
      if Me._nsiitem <> value then
        dirty = true
      end if

      if dirty then
        Me._nsiitem = value
        Me.PropertyHasChanged("nsiitem")
      end if
    End Set
  End Property

  ''' <summary>
  ''' STOCK_STATUS.NAME, matched through STMASTER.STATUSNO = STOCKSTATUSNO. It is Nothing when the
  ''' item or its status row is missing.
  ''' </summary>
  Private _stock_status_description As String
  <DataMember()>
  Public Overridable Property stock_status_description As String
    Get
      Return Me._stock_status_description
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._stock_status_description IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._stock_status_description) then
        dirty = true
      end if

      if dirty then
        Me._stock_status_description = value
        Me.PropertyHasChanged("stock_status_description")
      end if
    End Set
  End Property

  ''' <summary>
  ''' STBINLOCATIONS.DESCRIPTION, joined where STMASTER.BIN equals STBINLOCATIONS.GROUPNO, so it
  ''' depends on the item row as well as the bin row.
  ''' </summary>
  Private _bin_description As String
  <DataMember()>
  Public Overridable Property bin_description As String
    Get
      Return Me._bin_description
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._bin_description IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._bin_description) then
        dirty = true
      end if

      if dirty then
        Me._bin_description = value
        Me.PropertyHasChanged("bin_description")
      end if
    End Set
  End Property

  ''' <summary>
  ''' C_PATH of the stock account of the item's group, reached through STMASTER, then STGROUPS, then
  ''' GLACCOUNT. It is NULL if any link in that chain finds no row.
  ''' </summary>
  Private _stockgroup_glaccount As String
  <DataMember()>
  Public Overridable Property stockgroup_glaccount As String
    Get
      Return Me._stockgroup_glaccount
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._stockgroup_glaccount IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._stockgroup_glaccount) then
        dirty = true
      end if

      if dirty then
        Me._stockgroup_glaccount = value
        Me.PropertyHasChanged("stockgroup_glaccount")
      end if
    End Set
  End Property

  ''' <summary>
  ''' STMASTER.BRAND_NAME. The select lists it without an alias, so the reader reports it under the
  ''' column's own name rather than one chosen in the SQL.
  ''' </summary>
  Private _brand_name As String
  <DataMember()>
  Public Overridable Property brand_name As String
    Get
      Return Me._brand_name
    End Get
    Set(value As String)
      Dim dirty As Boolean = false
      if value is nothing then
        if Me._brand_name IsNot nothing then
          dirty = true
        end if
      elseif not value.Equals(Me._brand_name) then
        dirty = true
      end if

      if dirty then
        Me._brand_name = value
        Me.PropertyHasChanged("brand_name")
      end if
    End Set
  End Property

  ''' <summary>
  ''' Maps each of the 49 column names to its property type, using the same keys as the dictionary
  ''' and reader methods and the SQL aliases. Columns that can be missing and hold a value type
  ''' appear as Nullable(Of ...). Decimal and Boolean columns do not, because NULL in them loads as
  ''' 0 or False.
  ''' </summary>
  Private Shared Function _Fields() As Dictionary(Of String, Type)
    ' The capacity equals the number of entries added below.
    Dim ret As New Dictionary(Of String, Type)(49)
    ' Entries follow the select-list order, but a Dictionary does not promise to enumerate in
    ' insertion order, so nothing should rely on that order. Assigning through the indexer
    ' overwrites a repeated key instead of throwing, so a duplicated name would silently leave 48
    ' entries, with the last type kept.
    ret("stdescr1") = GetType(String)
    ret("stdate") = GetType(Nullable(Of DateTime))
    ret("auditno") = GetType(Nullable(Of Int32))
    ret("docrefno") = GetType(Nullable(Of Int32))
    ret("module_") = GetType(String)
    ret("qty") = GetType(Decimal)
    ret("costprice") = GetType(Decimal)
    ret("debit") = GetType(Decimal)
    ret("credit") = GetType(Decimal)
    ret("dbcrno") = GetType(Nullable(Of Int32))
    ret("vatno") = GetType(Nullable(Of Int32))
    ret("description") = GetType(String)
    ret("reference") = GetType(String)
    ret("nota") = GetType(String)
    ret("editdate") = GetType(Nullable(Of DateTime))
    ret("is_consignment_entry") = GetType(Boolean)
    ret("is_consignment_item") = GetType(Boolean)
    ret("stcode") = GetType(String)
    ret("stockno") = GetType(Nullable(Of Int32))
    ret("unit_name") = GetType(String)
    ret("empcode_edit") = GetType(String)
    ret("empcode_rep") = GetType(String)
    ret("costprice_pu") = GetType(Decimal)
    ret("qty_pu") = GetType(Decimal)
    ret("detailno") = GetType(Nullable(Of Int32))
    ret("vatamount") = GetType(Decimal)
    ret("supplier_grv_name") = GetType(String)
    ret("supplier_grv_code") = GetType(String)
    ret("supplier_rts_name") = GetType(String)
    ret("supplier_rts_code") = GetType(String)
    ret("supplier_docno") = GetType(String)
    ret("purchase_orderno") = GetType(Nullable(Of Int32))
    ret("grn_note") = GetType(String)
    ret("warehouse") = GetType(String)
    ret("supplier_stock_name") = GetType(String)
    ret("supplier_stock_code") = GetType(String)
    ret("momentary_onhand") = GetType(Decimal)
    ret("momentary_avgcost") = GetType(Decimal)
    ret("costprice_ext") = GetType(Decimal)
    ret("stockgroup_display_text") = GetType(String)
    ret("lotno") = GetType(Nullable(Of Int32))
    ret("lot_reference") = GetType(String)
    ret("warehouseno") = GetType(Nullable(Of Int32))
    ret("serviceitem") = GetType(Boolean)
    ret("nsiitem") = GetType(Boolean)
    ret("stock_status_description") = GetType(String)
    ret("bin_description") = GetType(String)
    ret("stockgroup_glaccount") = GetType(String)
    ret("brand_name") = GetType(String)
    ' A new dictionary is built on each call, so a caller may change the result without affecting
    ' later calls. Its keys have to be edited together with the SQL aliases and both dictionary
    ' methods.
    Return ret
  End Function

  ''' <summary>
  ''' Writes the backing fields directly and bypasses the setters, so loading raises no
  ''' PropertyHasChanged call. A key absent from dict leaves its field as it was. A key holding
  ''' DBNull clears the field. Fields are assigned one after another, so a value that cannot be
  ''' converted stops the load with the earlier fields already replaced.
  ''' </summary>
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    ' o is reused for every key. TryGetValue overwrites it on each lookup, and it is read only
    ' after a True result, so a value from an earlier key never leaks into a later field.
    Dim o As Object = Nothing
    ' Each key below is the same name _ToDictionary writes, so passing a _ToDictionary result back
    ' in restores all 49 fields without going through the setters.
    If dict.TryGetValue("stdescr1", o) Then
      If o Is DBNull.Value Then
        Me._stdescr1 = Nothing
      
      Else
      
        ' CType from Object to String follows the VB conversion rules, so a boxed number such as 5
        ' is stored as "5". An entry of Nothing, as _ToDictionary writes for an empty string
        ' field, leaves the field Nothing.
        Me._stdescr1 = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("stdate", o) Then
      If o Is DBNull.Value Then
        Me._stdate = Nothing
      
      Else
      
        ' A boxed DateTime converts directly, and an entry of Nothing gives an empty value, which
        ' is how _ToDictionary writes an empty date, so the round trip keeps the field empty.
        Me._stdate = CType(o, Nullable(Of DateTime))
      
      End If
    End If

    If dict.TryGetValue("auditno", o) Then
      If o Is DBNull.Value Then
        Me._auditno = Nothing
      
      Else
      
        ' An entry of Nothing yields an empty Nullable, the same result as the DBNull branch, so
        ' both forms of a missing number load alike.
        Me._auditno = CType(o, Nullable(Of Int32))
      
      End If
    End If

    If dict.TryGetValue("docrefno", o) Then
      If o Is DBNull.Value Then
        Me._docrefno = Nothing
      
      Else
      
        Me._docrefno = CType(o, Nullable(Of Int32))
      
      End If
    End If

    If dict.TryGetValue("module_", o) Then
      If o Is DBNull.Value Then
        Me._module_ = Nothing
      
      Else
      
        Me._module_ = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("qty", o) Then
      If o Is DBNull.Value Then
        ' Nothing assigned to a Decimal is 0. A NULL quantity therefore loads as 0 and cannot be
        ' told apart from a stored zero afterwards. Every Decimal field in this method follows the
        ' same rule.
        Me._qty = Nothing
      
      Else
      
        ' CType from Object to Decimal also converts other numeric types, so a boxed Double such
        ' as 2.0 becomes 2D. An entry of Nothing becomes 0, which matches the DBNull branch.
        Me._qty = CType(o, Decimal)
      
      End If
    End If

    If dict.TryGetValue("costprice", o) Then
      If o Is DBNull.Value Then
        Me._costprice = Nothing
      
      Else
      
        Me._costprice = CType(o, Decimal)
      
      End If
    End If

    If dict.TryGetValue("debit", o) Then
      If o Is DBNull.Value Then
        Me._debit = Nothing
      
      Else
      
        Me._debit = CType(o, Decimal)
      
      End If
    End If

    If dict.TryGetValue("credit", o) Then
      If o Is DBNull.Value Then
        Me._credit = Nothing
      
      Else
      
        Me._credit = CType(o, Decimal)
      
      End If
    End If

    If dict.TryGetValue("dbcrno", o) Then
      If o Is DBNull.Value Then
        Me._dbcrno = Nothing
      
      Else
      
        Me._dbcrno = CType(o, Nullable(Of Int32))
      
      End If
    End If

    If dict.TryGetValue("vatno", o) Then
      If o Is DBNull.Value Then
        Me._vatno = Nothing
      
      Else
      
        Me._vatno = CType(o, Nullable(Of Int32))
      
      End If
    End If

    If dict.TryGetValue("description", o) Then
      If o Is DBNull.Value Then
        Me._description = Nothing
      
      Else
      
        Me._description = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("reference", o) Then
      If o Is DBNull.Value Then
        Me._reference = Nothing
      
      Else
      
        Me._reference = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("nota", o) Then
      If o Is DBNull.Value Then
        Me._nota = Nothing
      
      Else
      
        Me._nota = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("editdate", o) Then
      If o Is DBNull.Value Then
        Me._editdate = Nothing
      
      Else
      
        Me._editdate = CType(o, Nullable(Of DateTime))
      
      End If
    End If

    If dict.TryGetValue("is_consignment_entry", o) Then
      If o Is DBNull.Value Then
        ' A NULL flag loads as False, the same as a stored false. The other Boolean fields here
        ' behave the same way.
        Me._is_consignment_entry = False
      
      Else
      
        ' CType from Object to Boolean also accepts numbers, so a boxed 1 loads as True and 0 as
        ' False.
        Me._is_consignment_entry = CType(o, Boolean)
      
      End If
    End If

    If dict.TryGetValue("is_consignment_item", o) Then
      If o Is DBNull.Value Then
        Me._is_consignment_item = False
      
      Else
      
        Me._is_consignment_item = CType(o, Boolean)
      
      End If
    End If

    If dict.TryGetValue("stcode", o) Then
      If o Is DBNull.Value Then
        Me._stcode = Nothing
      
      Else
      
        Me._stcode = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("stockno", o) Then
      If o Is DBNull.Value Then
        Me._stockno = Nothing
      
      Else
      
        ' stockno is Nullable, so unlike qty an empty source here stays distinguishable from an
        ' item number of 0.
        Me._stockno = CType(o, Nullable(Of Int32))
      
      End If
    End If

    If dict.TryGetValue("unit_name", o) Then
      If o Is DBNull.Value Then
        Me._unit_name = Nothing
      
      Else
      
        Me._unit_name = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("empcode_edit", o) Then
      If o Is DBNull.Value Then
        Me._empcode_edit = Nothing
      
      Else
      
        Me._empcode_edit = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("empcode_rep", o) Then
      If o Is DBNull.Value Then
        Me._empcode_rep = Nothing
      
      Else
      
        Me._empcode_rep = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("costprice_pu", o) Then
      If o Is DBNull.Value Then
        Me._costprice_pu = Nothing
      
      Else
      
        ' If the entry holds a Double, which is the type the select's division produces, CType
        ' converts it. For example, 12.0 / 5.0 gives 2.4 and is stored as 2.4D.
        Me._costprice_pu = CType(o, Decimal)
      
      End If
    End If

    If dict.TryGetValue("qty_pu", o) Then
      If o Is DBNull.Value Then
        Me._qty_pu = Nothing
      
      Else
      
        Me._qty_pu = CType(o, Decimal)
      
      End If
    End If

    If dict.TryGetValue("detailno", o) Then
      If o Is DBNull.Value Then
        Me._detailno = Nothing
      
      Else
      
        Me._detailno = CType(o, Nullable(Of Int32))
      
      End If
    End If

    If dict.TryGetValue("vatamount", o) Then
      If o Is DBNull.Value Then
        Me._vatamount = Nothing
      
      Else
      
        Me._vatamount = CType(o, Decimal)
      
      End If
    End If

    If dict.TryGetValue("supplier_grv_name", o) Then
      If o Is DBNull.Value Then
        Me._supplier_grv_name = Nothing
      
      Else
      
        Me._supplier_grv_name = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("supplier_grv_code", o) Then
      If o Is DBNull.Value Then
        Me._supplier_grv_code = Nothing
      
      Else
      
        Me._supplier_grv_code = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("supplier_rts_name", o) Then
      If o Is DBNull.Value Then
        Me._supplier_rts_name = Nothing
      
      Else
      
        Me._supplier_rts_name = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("supplier_rts_code", o) Then
      If o Is DBNull.Value Then
        Me._supplier_rts_code = Nothing
      
      Else
      
        Me._supplier_rts_code = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("supplier_docno", o) Then
      If o Is DBNull.Value Then
        Me._supplier_docno = Nothing
      
      Else
      
        Me._supplier_docno = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("purchase_orderno", o) Then
      If o Is DBNull.Value Then
        Me._purchase_orderno = Nothing
      
      Else
      
        Me._purchase_orderno = CType(o, Nullable(Of Int32))
      
      End If
    End If

    If dict.TryGetValue("grn_note", o) Then
      If o Is DBNull.Value Then
        Me._grn_note = Nothing
      
      Else
      
        Me._grn_note = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("warehouse", o) Then
      If o Is DBNull.Value Then
        Me._warehouse = Nothing
      
      Else
      
        Me._warehouse = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("supplier_stock_name", o) Then
      If o Is DBNull.Value Then
        Me._supplier_stock_name = Nothing
      
      Else
      
        Me._supplier_stock_name = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("supplier_stock_code", o) Then
      If o Is DBNull.Value Then
        Me._supplier_stock_code = Nothing
      
      Else
      
        Me._supplier_stock_code = CType(o, String)
      
      End If
    End If

    ' The select sends a constant 0 for this column, so a dictionary built from its rows leaves 0
    ' here whichever branch runs.
    If dict.TryGetValue("momentary_onhand", o) Then
      If o Is DBNull.Value Then
        Me._momentary_onhand = Nothing
      
      Else
      
        Me._momentary_onhand = CType(o, Decimal)
      
      End If
    End If

    If dict.TryGetValue("momentary_avgcost", o) Then
      If o Is DBNull.Value Then
        Me._momentary_avgcost = Nothing
      
      Else
      
        Me._momentary_avgcost = CType(o, Decimal)
      
      End If
    End If

    If dict.TryGetValue("costprice_ext", o) Then
      If o Is DBNull.Value Then
        Me._costprice_ext = Nothing
      
      Else
      
        Me._costprice_ext = CType(o, Decimal)
      
      End If
    End If

    If dict.TryGetValue("stockgroup_display_text", o) Then
      If o Is DBNull.Value Then
        Me._stockgroup_display_text = Nothing
      
      Else
      
        Me._stockgroup_display_text = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("lotno", o) Then
      If o Is DBNull.Value Then
        Me._lotno = Nothing
      
      Else
      
        Me._lotno = CType(o, Nullable(Of Int32))
      
      End If
    End If

    If dict.TryGetValue("lot_reference", o) Then
      If o Is DBNull.Value Then
        Me._lot_reference = Nothing
      
      Else
      
        Me._lot_reference = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("warehouseno", o) Then
      If o Is DBNull.Value Then
        Me._warehouseno = Nothing
      
      Else
      
        Me._warehouseno = CType(o, Nullable(Of Int32))
      
      End If
    End If

    If dict.TryGetValue("serviceitem", o) Then
      If o Is DBNull.Value Then
        Me._serviceitem = False
      
      Else
      
        Me._serviceitem = CType(o, Boolean)
      
      End If
    End If

    If dict.TryGetValue("nsiitem", o) Then
      If o Is DBNull.Value Then
        Me._nsiitem = False
      
      Else
      
        Me._nsiitem = CType(o, Boolean)
      
      End If
    End If

    If dict.TryGetValue("stock_status_description", o) Then
      If o Is DBNull.Value Then
        Me._stock_status_description = Nothing
      
      Else
      
        Me._stock_status_description = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("bin_description", o) Then
      If o Is DBNull.Value Then
        Me._bin_description = Nothing
      
      Else
      
        Me._bin_description = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("stockgroup_glaccount", o) Then
      If o Is DBNull.Value Then
        Me._stockgroup_glaccount = Nothing
      
      Else
      
        Me._stockgroup_glaccount = CType(o, String)
      
      End If
    End If

    If dict.TryGetValue("brand_name", o) Then
      If o Is DBNull.Value Then
        Me._brand_name = Nothing
      
      Else
      
        Me._brand_name = CType(o, String)
      
      End If
    End If

  End Sub

  ''' <summary>
  ''' Reads the backing fields, so all 49 keys are always present. Empty strings and Nullable fields
  ''' without a value are written as Nothing, never as DBNull, because a Nullable without a value
  ''' boxes to Nothing. Decimal and Boolean entries always carry a value, which is 0 or False where
  ''' the source was NULL.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    ' The capacity equals the number of keys written below and should change with them.
    Dim ret as new Dictionary(Of String, Object)(49)

    ' Values are taken from the fields, not the getters, so a subclass that overrides an
    ' Overridable getter does not change what is written here.
    ret("stdescr1") = Me._stdescr1
    ' Assigning a Nullable(Of DateTime) to an Object entry boxes the underlying DateTime when a
    ' value is present, so a reader of the dictionary finds a DateTime, not a Nullable.
    ret("stdate") = Me._stdate
    ret("auditno") = Me._auditno
    ret("docrefno") = Me._docrefno
    ret("module_") = Me._module_
    ' Decimals are boxed as Decimal, so _FromDictionary reads them back unchanged, including their
    ' scale. For example, 1.50 comes back as 1.50, not 1.5.
    ret("qty") = Me._qty
    ret("costprice") = Me._costprice
    ret("debit") = Me._debit
    ret("credit") = Me._credit
    ret("dbcrno") = Me._dbcrno
    ret("vatno") = Me._vatno
    ret("description") = Me._description
    ret("reference") = Me._reference
    ret("nota") = Me._nota
    ret("editdate") = Me._editdate
    ' Boolean fields are written as True or False even when the source column was NULL, so a
    ' consumer of this dictionary cannot tell a missing flag from a stored False.
    ret("is_consignment_entry") = Me._is_consignment_entry
    ret("is_consignment_item") = Me._is_consignment_item
    ret("stcode") = Me._stcode
    ret("stockno") = Me._stockno
    ret("unit_name") = Me._unit_name
    ret("empcode_edit") = Me._empcode_edit
    ret("empcode_rep") = Me._empcode_rep
    ret("costprice_pu") = Me._costprice_pu
    ret("qty_pu") = Me._qty_pu
    ret("detailno") = Me._detailno
    ret("vatamount") = Me._vatamount
    ret("supplier_grv_name") = Me._supplier_grv_name
    ret("supplier_grv_code") = Me._supplier_grv_code
    ret("supplier_rts_name") = Me._supplier_rts_name
    ret("supplier_rts_code") = Me._supplier_rts_code
    ret("supplier_docno") = Me._supplier_docno
    ret("purchase_orderno") = Me._purchase_orderno
    ret("grn_note") = Me._grn_note
    ret("warehouse") = Me._warehouse
    ret("supplier_stock_name") = Me._supplier_stock_name
    ret("supplier_stock_code") = Me._supplier_stock_code
    ret("momentary_onhand") = Me._momentary_onhand
    ret("momentary_avgcost") = Me._momentary_avgcost
    ret("costprice_ext") = Me._costprice_ext
    ret("stockgroup_display_text") = Me._stockgroup_display_text
    ret("lotno") = Me._lotno
    ret("lot_reference") = Me._lot_reference
    ret("warehouseno") = Me._warehouseno
    ret("serviceitem") = Me._serviceitem
    ret("nsiitem") = Me._nsiitem
    ret("stock_status_description") = Me._stock_status_description
    ret("bin_description") = Me._bin_description
    ret("stockgroup_glaccount") = Me._stockgroup_glaccount
    ret("brand_name") = Me._brand_name

    ' The returned dictionary is independent of the record. Changing its entries does not touch
    ' the fields until it is passed back through _FromDictionary.
    Return ret
  End Function

  ''' <summary>
  ''' colidx maps a column name to its ordinal in reader. A name missing from colidx leaves its
  ''' field untouched, so a row from a query with only some of these columns still loads. Only the
  ''' reader's current row is read; moving the reader to a row is the caller's job. Like
  ''' _FromDictionary, this method assigns fields directly and raises no change notification.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(reader as IDataReader, colidx as Dictionary(Of String, Integer))
    ' The 0 is never used as an ordinal; the variable is read only after TryGetValue has filled
    ' it.
    Dim i_stdescr1 As Integer = 0
    ' colidx lookups use whatever comparer the caller built it with. Columns that the select
    ' leaves unaliased, such as STDETAIL.STDATE or STMASTER.BRAND_NAME, match these lowercase keys
    ' only if the reader reports them in lowercase or colidx ignores case; otherwise those fields
    ' stay unloaded.
    If colidx.TryGetValue("stdescr1", i_stdescr1) Then
      ' IsDBNull has to be tested before the typed getter, which does not return Nothing for a
      ' NULL column.
      If reader.IsDBNull(i_stdescr1) Then
        Me._stdescr1 = Nothing
      
      Else
      
          Me._stdescr1 =  reader.GetString(i_stdescr1)

      End If
    End If
    Dim i_stdate As Integer = 0
    If colidx.TryGetValue("stdate", i_stdate) Then
      If reader.IsDBNull(i_stdate) Then
        Me._stdate = Nothing
      
      Else
      
          ' The non-null branch always produces a Nullable with a value, so only the IsDBNull test
          ' can leave stdate empty.
          Me._stdate =  reader.GetDateTime(i_stdate)

      End If
    End If
    Dim i_auditno As Integer = 0
    If colidx.TryGetValue("auditno", i_auditno) Then
      If reader.IsDBNull(i_auditno) Then
        Me._auditno = Nothing
      
      Else
      
          ' The integer is read as a 32-bit value and widened into the Nullable field. The field
          ' becomes empty only through the NULL branch.
          Me._auditno =  reader.GetInt32(i_auditno)

      End If
    End If
    Dim i_docrefno As Integer = 0
    If colidx.TryGetValue("docrefno", i_docrefno) Then
      If reader.IsDBNull(i_docrefno) Then
        Me._docrefno = Nothing
      
      Else
      
          Me._docrefno =  reader.GetInt32(i_docrefno)

      End If
    End If
    Dim i_module_ As Integer = 0
    If colidx.TryGetValue("module_", i_module_) Then
      If reader.IsDBNull(i_module_) Then
        Me._module_ = Nothing
      
      Else
      
          ' The text is taken as the reader returns it, with no trimming, so any trailing spaces
          ' in the stored MODULE value stay part of module_.
          Me._module_ =  reader.GetString(i_module_)

      End If
    End If
    Dim i_qty As Integer = 0
    If colidx.TryGetValue("qty", i_qty) Then
      If reader.IsDBNull(i_qty) Then
        ' A NULL decimal column loads as 0 here, matching _FromDictionary, so both paths give the
        ' same field values for NULL.
        Me._qty = Nothing
      
      Else
      
          Me._qty =  reader.GetDecimal(i_qty)

      End If
    End If
    Dim i_costprice As Integer = 0
    If colidx.TryGetValue("costprice", i_costprice) Then
      If reader.IsDBNull(i_costprice) Then
        Me._costprice = Nothing
      
      Else
      
          Me._costprice =  reader.GetDecimal(i_costprice)

      End If
    End If
    Dim i_debit As Integer = 0
    If colidx.TryGetValue("debit", i_debit) Then
      If reader.IsDBNull(i_debit) Then
        Me._debit = Nothing
      
      Else
      
          Me._debit =  reader.GetDecimal(i_debit)

      End If
    End If
    Dim i_credit As Integer = 0
    If colidx.TryGetValue("credit", i_credit) Then
      If reader.IsDBNull(i_credit) Then
        Me._credit = Nothing
      
      Else
      
          Me._credit =  reader.GetDecimal(i_credit)

      End If
    End If
    Dim i_dbcrno As Integer = 0
    If colidx.TryGetValue("dbcrno", i_dbcrno) Then
      If reader.IsDBNull(i_dbcrno) Then
        Me._dbcrno = Nothing
      
      Else
      
          Me._dbcrno =  reader.GetInt32(i_dbcrno)

      End If
    End If
    Dim i_vatno As Integer = 0
    If colidx.TryGetValue("vatno", i_vatno) Then
      If reader.IsDBNull(i_vatno) Then
        Me._vatno = Nothing
      
      Else
      
          Me._vatno =  reader.GetInt32(i_vatno)

      End If
    End If
    Dim i_description As Integer = 0
    If colidx.TryGetValue("description", i_description) Then
      If reader.IsDBNull(i_description) Then
        Me._description = Nothing
      
      Else
      
          Me._description =  reader.GetString(i_description)

      End If
    End If
    Dim i_reference As Integer = 0
    If colidx.TryGetValue("reference", i_reference) Then
      If reader.IsDBNull(i_reference) Then
        Me._reference = Nothing
      
      Else
      
          Me._reference =  reader.GetString(i_reference)

      End If
    End If
    Dim i_nota As Integer = 0
    If colidx.TryGetValue("nota", i_nota) Then
      If reader.IsDBNull(i_nota) Then
        Me._nota = Nothing
      
      Else
      
          Me._nota =  reader.GetString(i_nota)

      End If
    End If
    Dim i_editdate As Integer = 0
    If colidx.TryGetValue("editdate", i_editdate) Then
      If reader.IsDBNull(i_editdate) Then
        Me._editdate = Nothing
      
      Else
      
          Me._editdate =  reader.GetDateTime(i_editdate)

      End If
    End If
    Dim i_is_consignment_entry As Integer = 0
    If colidx.TryGetValue("is_consignment_entry", i_is_consignment_entry) Then
      If reader.IsDBNull(i_is_consignment_entry) Then
        ' A NULL flag column loads as False.
        Me._is_consignment_entry = False
      
      Else
      
          Me._is_consignment_entry =  reader.GetBoolean(i_is_consignment_entry)

      End If
    End If
    Dim i_is_consignment_item As Integer = 0
    If colidx.TryGetValue("is_consignment_item", i_is_consignment_item) Then
      If reader.IsDBNull(i_is_consignment_item) Then
        Me._is_consignment_item = False
      
      Else
      
          Me._is_consignment_item =  reader.GetBoolean(i_is_consignment_item)

      End If
    End If
    Dim i_stcode As Integer = 0
    If colidx.TryGetValue("stcode", i_stcode) Then
      If reader.IsDBNull(i_stcode) Then
        Me._stcode = Nothing
      
      Else
      
          Me._stcode =  reader.GetString(i_stcode)

      End If
    End If
    Dim i_stockno As Integer = 0
    If colidx.TryGetValue("stockno", i_stockno) Then
      If reader.IsDBNull(i_stockno) Then
        Me._stockno = Nothing
      
      Else
      
          ' stockno comes from STMASTER, so a value here means the item row was found. For a
          ' movement whose STOCKNO matches no item, the NULL branch empties the field.
          Me._stockno =  reader.GetInt32(i_stockno)

      End If
    End If
    Dim i_unit_name As Integer = 0
    If colidx.TryGetValue("unit_name", i_unit_name) Then
      If reader.IsDBNull(i_unit_name) Then
        Me._unit_name = Nothing
      
      Else
      
          Me._unit_name =  reader.GetString(i_unit_name)

      End If
    End If
    Dim i_empcode_edit As Integer = 0
    If colidx.TryGetValue("empcode_edit", i_empcode_edit) Then
      If reader.IsDBNull(i_empcode_edit) Then
        Me._empcode_edit = Nothing
      
      Else
      
          Me._empcode_edit =  reader.GetString(i_empcode_edit)

      End If
    End If
    Dim i_empcode_rep As Integer = 0
    If colidx.TryGetValue("empcode_rep", i_empcode_rep) Then
      If reader.IsDBNull(i_empcode_rep) Then
        Me._empcode_rep = Nothing
      
      Else
      
          Me._empcode_rep =  reader.GetString(i_empcode_rep)

      End If
    End If
    Dim i_costprice_pu As Integer = 0
    If colidx.TryGetValue("costprice_pu", i_costprice_pu) Then
      If reader.IsDBNull(i_costprice_pu) Then
        Me._costprice_pu = Nothing
      
      Else
      
          Me._costprice_pu =  reader.GetDecimal(i_costprice_pu)

      End If
    End If
    Dim i_qty_pu As Integer = 0
    If colidx.TryGetValue("qty_pu", i_qty_pu) Then
      If reader.IsDBNull(i_qty_pu) Then
        Me._qty_pu = Nothing
      
      Else
      
          Me._qty_pu =  reader.GetDecimal(i_qty_pu)

      End If
    End If
    Dim i_detailno As Integer = 0
    If colidx.TryGetValue("detailno", i_detailno) Then
      If reader.IsDBNull(i_detailno) Then
        Me._detailno = Nothing
      
      Else
      
          Me._detailno =  reader.GetInt32(i_detailno)

      End If
    End If
    Dim i_vatamount As Integer = 0
    If colidx.TryGetValue("vatamount", i_vatamount) Then
      If reader.IsDBNull(i_vatamount) Then
        Me._vatamount = Nothing
      
      Else
      
          Me._vatamount =  reader.GetDecimal(i_vatamount)

      End If
    End If
    Dim i_supplier_grv_name As Integer = 0
    If colidx.TryGetValue("supplier_grv_name", i_supplier_grv_name) Then
      If reader.IsDBNull(i_supplier_grv_name) Then
        ' On every row whose MODULE is not 'GRV' the conditional join leaves this column NULL, so
        ' this branch runs and the field becomes Nothing.
        Me._supplier_grv_name = Nothing
      
      Else
      
          Me._supplier_grv_name =  reader.GetString(i_supplier_grv_name)

      End If
    End If
    Dim i_supplier_grv_code As Integer = 0
    If colidx.TryGetValue("supplier_grv_code", i_supplier_grv_code) Then
      If reader.IsDBNull(i_supplier_grv_code) Then
        Me._supplier_grv_code = Nothing
      
      Else
      
          Me._supplier_grv_code =  reader.GetString(i_supplier_grv_code)

      End If
    End If
    Dim i_supplier_rts_name As Integer = 0
    If colidx.TryGetValue("supplier_rts_name", i_supplier_rts_name) Then
      If reader.IsDBNull(i_supplier_rts_name) Then
        ' Mirrors the GRV supplier columns for 'RTS' rows. Any other module reaches this branch
        ' and stores Nothing.
        Me._supplier_rts_name = Nothing
      
      Else
      
          Me._supplier_rts_name =  reader.GetString(i_supplier_rts_name)

      End If
    End If
    Dim i_supplier_rts_code As Integer = 0
    If colidx.TryGetValue("supplier_rts_code", i_supplier_rts_code) Then
      If reader.IsDBNull(i_supplier_rts_code) Then
        Me._supplier_rts_code = Nothing
      
      Else
      
          Me._supplier_rts_code =  reader.GetString(i_supplier_rts_code)

      End If
    End If
    Dim i_supplier_docno As Integer = 0
    If colidx.TryGetValue("supplier_docno", i_supplier_docno) Then
      If reader.IsDBNull(i_supplier_docno) Then
        Me._supplier_docno = Nothing
      
      Else
      
          Me._supplier_docno =  reader.GetString(i_supplier_docno)

      End If
    End If
    Dim i_purchase_orderno As Integer = 0
    If colidx.TryGetValue("purchase_orderno", i_purchase_orderno) Then
      If reader.IsDBNull(i_purchase_orderno) Then
        Me._purchase_orderno = Nothing
      
      Else
      
          Me._purchase_orderno =  reader.GetInt32(i_purchase_orderno)

      End If
    End If
    Dim i_grn_note As Integer = 0
    If colidx.TryGetValue("grn_note", i_grn_note) Then
      If reader.IsDBNull(i_grn_note) Then
        Me._grn_note = Nothing
      
      Else
      
          Me._grn_note =  reader.GetString(i_grn_note)

      End If
    End If
    Dim i_warehouse As Integer = 0
    If colidx.TryGetValue("warehouse", i_warehouse) Then
      If reader.IsDBNull(i_warehouse) Then
        Me._warehouse = Nothing
      
      Else
      
          Me._warehouse =  reader.GetString(i_warehouse)

      End If
    End If
    Dim i_supplier_stock_name As Integer = 0
    If colidx.TryGetValue("supplier_stock_name", i_supplier_stock_name) Then
      If reader.IsDBNull(i_supplier_stock_name) Then
        Me._supplier_stock_name = Nothing
      
      Else
      
          Me._supplier_stock_name =  reader.GetString(i_supplier_stock_name)

      End If
    End If
    Dim i_supplier_stock_code As Integer = 0
    If colidx.TryGetValue("supplier_stock_code", i_supplier_stock_code) Then
      If reader.IsDBNull(i_supplier_stock_code) Then
        Me._supplier_stock_code = Nothing
      
      Else
      
          Me._supplier_stock_code =  reader.GetString(i_supplier_stock_code)

      End If
    End If
    Dim i_momentary_onhand As Integer = 0
    If colidx.TryGetValue("momentary_onhand", i_momentary_onhand) Then
      If reader.IsDBNull(i_momentary_onhand) Then
        ' The select's constant 0 is never NULL, so from that query this branch does not run and
        ' GetDecimal stores 0.
        Me._momentary_onhand = Nothing
      
      Else
      
          Me._momentary_onhand =  reader.GetDecimal(i_momentary_onhand)

      End If
    End If
    Dim i_momentary_avgcost As Integer = 0
    If colidx.TryGetValue("momentary_avgcost", i_momentary_avgcost) Then
      If reader.IsDBNull(i_momentary_avgcost) Then
        Me._momentary_avgcost = Nothing
      
      Else
      
          Me._momentary_avgcost =  reader.GetDecimal(i_momentary_avgcost)

      End If
    End If
    Dim i_costprice_ext As Integer = 0
    If colidx.TryGetValue("costprice_ext", i_costprice_ext) Then
      If reader.IsDBNull(i_costprice_ext) Then
        Me._costprice_ext = Nothing
      
      Else
      
          Me._costprice_ext =  reader.GetDecimal(i_costprice_ext)

      End If
    End If
    Dim i_stockgroup_display_text As Integer = 0
    If colidx.TryGetValue("stockgroup_display_text", i_stockgroup_display_text) Then
      If reader.IsDBNull(i_stockgroup_display_text) Then
        Me._stockgroup_display_text = Nothing
      
      Else
      
          Me._stockgroup_display_text =  reader.GetString(i_stockgroup_display_text)

      End If
    End If
    Dim i_lotno As Integer = 0
    If colidx.TryGetValue("lotno", i_lotno) Then
      If reader.IsDBNull(i_lotno) Then
        Me._lotno = Nothing
      
      Else
      
          Me._lotno =  reader.GetInt32(i_lotno)

      End If
    End If
    Dim i_lot_reference As Integer = 0
    If colidx.TryGetValue("lot_reference", i_lot_reference) Then
      If reader.IsDBNull(i_lot_reference) Then
        Me._lot_reference = Nothing
      
      Else
      
          Me._lot_reference =  reader.GetString(i_lot_reference)

      End If
    End If
    Dim i_warehouseno As Integer = 0
    If colidx.TryGetValue("warehouseno", i_warehouseno) Then
      If reader.IsDBNull(i_warehouseno) Then
        Me._warehouseno = Nothing
      
      Else
      
          Me._warehouseno =  reader.GetInt32(i_warehouseno)

      End If
    End If
    Dim i_serviceitem As Integer = 0
    If colidx.TryGetValue("serviceitem", i_serviceitem) Then
      If reader.IsDBNull(i_serviceitem) Then
        Me._serviceitem = False
      
      Else
      
          Me._serviceitem =  reader.GetBoolean(i_serviceitem)

      End If
    End If
    Dim i_nsiitem As Integer = 0
    If colidx.TryGetValue("nsiitem", i_nsiitem) Then
      If reader.IsDBNull(i_nsiitem) Then
        Me._nsiitem = False
      
      Else
      
          Me._nsiitem =  reader.GetBoolean(i_nsiitem)

      End If
    End If
    Dim i_stock_status_description As Integer = 0
    If colidx.TryGetValue("stock_status_description", i_stock_status_description) Then
      If reader.IsDBNull(i_stock_status_description) Then
        Me._stock_status_description = Nothing
      
      Else
      
          Me._stock_status_description =  reader.GetString(i_stock_status_description)

      End If
    End If
    Dim i_bin_description As Integer = 0
    If colidx.TryGetValue("bin_description", i_bin_description) Then
      If reader.IsDBNull(i_bin_description) Then
        Me._bin_description = Nothing
      
      Else
      
          Me._bin_description =  reader.GetString(i_bin_description)

      End If
    End If
    Dim i_stockgroup_glaccount As Integer = 0
    If colidx.TryGetValue("stockgroup_glaccount", i_stockgroup_glaccount) Then
      ' NULL here can mean a missing item, a missing group or a missing account row. The loaded
      ' value does not show which link of the chain failed.
      If reader.IsDBNull(i_stockgroup_glaccount) Then
        Me._stockgroup_glaccount = Nothing
      
      Else
      
          Me._stockgroup_glaccount =  reader.GetString(i_stockgroup_glaccount)

      End If
    End If
    Dim i_brand_name As Integer = 0
    ' The select does not alias this column, so this key is found only when the reader's column
    ' name matches brand_name under colidx's comparer.
    If colidx.TryGetValue("brand_name", i_brand_name) Then
      If reader.IsDBNull(i_brand_name) Then
        Me._brand_name = Nothing
      
      Else
      
          Me._brand_name =  reader.GetString(i_brand_name)

      End If
    End If
  End Sub

  ''' <summary>
  ''' The SQL text is built again on every read of this property.
  ''' </summary>
  <IgnoreDataMember>
  Public Overrides ReadOnly Property __SQL_Select_All As String
    Get
      ' An empty XNamespace gives the element a name with no namespace. Only the element's text
      ' content is used.
      Dim ns As XNamespace = ""
      ' Wrapping the text in an XCData node lets it hold quotes, line breaks and characters such
      ' as < without escaping. The element serves only as a container for that text.
      Dim x As XElement = new XElement(ns + "sql")

      ' Every table after STDETAIL is joined with LEFT JOIN, so each STDETAIL row appears even
      ' when its item, unit, employee, supplier, warehouse, lot, group, status, bin or account row
      ' is missing. The columns taken from a missing table come back NULL. The GRV and RTS joins
      ' both key on DOCREFNO and also test MODULE, so a document number is matched only against
      ' the table of its own module. Supplier, document and note columns from ST_GOODS_RECEIVING
      ' stay NULL unless MODULE is 'GRV'. Those from ST_RETURN_TO_SUPPLIER stay NULL unless MODULE
      ' is 'RTS'. The aliases after AS must equal the names _FromSQLReader looks up in colidx. A
      ' column under any other name is never read into a field.
      x.Add(New XCData("SELECT
  STMASTER.DESCRIPTION1 AS stdescr1,
  STDETAIL.STDATE,
  STDETAIL.AUDITNO,
  STDETAIL.DOCREFNO,
  STDETAIL.MODULE as module_,
  STDETAIL.QTY,
  STDETAIL.COSTPRICE,
  STDETAIL.DEBIT,
  STDETAIL.CREDIT,
  STDETAIL.DBCRNO,
  STDETAIL.VATNO,
  STDETAIL.DESCRIPTION,
  STDETAIL.REFERENCE,
  STDETAIL.NOTA,
  STDETAIL.EDITDATE,
  STDETAIL.is_consignment as is_consignment_entry,    
  STMASTER.IS_CONSIGNMENT as is_consignment_item,
  STMASTER.STCODE,
  STMASTER.STOCKNO,
  STOCK_UNIT_PRICE.UNIT_NAME,
  emp_edit.EMPCODE as empcode_edit,
  emp_rep.EMPCODE as empcode_rep,
  cast(STDETAIL.COSTPRICE as double precision) / cast(STOCK_UNIT_PRICE.unit_quantity as double precision) as costprice_pu,
  cast(STDETAIL.QTY as double precision) * cast(STOCK_UNIT_PRICE.unit_quantity as double precision) as qty_pu,
  STDETAIL.DETAILNO,
  stdetail.vatamount,
  supplier_grv.NAMETRADING as supplier_grv_name,
  supplier_grv.CRCODE as supplier_grv_code,  
  supplier_rts.NAMETRADING as supplier_rts_name,
  supplier_rts.CRCODE as supplier_rts_code,  
  ST_GOODS_RECEIVING.SUPPLIER_DOCNO as supplier_docno,
  ST_GOODS_RECEIVING.ORDERNO as purchase_orderno,
  ST_GOODS_RECEIVING.NOTE as grn_note,
  STOCK_WAREHOUSE1.NAME as warehouse,
  supplier_stock.NAMETRADING as supplier_stock_name,
  supplier_stock.CRCODE as supplier_stock_code,
  cast(0 as decimal(18,2)) as momentary_onhand,
  cast(0 as decimal(18,2)) as momentary_avgcost,
  STDETAIL.COSTPRICE * STDETAIL.QTY as costprice_ext,
  STGROUPS.DISPLAY_TEXT as stockgroup_display_text,
  STDETAIL.LOTNO,
  STOCK_LOT.LOT_REFERENCE,
  STDETAIL.WAREHOUSENO,
  STMASTER.SERVICEITEM,
  STMASTER.NSIITEM,
  STOCK_STATUS.NAME as stock_status_description,
  STBINLOCATIONS.DESCRIPTION as bin_description,
  stockgroup_glaccount.C_PATH as stockgroup_glaccount,
  STMASTER.BRAND_NAME  
FROM
  STDETAIL
  LEFT JOIN STMASTER ON STDETAIL.STOCKNO = STMASTER.STOCKNO
  LEFT JOIN STOCK_UNIT_PRICE ON STDETAIL.UNITNO = STOCK_UNIT_PRICE.PRICENO  
  LEFT JOIN EMPLOYEES emp_rep ON STDETAIL.REPNO = emp_rep.EMPNO
  LEFT JOIN EMPLOYEES emp_edit ON STDETAIL.USEREDIT = emp_edit.EMPNO
  LEFT JOIN STOCK_WAREHOUSE STOCK_WAREHOUSE1 ON STDETAIL.WAREHOUSENO = STOCK_WAREHOUSE1.WAREHOUSENO
  LEFT JOIN ST_GOODS_RECEIVING ON STDETAIL.DOCREFNO = ST_GOODS_RECEIVING.GRVNO and STDETAIL.MODULE = 'GRV'    
  LEFT JOIN CRMASTER as supplier_grv ON ST_GOODS_RECEIVING.SUPPLIERNO = supplier_grv.CREDITORNO 
  LEFT JOIN CRMASTER as supplier_stock ON STMASTER.SUPPLIERNO = supplier_stock.CREDITORNO
  LEFT JOIN STGROUPS ON STMASTER.GROUPNO = STGROUPS.GROUPNO
  LEFT JOIN ST_RETURN_TO_SUPPLIER ON STDETAIL.DOCREFNO = ST_RETURN_TO_SUPPLIER.rtsno and STDETAIL.MODULE = 'RTS'
  LEFT JOIN CRMASTER as supplier_rts ON ST_RETURN_TO_SUPPLIER.SUPPLIERNO = supplier_rts.CREDITORNO
  left join STOCK_LOT on STOCK_LOT.LOTNO = STDETAIL.LOTNO                
  left join STOCK_STATUS on (STMASTER.STATUSNO = STOCK_STATUS.STOCKSTATUSNO)
  left join STBINLOCATIONS on (STMASTER.BIN = STBINLOCATIONS.GROUPNO)
  left join GLACCOUNT as stockgroup_glaccount on (STGROUPS.ACCOUNTNO_STOCK = stockgroup_glaccount.ACCOUNTNO)
  "))

      ' Value returns the CDATA text unchanged, so the result is the SQL exactly as passed to
      ' XCData, line breaks included.
      return x.Value
    End Get
  End Property

  ''' <summary>
  ''' IgnoreDataMember keeps the count text out of serialized records, as it does for the select
  ''' text.
  ''' </summary>
  <IgnoreDataMember>
  Public Overrides ReadOnly Property __SQL_Count_All As String
    Get
      ' Built the same way as __SQL_Select_All, from an XCData node whose text is returned, and
      ' rebuilt on every read.
      Dim ns As XNamespace = ""
      Dim x As XElement = new XElement(ns + "sql")

      ' Counts every STDETAIL row with no join and no filter. It equals the row count of
      ' __SQL_Select_All only while each LEFT JOIN matches at most one row per STDETAIL row. A
      ' join that matched two rows would return that movement twice in the select but once here.
      x.Add(New XCData("select count(*) from stdetail"))
      
      ' The text is returned as given, with no trailing semicolon, in the same form as the select
      ' text, and it takes no filter that a caller could combine with the select's joins.
      return x.Value
    End Get
  End Property

End Class

End Namespace
