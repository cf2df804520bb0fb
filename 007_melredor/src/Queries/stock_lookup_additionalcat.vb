' Maps each row of a stock lookup query onto a change-tracking object derived from DDBaseGeneric.
' Each row holds one stock item with one of its additional categories, the main and additional
' group texts, and the main unit's special pricing. Values arrive three ways: through the property
' setters, which store a value and call PropertyHasChanged only when it differs; and through
' _FromDictionary and _FromSQLReader, which both write the backing fields directly without calling
' PropertyHasChanged. _ToDictionary emits the same 29 keys that _FromDictionary reads, so its
' output can be fed back in. __SQL_Select_All supplies the query whose column names match those
' keys apart from letter case, and __SQL_Count_All counts that query's rows.
Imports System.Runtime.Serialization

Namespace Queries
''' <summary>
''' Passing its own type to DDBaseGeneric lets the generic base work with this concrete row type.
''' The class declares no table and no primary key of its own; every data property is backed by a
''' private field and marked DataMember for serialization.
''' </summary>
Public Class stock_lookup_additionalcat
    Inherits DDBaseGeneric(Of stock_lookup_additionalcat)
    ''' <summary>
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
        Get
            ' Returns a fixed literal on every call. IgnoreDataMember keeps it out of serialized
            ' output, and nothing in this class reads it.
            Return "21c29166e3da4cd2170f9d417300ee915f8b1cf9"
        End Get
    End Property

    ''' <summary>
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            ' Returns Nothing because the row comes from a multi-table join rather than from a
            ' single table.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            ' The getter always yields Nothing and the setter discards its argument, so assigning
            ' a key has no effect. Reading it straight after a set still returns Nothing.
            Return Nothing
        End Get
        Set(ByVal value As Object)

        End Set
    End Property
    ''' <summary>
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' Returns an empty string rather than Nothing, which matches the absence of a key
            ' column in this row type.
            Return ""
        End Get
    End Property
