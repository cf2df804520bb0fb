' Maps one row of the STOCK_COMBINATION table to an object holding its integer key, three nullable
' foreign keys (two pointing at Stmaster rows, one at a Stock_Unit_Price row) and a default flag.
' Every key setter runs the value through PropertyModify and, for foreign keys, turns 0 into
' Nothing. When a context is attached it can check that the target row exists, then drops the
' cached related object and raises PropertyHasChanged. Related objects are fetched lazily through
' the _ddx context: the getters load on demand when __AutoLoad is set and otherwise require the
' matching load call first, while the set methods assign object and key together. Rows come in
' through _FromDictionary or _FromSQLReader, which write backing fields directly without
' notification, and go out through _ToDictionary.
Imports System.ComponentModel
Imports melredor.Data
Imports melredor.Stock


Namespace DD.Stock

''' <summary>
''' Data-contract serializable entity; only members marked DataMember travel, so the table metadata
''' and the navigation objects are left out.
''' </summary>
<Serializable>
<System.runtime.Serialization.DataContract>
Public Class Stock_Combination
    Inherits DDBase

    ''' <summary>
    ''' Table name handed to the DDBase machinery for this entity.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public ReadOnly Overrides Property __table As String
        Get
            Return "STOCK_COMBINATION"
        End Get
    End Property


    ''' <summary>
    ''' Untyped view of stockcombinationno; the setter converts with CInt, so a value that cannot
    ''' become an Integer throws, and assignment still goes through the typed setter and its change
    ''' notification.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return stockcombinationno
        End Get
        Set(value As Object)
            stockcombinationno = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Column name matching __primarykey.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "stockcombinationno"
        End Get
    End Property

    Public ReadOnly Property stockcombinationno_NiceID As String
        Get
            Return stockcombinationno.ToString()
        End Get
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property stockcombinationno As Integer
        Get
            Return _stockcombinationno
        End Get
        Set(value As Integer)

            Dim changed As Boolean = False
            ' PropertyModify may replace the incoming value, so the comparison below uses the
            ' possibly rewritten value; assigning the current value raises no notification.
            value = Me.PropertyModify("stockcombinationno", value)
            If value <> _stockcombinationno Then changed = True


            If changed Then
                _stockcombinationno = value

                PropertyHasChanged("stockcombinationno")
            End If
        End Set
    End Property
    Private _stockcombinationno As Integer


    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property masterstockno As System.Nullable(Of Integer)
        Get
            Return _masterstockno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' Zero is treated as "no reference": assigning 0 stores Nothing. Assigning Nothing
            ' passes through, because Nothing = 0 yields Nothing, which If treats as False.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = Me.PropertyModify("masterstockno", value)
            ' Nulls are compared separately because equality on a Nullable with Nothing yields
            ' Nothing rather than True or False.
            If value Is Nothing Then
                If _masterstockno IsNot Nothing Then changed = True
            Else
                If value.Equals(_masterstockno) = False Then changed = True
            End If

            If changed Then
                ' The existence query runs only when a context is attached, the new value is
                ' non-null, the context is not loading, and __checkForeignExists is set. Otherwise
                ' any key is accepted.
                If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stmaster)(value) Then
                    Throw New DatabaseNotFoundException($"STMASTER #{value} Does Not Exist In Database [Stock_Combination]")
                End If

                ' The cached Stmaster is dropped so the next access loads the row for the new key
                ' instead of returning the old one.
                _Masterstock = Nothing
                _masterstockno = value

                PropertyHasChanged("masterstockno")
            End If
        End Set
    End Property
    Private _masterstockno As System.Nullable(Of Integer)


    <System.Runtime.Serialization.IgnoreDataMember>
    <Newtonsoft.Json.JsonIgnore>
    <System.ComponentModel.Browsable(True)>
    Public Overridable ReadOnly Property Masterstock As Global.melredor.Stock.Stmaster
        Get
            ' With no key there is nothing to load, so Nothing is returned even when auto-load is
            ' off.
            If _masterstockno Is Nothing Then Return Nothing

            If _Masterstock Is Nothing Then
                ' With auto-load on, loadMasterstock can still exit without loading when no
                ' context is set, so this getter may return Nothing for a non-null key.
                If Me.__AutoLoad Then
                    loadMasterstock()
                Else
                    Throw New Exception($"Attempted to access Masterstock before calling loadMasterstock [STMASTER]")
                End If

            End If
            Return _Masterstock
        End Get
    End Property
    Private _Masterstock As Global.melredor.Stock.Stmaster = Nothing
    Public ReadOnly Property masterstockno_NiceID As String
        Get
            If masterstockno Is Nothing Then Return Nothing
            Return masterstockno.ToString()
        End Get
    End Property


    ''' <summary>
    ''' Reports only whether an object is cached, not whether it matches the current key.
    ''' </summary>
    Public Function isloadedMasterstock() As Boolean
        If _Masterstock Is Nothing Then Return False Else Return True

    End Function
    Public Sub unloadMasterstock()
        _Masterstock = Nothing
    End Sub

    ''' <summary>
    ''' reload forces a fresh fetch even when the cached object matches; cached selects the
    ''' context's LoadCached path instead of Load.
    ''' </summary>
    Public Sub loadMasterstock(optional reload As Boolean = false,Optional cached As Boolean = false)
        Dim ddx As MelreDorContext = Me._ddx
        ' Without a context, auto-load mode returns silently, but an explicit call otherwise fails
        ' loudly.
        If ddx Is Nothing Then
            If Me.__AutoLoad = True Then Exit Sub

            Throw New Exception("_ddx DataContext not set - loadMasterstock")
        End If

        If _masterstockno Is Nothing Then
            _Masterstock = Nothing
        Else

            ' Skips the fetch when the cached object's key already equals masterstockno and no
            ' reload was asked for. For example, with key 7 and a cached Stmaster #7, nothing is
            ' loaded; after _FromDictionary sets the key to 8, #7 no longer matches and is
            ' refetched.
            If _Masterstock IsNot Nothing AndAlso reload = False AndAlso _Masterstock IsNot Nothing AndAlso _Masterstock.__primarykey = _masterstockno Then Exit Sub
            If cached = false then
                _Masterstock = ddx.Load(Of Global.melredor.Stock.Stmaster)(_masterstockno)
            Else
                _Masterstock = ddx.LoadCached(Of Global.melredor.Stock.Stmaster)(_masterstockno)
            End If
            

        End If

    End Sub

    ''' <summary>
    ''' Sets object and key together, bypassing PropertyModify and the existence check. Passing
    ''' Stmaster B with the same key as the stored key raises no notification even if B is a
    ''' different instance; Nothing clears the key.
    ''' </summary>
    Public Sub setMasterstock(ob As Global.melredor.Stock.Stmaster)
        Dim changed As Boolean

        ' When nothing is cached, the change is assumed; the key comparison below can still cancel
        ' it.
        If isloadedMasterstock() Then
            ' The getter is safe here because the object is already loaded, so it cannot trigger a
            ' load or throw.
            If Me.Masterstock IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If

        _Masterstock = ob

        If ob Is Nothing Then
            _masterstockno = Nothing
        Else

            ' Keys are compared after the instance check, so a matching key overrides an instance
            ' change and suppresses notification.
            If _masterstockno IsNot Nothing AndAlso _masterstockno = ob.__primarykey Then
                changed = False

            Else
                ' CInt fails if the related object's key is not convertible to Integer.
                _masterstockno = CInt(ob.__primarykey)

                changed = True

            End If

        End If

        If changed = True Then PropertyHasChanged("masterstockno")

    End Sub


    ''' <summary>
    ''' Second reference to a Stmaster row. It follows the same rules as masterstockno: 0 becomes
    ''' Nothing, the optional existence check applies, and the cached Linkedstock is cleared on
    ''' change.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property linkedstockno As System.Nullable(Of Integer)
        Get
            Return _linkedstockno
        End Get
        Set(value As System.Nullable(Of Integer))
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = Me.PropertyModify("linkedstockno", value)
            If value Is Nothing Then
                If _linkedstockno IsNot Nothing Then changed = True
            Else
                If value.Equals(_linkedstockno) = False Then changed = True
            End If

            If changed Then
                If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stmaster)(value) Then
                    Throw New DatabaseNotFoundException($"STMASTER #{value} Does Not Exist In Database [Stock_Combination]")
                End If

                _Linkedstock = Nothing
                _linkedstockno = value

                PropertyHasChanged("linkedstockno")
            End If
        End Set
    End Property
    Private _linkedstockno As System.Nullable(Of Integer)


    <System.Runtime.Serialization.IgnoreDataMember>
    <System.ComponentModel.Browsable(True)>
    <Newtonsoft.Json.JsonIgnore>
    Public Overridable ReadOnly Property Linkedstock As Global.melredor.Stock.Stmaster
        Get
            ' Same lazy-load contract as Masterstock: Nothing for no key, auto-load or throw when
            ' not yet loaded.
            If _linkedstockno Is Nothing Then Return Nothing

            If _Linkedstock Is Nothing Then
                If Me.__AutoLoad Then
                    loadLinkedstock()
                Else
                    Throw New Exception($"Attempted to access Linkedstock before calling loadLinkedstock [STMASTER]")
                End If

            End If
            Return _Linkedstock
        End Get
    End Property
    Private _Linkedstock As Global.melredor.Stock.Stmaster = Nothing
    Public ReadOnly Property linkedstockno_NiceID As String
        Get
            If linkedstockno Is Nothing Then Return Nothing
            Return linkedstockno.ToString()
        End Get
    End Property


    Public Function isloadedLinkedstock() As Boolean
        If _Linkedstock Is Nothing Then Return False Else Return True

    End Function
    Public Sub unloadLinkedstock()
        _Linkedstock = Nothing
    End Sub

    ''' <summary>
    ''' Mirrors loadMasterstock for linkedstockno, including the silent exit in auto-load mode
    ''' without a context and the key-match shortcut.
    ''' </summary>
    Public Sub loadLinkedstock(optional reload As Boolean = false,Optional cached As Boolean = false)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad = True Then Exit Sub

            Throw New Exception("_ddx DataContext not set - loadLinkedstock")
        End If

        If _linkedstockno Is Nothing Then
            _Linkedstock = Nothing
        Else

            If _Linkedstock IsNot Nothing AndAlso reload = False AndAlso _Linkedstock IsNot Nothing AndAlso _Linkedstock.__primarykey = _linkedstockno Then Exit Sub
            If cached = false then
                _Linkedstock = ddx.Load(Of Global.melredor.Stock.Stmaster)(_linkedstockno)
            Else
                _Linkedstock = ddx.LoadCached(Of Global.melredor.Stock.Stmaster)(_linkedstockno)
            End If
            

        End If

    End Sub

    ''' <summary>
    ''' Same as setMasterstock: notification is raised only when the stored key actually changes, or
    ''' when nothing was cached and the key was set or cleared.
    ''' </summary>
    Public Sub setLinkedstock(ob As Global.melredor.Stock.Stmaster)
        Dim changed As Boolean

        If isloadedLinkedstock() Then
            If Me.Linkedstock IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If

        _Linkedstock = ob

        If ob Is Nothing Then
            _linkedstockno = Nothing
        Else

            If _linkedstockno IsNot Nothing AndAlso _linkedstockno = ob.__primarykey Then
                changed = False

            Else
                _linkedstockno = CInt(ob.__primarykey)

                changed = True

            End If

        End If

        If changed = True Then PropertyHasChanged("linkedstockno")

    End Sub


    ''' <summary>
    ''' Reference to a Stock_Unit_Price row. The existence check queries that type rather than
    ''' Stmaster; otherwise the handling matches the other foreign keys.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property linkedunitno As System.Nullable(Of Integer)
        Get
            Return _linkedunitno
        End Get
        Set(value As System.Nullable(Of Integer))
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = Me.PropertyModify("linkedunitno", value)
            If value Is Nothing Then
                If _linkedunitno IsNot Nothing Then changed = True
            Else
                If value.Equals(_linkedunitno) = False Then changed = True
            End If

            If changed Then
                If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso Not _ddx._loading And __checkForeignExists AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stock_Unit_Price)(value) Then
                    Throw New DatabaseNotFoundException($"STOCK_UNIT_PRICE #{value} Does Not Exist In Database [Stock_Combination]")
                End If

                _Linkedunit = Nothing
                _linkedunitno = value

                PropertyHasChanged("linkedunitno")
            End If
        End Set
    End Property
    Private _linkedunitno As System.Nullable(Of Integer)


    <Newtonsoft.Json.JsonIgnore>
    <Browsable(true)>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overridable ReadOnly Property Linkedunit As Global.melredor.Stock.Stock_Unit_Price
        Get
            ' Same lazy-load contract as the other navigation properties, against
            ' Stock_Unit_Price.
            If _linkedunitno Is Nothing Then Return Nothing

            If _Linkedunit Is Nothing Then
                If Me.__AutoLoad Then
                    loadLinkedunit()
                Else
                    Throw New Exception($"Attempted to access Linkedunit before calling loadLinkedunit [STOCK_UNIT_PRICE]")
                End If

            End If
            Return _Linkedunit
        End Get
    End Property
    Private _Linkedunit As Global.melredor.Stock.Stock_Unit_Price = Nothing
    Public ReadOnly Property linkedunitno_NiceID As String
        Get
            If linkedunitno Is Nothing Then Return Nothing
            Return linkedunitno.ToString()
        End Get
    End Property


    Public Function isloadedLinkedunit() As Boolean
        If _Linkedunit Is Nothing Then Return False Else Return True

    End Function
    Public Sub unloadLinkedunit()
        _Linkedunit = Nothing
    End Sub

    ''' <summary>
    ''' Mirrors loadMasterstock for linkedunitno.
    ''' </summary>
    Public Sub loadLinkedunit(optional reload As Boolean = false,Optional cached As Boolean = false)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad = True Then Exit Sub

            Throw New Exception("_ddx DataContext not set - loadLinkedunit")
        End If

        If _linkedunitno Is Nothing Then
            _Linkedunit = Nothing
        Else

            If _Linkedunit IsNot Nothing AndAlso reload = False AndAlso _Linkedunit IsNot Nothing AndAlso _Linkedunit.__primarykey = _linkedunitno Then Exit Sub
            If cached = false then
                _Linkedunit = ddx.Load(Of Global.melredor.Stock.Stock_Unit_Price)(_linkedunitno)
            Else
                _Linkedunit = ddx.LoadCached(Of Global.melredor.Stock.Stock_Unit_Price)(_linkedunitno)
            End If
            

        End If

    End Sub

    ''' <summary>
    ''' Same object-and-key assignment as setMasterstock, for the unit price reference.
    ''' </summary>
    Public Sub setLinkedunit(ob As Global.melredor.Stock.Stock_Unit_Price)
        Dim changed As Boolean

        If isloadedLinkedunit() Then
            If Me.Linkedunit IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If

        _Linkedunit = ob

        If ob Is Nothing Then
            _linkedunitno = Nothing
        Else

            If _linkedunitno IsNot Nothing AndAlso _linkedunitno = ob.__primarykey Then
                changed = False

            Else
                _linkedunitno = CInt(ob.__primarykey)

                changed = True

            End If

        End If

        If changed = True Then PropertyHasChanged("linkedunitno")

    End Sub


    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property is_default As Boolean
        Get
            Return _is_default
        End Get
        Set(value As Boolean)

            ' Plain flag setter: PropertyModify may rewrite the value, and notification fires only
            ' on an actual change.
            Dim changed As Boolean = False
            value = Me.PropertyModify("is_default", value)
            If value <> _is_default Then changed = True


            If changed Then
                _is_default = value

                PropertyHasChanged("is_default")
            End If
        End Set
    End Property
    Private _is_default As Boolean


    ''' <summary>
    ''' Name-to-type map used to sanitize incoming dictionaries. Besides the five columns, it also
    ''' lists the navigation names typed as nullable integers, so entries under those names are
    ''' described too.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim f As New Dictionary(Of String, Type)(5)
        f("stockcombinationno") = GetType(Integer)
        f("masterstockno") = GetType(System.Nullable(Of Integer))
        f("Masterstock") = GetType(System.Nullable(Of Integer))
        f("linkedstockno") = GetType(System.Nullable(Of Integer))
        f("Linkedstock") = GetType(System.Nullable(Of Integer))
        f("linkedunitno") = GetType(System.Nullable(Of Integer))
        f("Linkedunit") = GetType(System.Nullable(Of Integer))
        f("is_default") = GetType(Boolean)
        Return f

    End Function
    ''' <summary>
    ''' Delegates to DDBase.SanitizeDictionary with this entity's field map; the returned dictionary
    ''' is what _FromDictionary reads when sanitize is True.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDBase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Writes backing fields directly: no PropertyModify, no existence check, no notification, and
    ''' cached related objects are kept. Keys missing from the dictionary leave their fields
    ''' untouched.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize = True Then dict = _SanitizeDictionary(dict)

        Dim o As Object = Nothing
        If dict.TryGetValue("stockcombinationno", o) Then


            ' DBNull becomes Nothing. For the Integer key that stores 0, and for is_default it
            ' stores False, since value types take their defaults from Nothing.
            If o Is DBNull.Value Then
                _stockcombinationno = Nothing
            Else
                
                _stockcombinationno = CInt(o)
            End If

        End If
        If dict.TryGetValue("masterstockno", o) Then


            If o Is DBNull.Value Then
                _masterstockno = Nothing
            Else
                
                ' The boxed value is converted to Nullable(Of Integer) at run time, so a value
                ' that cannot convert throws here. The cached Masterstock is not cleared;
                ' loadMasterstock's key comparison catches a mismatch.
                _masterstockno = o
            End If

        End If
        If dict.TryGetValue("linkedstockno", o) Then


            If o Is DBNull.Value Then
                _linkedstockno = Nothing
            Else
                
                _linkedstockno = o
            End If

        End If
        If dict.TryGetValue("linkedunitno", o) Then


            If o Is DBNull.Value Then
                _linkedunitno = Nothing
            Else
                
                _linkedunitno = o
            End If

        End If
        If dict.TryGetValue("is_default", o) Then


            If o Is DBNull.Value Then
                _is_default =Nothing
            Else
                
                _is_default = CBool(o)
            End If

        End If
        
    End Sub

    ''' <summary>
    ''' Emits the five column values under the same names _FromDictionary reads, so a round trip
    ''' restores the fields. Null foreign keys are stored as Nothing, not DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(5)
        
        dict("stockcombinationno") = Me._stockcombinationno
        dict("masterstockno") = Me._masterstockno
        dict("linkedstockno") = Me._linkedstockno
        dict("linkedunitno") = Me._linkedunitno
        dict("is_default") = Me._is_default
        Return dict

    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, and columns absent from it are skipped. Like
    ''' _FromDictionary, this fills fields without notification or clearing cached related objects.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("stockcombinationno", i) Then


            If reader.IsDBNull(i) Then
                _stockcombinationno = Nothing
            Else
                
                ' GetInt32 expects an integer-typed column at that ordinal; another type makes the
                ' reader throw.
                _stockcombinationno = reader.GetInt32(i)
            End If

        End If
        If colidx.TryGetValue("masterstockno", i) Then


            If reader.IsDBNull(i) Then
                _masterstockno = Nothing
            Else
                
                _masterstockno = reader.GetInt32(i)
            End If

        End If
        If colidx.TryGetValue("linkedstockno", i) Then


            If reader.IsDBNull(i) Then
                _linkedstockno = Nothing
            Else
                
                _linkedstockno = reader.GetInt32(i)
            End If

        End If
        If colidx.TryGetValue("linkedunitno", i) Then


            If reader.IsDBNull(i) Then
                _linkedunitno = Nothing
            Else
                
                _linkedunitno = reader.GetInt32(i)
            End If

        End If
        If colidx.TryGetValue("is_default", i) Then


            If reader.IsDBNull(i) Then
                ' A NULL flag column is read as False.
                _is_default =Nothing
            Else
                
                _is_default = reader.GetBoolean(i)
            End If

        End If
        
    End Sub


End Class
End Namespace
