' Holds one row of a stock-by-warehouse report and supplies the SQL that produces those rows. Rows
' come in through _FromSQLReader, which reads an IDataReader using a map from column key to
' ordinal, or through _FromDictionary. Both loaders write the private fields directly and turn a
' NULL into Nothing, 0 or False depending on the field's type. _ToDictionary writes every field
' back out under the same lowercase keys that _Fields lists. The public properties wrap those
' fields and call the inherited PropertyHasChanged only when a setter sees a different value.
' __SQL_Select_All builds the rows, and __SQL_Count_All wraps that same select to count them.
Imports System.Collections.Generic
Imports System.Data
Imports System.Runtime.Serialization
Imports BackendServiceClient
Namespace Queries
''' <summary>
''' Report record for stock levels per warehouse, filled from __SQL_Select_All. It names no table
''' and no primary key.
''' </summary>
Public Class stock_warehouse_levels
    Inherits DDBaseGeneric(Of stock_warehouse_levels)

#Region "Private Fields"
    ''' <summary>
    ''' The loaders below assign these fields directly. Filling a row from a reader or a dictionary
    ''' therefore raises no PropertyHasChanged calls; only the property setters do.
    ''' </summary>
    Private mstockno As Nullable(Of Int32)
    ''' <summary>
    ''' The string fields start as Nothing on a new instance, the same value the loaders give a NULL
    ''' column. A record that was never loaded and a loaded row with NULL text therefore look alike.
    ''' </summary>
    Private mstcode As String
    Private mdescription1 As String
    ''' <summary>
    ''' Defaults to False, the value both loaders give a NULL. A freshly created record therefore
    ''' reads as an inactive item until it is loaded.
    ''' </summary>
    Private misactive As Boolean
    ''' <summary>
    ''' In rows from __SQL_Select_All this always has a value, because the inner join on
    ''' STOCK_UNIT_PRICE needs a PRICENO equal to the level record's UNITNO.
    ''' </summary>
    Private munitno As Nullable(Of Int32)
    Private munit_name As String
    ''' <summary>
    ''' The Decimal fields start at 0, so an unloaded record shows zero quantities and values rather
    ''' than anything that marks it as empty.
    ''' </summary>
    Private munit_quantity As Decimal
    Private mwarehouse_name As String
    Private mquantity_on_hand As Decimal
    Private mquantity_reserved As Decimal
    Private mquantity_available As Decimal
    Private mquantity_confirmed_demand As Decimal
    Private mc_mod_wlevel As Nullable(Of DateTime)
    ''' <summary>
    ''' Taken from the level row. The join condition makes it equal to STOCK_WAREHOUSE.WAREHOUSENO,
    ''' the value that also picks this row's incoming transfer total.
    ''' </summary>
    Private mwarehouseno As Nullable(Of Int32)
    Private msales_avg As Decimal
    Private munitvalue As Decimal
    Private mstockvalue As Decimal
    Private mgroupdisplay As String
    Private mrootgroupdisplay As String
    Private msupplier_nametrading As String
    ''' <summary>
    ''' Identifies the level record behind this row. Two rows for one stock item that come from
    ''' different warehouses differ here even though stockno is the same.
    ''' </summary>
    Private mwarehouselevelno As Nullable(Of Int32)
    Private mbin_location As String
    ''' <summary>
    ''' This field and the four price and cost fields after it are never filled with anything but 0
    ''' by the query. Only a dictionary load or a setter can give them another value.
    ''' </summary>
    Private msales_daterange As Decimal
    Private munitprice_incl_avg As Decimal
    Private munitprice_incl_min As Decimal
    Private mcostprice_avg As Decimal
    Private mcostprice_min As Decimal
    Private mincoming_qty As Decimal
    Private mwarehouse_is_active As Boolean
    Private mavgcostext As Decimal
    Private mstatus As String
#End Region

    ''' <summary>
    ''' Returns a constant string. It is kept out of the data contract, so it is not serialized with
    ''' each row.
    ''' </summary>
    <IgnoreDataMember()> _
    Public ReadOnly Property __qhash As String
        Get
            ' The text is fixed in code. No field, SQL text or instance state affects it, so every
            ' record of this class returns the same string.
            Return "c22f6ae9b3839d4bc589834c164e9a01a02ce0cc"
        End Get
    End Property