#Region "Properties"

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property selected As Boolean
        Get
            Return Me._selected
        End Get
        Set(ByVal value As Boolean)
            ' Every Boolean setter in this class follows this pattern: compare, then assign and
            ' report only on a difference. Setting True when the field already holds True leaves
            ' the field as it is and makes no PropertyHasChanged call.
            Dim hasChanged As Boolean = False
            ' The comparison is written as (field = value) = False, which is simply "not equal".
            ' Assigning the same value twice therefore produces at most one PropertyHasChanged
            ' call.
            If ((Me._selected = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._selected = value
                ' The field is assigned before PropertyHasChanged runs, so anything that reads the
                ' property during that call already sees the new value.
                Me.PropertyHasChanged("selected")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Defaults to False. The select query always produces the literal 0 for this column, so it
    ''' only changes through the setter or the loaders.
    ''' </summary>
    Private _selected As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property stockno As System.Nullable(Of Integer)
        Get
            Return Me._stockno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            ' A Nullable(Of Integer) assignment counts as a change in three cases. Current 5, set
            ' Nothing: the first branch sees that the stored field has a value, so it is a change.
            ' Current Nothing, set 7: the Equals branch compares 7 with an empty nullable and
            ' finds no match, so it is a change. Current 7, set 7: Equals is True, so it is not a
            ' change. Both empty: neither flag is raised.
            If (value.HasValue = False) Then
                If (Me._stockno.HasValue = True) Then
                    hasChanged = True
                End If
            ElseIf (value.Equals(Me._stockno) = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._stockno = value
                Me.PropertyHasChanged("stockno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stays empty until it is set or loaded. It comes from stmaster.stockno, the column that also
    ''' joins STOCK_CATEGORY.
    ''' </summary>
    Private _stockno As System.Nullable(Of Integer)

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property stcode As String
        Get
            Return Me._stcode
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            ' A Nothing value counts as a change only if the current field is not Nothing.
            ' Otherwise String.Equals decides, and that comparison is ordinal and case-sensitive.
            ' So replacing "ab" with "AB" counts as a change and calls PropertyHasChanged, while
            ' replacing "ab" with "ab" does not.
            If (value Is Nothing) Then
                If (Not (Me._stcode) Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf (value.Equals(Me._stcode) = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._stcode = value
                Me.PropertyHasChanged("stcode")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Holds the text of stmaster.stcode. It may be Nothing after a load if the column was NULL.
    ''' </summary>
    Private _stcode As String

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property description1 As String
        Get
            Return Me._description1
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            ' Uses the same null-then-ordinal comparison as stcode. Trailing spaces matter too, so
            ' "x" and "x " are different values.
            If (value Is Nothing) Then
                If (Not (Me._description1) Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf (value.Equals(Me._description1) = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._description1 = value
                Me.PropertyHasChanged("description1")
            End If
        End Set
    End Property
    Private _description1 As String

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property primarygroupno As System.Nullable(Of Integer)
        Get
            Return Me._primarygroupno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            ' Holds STMASTER.groupno, exposed under the alias primarygroupno. It uses the same
            ' three-case nullable change test as stockno.
            If (value.HasValue = False) Then
                If (Me._primarygroupno.HasValue = True) Then
                    hasChanged = True
                End If
            ElseIf (value.Equals(Me._primarygroupno) = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._primarygroupno = value
                Me.PropertyHasChanged("primarygroupno")
            End If
        End Set
    End Property
    Private _primarygroupno As System.Nullable(Of Integer)

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property additionalgroupno As System.Nullable(Of Integer)
        Get
            Return Me._additionalgroupno
        End Get
        Set(ByVal value As System.Nullable(Of Integer))
            Dim hasChanged As Boolean = False
            ' Comes from STOCK_CATEGORY.GROUPNO through a left join. It is empty for a stock item
            ' that has no category row, and on load that empty value stays Nothing rather than 0.
            If (value.HasValue = False) Then
                If (Me._additionalgroupno.HasValue = True) Then
                    hasChanged = True
                End If
            ElseIf (value.Equals(Me._additionalgroupno) = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._additionalgroupno = value
                Me.PropertyHasChanged("additionalgroupno")
            End If
        End Set
    End Property
    Private _additionalgroupno As System.Nullable(Of Integer)

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property group_main As String
        Get
            Return Me._group_main
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            ' Holds the main group's DISPLAY_TEXT. It is Nothing when no stgroups row matches
            ' stmaster.groupno, because that join is a left join.
            If (value Is Nothing) Then
                If (Not (Me._group_main) Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf (value.Equals(Me._group_main) = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._group_main = value
                Me.PropertyHasChanged("group_main")
            End If
        End Set
    End Property
    Private _group_main As String

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property group_additional As String
        Get
            Return Me._group_additional
        End Get
        Set(ByVal value As String)
            Dim hasChanged As Boolean = False
            ' Holds the additional group's DISPLAY_TEXT. It can only be filled when
            ' additionalgroupno is too, because its join key is STOCK_CATEGORY.GROUPNO.
            If (value Is Nothing) Then
                If (Not (Me._group_additional) Is Nothing) Then
                    hasChanged = True
                End If
            ElseIf (value.Equals(Me._group_additional) = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._group_additional = value
                Me.PropertyHasChanged("group_additional")
            End If
        End Set
    End Property
    Private _group_additional As String

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property isactive As Boolean
        Get
            Return Me._isactive
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            ' A NULL ISACTIVE in the database loads as False, so after a load False cannot be told
            ' apart from a missing value.
            If ((Me._isactive = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._isactive = value
                Me.PropertyHasChanged("isactive")
            End If
        End Set
    End Property
    Private _isactive As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property is_web As Boolean
        Get
            Return Me._is_web
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            If ((Me._is_web = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._is_web = value
                Me.PropertyHasChanged("is_web")
            End If
        End Set
    End Property
    Private _is_web As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property pricelist1 As Boolean
        Get
            Return Me._pricelist1
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            ' One of ten flags copied straight from STMASTER.PRICELIST1 to PRICELIST10. Each has
            ' its own field and reports its own name to PropertyHasChanged, so changing one never
            ' reports another.
            If ((Me._pricelist1 = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._pricelist1 = value
                Me.PropertyHasChanged("pricelist1")
            End If
        End Set
    End Property
    Private _pricelist1 As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property pricelist2 As Boolean
        Get
            Return Me._pricelist2
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            If ((Me._pricelist2 = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._pricelist2 = value
                Me.PropertyHasChanged("pricelist2")
            End If
        End Set
    End Property
    Private _pricelist2 As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property pricelist3 As Boolean
        Get
            Return Me._pricelist3
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            If ((Me._pricelist3 = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._pricelist3 = value
                Me.PropertyHasChanged("pricelist3")
            End If
        End Set
    End Property
    Private _pricelist3 As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property pricelist4 As Boolean
        Get
            Return Me._pricelist4
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            If ((Me._pricelist4 = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._pricelist4 = value
                Me.PropertyHasChanged("pricelist4")
            End If
        End Set
    End Property
    Private _pricelist4 As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property pricelist5 As Boolean
        Get
            Return Me._pricelist5
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            If ((Me._pricelist5 = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._pricelist5 = value
                Me.PropertyHasChanged("pricelist5")
            End If
        End Set
    End Property
    Private _pricelist5 As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property pricelist6 As Boolean
        Get
            Return Me._pricelist6
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            If ((Me._pricelist6 = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._pricelist6 = value
                Me.PropertyHasChanged("pricelist6")
            End If
        End Set
    End Property
    Private _pricelist6 As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property pricelist7 As Boolean
        Get
            Return Me._pricelist7
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            If ((Me._pricelist7 = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._pricelist7 = value
                Me.PropertyHasChanged("pricelist7")
            End If
        End Set
    End Property
    Private _pricelist7 As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property pricelist8 As Boolean
        Get
            Return Me._pricelist8
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            If ((Me._pricelist8 = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._pricelist8 = value
                Me.PropertyHasChanged("pricelist8")
            End If
        End Set
    End Property
    Private _pricelist8 As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property pricelist9 As Boolean
        Get
            Return Me._pricelist9
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            If ((Me._pricelist9 = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._pricelist9 = value
                Me.PropertyHasChanged("pricelist9")
            End If
        End Set
    End Property
    Private _pricelist9 As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property pricelist10 As Boolean
        Get
            Return Me._pricelist10
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            If ((Me._pricelist10 = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._pricelist10 = value
                Me.PropertyHasChanged("pricelist10")
            End If
        End Set
    End Property
    Private _pricelist10 As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property available_for_order As Boolean
        Get
            Return Me._available_for_order
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            ' Read directly from STMASTER.AVAILABLE_FOR_ORDER. It is not derived from
            ' stock_available.
            If ((Me._available_for_order = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._available_for_order = value
                Me.PropertyHasChanged("available_for_order")
            End If
        End Set
    End Property
    Private _available_for_order As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property stock_available As Decimal
        Get
            Return Me._stock_available
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' Decimal.Compare ignores scale, so 1.0 and 1.00 compare equal. Assigning 1.00 over a
            ' stored 1.0 therefore keeps 1.0, with its original scale, and makes no
            ' PropertyHasChanged call.
            If (Decimal.Compare(Me._stock_available, value) <> 0) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._stock_available = value
                Me.PropertyHasChanged("stock_available")
            End If
        End Set
    End Property
    ''' <summary>
    ''' A NULL STOCK_AVAILABLE loads as 0, the Decimal default.
    ''' </summary>
    Private _stock_available As Decimal

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property haspic As Boolean
        Get
            Return Me._haspic
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            ' Read directly from STMASTER.HASPIC. It follows the usual Boolean change test.
            If ((Me._haspic = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._haspic = value
                Me.PropertyHasChanged("haspic")
            End If
        End Set
    End Property
    Private _haspic As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property special_begin As System.Nullable(Of Date)
        Get
            Return Me._special_begin
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim hasChanged As Boolean = False
            ' Nullable(Of Date) equality compares ticks only and ignores DateTime.Kind. Two values
            ' with the same ticks but different Kind count as unchanged, and the stored Kind is
            ' kept.
            If (value.HasValue = False) Then
                If (Me._special_begin.HasValue = True) Then
                    hasChanged = True
                End If
            ElseIf (value.Equals(Me._special_begin) = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._special_begin = value
                Me.PropertyHasChanged("special_begin")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Comes from mainunit.SPECIAL_BEGIN and is empty when the item has no matching
    ''' STOCK_UNIT_PRICE row.
    ''' </summary>
    Private _special_begin As System.Nullable(Of Date)

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property special_end As System.Nullable(Of Date)
        Get
            Return Me._special_end
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim hasChanged As Boolean = False
            ' Uses the same tick-based test as special_begin. The query treats this date as
            ' inclusive when it computes special_active.
            If (value.HasValue = False) Then
                If (Me._special_end.HasValue = True) Then
                    hasChanged = True
                End If
            ElseIf (value.Equals(Me._special_end) = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._special_end = value
                Me.PropertyHasChanged("special_end")
            End If
        End Set
    End Property
    Private _special_end As System.Nullable(Of Date)

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property special_exc As Decimal
        Get
            Return Me._special_exc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' Uses the same scale-insensitive comparison as stock_available. A missing unit price
            ' row loads as 0, the same as a real zero price.
            If (Decimal.Compare(Me._special_exc, value) <> 0) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._special_exc = value
                Me.PropertyHasChanged("special_exc")
            End If
        End Set
    End Property
    Private _special_exc As Decimal

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property special_inc As Decimal
        Get
            Return Me._special_inc
        End Get
        Set(ByVal value As Decimal)
            Dim hasChanged As Boolean = False
            ' Like special_exc, a NULL loads as 0. The query returns this value unchanged and does
            ' not compute it from special_exc.
            If (Decimal.Compare(Me._special_inc, value) <> 0) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._special_inc = value
                Me.PropertyHasChanged("special_inc")
            End If
        End Set
    End Property
    Private _special_inc As Decimal

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property special_active As Boolean
        Get
            Return Me._special_active
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            ' The query computes this as 1 only when CURRENT_DATE lies between SPECIAL_BEGIN and
            ' SPECIAL_END, both ends included. For a window from day 1 to day 10, day 10 gives 1
            ' and day 11 gives 0. If either date is NULL the condition is not true, so the value
            ' is 0.
            If ((Me._special_active = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._special_active = value
                Me.PropertyHasChanged("special_active")
            End If
        End Set
    End Property
    Private _special_active As Boolean

    ''' <summary>
    ''' </summary>
    <DataMember()>
    Public Overridable Property bom As Boolean
        Get
            Return Me._bom
        End Get
        Set(ByVal value As Boolean)
            Dim hasChanged As Boolean = False
            ' Read from stmaster.bom. It is the last of the 29 values handled in the same order by
            ' _Fields, _ToDictionary and both loaders.
            If ((Me._bom = value) _
                        = False) Then
                hasChanged = True
            End If
            If hasChanged Then
                Me._bom = value
                Me.PropertyHasChanged("bom")
            End If
        End Set
    End Property
    Private _bom As Boolean


#End Region

    ''' <summary>
    ''' Builds a new name-to-type map on each call. Its keys are the 29 keys that _FromDictionary
    ''' and _ToDictionary use, and each type is the declared type of the matching property. A new
    ''' field needs an entry here as well as in the three converters.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The capacity of 29 equals the number of entries added below, so the dictionary is filled
        ' without resizing.
        Dim _nfields = New Dictionary(Of String, Type)(29)
        _nfields("selected") = GetType(Boolean)
        _nfields("stockno") = GetType(System.Nullable(Of Integer))
        _nfields("stcode") = GetType(String)
        _nfields("description1") = GetType(String)
        _nfields("primarygroupno") = GetType(System.Nullable(Of Integer))
        _nfields("additionalgroupno") = GetType(System.Nullable(Of Integer))
        _nfields("group_main") = GetType(String)
        _nfields("group_additional") = GetType(String)
        _nfields("isactive") = GetType(Boolean)
        _nfields("is_web") = GetType(Boolean)
        _nfields("pricelist1") = GetType(Boolean)
        _nfields("pricelist2") = GetType(Boolean)
        _nfields("pricelist3") = GetType(Boolean)
        _nfields("pricelist4") = GetType(Boolean)
        _nfields("pricelist5") = GetType(Boolean)
        _nfields("pricelist6") = GetType(Boolean)
        _nfields("pricelist7") = GetType(Boolean)
        _nfields("pricelist8") = GetType(Boolean)
        _nfields("pricelist9") = GetType(Boolean)
        _nfields("pricelist10") = GetType(Boolean)
        _nfields("available_for_order") = GetType(Boolean)
        _nfields("stock_available") = GetType(Decimal)
        _nfields("haspic") = GetType(Boolean)
        _nfields("special_begin") = GetType(System.Nullable(Of Date))
        _nfields("special_end") = GetType(System.Nullable(Of Date))
        _nfields("special_exc") = GetType(Decimal)
        _nfields("special_inc") = GetType(Decimal)
        _nfields("special_active") = GetType(Boolean)
        _nfields("bom") = GetType(Boolean)
        Return _nfields
    End Function

    ''' <summary>
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' Each key is optional. A missing key leaves its field as it was, so loading a partial
        ' dictionary updates only the fields it names. Fields are written directly, so
        ' PropertyHasChanged is never called here. The sanitize argument is not read. A Nothing
        ' dict throws on the first TryGetValue.
        Dim obj As Object = Nothing
        ' obj is reused for every key. TryGetValue overwrites it each time, so a value read for
        ' one key cannot leak into the next.
        If dict.TryGetValue("selected", obj) Then


            ' DBNull is checked first because CType cannot turn DBNull into a Boolean. Assigning
            ' Nothing gives the type's default instead, which here is False.
            If obj Is DBNull.Value Then
                Me._selected = Nothing 'Not "Nothing"
            Else
                ' CType from Object follows Visual Basic conversion rules, so a boxed number
                ' converts with nonzero meaning True. A value that cannot convert throws
                ' InvalidCastException, and any fields already assigned above keep their new
                ' values.
                Me._selected = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("stockno", obj) Then


            If obj Is DBNull.Value Then
                Me._stockno = Nothing
            Else
                ' A Nothing entry, such as one produced by _ToDictionary for an empty nullable,
                ' converts to an empty Nullable(Of Integer). Round-tripping therefore keeps the
                ' field empty.
                Me._stockno = CType(obj, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("stcode", obj) Then


            If obj Is DBNull.Value Then
                Me._stcode = Nothing 'Not "Nothing"
            Else
                ' CType to String converts non-string values to their text form under Visual Basic
                ' rules. A Nothing entry stays Nothing.
                Me._stcode = CType(obj, String)
            End If
        End If
        If dict.TryGetValue("description1", obj) Then


            If obj Is DBNull.Value Then
                Me._description1 = Nothing 'Not "Nothing"
            Else
                Me._description1 = CType(obj, String)
            End If
        End If
        If dict.TryGetValue("primarygroupno", obj) Then


            If obj Is DBNull.Value Then
                Me._primarygroupno = Nothing
            Else
                Me._primarygroupno = CType(obj, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("additionalgroupno", obj) Then


            If obj Is DBNull.Value Then
                Me._additionalgroupno = Nothing
            Else
                Me._additionalgroupno = CType(obj, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("group_main", obj) Then


            If obj Is DBNull.Value Then
                Me._group_main = Nothing 'Not "Nothing"
            Else
                Me._group_main = CType(obj, String)
            End If
        End If
        If dict.TryGetValue("group_additional", obj) Then


            If obj Is DBNull.Value Then
                Me._group_additional = Nothing 'Not "Nothing"
            Else
                Me._group_additional = CType(obj, String)
            End If
        End If
        If dict.TryGetValue("isactive", obj) Then


            If obj Is DBNull.Value Then
                Me._isactive = Nothing 'Not "Nothing"
            Else
                Me._isactive = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("is_web", obj) Then


            If obj Is DBNull.Value Then
                Me._is_web = Nothing 'Not "Nothing"
            Else
                Me._is_web = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("pricelist1", obj) Then


            If obj Is DBNull.Value Then
                Me._pricelist1 = Nothing 'Not "Nothing"
            Else
                Me._pricelist1 = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("pricelist2", obj) Then


            If obj Is DBNull.Value Then
                Me._pricelist2 = Nothing 'Not "Nothing"
            Else
                Me._pricelist2 = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("pricelist3", obj) Then


            If obj Is DBNull.Value Then
                Me._pricelist3 = Nothing 'Not "Nothing"
            Else
                Me._pricelist3 = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("pricelist4", obj) Then


            If obj Is DBNull.Value Then
                Me._pricelist4 = Nothing 'Not "Nothing"
            Else
                Me._pricelist4 = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("pricelist5", obj) Then


            If obj Is DBNull.Value Then
                Me._pricelist5 = Nothing 'Not "Nothing"
            Else
                Me._pricelist5 = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("pricelist6", obj) Then


            If obj Is DBNull.Value Then
                Me._pricelist6 = Nothing 'Not "Nothing"
            Else
                Me._pricelist6 = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("pricelist7", obj) Then


            If obj Is DBNull.Value Then
                Me._pricelist7 = Nothing 'Not "Nothing"
            Else
                Me._pricelist7 = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("pricelist8", obj) Then


            If obj Is DBNull.Value Then
                Me._pricelist8 = Nothing 'Not "Nothing"
            Else
                Me._pricelist8 = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("pricelist9", obj) Then


            If obj Is DBNull.Value Then
                Me._pricelist9 = Nothing 'Not "Nothing"
            Else
                Me._pricelist9 = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("pricelist10", obj) Then


            If obj Is DBNull.Value Then
                Me._pricelist10 = Nothing 'Not "Nothing"
            Else
                Me._pricelist10 = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("available_for_order", obj) Then


            If obj Is DBNull.Value Then
                Me._available_for_order = Nothing 'Not "Nothing"
            Else
                Me._available_for_order = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("stock_available", obj) Then


            If obj Is DBNull.Value Then
                ' Assigning Nothing to a Decimal field stores 0, so a NULL and a real zero look
                ' the same afterwards.
                Me._stock_available = Nothing
            Else
                Me._stock_available = CType(obj, Decimal)
            End If
        End If
        If dict.TryGetValue("haspic", obj) Then


            If obj Is DBNull.Value Then
                Me._haspic = Nothing 'Not "Nothing"
            Else
                Me._haspic = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("special_begin", obj) Then


            If obj Is DBNull.Value Then
                Me._special_begin = Nothing
            Else
                ' Both DBNull and Nothing leave the date empty. A non-date value that cannot
                ' convert throws.
                Me._special_begin = CType(obj, System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("special_end", obj) Then


            If obj Is DBNull.Value Then
                Me._special_end = Nothing
            Else
                Me._special_end = CType(obj, System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("special_exc", obj) Then


            If obj Is DBNull.Value Then
                Me._special_exc = Nothing
            Else
                Me._special_exc = CType(obj, Decimal)
            End If
        End If
        If dict.TryGetValue("special_inc", obj) Then


            If obj Is DBNull.Value Then
                Me._special_inc = Nothing
            Else
                Me._special_inc = CType(obj, Decimal)
            End If
        End If
        If dict.TryGetValue("special_active", obj) Then


            If obj Is DBNull.Value Then
                Me._special_active = Nothing 'Not "Nothing"
            Else
                Me._special_active = CType(obj, Boolean)
            End If
        End If
        If dict.TryGetValue("bom", obj) Then


            If obj Is DBNull.Value Then
                Me._bom = Nothing 'Not "Nothing"
            Else
                ' After the last key, every field named in dict has been replaced and the rest are
                ' untouched.
                Me._bom = CType(obj, Boolean)
            End If
        End If
    End Sub

    ''' <summary>
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        ' Returns a new dictionary holding the raw field values, not DBNull. Strings that are
        ' Nothing stay Nothing, and an empty nullable boxes to Nothing. Its keys and types match
        ' what _FromDictionary reads, so passing the result back restores the same field values.
        Dim dict = New Dictionary(Of String, Object)(29)
        dict("selected") = Me._selected
        ' An empty Nullable(Of Integer) boxes to Nothing and a filled one boxes to a plain
        ' Integer, so consumers never receive a boxed Nullable.
        dict("stockno") = Me._stockno
        dict("stcode") = Me._stcode
        dict("description1") = Me._description1
        dict("primarygroupno") = Me._primarygroupno
        dict("additionalgroupno") = Me._additionalgroupno
        dict("group_main") = Me._group_main
        dict("group_additional") = Me._group_additional
        dict("isactive") = Me._isactive
        dict("is_web") = Me._is_web
        dict("pricelist1") = Me._pricelist1
        dict("pricelist2") = Me._pricelist2
        dict("pricelist3") = Me._pricelist3
        dict("pricelist4") = Me._pricelist4
        dict("pricelist5") = Me._pricelist5
        dict("pricelist6") = Me._pricelist6
        dict("pricelist7") = Me._pricelist7
        dict("pricelist8") = Me._pricelist8
        dict("pricelist9") = Me._pricelist9
        dict("pricelist10") = Me._pricelist10
        dict("available_for_order") = Me._available_for_order
        ' The Decimal is boxed with its current scale, so a stored 1.0 comes out as 1.0 and not as
        ' 1.00.
        dict("stock_available") = Me._stock_available
        dict("haspic") = Me._haspic
        dict("special_begin") = Me._special_begin
        dict("special_end") = Me._special_end
        dict("special_exc") = Me._special_exc
        dict("special_inc") = Me._special_inc
        dict("special_active") = Me._special_active
        dict("bom") = Me._bom
        Return dict

    End Function
    ''' <summary>
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        ' colidx maps each lower-case column name to its ordinal in the reader. Any name not in
        ' the map is skipped, and its field keeps its old value. The reader must already be on a
        ' row, as IDataReader getters require. Fields are set directly, so PropertyHasChanged is
        ' not called.
        Dim idx As Integer = 0
        If colidx.TryGetValue("selected", idx) Then
            ' IsDBNull is tested before each typed getter because getters such as GetBoolean and
            ' GetInt32 cannot return a database NULL.
            If reader.IsDBNull(idx) Then
                Me._selected = Nothing ' Not "Nothing"
            Else
                ' GetBoolean reads the column at idx as a Boolean. How a given column type is
                ' handled is up to the data provider behind IDataReader.
                Me._selected = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("stockno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._stockno = Nothing
            Else
                ' GetInt32 returns a plain Integer, which is widened into the Nullable field. Only
                ' the IsDBNull branch leaves it empty.
                Me._stockno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("stcode", idx) Then
            If reader.IsDBNull(idx) Then
                Me._stcode = Nothing ' Not "Nothing"
            Else
                ' GetString returns the column's text as stored. Any trimming or padding comes
                ' from the database, not from this method.
                Me._stcode = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("description1", idx) Then
            If reader.IsDBNull(idx) Then
                Me._description1 = Nothing ' Not "Nothing"
            Else
                Me._description1 = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("primarygroupno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._primarygroupno = Nothing
            Else
                Me._primarygroupno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("additionalgroupno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._additionalgroupno = Nothing
            Else
                Me._additionalgroupno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("group_main", idx) Then
            If reader.IsDBNull(idx) Then
                Me._group_main = Nothing ' Not "Nothing"
            Else
                Me._group_main = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("group_additional", idx) Then
            If reader.IsDBNull(idx) Then
                Me._group_additional = Nothing ' Not "Nothing"
            Else
                Me._group_additional = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("isactive", idx) Then
            If reader.IsDBNull(idx) Then
                Me._isactive = Nothing ' Not "Nothing"
            Else
                Me._isactive = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("is_web", idx) Then
            If reader.IsDBNull(idx) Then
                Me._is_web = Nothing ' Not "Nothing"
            Else
                Me._is_web = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("pricelist1", idx) Then
            If reader.IsDBNull(idx) Then
                Me._pricelist1 = Nothing ' Not "Nothing"
            Else
                Me._pricelist1 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("pricelist2", idx) Then
            If reader.IsDBNull(idx) Then
                Me._pricelist2 = Nothing ' Not "Nothing"
            Else
                Me._pricelist2 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("pricelist3", idx) Then
            If reader.IsDBNull(idx) Then
                Me._pricelist3 = Nothing ' Not "Nothing"
            Else
                Me._pricelist3 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("pricelist4", idx) Then
            If reader.IsDBNull(idx) Then
                Me._pricelist4 = Nothing ' Not "Nothing"
            Else
                Me._pricelist4 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("pricelist5", idx) Then
            If reader.IsDBNull(idx) Then
                Me._pricelist5 = Nothing ' Not "Nothing"
            Else
                Me._pricelist5 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("pricelist6", idx) Then
            If reader.IsDBNull(idx) Then
                Me._pricelist6 = Nothing ' Not "Nothing"
            Else
                Me._pricelist6 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("pricelist7", idx) Then
            If reader.IsDBNull(idx) Then
                Me._pricelist7 = Nothing ' Not "Nothing"
            Else
                Me._pricelist7 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("pricelist8", idx) Then
            If reader.IsDBNull(idx) Then
                Me._pricelist8 = Nothing ' Not "Nothing"
            Else
                Me._pricelist8 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("pricelist9", idx) Then
            If reader.IsDBNull(idx) Then
                Me._pricelist9 = Nothing ' Not "Nothing"
            Else
                Me._pricelist9 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("pricelist10", idx) Then
            If reader.IsDBNull(idx) Then
                Me._pricelist10 = Nothing ' Not "Nothing"
            Else
                Me._pricelist10 = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("available_for_order", idx) Then
            If reader.IsDBNull(idx) Then
                Me._available_for_order = Nothing ' Not "Nothing"
            Else
                Me._available_for_order = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("stock_available", idx) Then
            If reader.IsDBNull(idx) Then
                Me._stock_available = Nothing
            Else
                ' GetDecimal returns the database value at whatever scale the provider delivers.
                ' Later setter calls compare against it without regard to scale.
                Me._stock_available = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("haspic", idx) Then
            If reader.IsDBNull(idx) Then
                Me._haspic = Nothing ' Not "Nothing"
            Else
                Me._haspic = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("special_begin", idx) Then
            If reader.IsDBNull(idx) Then
                Me._special_begin = Nothing
            Else
                ' GetDateTime yields a DateTime that is stored in the Nullable field. Its Kind
                ' does not matter to the setters' equality test.
                Me._special_begin = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("special_end", idx) Then
            If reader.IsDBNull(idx) Then
                Me._special_end = Nothing
            Else
                Me._special_end = reader.GetDateTime(idx)
            End If
        End If
        If colidx.TryGetValue("special_exc", idx) Then
            If reader.IsDBNull(idx) Then
                Me._special_exc = Nothing
            Else
                Me._special_exc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("special_inc", idx) Then
            If reader.IsDBNull(idx) Then
                Me._special_inc = Nothing
            Else
                Me._special_inc = reader.GetDecimal(idx)
            End If
        End If
        If colidx.TryGetValue("special_active", idx) Then
            If reader.IsDBNull(idx) Then
                Me._special_active = Nothing ' Not "Nothing"
            Else
                Me._special_active = reader.GetBoolean(idx)
            End If
        End If
        If colidx.TryGetValue("bom", idx) Then
            If reader.IsDBNull(idx) Then
                Me._bom = Nothing ' Not "Nothing"
            Else
                ' The bom column is read last. Because each column is looked up in colidx by name,
                ' the order of these blocks does not need to match the column order.
                Me._bom = reader.GetBoolean(idx)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds the select used to load rows into this class. The CDATA section lets the SQL contain
    ''' the &gt;= and &lt;= comparisons without XML escaping, and .Value returns the plain text.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' Every join is a left join, so each STMASTER row appears at least once. A stock item
            ' with several STOCK_CATEGORY rows appears once per category, for example three rows
            ' for three categories, each with a different additionalgroupno. The constant 0 fills
            ' selected. Column names differ only in case from the keys used by the loaders.
            Return <sql><![CDATA[select
0 as selected,
stmaster.stockno,
stmaster.stcode,
STMASTER.DESCRIPTION1,
STMASTER.groupno as primarygroupno,
STOCK_CATEGORY.GROUPNO as additionalgroupno,
sgmain.DISPLAY_TEXT as group_main,
sgadd.DISPLAY_TEXT as group_additional,
STMASTER.ISACTIVE,
STMASTER.IS_WEB,
  STMASTER.PRICELIST1,
  STMASTER.PRICELIST2,
  STMASTER.PRICELIST3,
  STMASTER.PRICELIST4,
  STMASTER.PRICELIST5,
  STMASTER.PRICELIST6,
  STMASTER.PRICELIST7,
  STMASTER.PRICELIST8,
  STMASTER.PRICELIST9,
  STMASTER.PRICELIST10,
  STMASTER.AVAILABLE_FOR_ORDER,
  STMASTER.STOCK_AVAILABLE,
  STMASTER.HASPIC,
  mainunit.SPECIAL_BEGIN,
  mainunit.SPECIAL_END,
  mainunit.SPECIAL_EXC,
  mainunit.SPECIAL_INC,
  iif(CURRENT_DATE >= mainunit.SPECIAL_begin AND CURRENT_DATE <= mainunit.SPECIAL_END,1,0) as SPECIAL_ACTIVE,
  stmaster.bom
  

from
STMASTER
left join STOCK_CATEGORY on (STOCK_CATEGORY.STOCKNO = STMASTER.STOCKNO)
left join STGROUPS as sgmain on sgmain.groupno = stmaster.groupno
left join stgroups as sgadd on sgadd.groupno = STOCK_CATEGORY.GROUPNO
left join STOCK_UNIT_PRICE as mainunit on mainunit.priceno = STMASTER.MAIN_UNITNO]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' Counts the rows that __SQL_Select_All returns. Its inner query must stay word for word the
    ''' same as that select, or the count and the loaded rows will disagree.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' The select is wrapped as a derived table and count(*) is applied to it. Per-category
            ' duplicates are therefore counted, so an item with three categories adds 3, and an
            ' item with none adds 1.
            Return <sql><![CDATA[SELECT count(*) FROM (select
0 as selected,
stmaster.stockno,
stmaster.stcode,
STMASTER.DESCRIPTION1,
STMASTER.groupno as primarygroupno,
STOCK_CATEGORY.GROUPNO as additionalgroupno,
sgmain.DISPLAY_TEXT as group_main,
sgadd.DISPLAY_TEXT as group_additional,
STMASTER.ISACTIVE,
STMASTER.IS_WEB,
  STMASTER.PRICELIST1,
  STMASTER.PRICELIST2,
  STMASTER.PRICELIST3,
  STMASTER.PRICELIST4,
  STMASTER.PRICELIST5,
  STMASTER.PRICELIST6,
  STMASTER.PRICELIST7,
  STMASTER.PRICELIST8,
  STMASTER.PRICELIST9,
  STMASTER.PRICELIST10,
  STMASTER.AVAILABLE_FOR_ORDER,
  STMASTER.STOCK_AVAILABLE,
  STMASTER.HASPIC,
  mainunit.SPECIAL_BEGIN,
  mainunit.SPECIAL_END,
  mainunit.SPECIAL_EXC,
  mainunit.SPECIAL_INC,
  iif(CURRENT_DATE >= mainunit.SPECIAL_begin AND CURRENT_DATE <= mainunit.SPECIAL_END,1,0) as SPECIAL_ACTIVE,
  stmaster.bom
  

from
STMASTER
left join STOCK_CATEGORY on (STOCK_CATEGORY.STOCKNO = STMASTER.STOCKNO)
left join STGROUPS as sgmain on sgmain.groupno = stmaster.groupno
left join stgroups as sgadd on sgadd.groupno = STOCK_CATEGORY.GROUPNO
left join STOCK_UNIT_PRICE as mainunit on mainunit.priceno = STMASTER.MAIN_UNITNO)]]></sql>.Value
        End Get
    End Property

End Class
End Namespace