#Region "Public Properties"

    ''' <summary>
    ''' Nothing means there is no backing table for this record.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' The setter discards any value assigned, so the getter always returns Nothing.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property
    ''' <summary>
    ''' An empty string, whereas __table and __primarykey return Nothing.
    ''' </summary>
    <IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' The nullable setters raise PropertyHasChanged only on a real change. Nothing over Nothing,
    ''' or an equal value, is ignored. Nothing over a value, or a value over Nothing, counts as a
    ''' change. unitno, c_mod_wlevel, warehouseno and warehouselevelno follow the same rule.
    ''' </summary>
    <DataMember()>
    Public Overridable Property stockno As Nullable(Of Int32)
        Get
            Return mstockno
        End Get
        Set(ByVal value As Nullable(Of Int32))
            ' propertyChanged starts False. Every path below that finds no difference therefore
            ' leaves both the field and any listeners untouched.
            Dim propertyChanged As Boolean = False
            ' A Nothing value is judged only by whether the field holds a value. Nothing over 5
            ' sets the flag, while Nothing over Nothing does not.
            If Not value.HasValue Then
                If mstockno.HasValue = True Then
                    propertyChanged = True
                End If
            Else
                ' Nullable Equals compares the wrapped values. When mstockno is Nothing, any value
                ' that has a value counts as a change.
                If Not value.Equals(mstockno) Then
                    propertyChanged = True
                End If

            End If
            If propertyChanged Then
                ' The field is written before PropertyHasChanged is called. Anything that call
                ' runs which reads stockno already sees the new value.
                mstockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The string setters compare with String.Equals, which is ordinal and case-sensitive. Changing
    ''' "abc" to "ABC", or adding a trailing space, raises PropertyHasChanged. Nothing and an empty
    ''' string also count as different. Every string property in this class uses the same test.
    ''' </summary>
    <DataMember()>
    Public Overridable Property stcode As String
        Get
            Return mstcode
        End Get
        Set(ByVal value As String)
            Dim propertyChanged As Boolean = False
            If value Is Nothing Then
                If mstcode IsNot Nothing Then
                    propertyChanged = True
                End If
            Else
                ' value is known not to be Nothing here, so calling Equals on it cannot throw. For
                ' example, "A1" over a Nothing field makes Equals return False, which counts as a
                ' change.
                If Not value.Equals(mstcode) Then
                    propertyChanged = True
                End If
            End If
            If propertyChanged Then
                mstcode = value
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read from STMASTER.DESCRIPTION1 and passed through with no trimming or conversion.
    ''' </summary>
    <DataMember()>
    Public Overridable Property description1 As String
        Get
            Return mdescription1
        End Get
        Set(ByVal value As String)
            Dim propertyChanged As Boolean = False
            If value Is Nothing Then
                If mdescription1 IsNot Nothing Then
                    propertyChanged = True
                End If
            Else
                If Not value.Equals(mdescription1) Then
                    propertyChanged = True
                End If
            End If
            If propertyChanged Then
                mdescription1 = value
                PropertyHasChanged("description1")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Both loaders map a NULL to False. A NULL ISACTIVE can't be told apart from an inactive item.
    ''' </summary>
    <DataMember()>
    Public Overridable Property isactive As Boolean
        Get
            Return misactive
        End Get
        Set(ByVal value As Boolean)
            Dim propertyChanged As Boolean = False
            ' In VB, = binds tighter than Not, so Not negates the whole comparison. For example,
            ' True over False sets the flag, and True over True does not.
            If Not misactive = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                misactive = value
                PropertyHasChanged("isactive")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds STOCK_UNIT_PRICE.PRICENO, which the query aliases as unitno.
    ''' </summary>
    <DataMember()>
    Public Overridable Property unitno As Nullable(Of Int32)
        Get
            Return munitno
        End Get
        Set(ByVal value As Nullable(Of Int32))
            Dim propertyChanged As Boolean = False
            If Not value.HasValue Then
                If munitno.HasValue = True Then
                    propertyChanged = True
                End If
            Else
                If Not value.Equals(munitno) Then
                    propertyChanged = True
                End If

            End If
            If propertyChanged Then
                munitno = value
                PropertyHasChanged("unitno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read from STOCK_UNIT_PRICE.UNIT_NAME, on the unit row that the level record's UNITNO points
    ''' at, not on a unit chosen by the stock item itself.
    ''' </summary>
    <DataMember()>
    Public Overridable Property unit_name As String
        Get
            Return munit_name
        End Get
        Set(ByVal value As String)
            Dim propertyChanged As Boolean = False
            If value Is Nothing Then
                If munit_name IsNot Nothing Then
                    propertyChanged = True
                End If
            Else
                If Not value.Equals(munit_name) Then
                    propertyChanged = True
                End If
            End If
            If propertyChanged Then
                munit_name = value
                PropertyHasChanged("unit_name")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The Decimal setters compare by numeric value. Changing 1.0 to 1.00 raises no
    ''' PropertyHasChanged. Both loaders map NULL to 0, so a NULL column and a stored zero look the
    ''' same here.
    ''' </summary>
    <DataMember()>
    Public Overridable Property unit_quantity As Decimal
        Get
            Return munit_quantity
        End Get
        Set(ByVal value As Decimal)
            Dim propertyChanged As Boolean = False
            ' Because an equal value skips the assignment, the field keeps its old scale. Setting
            ' 1.00 over a stored 1.0 leaves 1.0 in the field and raises nothing.
            If Not munit_quantity = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                munit_quantity = value
                PropertyHasChanged("unit_quantity")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read from STOCK_WAREHOUSE.NAME. The inner join means every query row has a warehouse, but
    ''' the NAME column can still be NULL and load as Nothing.
    ''' </summary>
    <DataMember()>
    Public Overridable Property warehouse_name As String
        Get
            Return mwarehouse_name
        End Get
        Set(ByVal value As String)
            Dim propertyChanged As Boolean = False
            If value Is Nothing Then
                If mwarehouse_name IsNot Nothing Then
                    propertyChanged = True
                End If
            Else
                If Not value.Equals(mwarehouse_name) Then
                    propertyChanged = True
                End If
            End If
            If propertyChanged Then
                mwarehouse_name = value
                PropertyHasChanged("warehouse_name")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The query multiplies this column by unitvalue to produce stockvalue and avgcostext. Those
    ''' two follow a new quantity only when the row is read again, not when this setter runs.
    ''' </summary>
    <DataMember()>
    Public Overridable Property quantity_on_hand As Decimal
        Get
            Return mquantity_on_hand
        End Get
        Set(ByVal value As Decimal)
            Dim propertyChanged As Boolean = False
            If Not mquantity_on_hand = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                mquantity_on_hand = value
                PropertyHasChanged("quantity_on_hand")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read from STOCK_WAREHOUSE_LEVEL.QUANTITY_RESERVED. Setting it does not touch
    ''' quantity_available or any other field.
    ''' </summary>
    <DataMember()>
    Public Overridable Property quantity_reserved As Decimal
        Get
            Return mquantity_reserved
        End Get
        Set(ByVal value As Decimal)
            Dim propertyChanged As Boolean = False
            If Not mquantity_reserved = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                mquantity_reserved = value
                PropertyHasChanged("quantity_reserved")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read as stored in STOCK_WAREHOUSE_LEVEL. This class never derives it from quantity_on_hand
    ''' and quantity_reserved, so it does nothing to keep the three in agreement.
    ''' </summary>
    <DataMember()>
    Public Overridable Property quantity_available As Decimal
        Get
            Return mquantity_available
        End Get
        Set(ByVal value As Decimal)
            Dim propertyChanged As Boolean = False
            If Not mquantity_available = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                mquantity_available = value
                PropertyHasChanged("quantity_available")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read as stored in STOCK_WAREHOUSE_LEVEL.QUANTITY_CONFIRMED_DEMAND for this warehouse only,
    ''' not summed over the item's other warehouses.
    ''' </summary>
    <DataMember()>
    Public Overridable Property quantity_confirmed_demand As Decimal
        Get
            Return mquantity_confirmed_demand
        End Get
        Set(ByVal value As Decimal)
            Dim propertyChanged As Boolean = False
            If Not mquantity_confirmed_demand = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                mquantity_confirmed_demand = value
                PropertyHasChanged("quantity_confirmed_demand")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds STOCK_WAREHOUSE_LEVEL.C_MODIFIED, so it belongs to the level record, not to STMASTER.
    ''' </summary>
    <DataMember()>
    Public Overridable Property c_mod_wlevel As Nullable(Of DateTime)
        Get
            Return mc_mod_wlevel
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            Dim propertyChanged As Boolean = False
            If Not value.HasValue Then
                If mc_mod_wlevel.HasValue = True Then
                    propertyChanged = True
                End If
            Else
                ' DateTime equality compares ticks and ignores Kind. A value of 10:00 marked Utc
                ' set over 10:00 marked Local counts as equal and raises nothing.
                If Not value.Equals(mc_mod_wlevel) Then
                    propertyChanged = True
                End If

            End If
            If propertyChanged Then
                mc_mod_wlevel = value
                PropertyHasChanged("c_mod_wlevel")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting this leaves warehouse_name, warehouse_is_active and incoming_qty as they were
    ''' loaded. Those describe the warehouse the row was read for, not the new number.
    ''' </summary>
    <DataMember()>
    Public Overridable Property warehouseno As Nullable(Of Int32)
        Get
            Return mwarehouseno
        End Get
        Set(ByVal value As Nullable(Of Int32))
            Dim propertyChanged As Boolean = False
            If Not value.HasValue Then
                If mwarehouseno.HasValue = True Then
                    propertyChanged = True
                End If
            Else
                If Not value.Equals(mwarehouseno) Then
                    propertyChanged = True
                End If

            End If
            If propertyChanged Then
                mwarehouseno = value
                PropertyHasChanged("warehouseno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read from STOCK_WAREHOUSE_LEVEL.SALES_AVG for this warehouse. No averaging happens in this
    ''' class.
    ''' </summary>
    <DataMember()>
    Public Overridable Property sales_avg As Decimal
        Get
            Return msales_avg
        End Get
        Set(ByVal value As Decimal)
            Dim propertyChanged As Boolean = False
            If Not msales_avg = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                msales_avg = value
                PropertyHasChanged("sales_avg")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds STMASTER.AVECOPR as stored. stockvalue uses it cast to two decimals, and avgcostext
    ''' uses it as a double.
    ''' </summary>
    <DataMember()>
    Public Overridable Property unitvalue As Decimal
        Get
            Return munitvalue
        End Get
        Set(ByVal value As Decimal)
            Dim propertyChanged As Boolean = False
            If Not munitvalue = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                munitvalue = value
                PropertyHasChanged("unitvalue")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Computed in SQL from decimals cast to two places, so it can differ from avgcostext by a few
    ''' cents.
    ''' </summary>
    <DataMember()>
    Public Overridable Property stockvalue As Decimal
        Get
            ' For example, AVECOPR 2.50 and QUANTITY_ON_HAND 4 give 2.50 × 4.00 = 10.00. A NULL in
            ' either input makes the SQL value NULL, which the loaders then turn into 0.
            Return mstockvalue
        End Get
        Set(ByVal value As Decimal)
            Dim propertyChanged As Boolean = False
            If Not mstockvalue = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                mstockvalue = value
                PropertyHasChanged("stockvalue")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read from STGROUPS.DISPLAY_TEXT on the group whose GROUPNO equals STMASTER.GROUPNO. It is
    ''' Nothing when the item has no group or the number matches none.
    ''' </summary>
    <DataMember()>
    Public Overridable Property groupdisplay As String
        Get
            Return mgroupdisplay
        End Get
        Set(ByVal value As String)
            Dim propertyChanged As Boolean = False
            If value Is Nothing Then
                If mgroupdisplay IsNot Nothing Then
                    propertyChanged = True
                End If
            Else
                If Not value.Equals(mgroupdisplay) Then
                    propertyChanged = True
                End If
            End If
            If propertyChanged Then
                mgroupdisplay = value
                PropertyHasChanged("groupdisplay")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Comes from the same STGROUPS row as groupdisplay. When no group matches, both are Nothing
    ''' together.
    ''' </summary>
    <DataMember()>
    Public Overridable Property rootgroupdisplay As String
        Get
            Return mrootgroupdisplay
        End Get
        Set(ByVal value As String)
            Dim propertyChanged As Boolean = False
            If value Is Nothing Then
                If mrootgroupdisplay IsNot Nothing Then
                    propertyChanged = True
                End If
            Else
                If Not value.Equals(mrootgroupdisplay) Then
                    propertyChanged = True
                End If
            End If
            If propertyChanged Then
                mrootgroupdisplay = value
                PropertyHasChanged("rootgroupdisplay")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read from CRMASTER.NAMETRADING on the creditor whose CREDITORNO equals STMASTER.SUPPLIERNO.
    ''' It is Nothing when there is no supplier match.
    ''' </summary>
    <DataMember()>
    Public Overridable Property supplier_nametrading As String
        Get
            Return msupplier_nametrading
        End Get
        Set(ByVal value As String)
            Dim propertyChanged As Boolean = False
            If value Is Nothing Then
                If msupplier_nametrading IsNot Nothing Then
                    propertyChanged = True
                End If
            Else
                If Not value.Equals(msupplier_nametrading) Then
                    propertyChanged = True
                End If
            End If
            If propertyChanged Then
                msupplier_nametrading = value
                PropertyHasChanged("supplier_nametrading")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting this does not move the record to another level row. The quantities keep the values
    ''' read with the original level record.
    ''' </summary>
    <DataMember()>
    Public Overridable Property warehouselevelno As Nullable(Of Int32)
        Get
            Return mwarehouselevelno
        End Get
        Set(ByVal value As Nullable(Of Int32))
            Dim propertyChanged As Boolean = False
            If Not value.HasValue Then
                If mwarehouselevelno.HasValue = True Then
                    propertyChanged = True
                End If
            Else
                If Not value.Equals(mwarehouselevelno) Then
                    propertyChanged = True
                End If

            End If
            If propertyChanged Then
                mwarehouselevelno = value
                PropertyHasChanged("warehouselevelno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Looked up through STMASTER.BIN against STBINLOCATIONS.GROUPNO. Because the bin belongs to
    ''' the stock item, the same bin shows on each warehouse row of that item.
    ''' </summary>
    <DataMember()>
    Public Overridable Property bin_location As String
        Get
            Return mbin_location
        End Get
        Set(ByVal value As String)
            Dim propertyChanged As Boolean = False
            If value Is Nothing Then
                If mbin_location IsNot Nothing Then
                    propertyChanged = True
                End If
            Else
                If Not value.Equals(mbin_location) Then
                    propertyChanged = True
                End If
            End If
            If propertyChanged Then
                mbin_location = value
                PropertyHasChanged("bin_location")
            End If
        End Set
    End Property
    ''' <summary>
    ''' In rows from __SQL_Select_All this is always 0, since the query selects a literal 0 for it.
    ''' The same is true of the four price and cost averages and minimums below.
    ''' </summary>
    <DataMember()>
    Public Overridable Property sales_daterange As Decimal
        Get
            Return msales_daterange
        End Get
        Set(ByVal value As Decimal)
            Dim propertyChanged As Boolean = False
            If Not msales_daterange = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                msales_daterange = value
                PropertyHasChanged("sales_daterange")
            End If
        End Set
    End Property
    <DataMember()>
    Public Overridable Property unitprice_incl_avg As Decimal
        Get
            Return munitprice_incl_avg
        End Get
        Set(ByVal value As Decimal)
            Dim propertyChanged As Boolean = False
            If Not munitprice_incl_avg = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                munitprice_incl_avg = value
                PropertyHasChanged("unitprice_incl_avg")
            End If
        End Set
    End Property
    <DataMember()>
    Public Overridable Property unitprice_incl_min As Decimal
        Get
            Return munitprice_incl_min
        End Get
        Set(ByVal value As Decimal)
            Dim propertyChanged As Boolean = False
            If Not munitprice_incl_min = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                munitprice_incl_min = value
                PropertyHasChanged("unitprice_incl_min")
            End If
        End Set
    End Property
    <DataMember()>
    Public Overridable Property costprice_avg As Decimal
        Get
            Return mcostprice_avg
        End Get
        Set(ByVal value As Decimal)
            Dim propertyChanged As Boolean = False
            If Not mcostprice_avg = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                mcostprice_avg = value
                PropertyHasChanged("costprice_avg")
            End If
        End Set
    End Property
    <DataMember()>
    Public Overridable Property costprice_min As Decimal
        Get
            Return mcostprice_min
        End Get
        Set(ByVal value As Decimal)
            Dim propertyChanged As Boolean = False
            If Not mcostprice_min = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                mcostprice_min = value
                PropertyHasChanged("costprice_min")
            End If
        End Set
    End Property
    ''' <summary>
    ''' 0 when no sent, unreceived transfer goes to this warehouse for this item.
    ''' </summary>
    <DataMember()>
    Public Overridable Property incoming_qty As Decimal
        Get
            ' The query computes this with coalesce, so a warehouse with no open incoming transfer
            ' gets 0 from SQL itself, not from the loaders' NULL handling.
            Return mincoming_qty
        End Get
        Set(ByVal value As Decimal)
            Dim propertyChanged As Boolean = False
            If Not mincoming_qty = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                mincoming_qty = value
                PropertyHasChanged("incoming_qty")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Both loaders map a NULL STOCK_WAREHOUSE.IS_ACTIVE to False.
    ''' </summary>
    <DataMember()>
    Public Overridable Property warehouse_is_active As Boolean
        Get
            Return mwarehouse_is_active
        End Get
        Set(ByVal value As Boolean)
            Dim propertyChanged As Boolean = False
            If Not mwarehouse_is_active = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                mwarehouse_is_active = value
                PropertyHasChanged("warehouse_is_active")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Computed in SQL in double precision and rounded to two places, then read into Decimal.
    ''' </summary>
    <DataMember()>
    Public Overridable Property avgcostext As Decimal
        Get
            ' For example, AVECOPR 2.5 and on hand 4 give Round(10.0, 2) = 10.00. Because of the
            ' coalesce to 0, this SQL column itself is never NULL, unlike stockvalue.
            Return mavgcostext
        End Get
        Set(ByVal value As Decimal)
            Dim propertyChanged As Boolean = False
            If Not mavgcostext = value Then
                propertyChanged = True
            End If
            If propertyChanged Then
                mavgcostext = value
                PropertyHasChanged("avgcostext")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read from STOCK_STATUS.NAME on the status whose STOCKSTATUSNO equals STMASTER.STATUSNO. It
    ''' is Nothing when the item's status matches no row.
    ''' </summary>
    <DataMember()>
    Public Overridable Property status As String
        Get
            Return mstatus
        End Get
        Set(ByVal value As String)
            Dim propertyChanged As Boolean = False
            If value Is Nothing Then
                If mstatus IsNot Nothing Then
                    propertyChanged = True
                End If
            Else
                If Not value.Equals(mstatus) Then
                    propertyChanged = True
                End If
            End If
            If propertyChanged Then
                mstatus = value
                PropertyHasChanged("status")
            End If
        End Set
    End Property
#End Region

#Region "Internals"

    ''' <summary>
    ''' Maps each column key to its CLR type; the capacity of 31 equals the number of entries. A new
    ''' field must be added here, in _FromDictionary, _ToDictionary, _FromSQLReader and both SQL
    ''' statements.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim _FieldList As New Dictionary(Of String, Type)(31)
        ' The id columns are Nullable(Of Int32), so a NULL stays Nothing. The Decimal and Boolean
        ' entries have no such state, and their NULL becomes 0 or False in the loaders.
        _FieldList("stockno") = GetType(Nullable(Of Int32))
        _FieldList("stcode") = GetType(String)
        _FieldList("description1") = GetType(String)
        _FieldList("isactive") = GetType(Boolean)
        _FieldList("unitno") = GetType(Nullable(Of Int32))
        _FieldList("unit_name") = GetType(String)
        _FieldList("unit_quantity") = GetType(Decimal)
        _FieldList("warehouse_name") = GetType(String)
        _FieldList("quantity_on_hand") = GetType(Decimal)
        _FieldList("quantity_reserved") = GetType(Decimal)
        _FieldList("quantity_available") = GetType(Decimal)
        _FieldList("quantity_confirmed_demand") = GetType(Decimal)
        ' This is the only date entry. Its type matches the Nullable(Of DateTime) field and the
        ' GetDateTime call in _FromSQLReader.
        _FieldList("c_mod_wlevel") = GetType(Nullable(Of DateTime))
        _FieldList("warehouseno") = GetType(Nullable(Of Int32))
        _FieldList("sales_avg") = GetType(Decimal)
        _FieldList("unitvalue") = GetType(Decimal)
        _FieldList("stockvalue") = GetType(Decimal)
        _FieldList("groupdisplay") = GetType(String)
        _FieldList("rootgroupdisplay") = GetType(String)
        _FieldList("supplier_nametrading") = GetType(String)
        _FieldList("warehouselevelno") = GetType(Nullable(Of Int32))
        _FieldList("bin_location") = GetType(String)
        _FieldList("sales_daterange") = GetType(Decimal)
        _FieldList("unitprice_incl_avg") = GetType(Decimal)
        _FieldList("unitprice_incl_min") = GetType(Decimal)
        _FieldList("costprice_avg") = GetType(Decimal)
        _FieldList("costprice_min") = GetType(Decimal)
        _FieldList("incoming_qty") = GetType(Decimal)
        _FieldList("warehouse_is_active") = GetType(Boolean)
        _FieldList("avgcostext") = GetType(Decimal)
        _FieldList("status") = GetType(String)
        ' Each call builds a new dictionary, so a caller that changes the returned map affects no
        ' later call.
        Return _FieldList
    End Function

    ''' <summary>
    ''' Only keys present in dict are applied. An absent key leaves that field's current value
    ''' untouched, so a partial dictionary updates part of the row. DBNull becomes Nothing for
    ''' nullable and string fields, 0 for Decimal fields and False for Boolean fields. Because the
    ''' fields are set directly, no change notifications are raised.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' dict must not be Nothing. The first TryGetValue would otherwise throw
        ' NullReferenceException before any field is set.
        Dim val As Object = Nothing
        ' Keys are looked up exactly as written, in lowercase. Unless dict was created with a
        ' case-insensitive comparer, a key spelled "StockNo" is ignored and the field keeps its
        ' value.
        If dict.TryGetValue("stockno", val) Then
            ' DBNull.Value is the single DBNull instance, so the Is reference test catches every
            ' DBNull stored in the dictionary.
            If val Is DBNull.Value Then
                mstockno = Nothing
            Else
                ' CType converts the stored object to the field's type. A value that can't be
                ' converted throws InvalidCastException and leaves the fields after this one
                ' unassigned.
                mstockno = CType(val, Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("stcode", val) Then
            If val Is DBNull.Value Then
                mstcode = Nothing
            Else
                ' A String value is used as it is. CType also turns other values into text, so a
                ' boxed number 5 is stored as "5".
                mstcode = CType(val, String)
            End If
        End If
        If dict.TryGetValue("description1", val) Then
            If val Is DBNull.Value Then
                mdescription1 = Nothing
            Else
                mdescription1 = CType(val, String)
            End If
        End If
        If dict.TryGetValue("isactive", val) Then
            If val Is DBNull.Value Then
                misactive = False
            Else
                ' Through VB conversion rules, CType to Boolean also accepts numbers. A nonzero
                ' number gives True, and 0 gives False.
                misactive = CType(val, Boolean)
            End If
        End If
        If dict.TryGetValue("unitno", val) Then
            If val Is DBNull.Value Then
                munitno = Nothing
            Else
                munitno = CType(val, Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("unit_name", val) Then
            If val Is DBNull.Value Then
                munit_name = Nothing
            Else
                munit_name = CType(val, String)
            End If
        End If
        If dict.TryGetValue("unit_quantity", val) Then
            If val Is DBNull.Value Then
                ' CType(Nothing, Decimal) is 0, the same value as a stored zero.
                munit_quantity = CType(Nothing, Decimal)
            Else
                ' A key that holds Nothing rather than DBNull also ends as 0 here, because CType
                ' of Nothing to Decimal is 0.
                munit_quantity = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("warehouse_name", val) Then
            If val Is DBNull.Value Then
                mwarehouse_name = Nothing
            Else
                mwarehouse_name = CType(val, String)
            End If
        End If
        If dict.TryGetValue("quantity_on_hand", val) Then
            If val Is DBNull.Value Then
                mquantity_on_hand = CType(Nothing, Decimal)
            Else
                mquantity_on_hand = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("quantity_reserved", val) Then
            If val Is DBNull.Value Then
                mquantity_reserved = CType(Nothing, Decimal)
            Else
                mquantity_reserved = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("quantity_available", val) Then
            If val Is DBNull.Value Then
                mquantity_available = CType(Nothing, Decimal)
            Else
                mquantity_available = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("quantity_confirmed_demand", val) Then
            If val Is DBNull.Value Then
                mquantity_confirmed_demand = CType(Nothing, Decimal)
            Else
                mquantity_confirmed_demand = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("c_mod_wlevel", val) Then
            If val Is DBNull.Value Then
                mc_mod_wlevel = Nothing
            Else
                ' A key holding Nothing instead of DBNull also gives Nothing here, because CType
                ' of Nothing to a nullable type has no value.
                mc_mod_wlevel = CType(val, Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("warehouseno", val) Then
            If val Is DBNull.Value Then
                mwarehouseno = Nothing
            Else
                mwarehouseno = CType(val, Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("sales_avg", val) Then
            If val Is DBNull.Value Then
                msales_avg = CType(Nothing, Decimal)
            Else
                msales_avg = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("unitvalue", val) Then
            If val Is DBNull.Value Then
                munitvalue = CType(Nothing, Decimal)
            Else
                munitvalue = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("stockvalue", val) Then
            If val Is DBNull.Value Then
                mstockvalue = CType(Nothing, Decimal)
            Else
                mstockvalue = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("groupdisplay", val) Then
            If val Is DBNull.Value Then
                mgroupdisplay = Nothing
            Else
                mgroupdisplay = CType(val, String)
            End If
        End If
        If dict.TryGetValue("rootgroupdisplay", val) Then
            If val Is DBNull.Value Then
                mrootgroupdisplay = Nothing
            Else
                mrootgroupdisplay = CType(val, String)
            End If
        End If
        If dict.TryGetValue("supplier_nametrading", val) Then
            If val Is DBNull.Value Then
                msupplier_nametrading = Nothing
            Else
                msupplier_nametrading = CType(val, String)
            End If
        End If
        If dict.TryGetValue("warehouselevelno", val) Then
            If val Is DBNull.Value Then
                mwarehouselevelno = Nothing
            Else
                mwarehouselevelno = CType(val, Nullable(Of Int32))
            End If
        End If
        If dict.TryGetValue("bin_location", val) Then
            If val Is DBNull.Value Then
                mbin_location = Nothing
            Else
                mbin_location = CType(val, String)
            End If
        End If
        If dict.TryGetValue("sales_daterange", val) Then
            If val Is DBNull.Value Then
                msales_daterange = CType(Nothing, Decimal)
            Else
                msales_daterange = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("unitprice_incl_avg", val) Then
            If val Is DBNull.Value Then
                munitprice_incl_avg = CType(Nothing, Decimal)
            Else
                munitprice_incl_avg = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("unitprice_incl_min", val) Then
            If val Is DBNull.Value Then
                munitprice_incl_min = CType(Nothing, Decimal)
            Else
                munitprice_incl_min = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("costprice_avg", val) Then
            If val Is DBNull.Value Then
                mcostprice_avg = CType(Nothing, Decimal)
            Else
                mcostprice_avg = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("costprice_min", val) Then
            If val Is DBNull.Value Then
                mcostprice_min = CType(Nothing, Decimal)
            Else
                mcostprice_min = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("incoming_qty", val) Then
            If val Is DBNull.Value Then
                mincoming_qty = CType(Nothing, Decimal)
            Else
                mincoming_qty = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("warehouse_is_active", val) Then
            If val Is DBNull.Value Then
                ' Here a NULL warehouse flag becomes False, the same value an inactive warehouse
                ' gives.
                mwarehouse_is_active = False
            Else
                mwarehouse_is_active = CType(val, Boolean)
            End If
        End If
        If dict.TryGetValue("avgcostext", val) Then
            If val Is DBNull.Value Then
                mavgcostext = CType(Nothing, Decimal)
            Else
                mavgcostext = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("status", val) Then
            If val Is DBNull.Value Then
                mstatus = Nothing
            Else
                mstatus = CType(val, String)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Always writes all 31 keys. Nullable and string fields go out as Nothing, not DBNull, and
    ''' _FromDictionary reads Nothing back as Nothing, so a round trip keeps them empty. Decimal and
    ''' Boolean fields always go out as plain values. A NULL that was read as 0 or False comes back
    ''' as 0 or False, not as NULL.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Each call builds a new dictionary sized for all 31 keys. Writing into it afterwards does
        ' not change this record's fields.
        Dim dict As New Dictionary(Of String, Object)(31)
        ' Boxing a Nullable(Of Int32) stores either Nothing or a boxed Int32, never a boxed
        ' Nullable. A reader of the dictionary therefore tests for Nothing, not for HasValue.
        dict("stockno") = mstockno
        dict("stcode") = mstcode
        dict("description1") = mdescription1
        dict("isactive") = misactive
        dict("unitno") = munitno
        dict("unit_name") = munit_name
        ' A Decimal is boxed with its scale, so 1.50 goes out as 1.50, and _FromDictionary reads
        ' back the same value and scale.
        dict("unit_quantity") = munit_quantity
        dict("warehouse_name") = mwarehouse_name
        dict("quantity_on_hand") = mquantity_on_hand
        dict("quantity_reserved") = mquantity_reserved
        dict("quantity_available") = mquantity_available
        dict("quantity_confirmed_demand") = mquantity_confirmed_demand
        dict("c_mod_wlevel") = mc_mod_wlevel
        dict("warehouseno") = mwarehouseno
        dict("sales_avg") = msales_avg
        dict("unitvalue") = munitvalue
        dict("stockvalue") = mstockvalue
        dict("groupdisplay") = mgroupdisplay
        dict("rootgroupdisplay") = mrootgroupdisplay
        dict("supplier_nametrading") = msupplier_nametrading
        dict("warehouselevelno") = mwarehouselevelno
        dict("bin_location") = mbin_location
        dict("sales_daterange") = msales_daterange
        dict("unitprice_incl_avg") = munitprice_incl_avg
        dict("unitprice_incl_min") = munitprice_incl_min
        dict("costprice_avg") = mcostprice_avg
        dict("costprice_min") = mcostprice_min
        dict("incoming_qty") = mincoming_qty
        dict("warehouse_is_active") = mwarehouse_is_active
        dict("avgcostext") = mavgcostext
        dict("status") = mstatus
        Return dict
    End Function

    ''' <summary>
    ''' colidx maps each column key to its ordinal in reader. Keys missing from colidx are skipped
    ''' and keep their current value, so a result set without some column still loads the rest. Each
    ''' typed getter must match what the provider returns for that query column. Changing a column's
    ''' SQL type needs the matching getter changed here, or the read throws.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Int32))
        ' idx is reused across lookups, and each TryGetValue call overwrites it. A value from an
        ' earlier column never carries over.
        Dim idx As Int32 = 0
        ' The query writes most column names in upper or mixed case, such as STOCKNO or
        ' GroupDisplay, while every key here is lowercase. A column is read only if colidx holds
        ' its ordinal under the lowercase key.
        If colidx.TryGetValue("stockno", idx) Then
            ' IsDBNull is checked first because GetInt32 and the other typed getters return plain
            ' values that cannot represent a database NULL.
            If reader.IsDBNull(idx) Then
                mstockno = Nothing
            Else
                ' GetInt32 returns an Int32, which widens to a Nullable(Of Int32) whose HasValue
                ' is True.
                mstockno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("stcode", idx) Then
            If reader.IsDBNull(idx) Then
                mstcode = Nothing
            Else
                ' GetString returns the provider's text as is, trailing spaces included, so a
                ' padded code column keeps its padding in stcode.
                mstcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("description1", idx) Then
            If reader.IsDBNull(idx) Then
                mdescription1 = Nothing
            Else
                mdescription1 = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("isactive", idx) Then
            If reader.IsDBNull(idx) Then
                misactive = False
            Else
                ' GetBoolean needs the provider to report this column as a Boolean. A numeric flag
                ' column would need a different getter here.
                misactive = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("unitno", idx) Then
            If reader.IsDBNull(idx) Then
                munitno = Nothing
            Else
                munitno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("unit_name", idx) Then
            If reader.IsDBNull(idx) Then
                munit_name = Nothing
            Else
                munit_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("unit_quantity", idx) Then
            If reader.IsDBNull(idx) Then
                munit_quantity = CType(Nothing, Decimal)
            Else
                ' GetDecimal keeps the scale the provider returns, so 3.500 from the database
                ' stays 3.500 in the field.
                munit_quantity = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("warehouse_name", idx) Then
            If reader.IsDBNull(idx) Then
                mwarehouse_name = Nothing
            Else
                mwarehouse_name = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("quantity_on_hand", idx) Then
            If reader.IsDBNull(idx) Then
                mquantity_on_hand = CType(Nothing, Decimal)
            Else
                mquantity_on_hand = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("quantity_reserved", idx) Then
            If reader.IsDBNull(idx) Then
                mquantity_reserved = CType(Nothing, Decimal)
            Else
                mquantity_reserved = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("quantity_available", idx) Then
            If reader.IsDBNull(idx) Then
                mquantity_available = CType(Nothing, Decimal)
            Else
                mquantity_available = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("quantity_confirmed_demand", idx) Then
            If reader.IsDBNull(idx) Then
                mquantity_confirmed_demand = CType(Nothing, Decimal)
            Else
                mquantity_confirmed_demand = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("c_mod_wlevel", idx) Then
            If reader.IsDBNull(idx) Then
                mc_mod_wlevel = Nothing
            Else
                ' The value is taken as the provider returns it; no time zone conversion is done
                ' here.
                mc_mod_wlevel = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("warehouseno", idx) Then
            If reader.IsDBNull(idx) Then
                mwarehouseno = Nothing
            Else
                mwarehouseno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("sales_avg", idx) Then
            If reader.IsDBNull(idx) Then
                msales_avg = CType(Nothing, Decimal)
            Else
                msales_avg = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("unitvalue", idx) Then
            If reader.IsDBNull(idx) Then
                munitvalue = CType(Nothing, Decimal)
            Else
                munitvalue = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("stockvalue", idx) Then
            If reader.IsDBNull(idx) Then
                mstockvalue = CType(Nothing, Decimal)
            Else
                mstockvalue = reader.GetDecimal(idx)
            End If
        End If
        ' The SQL alias is GroupDisplay. It is read only if colidx lists it under this lowercase
        ' key; otherwise the field keeps its earlier value.
        If colidx.TryGetValue("groupdisplay", idx) Then
            If reader.IsDBNull(idx) Then
                mgroupdisplay = Nothing
            Else
                mgroupdisplay = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("rootgroupdisplay", idx) Then
            If reader.IsDBNull(idx) Then
                mrootgroupdisplay = Nothing
            Else
                mrootgroupdisplay = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("supplier_nametrading", idx) Then
            If reader.IsDBNull(idx) Then
                msupplier_nametrading = Nothing
            Else
                msupplier_nametrading = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("warehouselevelno", idx) Then
            If reader.IsDBNull(idx) Then
                mwarehouselevelno = Nothing
            Else
                mwarehouselevelno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("bin_location", idx) Then
            If reader.IsDBNull(idx) Then
                mbin_location = Nothing
            Else
                mbin_location = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("sales_daterange", idx) Then
            If reader.IsDBNull(idx) Then
                msales_daterange = CType(Nothing, Decimal)
            Else
                msales_daterange = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("unitprice_incl_avg", idx) Then
            If reader.IsDBNull(idx) Then
                munitprice_incl_avg = CType(Nothing, Decimal)
            Else
                munitprice_incl_avg = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("unitprice_incl_min", idx) Then
            If reader.IsDBNull(idx) Then
                munitprice_incl_min = CType(Nothing, Decimal)
            Else
                munitprice_incl_min = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("costprice_avg", idx) Then
            If reader.IsDBNull(idx) Then
                mcostprice_avg = CType(Nothing, Decimal)
            Else
                mcostprice_avg = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("costprice_min", idx) Then
            If reader.IsDBNull(idx) Then
                mcostprice_min = CType(Nothing, Decimal)
            Else
                mcostprice_min = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("incoming_qty", idx) Then
            If reader.IsDBNull(idx) Then
                mincoming_qty = CType(Nothing, Decimal)
            Else
                mincoming_qty = reader.GetDecimal(idx)
            End If
        End If
        ' The SQL alias is WAREHOUSE_IS_ACTIVE in upper case. As with GroupDisplay, it loads only
        ' if colidx maps it under the lowercase key.
        If colidx.TryGetValue("warehouse_is_active", idx) Then
            If reader.IsDBNull(idx) Then
                mwarehouse_is_active = False
            Else
                mwarehouse_is_active = reader.GetBoolean(idx)
            End If
        End If
        ' The alias in the query is AvgCostExt. The column is Round over DOUBLE PRECISION, so
        ' GetDecimal depends on the provider converting that value to Decimal.
        If colidx.TryGetValue("avgcostext", idx) Then
            If reader.IsDBNull(idx) Then
                mavgcostext = CType(Nothing, Decimal)
            Else
                mavgcostext = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("status", idx) Then
            If reader.IsDBNull(idx) Then
                mstatus = Nothing
            Else
                mstatus = reader.GetString(idx)
            End If
        End If
    End Sub

    ''' <summary>
    ''' incoming_wto sums QUANTITY_SENT per stock item and receiving warehouse, over transfer orders
    ''' that are sent (IS_SENT = 1) but not yet received (IS_RECEIVED = 0). It is left joined on
    ''' both the stock number and the warehouse number. Grouping on that same pair gives at most one
    ''' match, so this join never repeats a level row. For example, two open orders sending 5 and 3
    ''' of one item to a warehouse give incoming_qty 8 on that warehouse's row, and a received order
    ''' adds nothing.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' Each row pairs a stock item with one of its warehouse level records, plus that
            ' record's warehouse and unit price. STOCK_WAREHOUSE_LEVEL is left joined, but the
            ' inner joins after it need WAREHOUSENO and UNITNO to match. A stock item with no
            ' level record therefore gets NULLs there, fails those joins, and is not listed at all
            ' rather than shown with empty quantities.
            Return <sql><![CDATA[with incoming_wto as 
(
select 
RECEIVING_WAREHOUSENO,
stockno,
sum(QUANTITY_SENT) as incoming_qty
from
STOCK_WH_TRANSFER_ORDER                                   
inner join STOCK_WH_TRANSFER_ORDER_DETAIL on (STOCK_WH_TRANSFER_ORDER_DETAIL.ORDERNO = STOCK_WH_TRANSFER_ORDER.ORDERNO)
where 
STOCK_WH_TRANSFER_ORDER.IS_SENT = 1
and
STOCK_WH_TRANSFER_ORDER.IS_RECEIVED = 0
group by stockno,RECEIVING_WAREHOUSENO
)

SELECT
  STMASTER.STOCKNO,
  STMASTER.STCODE,
  STMASTER.DESCRIPTION1,
  STMASTER.ISACTIVE,     
  STOCK_UNIT_PRICE.priceno as unitno,
  STOCK_UNIT_PRICE.UNIT_NAME,
  STOCK_UNIT_PRICE.UNIT_QUANTITY,
  STOCK_WAREHOUSE.NAME AS warehouse_name,
  STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND,
  STOCK_WAREHOUSE_LEVEL.QUANTITY_RESERVED,
  STOCK_WAREHOUSE_LEVEL.QUANTITY_AVAILABLE,
  STOCK_WAREHOUSE_LEVEL.QUANTITY_CONFIRMED_DEMAND,
  STOCK_WAREHOUSE_LEVEL.C_MODIFIED AS c_mod_wlevel,
  STOCK_WAREHOUSE_LEVEL.WAREHOUSENO,          
  STOCK_WAREHOUSE_LEVEL.SALES_AVG,
  STMASTER.AVECOPR as unitvalue,
  cast(cast(STMASTER.AVECOPR as decimal(18,2)) * cast(STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND as decimal(18,2)) as decimal(18,2)) as stockvalue,
  STGROUPS.DISPLAY_TEXT as GroupDisplay,
  STGROUPS.ROOT_DISPLAY_TEXT as RootGroupDisplay,
  CRMASTER.NAMETRADING as supplier_nametrading,
  STOCK_WAREHOUSE_LEVEL.WAREHOUSELEVELNO,
  STBINLOCATIONS.DESCRIPTION as bin_location,
  0 as sales_daterange,
  0 as unitprice_incl_avg,
  0 as unitprice_incl_min,
  0 as costprice_avg,
  0 as costprice_min,
  coalesce(incoming_wto.incoming_qty,0) as incoming_qty,
  STOCK_WAREHOUSE.IS_ACTIVE as WAREHOUSE_IS_ACTIVE,
  Round(coalesce(CAST(STMASTER.AVECOPR AS DOUBLE PRECISION) * CAST(STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND AS DOUBLE PRECISION), 0), 2) AS AvgCostExt,
  STOCK_STATUS.NAME AS status 
FROM
  STMASTER
  left join STGROUPS on STGROUPS.GROUPNO=STMASTER.GROUPNO
  LEFT JOIN STOCK_STATUS ON STOCK_STATUS.STOCKSTATUSNO = STMASTER.STATUSNO
  left join CRMASTER on (STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO)
  left join STBINLOCATIONS on (STMASTER.BIN = STBINLOCATIONS.GROUPNO)
  LEFT JOIN STOCK_WAREHOUSE_LEVEL ON STOCK_WAREHOUSE_LEVEL.STOCKNO = STMASTER.STOCKNO
  INNER JOIN STOCK_WAREHOUSE ON STOCK_WAREHOUSE_LEVEL.WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO
  INNER JOIN STOCK_UNIT_PRICE ON STOCK_WAREHOUSE_LEVEL.UNITNO = STOCK_UNIT_PRICE.PRICENO
  left join incoming_wto on incoming_wto.stockno = stmaster.stockno AND incoming_wto.RECEIVING_WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' Like __SQL_Select_All, this is kept out of the data contract, so neither SQL text travels
    ''' with a serialized row.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' This runs the whole select from __SQL_Select_All as a derived table, so the count
            ' equals the number of rows that query returns. Both texts must stay identical inside
            ' the brackets, or the count and the listed rows disagree. It counts level rows, not
            ' distinct stock items: an item with level records in three warehouses counts 3.
            Return <sql><![CDATA[SELECT count(*) FROM (with incoming_wto as 
(
select 
RECEIVING_WAREHOUSENO,
stockno,
sum(QUANTITY_SENT) as incoming_qty
from
STOCK_WH_TRANSFER_ORDER                                   
inner join STOCK_WH_TRANSFER_ORDER_DETAIL on (STOCK_WH_TRANSFER_ORDER_DETAIL.ORDERNO = STOCK_WH_TRANSFER_ORDER.ORDERNO)
where 
STOCK_WH_TRANSFER_ORDER.IS_SENT = 1
and
STOCK_WH_TRANSFER_ORDER.IS_RECEIVED = 0
group by stockno,RECEIVING_WAREHOUSENO
)

SELECT
  STMASTER.STOCKNO,
  STMASTER.STCODE,
  STMASTER.DESCRIPTION1,
  STMASTER.ISACTIVE,     
  STOCK_UNIT_PRICE.priceno as unitno,
  STOCK_UNIT_PRICE.UNIT_NAME,
  STOCK_UNIT_PRICE.UNIT_QUANTITY,
  STOCK_WAREHOUSE.NAME AS warehouse_name,
  STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND,
  STOCK_WAREHOUSE_LEVEL.QUANTITY_RESERVED,
  STOCK_WAREHOUSE_LEVEL.QUANTITY_AVAILABLE,
  STOCK_WAREHOUSE_LEVEL.QUANTITY_CONFIRMED_DEMAND,
  STOCK_WAREHOUSE_LEVEL.C_MODIFIED AS c_mod_wlevel,
  STOCK_WAREHOUSE_LEVEL.WAREHOUSENO,          
  STOCK_WAREHOUSE_LEVEL.SALES_AVG,
  STMASTER.AVECOPR as unitvalue,
  cast(cast(STMASTER.AVECOPR as decimal(18,2)) * cast(STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND as decimal(18,2)) as decimal(18,2)) as stockvalue,
  STGROUPS.DISPLAY_TEXT as GroupDisplay,
  STGROUPS.ROOT_DISPLAY_TEXT as RootGroupDisplay,
  CRMASTER.NAMETRADING as supplier_nametrading,
  STOCK_WAREHOUSE_LEVEL.WAREHOUSELEVELNO,
  STBINLOCATIONS.DESCRIPTION as bin_location,
  0 as sales_daterange,
  0 as unitprice_incl_avg,
  0 as unitprice_incl_min,
  0 as costprice_avg,
  0 as costprice_min,
  coalesce(incoming_wto.incoming_qty,0) as incoming_qty,
  STOCK_WAREHOUSE.IS_ACTIVE as WAREHOUSE_IS_ACTIVE,
  Round(coalesce(CAST(STMASTER.AVECOPR AS DOUBLE PRECISION) * CAST(STOCK_WAREHOUSE_LEVEL.QUANTITY_ON_HAND AS DOUBLE PRECISION), 0), 2) AS AvgCostExt,
  STOCK_STATUS.NAME AS status 
FROM
  STMASTER
  left join STGROUPS on STGROUPS.GROUPNO=STMASTER.GROUPNO
  LEFT JOIN STOCK_STATUS ON STOCK_STATUS.STOCKSTATUSNO = STMASTER.STATUSNO
  left join CRMASTER on (STMASTER.SUPPLIERNO = CRMASTER.CREDITORNO)
  left join STBINLOCATIONS on (STMASTER.BIN = STBINLOCATIONS.GROUPNO)
  LEFT JOIN STOCK_WAREHOUSE_LEVEL ON STOCK_WAREHOUSE_LEVEL.STOCKNO = STMASTER.STOCKNO
  INNER JOIN STOCK_WAREHOUSE ON STOCK_WAREHOUSE_LEVEL.WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO
  INNER JOIN STOCK_UNIT_PRICE ON STOCK_WAREHOUSE_LEVEL.UNITNO = STOCK_UNIT_PRICE.PRICENO
  left join incoming_wto on incoming_wto.stockno = stmaster.stockno AND incoming_wto.RECEIVING_WAREHOUSENO = STOCK_WAREHOUSE.WAREHOUSENO)]]></sql>.Value
        End Get
    End Property
#End Region

End Class
End Namespace
