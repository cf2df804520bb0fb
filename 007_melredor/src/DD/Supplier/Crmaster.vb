' Holds one CRMASTER row as typed properties over private backing fields, and connects it to
' DDbase through the table-name, key and key-column overrides. Values arrive by two routes. The
' public setters cut strings, clamp decimals, pass each value through PropertyModify, check link
' keys against the data context, and call PropertyHasChanged only on a real change.
' _FromDictionary and _FromSQLReader write the fields directly and raise no change notification.
' Each nullable link key is paired with a cached linked record: its load method fills the cache,
' its unload method drops it, its key setter clears it, and its set method replaces it together
' with the key. The decimal and link-key setters read _ddx._loading, so clamping and existence
' checks depend on whether the data context is loading when a value is assigned.
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Namespace DD.Supplier

    ''' <summary>
    ''' Record for one CRMASTER row. Only members marked DataMember are written by DataContract
    ''' serialisation and by Json.NET, which honours that opt-in. Linked records travel as their key
    ''' columns only.
    ''' </summary>
    <DataContract()>
    <System.Serializable()>
    Public Class Crmaster
        Inherits DDbase
        ''' <summary>
        ''' Table name used by DDbase when this record is read or written.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __table() As String
            Get
                ' DDbase reads this name whenever the record is read or written. It is a fixed
                ' literal, independent of the key and column overrides below, so it must match the
                ' table exactly.
                Return "CRMASTER"
            End Get
        End Property

        ''' <summary>
        ''' Key for DDbase. The setter converts with CInt and goes through the creditorno setter, so
        ''' PropertyModify and change notification apply. A value that cannot be converted throws
        ''' InvalidCastException.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides Property __primarykey() As Object
            Get
                ' The Integer comes back boxed. Two records with the same key give equal values
                ' but not the same object, so compare keys with = or Equals, never with Is.
                Return Me.creditorno
            End Get
            Set(ByVal value As Object)
                ' CInt rounds fractional keys with banker's rounding. For example, 2.5 becomes 2.
                Me.creditorno = CInt(value)
            End Set
        End Property

        ''' <summary>
        ''' Must name the same column that __primarykey reads, or DDbase will pair the key value
        ''' with the wrong column.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                ' _FromDictionary, _ToDictionary and _FromSQLReader all use the same literal
                ' "creditorno". Renaming the column means changing this string and those lookups
                ' together.
                Return "creditorno"
            End Get
        End Property

        ''' <summary>
        ''' Key as text. It has no DataMember, so it is left out of serialised output.
        ''' </summary>
        Public ReadOnly Property creditorno_NiceID As String
            Get
                ' Always returns text, because an Integer always has a value. A record whose key
                ' was never set shows "0", and a key of 1234 shows "1234".
                Return Me.creditorno.ToString()
            End Get
        End Property

        ''' <summary>
        ''' Plain Integer key with no range or existence check. 0 is a valid stored value here,
        ''' unlike the nullable link keys.
        ''' </summary>
        <DataMember()>
        Public Overridable Property creditorno() As Integer
            Get
                Return _creditorno
            End Get
            Set(ByVal value As Integer)
                ' Every setter follows the same order: limit the value, pass it through
                ' PropertyModify, compare it with the stored value, then store it and notify only
                ' when it differs.
                Dim hasChanged As Boolean = False
                ' PropertyModify receives the boxed Integer and may return a different object.
                ' CInt turns it back, so a returned Nothing stores 0 and a returned "42" stores
                ' 42.
                value = CInt(Me.PropertyModify("creditorno", value))
                ' Assigning the current key again leaves the field alone and skips
                ' PropertyHasChanged, so repeated writes of the same value stay quiet.
                If (Not (_creditorno = value)) Then hasChanged = True

                If (hasChanged) Then
                    _creditorno = value
                    ' Raised after the field is written, so a handler that reads creditorno or
                    ' __primarykey already sees the new key.
                    PropertyHasChanged("creditorno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing key. The bulk loaders write it directly, so it can change without PropertyModify
        ''' or PropertyHasChanged being called.
        ''' </summary>
        Private _creditorno As Integer
        ''' <summary>
        ''' Plain Integer with no existence check, unlike the nullable link keys below.
        ''' </summary>
        <DataMember()>
        Public Overridable Property addressno() As Integer
            Get
                Return _addressno
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                ' CInt rounds half to even, so a PropertyModify result of 7.5 stores 8 and 6.5
                ' stores 6. A result outside the Integer range throws OverflowException before
                ' anything is stored.
                value = CInt(Me.PropertyModify("addressno", value))
                ' addressno has no cached link object. Unlike the nullable keys, a change here
                ' clears no cache and asks the data context nothing.
                If (Not (_addressno = value)) Then hasChanged = True

                If (hasChanged) Then
                    _addressno = value
                    PropertyHasChanged("addressno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing field. A DBNull read in either bulk loader stores 0 here, so a stored 0 and a
        ''' missing value look the same afterwards.
        ''' </summary>
        Private _addressno As Integer
        ''' <summary>
        ''' Booleans have no limits. Only PropertyModify and the equality test decide whether a
        ''' change is raised.
        ''' </summary>
        <DataMember()>
        Public Overridable Property aktief() As Boolean
            Get
                Return _aktief
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                ' CBool accepts what PropertyModify returns. Any nonzero number gives True,
                ' Nothing gives False, and the strings "True" and "False" are parsed. Other text
                ' throws InvalidCastException.
                value = CBool(Me.PropertyModify("aktief", value))
                ' Only a flip from True to False, or back, reaches the store and the notification
                ' below.
                If (Not (_aktief = value)) Then hasChanged = True

                If (hasChanged) Then
                    _aktief = value
                    ' The name passed is the property name, the same string used as the key in
                    ' _Fields and both bulk loaders.
                    PropertyHasChanged("aktief")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Starts as False and also loads as False from DBNull, so False and an unknown value
        ''' cannot be told apart.
        ''' </summary>
        Private _aktief As Boolean
        ''' <summary>
        ''' Decimal bounded by the precision 7, scale 2 limits from Main. The three ways in differ:
        ''' this setter clamps both ends outside loading, _FromSQLReader clamps only the top, and
        ''' _FromDictionary clamps neither.
        ''' </summary>
        <DataMember()>
        Public Overridable Property autodiscount() As Decimal
            Get
                Return _autodiscount
            End Get
            Set(ByVal value As Decimal)
                Dim hasChanged As Boolean = False
                ' Amounts above the precision-7, scale-2 limit from Main are clamped, except while
                ' the data context is loading. Loaded values pass through unchanged, so a record
                ' can hold a value the setter would not accept.
                If (value > (Main.MaxValuePrecisionScale(7, 2))) Then
                    ' A record with no data context counts as not loading, so a detached record is
                    ' always clamped.
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        ' The stored amount becomes exactly the bound. Setting the same oversized
                        ' amount twice calls PropertyHasChanged only the first time, because the
                        ' second clamped value equals the stored one.
                        value = Main.MaxValuePrecisionScale(7, 2)
                    End If
                End If
                ' The lower bound follows the same rule: it is clamped outside loading and kept
                ' as-is while loading.
                If (value < (Main.MinValuePrecisionScale(7, 2))) Then
                    ' Loading suspends the lower bound as well, so a very negative amount assigned
                    ' while loading keeps its full size.
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        ' PropertyModify then sees this bound in place of the original amount.
                        value = Main.MinValuePrecisionScale(7, 2)
                    End If
                End If

                ' PropertyModify runs after clamping, and its result is not clamped again.
                value = CDec(Me.PropertyModify("autodiscount", value))
                ' Decimal equality ignores trailing zeros, so 1.5 and 1.50 do not count as a
                ' change.
                If (Not (_autodiscount = value)) Then hasChanged = True

                ' Clamping never sets hasChanged on its own, unlike string truncation. Only the
                ' comparison with the stored amount decides.
                If (hasChanged) Then
                    _autodiscount = value
                    PropertyHasChanged("autodiscount")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing amount. _FromSQLReader caps it at the maximum, but _FromDictionary stores
        ''' whatever Decimal it is given.
        ''' </summary>
        Private _autodiscount As Decimal
        ''' <summary>
        ''' Plain flag with no limits. The setter runs only PropertyModify and the equality test,
        ''' and the bulk loaders map DBNull to False.
        ''' </summary>
        <DataMember()>
        Public Overridable Property backorder() As Boolean
            Get
                Return _backorder
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                ' If PropertyModify returns Nothing, CBool gives False, so the flag is switched
                ' off.
                value = CBool(Me.PropertyModify("backorder", value))
                If (Not (_backorder = value)) Then hasChanged = True

                If (hasChanged) Then
                    _backorder = value
                    PropertyHasChanged("backorder")
                End If
            End Set
        End Property
        Private _backorder As Boolean
        ''' <summary>
        ''' Text held to 20 characters by this setter only. _FromDictionary and _FromSQLReader store
        ''' longer text as they receive it, so reads can return more than 20 characters.
        ''' </summary>
        <DataMember()>
        Public Overridable Property bankaccno() As String
            Get
                Return _bankaccno
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' Strings over 20 characters keep only the first 20. For example, a 25-character
                ' value is stored as characters 0 to 19. Truncating always counts as a change, so
                ' PropertyHasChanged fires even when the cut result equals the stored value.
                If (Not (value Is Nothing) AndAlso value.Length > 20) Then
                    value = value.Substring(0, 20)
                    ' Once set here, hasChanged stays True whatever the comparison below finds.
                    hasChanged = True
                End If
                ' PropertyModify sees the already truncated value. Whatever it returns is stored
                ' without being truncated again.
                value = CStr(Me.PropertyModify("bankaccno", value))
                ' Nothing and the empty string are different values here. Assigning "" over
                ' Nothing, or Nothing over "", both count as a change.
                If (value Is Nothing) Then
                    ' Clearing a value that is already Nothing raises nothing.
                    If (Not (_bankaccno Is Nothing)) Then hasChanged = True
                Else
                    ' String.Equals is ordinal and case-sensitive, so "abc" replacing "ABC" counts
                    ' as a change.
                    If (value.Equals(_bankaccno) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    ' What is stored is the result of PropertyModify, not the text the caller
                    ' passed in.
                    _bankaccno = value
                    PropertyHasChanged("bankaccno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing text. It may hold more than 20 characters when filled by a bulk loader.
        ''' </summary>
        Private _bankaccno As String
        ''' <summary>
        ''' Nullable key for C_BANKBRANCHES. Empty means no link. Setting it validates the key,
        ''' drops the loaded Bankbranch object and raises the change.
        ''' </summary>
        <DataMember()>
        Public Overridable Property bankbranchno() As System.Nullable(Of Integer)
            Get
                Return _bankbranchno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                ' A value of 0 becomes "no link" before anything else runs, so 0 is never stored
                ' as a key through this setter. A value that is already Nothing stays Nothing,
                ' because comparing an empty Nullable with 0 gives Nothing, and the If treats that
                ' as False.
                If value = 0 Then value = Nothing
                ' PropertyModify sees Nothing for an input of 0. Its result is not mapped again,
                ' so if it returns 0, that 0 is stored and checked for existence like any other
                ' key.
                value = DirectCast(Me.PropertyModify("bankbranchno", value), System.Nullable(Of Integer))
                ' Two empty keys compare as no change, so clearing an already empty link raises
                ' nothing and keeps any cached object.
                If (value Is Nothing) Then
                    If (Not (_bankbranchno Is Nothing)) Then hasChanged = True
                Else
                    ' Equals boxes the stored key and compares the integers. For example, 7 over 7
                    ' is no change, while 7 over an empty key is a change.
                    If (value.Equals(_bankbranchno) = False) Then hasChanged = True
                End If
                ' The existence check is the only step that can stop the assignment. It is skipped
                ' when there is no data context, when the new value is empty, while the context is
                ' loading, or when __checkForeignExists is off. The And is not short-circuiting,
                ' so __checkForeignExists is read even while loading.
                If hasChanged Then
                    'only validate if value has actually changed..
                    If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        ' A missing row throws before either field is written, so the old key and
                        ' any loaded Bankbranch object stay as they were.
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Bankbranches)(value) Then
                            ' For a key of 12 the message reads "C_BANKBRANCHES #12 Does Not Exist
                            ' In Database [Crmaster]", so the rejected key can be read from the
                            ' text.
                            Throw New DatabaseNotFoundException(String.Format("C_BANKBRANCHES #{0} Does Not Exist In Database [Crmaster]", value))
                        End If
                    End If
                    ' The cached object is dropped before the new key is stored, so the next read
                    ' of Bankbranch loads the row for the new key instead of returning the old
                    ' one.
                    _Bankbranch = CType(Nothing, Common.C_Bankbranches)
                    _bankbranchno = value
                    ' The notification names only the key property. Bankbranch raises nothing of
                    ' its own, so anything showing it must react to bankbranchno.
                    PropertyHasChanged("bankbranchno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing key. The setter and setBankbranch keep it in step with _Bankbranch, but the bulk
        ''' loaders change it alone.
        ''' </summary>
        Private _bankbranchno As System.Nullable(Of Integer)
        ''' <summary>
        ''' Linked record for bankbranchno. It is not serialised, and it is loaded on demand only
        ''' when __AutoLoad is on.
        ''' </summary>
        <JsonIgnore()>
        <IgnoreDataMember()>
        <System.ComponentModel.Browsable(True)>
        Public Overridable ReadOnly Property Bankbranch As Global.melredor.Common.C_Bankbranches
            Get
                ' An empty key returns Nothing without loading or throwing, whatever __AutoLoad is
                ' set to.
                If (Not (_bankbranchno.HasValue)) Then Return Nothing

                ' A linked row can only be read after loadBankbranch has filled the cache, unless
                ' __AutoLoad lets the getter load it on demand. With __AutoLoad off, reading an
                ' unloaded link throws.
                If (_Bankbranch Is Nothing) Then
                    ' With __AutoLoad on, a property read can reach the database. loadBankbranch
                    ' then runs with its defaults: no forced reload, and Load rather than
                    ' LoadCached.
                    If (Me.__AutoLoad = True) Then
                        Me.loadBankbranch()
                    Else
                        ' Thrown as a plain Exception, so a caller cannot catch it by a more
                        ' specific type. The key and cache are left unchanged.
                        Throw New Exception("Attempted to access Bankbranch before calling loadBankbranch [C_BANKBRANCHES]")
                    End If
                End If

                ' This can still be Nothing after an auto-load, when Load found no row or there
                ' was no data context, so callers need their own Nothing check.
                Return _Bankbranch
            End Get
        End Property
        ''' <summary>
        ''' Cache for the linked record. Nothing means either not loaded or no link. Check
        ''' bankbranchno to tell the two apart.
        ''' </summary>
        Private _Bankbranch As Global.melredor.Common.C_Bankbranches = Nothing

        ''' <summary>
        ''' Returns Nothing, not an empty string, when there is no link.
        ''' </summary>
        Public ReadOnly Property bankbranchno_NiceID As String
            Get
                If Not bankbranchno.HasValue Then Return Nothing
                ' A stored 0, which only the bulk loaders can produce, shows here as "0" and not
                ' as Nothing.
                Return bankbranchno.Value.ToString()
            End Get
        End Property
        ''' <summary>
        ''' True only when an object is cached. This does not prove the object's key still matches
        ''' bankbranchno.
        ''' </summary>
        Public Function isloadedBankbranch() As Boolean
            ' Reads only the field, so it never loads and never throws, unlike the Bankbranch
            ' getter.
            If (_Bankbranch Is Nothing) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Drops the cached object only. The key and the change state are left alone.
        ''' </summary>
        Public Sub unloadBankbranch()
            ' With __AutoLoad off, the next Bankbranch read throws until loadBankbranch is called
            ' again.
            _Bankbranch = Nothing
        End Sub
        ''' <summary>
        ''' Fills the Bankbranch cache from the data context. Without reload, an object already
        ''' cached is reused only when its key still matches.
        ''' </summary>
        Public Sub loadBankbranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' The context is read once into a local, so the null test and the later Load use the
            ' same reference.
            Dim ddx = _ddx
            ' Without a data context this is a silent no-op when __AutoLoad is on. The Bankbranch
            ' getter then returns Nothing even though bankbranchno has a value. With __AutoLoad
            ' off it throws instead.
            If (ddx Is Nothing) Then
                ' The Bankbranch getter calls in here only with __AutoLoad on, so when reached
                ' from the getter this branch returns quietly.
                If (Me.__AutoLoad = True) Then
                    Return
                Else
                    ' Reached only by a direct call with __AutoLoad off and no context.
                    Throw New Exception("_ddx DataContext not set - loadBankbranch")
                End If
            End If
            ' An empty key always clears the cached object, even when reload is False, so the
            ' cache cannot outlive the link.
            If Not _bankbranchno.HasValue Then
                ' This also clears a cache that a bulk load may have left behind after it emptied
                ' the key without touching _Bankbranch.
                _Bankbranch = Nothing
                Return
            End If
            ' With reload True this whole block is skipped, and the row is always fetched again.
            If (Not (_Bankbranch Is Nothing)) Then
                If (reload = False) Then
                    ' The empty Then branch is deliberate. A loaded object whose key no longer
                    ' matches _bankbranchno falls through and is loaded again even when reload is
                    ' False. A matching key returns early and keeps the object already held.
                    If _Bankbranch IsNot Nothing AndAlso DirectCast(_Bankbranch, Common.C_Bankbranches).__primarykey <> _bankbranchno Then
                    Else
                        Return
                    End If
                End If
            End If
            ' cached selects LoadCached over Load. Either result is stored as-is, so a Nothing
            ' result leaves the link unloaded and a later getter call tries again.
            If (cached) Then
                ' _bankbranchno always has a value here, because the empty case returned above.
                _Bankbranch = ddx.LoadCached(Of Global.melredor.Common.C_Bankbranches)(_bankbranchno)
            Else
                _Bankbranch = ddx.Load(Of Global.melredor.Common.C_Bankbranches)(_bankbranchno)
            End If
        End Sub
        ''' <summary>
        ''' Sets the link from an object instead of a key. The object is cached as-is and the key is
        ''' copied from its __primarykey. Unlike the bankbranchno setter, this skips the 0-to-empty
        ''' rule, the existence check and PropertyModify.
        ''' </summary>
        Public Sub setBankbranch(ByVal ob As Global.melredor.Common.C_Bankbranches)
            ' hasChanged only controls the notification at the end. The cache assignment below
            ' runs on every call.
            Dim hasChanged = False
            ' When nothing was loaded, any call counts as a change. When an object was loaded,
            ' only a different instance counts, compared by reference and not by key.
            If (isloadedBankbranch()) Then
                ' The cache is set, so the getter returns it without loading. If bankbranchno is
                ' empty, the getter gives Nothing, and any ob that is not Nothing then counts as
                ' different.
                If (Me.Bankbranch IsNot ob) Then hasChanged = True
            Else
                ' With nothing cached, even passing Nothing over an empty key calls
                ' PropertyHasChanged for bankbranchno.
                hasChanged = True
            End If

            ' The cache is replaced before the key is examined, so it changes even on the early
            ' return below.
            _Bankbranch = ob
            ' Passing Nothing clears both the cache and the key. The change is raised only if an
            ' object had been loaded that was not Nothing, or if nothing was loaded at all.
            If (ob Is Nothing) Then
                ' Clearing through this method never asks the data context and never runs
                ' PropertyModify.
                _bankbranchno = CType(Nothing, System.Nullable(Of Integer))
            Else
                ' If the key already matches, the new object replaces the cached one, but no
                ' change is raised because the stored key did not move. This return also skips the
                ' notification that the reference check above may have asked for.
                If _bankbranchno.HasValue AndAlso _bankbranchno = DirectCast(ob, Common.C_Bankbranches).__primarykey Then Return
                ' Convert.ToInt32 accepts any convertible key type. A key that does not fit in an
                ' Integer throws OverflowException after _Bankbranch has already been replaced.
                _bankbranchno = Convert.ToInt32(DirectCast(ob, Common.C_Bankbranches).__primarykey)
                ' Reaching here means the key differed or was empty, so a change is raised even
                ' when ob is the instance already cached.
                hasChanged = True
            End If
            ' The notification names the key property, so handlers of bankbranchno see
            ' object-based and key-based changes alike.
            If (hasChanged) Then PropertyHasChanged("bankbranchno")
        End Sub
        ''' <summary>
        ''' Nullable key for C_BANKS, with the same rules as bankbranchno: 0 becomes empty, the key
        ''' is checked against the database, and the cache is reset on change.
        ''' </summary>
        <DataMember()>
        Public Overridable Property bankno() As System.Nullable(Of Integer)
            Get
                Return _bankno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                ' 0 clears the link. Nothing stays Nothing, because the comparison with 0 gives
                ' Nothing.
                If value = 0 Then value = Nothing
                ' If PropertyModify returns 0, that 0 is stored as a real key, because the mapping
                ' to empty ran before the call.
                value = DirectCast(Me.PropertyModify("bankno", value), System.Nullable(Of Integer))
                If (value Is Nothing) Then
                    ' Clearing an already empty bankno raises nothing and leaves _Bank untouched.
                    If (Not (_bankno Is Nothing)) Then hasChanged = True
                Else
                    ' For example, 3 over 3 is no change and skips the database check, while 3
                    ' over 4 runs it.
                    If (value.Equals(_bankno) = False) Then hasChanged = True
                End If
                If hasChanged Then
                    'only validate if value has actually changed..
                    If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Banks)(value) Then
                            ' Throws before any field changes, so the old key and Bank object are
                            ' kept.
                            Throw New DatabaseNotFoundException(String.Format("C_BANKS #{0} Does Not Exist In Database [Crmaster]", value))
                        End If
                    End If
                    ' Forces the next read of Bank to load the record for the new key.
                    _Bank = CType(Nothing, Common.C_Banks)
                    _bankno = value
                    ' Bank gets no notification of its own. Handlers that show the bank watch
                    ' bankno.
                    PropertyHasChanged("bankno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing key. The bulk loaders can change it without clearing _Bank, and loadBank then
        ''' compares the two.
        ''' </summary>
        Private _bankno As System.Nullable(Of Integer)
        ''' <summary>
        ''' Linked C_BANKS record, left out of both Json.NET and DataContract output.
        ''' Browsable(True) keeps it visible to property grids.
        ''' </summary>
        <JsonIgnore()>
        <IgnoreDataMember()>
        <System.ComponentModel.Browsable(True)>
        Public Overridable ReadOnly Property Bank As Global.melredor.Common.C_Banks
            Get
                ' An empty key always returns Nothing. An unloaded key either loads the record or
                ' throws, depending on __AutoLoad.
                If (Not (_bankno.HasValue)) Then Return Nothing

                If (_Bank Is Nothing) Then
                    ' Auto-loading calls loadBank with its defaults, so a read uses Load and never
                    ' LoadCached.
                    If (Me.__AutoLoad = True) Then
                        Me.loadBank()
                    Else
                        ' The message names loadBank, which must run first when __AutoLoad is off.
                        Throw New Exception("Attempted to access Bank before calling loadBank [C_BANKS]")
                    End If
                End If

                ' This can be Nothing even with a key, when the load found no row or there was no
                ' data context.
                Return _Bank
            End Get
        End Property
        ''' <summary>
        ''' Cache paired with _bankno. setBank and the bankno setter are the members that keep the
        ''' two aligned.
        ''' </summary>
        Private _Bank As Global.melredor.Common.C_Banks = Nothing

        ''' <summary>
        ''' Follows the key: Nothing when bankno is empty, otherwise its digits, so a key of 3 gives
        ''' "3".
        ''' </summary>
        Public ReadOnly Property bankno_NiceID As String
            Get
                If Not bankno.HasValue Then Return Nothing
                Return bankno.Value.ToString()
            End Get
        End Property
        ''' <summary>
        ''' Tests the field directly, so it never triggers loading.
        ''' </summary>
        Public Function isloadedBank() As Boolean
            If (_Bank Is Nothing) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Only the cache is dropped. bankno keeps its value, so a later load fetches the same row
        ''' again.
        ''' </summary>
        Public Sub unloadBank()
            _Bank = Nothing
        End Sub
        ''' <summary>
        ''' Without reload, a cached Bank is kept only while its key equals bankno. Otherwise it is
        ''' loaded again.
        ''' </summary>
        Public Sub loadBank(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' Read once, so the null test and the Load call use the same context.
            Dim ddx = _ddx
            If (ddx Is Nothing) Then
                If (Me.__AutoLoad = True) Then
                    ' The Bank getter relies on this quiet return, since it calls in only with
                    ' __AutoLoad on.
                    Return
                Else
                    ' Only a direct call with __AutoLoad off and no context reaches this.
                    Throw New Exception("_ddx DataContext not set - loadBank")
                End If
            End If
            If Not _bankno.HasValue Then
                ' Drops a cache that a bulk load may have left behind when it emptied bankno.
                _Bank = Nothing
                Return
            End If
            If (Not (_Bank Is Nothing)) Then
                If (reload = False) Then
                    ' The empty Then branch means a key mismatch falls through to the load below.
                    If _Bank IsNot Nothing AndAlso DirectCast(_Bank, Common.C_Banks).__primarykey <> _bankno Then
                    Else
                        Return
                    End If
                End If
            End If
            ' The empty-key case already returned, so _bankno has a value for both calls.
            If (cached) Then
                _Bank = ddx.LoadCached(Of Global.melredor.Common.C_Banks)(_bankno)
            Else
                ' A Nothing result replaces the cache as well, so a failed lookup discards the
                ' previous Bank.
                _Bank = ddx.Load(Of Global.melredor.Common.C_Banks)(_bankno)
            End If
        End Sub
        ''' <summary>
        ''' Caches the given object and copies its key. The 0-to-empty rule, the existence check and
        ''' PropertyModify are all bypassed.
        ''' </summary>
        Public Sub setBank(ByVal ob As Global.melredor.Common.C_Banks)
            ' This only decides the notification. The cache is replaced a few steps below on every
            ' call.
            Dim hasChanged = False
            If (isloadedBank()) Then
                ' The cache is set, so the getter does not load here. With bankno empty it returns
                ' Nothing, and any ob that is not Nothing then counts as new.
                If (Me.Bank IsNot ob) Then hasChanged = True
            Else
                ' With nothing cached, any call counts as a change, even Nothing passed over an
                ' empty bankno.
                hasChanged = True
            End If

            ' Assigned before the key test, so the new instance is kept even when the early return
            ' below skips the notification.
            _Bank = ob
            If (ob Is Nothing) Then
                ' No database check and no PropertyModify run when the link is cleared through
                ' setBank.
                _bankno = CType(Nothing, System.Nullable(Of Integer))
            Else
                ' A matching key returns without notification, even when a different instance was
                ' passed.
                If _bankno.HasValue AndAlso _bankno = DirectCast(ob, Common.C_Banks).__primarykey Then Return
                ' Convert.ToInt32 accepts a boxed Long or Decimal key. A Decimal is rounded half
                ' to even, so a key of 4.5 becomes 4.
                _bankno = Convert.ToInt32(DirectCast(ob, Common.C_Banks).__primarykey)
                ' A moved key always raises the notification, whatever the reference test found.
                hasChanged = True
            End If
            ' The notification names bankno, the same name the key setter uses.
            If (hasChanged) Then PropertyHasChanged("bankno")
        End Sub
        ''' <summary>
        ''' Nullable key for C_BANKACCOUNTYPE. The property is banktypeno, but the linked record is
        ''' named Banktype.
        ''' </summary>
        <DataMember()>
        Public Overridable Property banktypeno() As System.Nullable(Of Integer)
            Get
                Return _banktypeno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                ' 0 clears the link before PropertyModify sees the value.
                If value = 0 Then value = Nothing
                ' After PropertyModify, a returned 0 is stored as a real key. Only the 0 passed in
                ' by the caller is mapped to empty.
                value = DirectCast(Me.PropertyModify("banktypeno", value), System.Nullable(Of Integer))
                If (value Is Nothing) Then
                    ' An empty key over an empty key is no change, and _Banktype is kept.
                    If (Not (_banktypeno Is Nothing)) Then hasChanged = True
                Else
                    ' For example, 2 over 5 is a change and triggers the C_BANKACCOUNTYPE check,
                    ' while 5 over 5 is not a change.
                    If (value.Equals(_banktypeno) = False) Then hasChanged = True
                End If
                If hasChanged Then
                    'only validate if value has actually changed..
                    If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        ' Exists receives the Nullable key, which always has a value here because
                        ' an empty key skips the check.
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Bankaccountype)(value) Then
                            ' Throws before any field changes, so the old key and cache are kept.
                            Throw New DatabaseNotFoundException(String.Format("C_BANKACCOUNTYPE #{0} Does Not Exist In Database [Crmaster]", value))
                        End If
                    End If
                    ' Drops the cached type so the next read loads the record for the new key.
                    _Banktype = CType(Nothing, Common.C_Bankaccountype)
                    _banktypeno = value
                    ' Only banktypeno is announced. Banktype has no notification of its own.
                    PropertyHasChanged("banktypeno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing key. _FromDictionary and _FromSQLReader overwrite it without touching _Banktype.
        ''' </summary>
        Private _banktypeno As System.Nullable(Of Integer)
        ''' <summary>
        ''' Linked C_BANKACCOUNTYPE record, kept out of serialised output and shown in property
        ''' grids.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <JsonIgnore()>
        <IgnoreDataMember()>
        Public Overridable ReadOnly Property Banktype As Global.melredor.Common.C_Bankaccountype
            Get
                ' Returns Nothing for an empty key. An unloaded key loads on demand only when
                ' __AutoLoad is on.
                If (Not (_banktypeno.HasValue)) Then Return Nothing

                If (_Banktype Is Nothing) Then
                    If (Me.__AutoLoad = True) Then
                        ' Auto-loading calls loadBanktype with its defaults: no forced reload, and
                        ' Load rather than LoadCached.
                        Me.loadBanktype()
                    Else
                        ' Raised when a key is set, nothing is cached and __AutoLoad is off.
                        Throw New Exception("Attempted to access Banktype before calling loadBanktype [C_BANKACCOUNTYPE]")
                    End If
                End If

                ' Nothing is possible here after an auto-load that found no row or had no data
                ' context.
                Return _Banktype
            End Get
        End Property
        ''' <summary>
        ''' Cache for the Banktype link. The banktypeno setter and unloadBanktype clear it, and
        ''' loadBanktype and setBanktype fill it.
        ''' </summary>
        Private _Banktype As Global.melredor.Common.C_Bankaccountype = Nothing

        ''' <summary>
        ''' A key of 5 shows as "5". An empty key gives Nothing, not an empty string.
        ''' </summary>
        Public ReadOnly Property banktypeno_NiceID As String
            Get
                If Not banktypeno.HasValue Then Return Nothing
                Return banktypeno.Value.ToString()
            End Get
        End Property
        ''' <summary>
        ''' Reads the field only, with no load and no exception.
        ''' </summary>
        Public Function isloadedBanktype() As Boolean
            If (_Banktype Is Nothing) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Leaves banktypeno alone, so the next load fetches the same row again.
        ''' </summary>
        Public Sub unloadBanktype()
            _Banktype = Nothing
        End Sub
        ''' <summary>
        ''' A cached type whose key differs from banktypeno is loaded again even when reload is
        ''' False.
        ''' </summary>
        Public Sub loadBanktype(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' The context is read once, for both the test and the load.
            Dim ddx = _ddx
            If (ddx Is Nothing) Then
                If (Me.__AutoLoad = True) Then
                    ' The Banktype getter reaches this only with __AutoLoad on, so from there it
                    ' returns quietly.
                    Return
                Else
                    ' Only direct calls with __AutoLoad off get here.
                    Throw New Exception("_ddx DataContext not set - loadBanktype")
                End If
            End If
            If Not _banktypeno.HasValue Then
                ' This also clears a cache a bulk load may have left after it emptied the key.
                _Banktype = Nothing
                Return
            End If
            If (Not (_Banktype Is Nothing)) Then
                If (reload = False) Then
                    If _Banktype IsNot Nothing AndAlso DirectCast(_Banktype, Common.C_Bankaccountype).__primarykey <> _banktypeno Then
                    Else
                        Return
                    End If
                End If
            End If
            If (cached) Then
                ' The empty case returned above, so _banktypeno has a value for either call.
                _Banktype = ddx.LoadCached(Of Global.melredor.Common.C_Bankaccountype)(_banktypeno)
            Else
                ' A Nothing result replaces the cache too, so a failed load leaves nothing cached.
                _Banktype = ddx.Load(Of Global.melredor.Common.C_Bankaccountype)(_banktypeno)
            End If
        End Sub
        ''' <summary>
        ''' This is reference-based change detection. A different instance with the same key raises
        ''' nothing, because of the early return.
        ''' </summary>
        Public Sub setBanktype(ByVal ob As Global.melredor.Common.C_Bankaccountype)
            ' This governs only whether PropertyHasChanged fires. The cache assignment below runs
            ' on every call.
            Dim hasChanged = False
            If (isloadedBanktype()) Then
                ' The cache is set, so the getter returns it without loading, or returns Nothing
                ' if banktypeno is empty.
                If (Me.Banktype IsNot ob) Then hasChanged = True
            Else
                ' With nothing cached, any call counts as a change, including one that passes
                ' Nothing.
                hasChanged = True
            End If

            ' Replaced before the key test, so the early return still keeps the new instance.
            _Banktype = ob
            If (ob Is Nothing) Then
                ' Clearing through this method skips the database and PropertyModify.
                _banktypeno = CType(Nothing, System.Nullable(Of Integer))
            Else
                ' A matching key returns before the notification line.
                If _banktypeno.HasValue AndAlso _banktypeno = DirectCast(ob, Common.C_Bankaccountype).__primarykey Then Return
                ' Convert.ToInt32 rounds a Decimal key half to even, so 6.5 becomes 6. A key
                ' beyond the Integer range throws OverflowException.
                _banktypeno = Convert.ToInt32(DirectCast(ob, Common.C_Bankaccountype).__primarykey)
                ' A moved key always raises the notification.
                hasChanged = True
            End If
            ' The notification names banktypeno, the same as the key setter.
            If (hasChanged) Then PropertyHasChanged("banktypeno")
        End Sub
        ''' <summary>
        ''' Clamped to precision 9, scale 2 outside loading, with the same order as autodiscount.
        ''' </summary>
        <DataMember()>
        Public Overridable Property bdcommission() As Decimal
            Get
                Return _bdcommission
            End Get
            Set(ByVal value As Decimal)
                Dim hasChanged As Boolean = False
                ' The bounds use precision 9, scale 2, not the 7, 2 used by autodiscount.
                If (value > (Main.MaxValuePrecisionScale(9, 2))) Then
                    ' A missing data context counts as not loading, so clamping applies.
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MaxValuePrecisionScale(9, 2)
                    End If
                End If
                ' This is checked independently of the upper test. Outside loading, an amount
                ' below the minimum is raised to it.
                If (value < (Main.MinValuePrecisionScale(9, 2))) Then
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MinValuePrecisionScale(9, 2)
                    End If
                End If

                ' PropertyModify sees the clamped amount. CDec turns a returned Nothing into 0D
                ' and parses a returned string with the current culture.
                value = CDec(Me.PropertyModify("bdcommission", value))
                If (Not (_bdcommission = value)) Then hasChanged = True

                ' Clamping and PropertyModify alone never force the notification. It fires only
                ' when the final amount differs from the stored one.
                If (hasChanged) Then
                    _bdcommission = value
                    PropertyHasChanged("bdcommission")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing amount. _FromSQLReader caps it at the precision 9 maximum, while _FromDictionary
        ''' does not.
        ''' </summary>
        Private _bdcommission As Decimal
        ''' <summary>
        ''' Same limits as bdcommission. The two fields are stored and compared independently.
        ''' </summary>
        <DataMember()>
        Public Overridable Property bdcommission2() As Decimal
            Get
                Return _bdcommission2
            End Get
            Set(ByVal value As Decimal)
                Dim hasChanged As Boolean = False
                ' The same precision 9, scale 2 bounds as bdcommission, computed again here. The
                ' two amounts are checked separately.
                If (value > (Main.MaxValuePrecisionScale(9, 2))) Then
                    ' No data context means clamping applies.
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MaxValuePrecisionScale(9, 2)
                    End If
                End If
                If (value < (Main.MinValuePrecisionScale(9, 2))) Then
                    ' Raised to the minimum only when not loading.
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MinValuePrecisionScale(9, 2)
                    End If
                End If

                ' If PropertyModify returns Nothing, CDec stores 0D. That counts as a change when
                ' the stored amount is not zero.
                value = CDec(Me.PropertyModify("bdcommission2", value))
                If (Not (_bdcommission2 = value)) Then hasChanged = True

                If (hasChanged) Then
                    _bdcommission2 = value
                    ' Announces bdcommission2 only. bdcommission is untouched.
                    PropertyHasChanged("bdcommission2")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing amount for the second commission, filled directly by the bulk loaders.
        ''' </summary>
        Private _bdcommission2 As Decimal
        ''' <summary>
        ''' Nullable key for C_BRANCHES. 0 means no link, and the key is checked against the
        ''' database when it changes outside loading.
        ''' </summary>
        <DataMember()>
        Public Overridable Property branchno() As System.Nullable(Of Integer)
            Get
                Return _branchno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                ' 0 maps to empty, so a branch with key 0 cannot be linked through this setter.
                If value = 0 Then value = Nothing
                ' A 0 returned from PropertyModify stays 0. The mapping above applies only to the
                ' value passed in.
                value = DirectCast(Me.PropertyModify("branchno", value), System.Nullable(Of Integer))
                If (value Is Nothing) Then
                    ' Clearing an empty branchno is no change, so any cached Branch stays.
                    If (Not (_branchno Is Nothing)) Then hasChanged = True
                Else
                    ' For example, 8 over 8 is no change and skips the database, while 8 over 9 is
                    ' a change and is checked.
                    If (value.Equals(_branchno) = False) Then hasChanged = True
                End If
                If hasChanged Then
                    'only validate if value has actually changed..
                    If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        ' Exists is asked for C_BRANCHES with the new key. It is not asked at all
                        ' when __checkForeignExists is off.
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Branches)(value) Then
                            ' Throws before the key or cache change.
                            Throw New DatabaseNotFoundException(String.Format("C_BRANCHES #{0} Does Not Exist In Database [Crmaster]", value))
                        End If
                    End If
                    ' Resets the cached Branch so it matches the new key on the next load.
                    _Branch = CType(Nothing, Common.C_Branches)
                    _branchno = value
                    ' Only the key is announced. Anything showing Branch must watch branchno.
                    PropertyHasChanged("branchno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing key. The bulk loaders change it directly and leave _Branch as it was.
        ''' </summary>
        Private _branchno As System.Nullable(Of Integer)
        ''' <summary>
        ''' Linked C_BRANCHES record, excluded from Json.NET and DataContract output.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <JsonIgnore()>
        <IgnoreDataMember()>
        Public Overridable ReadOnly Property Branch As Global.melredor.Common.C_Branches
            Get
                ' An empty key returns Nothing. An unloaded link loads or throws depending on
                ' __AutoLoad.
                If (Not (_branchno.HasValue)) Then Return Nothing

                If (_Branch Is Nothing) Then
                    If (Me.__AutoLoad = True) Then
                        ' Auto-load runs loadBranch with its defaults, so a read uses Load, not
                        ' LoadCached.
                        Me.loadBranch()
                    Else
                        ' Reached only with a set key, no cache and __AutoLoad off.
                        Throw New Exception("Attempted to access Branch before calling loadBranch [C_BRANCHES]")
                    End If
                End If

                ' Nothing is still possible with a set key if the load found no row or no data
                ' context was set.
                Return _Branch
            End Get
        End Property
        ''' <summary>
        ''' Cache for Branch. The setter and setBranch keep it aligned with _branchno.
        ''' </summary>
        Private _Branch As Global.melredor.Common.C_Branches = Nothing

        ''' <summary>
        ''' A key of 9 shows as "9". An empty branchno gives Nothing.
        ''' </summary>
        Public ReadOnly Property branchno_NiceID As String
            Get
                If Not branchno.HasValue Then Return Nothing
                Return branchno.Value.ToString()
            End Get
        End Property
        ''' <summary>
        ''' Never loads, because it reads the field only.
        ''' </summary>
        Public Function isloadedBranch() As Boolean
            If (_Branch Is Nothing) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Keeps branchno, so loadBranch fetches the same row next time.
        ''' </summary>
        Public Sub unloadBranch()
            _Branch = Nothing
        End Sub
        ''' <summary>
        ''' Reloads automatically when the cached Branch key no longer matches branchno.
        ''' </summary>
        Public Sub loadBranch(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' Captured once, for the test and the load.
            Dim ddx = _ddx
            If (ddx Is Nothing) Then
                If (Me.__AutoLoad = True) Then
                    ' When reached from the Branch getter this returns quietly, since the getter
                    ' calls in only with __AutoLoad on.
                    Return
                Else
                    ' Only direct calls with __AutoLoad off can throw here.
                    Throw New Exception("_ddx DataContext not set - loadBranch")
                End If
            End If
            If Not _branchno.HasValue Then
                ' Drops a stale cache left behind when a bulk load emptied the key.
                _Branch = Nothing
                Return
            End If
            If (Not (_Branch Is Nothing)) Then
                If (reload = False) Then
                    If _Branch IsNot Nothing AndAlso DirectCast(_Branch, Common.C_Branches).__primarykey <> _branchno Then
                    Else
                        Return
                    End If
                End If
            End If
            If (cached) Then
                ' The key has a value here, because the empty case returned earlier.
                _Branch = ddx.LoadCached(Of Global.melredor.Common.C_Branches)(_branchno)
            Else
                ' Nothing from Load is stored too, so a failed lookup empties the cache.
                _Branch = ddx.Load(Of Global.melredor.Common.C_Branches)(_branchno)
            End If
        End Sub
        ''' <summary>
        ''' Replaces the cache and key in one step, without the existence check or PropertyModify.
        ''' </summary>
        Public Sub setBranch(ByVal ob As Global.melredor.Common.C_Branches)
            ' This decides only the notification. _Branch is replaced on every call.
            Dim hasChanged = False
            If (isloadedBranch()) Then
                ' With the cache set, the getter returns it directly, or returns Nothing when
                ' branchno is empty.
                If (Me.Branch IsNot ob) Then hasChanged = True
            Else
                ' With nothing cached, the call always raises, even for Nothing over an empty key.
                hasChanged = True
            End If

            ' Set before the key comparison, so the early return keeps the new object.
            _Branch = ob
            If (ob Is Nothing) Then
                ' No database check and no PropertyModify run on this path.
                _branchno = CType(Nothing, System.Nullable(Of Integer))
            Else
                ' A matching key returns before the notification line.
                If _branchno.HasValue AndAlso _branchno = DirectCast(ob, Common.C_Branches).__primarykey Then Return
                ' Convert.ToInt32 rounds a Decimal key half to even, for example 2.5 to 2.
                _branchno = Convert.ToInt32(DirectCast(ob, Common.C_Branches).__primarykey)
                ' A changed key always raises the notification.
                hasChanged = True
            End If
            ' The notification names branchno.
            If (hasChanged) Then PropertyHasChanged("branchno")
        End Sub
        ''' <summary>
        ''' Nullable key for C_BUSINESSFORM, with the same 0-to-empty, existence-check and
        ''' cache-reset rules as the other link keys.
        ''' </summary>
        <DataMember()>
        Public Overridable Property businessformno() As System.Nullable(Of Integer)
            Get
                Return _businessformno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                ' 0 clears the link.
                If value = 0 Then value = Nothing
                ' If PropertyModify returns 0, that 0 is stored, because the mapping to empty
                ' happened before the call.
                value = DirectCast(Me.PropertyModify("businessformno", value), System.Nullable(Of Integer))
                If (value Is Nothing) Then
                    ' Emptying an empty key is no change and keeps _Businessform.
                    If (Not (_businessformno Is Nothing)) Then hasChanged = True
                Else
                    ' Equals compares the integer values. For example, 4 over 4 is no change, so
                    ' the database is not asked.
                    If (value.Equals(_businessformno) = False) Then hasChanged = True
                End If
                If hasChanged Then
                    'only validate if value has actually changed..
                    If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        ' Checked against C_BUSINESSFORM only when the key moved, a context is
                        ' present, it is not loading and __checkForeignExists is on.
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Businessform)(value) Then
                            ' Throws before any field changes.
                            Throw New DatabaseNotFoundException(String.Format("C_BUSINESSFORM #{0} Does Not Exist In Database [Crmaster]", value))
                        End If
                    End If
                    ' Clears the cached form so the next read matches the new key.
                    _Businessform = CType(Nothing, Common.C_Businessform)
                    _businessformno = value
                    ' Only businessformno is announced.
                    PropertyHasChanged("businessformno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing key. The bulk loaders overwrite it without clearing _Businessform.
        ''' </summary>
        Private _businessformno As System.Nullable(Of Integer)
        ''' <summary>
        ''' Linked C_BUSINESSFORM record, kept out of serialised output.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <JsonIgnore()>
        <IgnoreDataMember()>
        Public Overridable ReadOnly Property Businessform As Global.melredor.Common.C_Businessform
            Get
                ' An empty key returns Nothing. An unloaded link loads or throws depending on
                ' __AutoLoad.
                If (Not (_businessformno.HasValue)) Then Return Nothing

                If (_Businessform Is Nothing) Then
                    If (Me.__AutoLoad = True) Then
                        ' Auto-load uses the loadBusinessform defaults: Load, not LoadCached, and
                        ' no forced reload.
                        Me.loadBusinessform()
                    Else
                        ' Raised when a key is set, nothing is cached and __AutoLoad is off.
                        Throw New Exception("Attempted to access Businessform before calling loadBusinessform [C_BUSINESSFORM]")
                    End If
                End If

                ' May be Nothing after an auto-load if the context was missing or Load found no
                ' row.
                Return _Businessform
            End Get
        End Property
        ''' <summary>
        ''' Cache paired with _businessformno.
        ''' </summary>
        Private _Businessform As Global.melredor.Common.C_Businessform = Nothing

        ''' <summary>
        ''' A key of 4 shows as "4".
        ''' </summary>
        Public ReadOnly Property businessformno_NiceID As String
            Get
                If Not businessformno.HasValue Then Return Nothing
                Return businessformno.Value.ToString()
            End Get
        End Property
        ''' <summary>
        ''' A field test only, with no load.
        ''' </summary>
        Public Function isloadedBusinessform() As Boolean
            If (_Businessform Is Nothing) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Keeps the key, so the next load fetches the same row.
        ''' </summary>
        Public Sub unloadBusinessform()
            _Businessform = Nothing
        End Sub
        ''' <summary>
        ''' A cached form is reused only while its key equals businessformno, unless reload is set.
        ''' </summary>
        Public Sub loadBusinessform(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' The context is read once.
            Dim ddx = _ddx
            If (ddx Is Nothing) Then
                If (Me.__AutoLoad = True) Then
                    ' The getter's auto-load path ends here quietly when there is no context.
                    Return
                Else
                    ' Direct calls with __AutoLoad off throw instead.
                    Throw New Exception("_ddx DataContext not set - loadBusinessform")
                End If
            End If
            If Not _businessformno.HasValue Then
                ' Clears a stale cache after a bulk load emptied the key.
                _Businessform = Nothing
                Return
            End If
            If (Not (_Businessform Is Nothing)) Then
                If (reload = False) Then
                    If _Businessform IsNot Nothing AndAlso DirectCast(_Businessform, Common.C_Businessform).__primarykey <> _businessformno Then
                    Else
                        Return
                    End If
                End If
            End If
            If (cached) Then
                ' The key has a value here.
                _Businessform = ddx.LoadCached(Of Global.melredor.Common.C_Businessform)(_businessformno)
            Else
                _Businessform = ddx.Load(Of Global.melredor.Common.C_Businessform)(_businessformno)
            End If
        End Sub
        ''' <summary>
        ''' Sets the form object and copies its key, without the existence check.
        ''' </summary>
        Public Sub setBusinessform(ByVal ob As Global.melredor.Common.C_Businessform)
            ' This governs only the notification. _Businessform is replaced below on every call.
            Dim hasChanged = False
            If (isloadedBusinessform()) Then
                ' The cache is set, so no load happens. An empty key makes the getter return
                ' Nothing.
                If (Me.Businessform IsNot ob) Then hasChanged = True
            Else
                ' With nothing cached, any call raises, Nothing included.
                hasChanged = True
            End If

            ' Replaced before the key test, so it sticks even on the early return.
            _Businessform = ob
            If (ob Is Nothing) Then
                ' Clearing skips the database and PropertyModify.
                _businessformno = CType(Nothing, System.Nullable(Of Integer))
            Else
                ' A matching key returns before any notification.
                If _businessformno.HasValue AndAlso _businessformno = DirectCast(ob, Common.C_Businessform).__primarykey Then Return
                ' Convert.ToInt32 throws OverflowException for a key beyond the Integer range, and
                ' by then the cache already holds ob.
                _businessformno = Convert.ToInt32(DirectCast(ob, Common.C_Businessform).__primarykey)
                ' A moved key always raises the notification.
                hasChanged = True
            End If
            ' The notification is for businessformno.
            If (hasChanged) Then PropertyHasChanged("businessformno")
        End Sub
        ''' <summary>
        ''' Plain flag with no limits.
        ''' </summary>
        <DataMember()>
        Public Overridable Property claims() As Boolean
            Get
                Return _claims
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                ' If PropertyModify returns Nothing, CBool gives False, so claims is switched off.
                value = CBool(Me.PropertyModify("claims", value))
                If (Not (_claims = value)) Then hasChanged = True

                If (hasChanged) Then
                    _claims = value
                    PropertyHasChanged("claims")
                End If
            End Set
        End Property
        ''' <summary>
        ''' DBNull also reads as False, so False and an unknown value look the same.
        ''' </summary>
        Private _claims As Boolean
        ''' <summary>
        ''' At most 20 characters. Longer text is cut and always counts as a change.
        ''' </summary>
        <DataMember()>
        Public Overridable Property companyno() As String
            Get
                Return _companyno
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                If (Not (value Is Nothing) AndAlso value.Length > 20) Then
                    value = value.Substring(0, 20)
                    hasChanged = True
                End If
                ' PropertyModify sees at most 20 characters. For example, "ABCDEFGHIJKLMNOPQRSTUV"
                ' arrives as "ABCDEFGHIJKLMNOPQRST".
                value = CStr(Me.PropertyModify("companyno", value))
                If (value Is Nothing) Then
                    ' Nothing over a stored string is a change, while Nothing over Nothing is not.
                    If (Not (_companyno Is Nothing)) Then hasChanged = True
                Else
                    ' The comparison is ordinal, so trailing spaces count: "AB " over "AB" is a
                    ' change.
                    If (value.Equals(_companyno) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _companyno = value
                    PropertyHasChanged("companyno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Can hold more than 20 characters when filled by a bulk loader.
        ''' </summary>
        Private _companyno As String
        ''' <summary>
        ''' Plain Integer with no range or link check. 0 is a stored value here, not "no link".
        ''' </summary>
        <DataMember()>
        Public Overridable Property contactno() As Integer
            Get
                Return _contactno
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                ' CInt of the PropertyModify result throws InvalidCastException for text such as
                ' "abc", before anything is stored.
                value = CInt(Me.PropertyModify("contactno", value))
                If (Not (_contactno = value)) Then hasChanged = True

                If (hasChanged) Then
                    _contactno = value
                    PropertyHasChanged("contactno")
                End If
            End Set
        End Property
        Private _contactno As Integer
        ''' <summary>
        ''' At most 40 characters, truncated before PropertyModify.
        ''' </summary>
        <DataMember()>
        Public Overridable Property craccnoatsup() As String
            Get
                Return _craccnoatsup
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' The limit for this field is 40. A 45-character string keeps characters 0 to 39.
                If (Not (value Is Nothing) AndAlso value.Length > 40) Then
                    value = value.Substring(0, 40)
                    hasChanged = True
                End If
                ' CStr keeps a Nothing from PropertyModify as Nothing, and that then clears the
                ' field if a value was stored.
                value = CStr(Me.PropertyModify("craccnoatsup", value))
                If (value Is Nothing) Then
                    If (Not (_craccnoatsup Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_craccnoatsup) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _craccnoatsup = value
                    PropertyHasChanged("craccnoatsup")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing text. The bulk loaders do not cut it to 40.
        ''' </summary>
        Private _craccnoatsup As String
        ''' <summary>
        ''' At most 20 characters, truncated before PropertyModify.
        ''' </summary>
        <DataMember()>
        Public Overridable Property crcode() As String
            Get
                Return _crcode
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' The limit is 20, so a 21-character code loses its last character.
                If (Not (value Is Nothing) AndAlso value.Length > 20) Then
                    value = value.Substring(0, 20)
                    hasChanged = True
                End If
                value = CStr(Me.PropertyModify("crcode", value))
                If (value Is Nothing) Then
                    If (Not (_crcode Is Nothing)) Then hasChanged = True
                Else
                    ' An empty string over Nothing counts as a change, since "".Equals(Nothing) is
                    ' False.
                    If (value.Equals(_crcode) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _crcode = value
                    PropertyHasChanged("crcode")
                End If
            End Set
        End Property
        Private _crcode As String
        ''' <summary>
        ''' Clamped to precision 11, scale 2 outside loading. The reader applies only the upper
        ''' limit.
        ''' </summary>
        <DataMember()>
        Public Overridable Property creditlimit() As Decimal
            Get
                Return _creditlimit
            End Get
            Set(ByVal value As Decimal)
                Dim hasChanged As Boolean = False
                ' Uses precision 11, scale 2, as statementbalance and min_order_value do.
                If (value > (Main.MaxValuePrecisionScale(11, 2))) Then
                    ' No data context counts as not loading, so a detached record is always
                    ' clamped.
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MaxValuePrecisionScale(11, 2)
                    End If
                End If
                ' Outside loading, a limit below the minimum is raised to it before PropertyModify
                ' sees it.
                If (value < (Main.MinValuePrecisionScale(11, 2))) Then
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MinValuePrecisionScale(11, 2)
                    End If
                End If

                ' CDec parses a string result from PropertyModify with the current culture, so
                ' "1,5" is read according to that culture's decimal separator.
                value = CDec(Me.PropertyModify("creditlimit", value))
                ' Decimal comparison ignores scale, so 500 over 500.00 is no change and no
                ' notification.
                If (Not (_creditlimit = value)) Then hasChanged = True

                If (hasChanged) Then
                    _creditlimit = value
                    PropertyHasChanged("creditlimit")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing amount. _FromDictionary can put any Decimal here.
        ''' </summary>
        Private _creditlimit As Decimal
        ''' <summary>
        ''' Nullable key for C_CURRENCY. 0 means no currency, and a non-empty key is checked against
        ''' the database outside loading.
        ''' </summary>
        <DataMember()>
        Public Overridable Property currencyno() As System.Nullable(Of Integer)
            Get
                Return _currencyno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                ' 0 clears the link before PropertyModify.
                If value = 0 Then value = Nothing
                ' A 0 coming back from PropertyModify is stored as a real key.
                value = DirectCast(Me.PropertyModify("currencyno", value), System.Nullable(Of Integer))
                If (value Is Nothing) Then
                    ' Clearing an empty currencyno raises nothing and keeps any cached Currency.
                    If (Not (_currencyno Is Nothing)) Then hasChanged = True
                Else
                    ' For example, 2 over 1 is a change and is checked, while 1 over 1 is not.
                    If (value.Equals(_currencyno) = False) Then hasChanged = True
                End If
                If hasChanged Then
                    'only validate if value has actually changed..
                    If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        ' Exists runs for C_CURRENCY with the new key only when the key moved, a
                        ' context is set, it is not loading and __checkForeignExists is on.
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Currency)(value) Then
                            ' Throws before any field changes, so the old currency is kept.
                            Throw New DatabaseNotFoundException(String.Format("C_CURRENCY #{0} Does Not Exist In Database [Crmaster]", value))
                        End If
                    End If
                    ' Clears the cached currency so it is loaded again for the new key.
                    _Currency = CType(Nothing, Common.C_Currency)
                    _currencyno = value
                    ' The notification names currencyno. Currency itself raises none.
                    PropertyHasChanged("currencyno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing key, written directly by the bulk loaders without clearing _Currency.
        ''' </summary>
        Private _currencyno As System.Nullable(Of Integer)
        ''' <summary>
        ''' Linked C_CURRENCY record, excluded from Json.NET and DataContract output.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <JsonIgnore()>
        <IgnoreDataMember()>
        Public Overridable ReadOnly Property Currency As Global.melredor.Common.C_Currency
            Get
                ' An empty key returns Nothing. An unloaded link loads or throws depending on
                ' __AutoLoad.
                If (Not (_currencyno.HasValue)) Then Return Nothing

                If (_Currency Is Nothing) Then
                    If (Me.__AutoLoad = True) Then
                        ' Auto-load uses the loadCurrency defaults: no reload, and Load rather
                        ' than LoadCached.
                        Me.loadCurrency()
                    Else
                        ' Raised for a set key with nothing cached while __AutoLoad is off.
                        Throw New Exception("Attempted to access Currency before calling loadCurrency [C_CURRENCY]")
                    End If
                End If

                ' Nothing is possible with a set key if the load found nothing or had no context.
                Return _Currency
            End Get
        End Property
        ''' <summary>
        ''' Cache paired with _currencyno.
        ''' </summary>
        Private _Currency As Global.melredor.Common.C_Currency = Nothing

        ''' <summary>
        ''' A key of 2 shows as "2". An empty key gives Nothing.
        ''' </summary>
        Public ReadOnly Property currencyno_NiceID As String
            Get
                If Not currencyno.HasValue Then Return Nothing
                Return currencyno.Value.ToString()
            End Get
        End Property
        ''' <summary>
        ''' Reads the field, so it never loads.
        ''' </summary>
        Public Function isloadedCurrency() As Boolean
            If (_Currency Is Nothing) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' currencyno is kept, and only the object goes.
        ''' </summary>
        Public Sub unloadCurrency()
            _Currency = Nothing
        End Sub
        ''' <summary>
        ''' A cached currency with a different key is loaded again even without reload.
        ''' </summary>
        Public Sub loadCurrency(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' The context is read once.
            Dim ddx = _ddx
            If (ddx Is Nothing) Then
                If (Me.__AutoLoad = True) Then
                    ' This quiet return is what the Currency getter's auto-load reaches when no
                    ' context is set.
                    Return
                Else
                    ' Direct calls without a context and with __AutoLoad off throw.
                    Throw New Exception("_ddx DataContext not set - loadCurrency")
                End If
            End If
            If Not _currencyno.HasValue Then
                ' Removes a cached currency left behind when a bulk load emptied the key.
                _Currency = Nothing
                Return
            End If
            If (Not (_Currency Is Nothing)) Then
                If (reload = False) Then
                    If _Currency IsNot Nothing AndAlso DirectCast(_Currency, Common.C_Currency).__primarykey <> _currencyno Then
                    Else
                        Return
                    End If
                End If
            End If
            If (cached) Then
                ' The key has a value here, because the empty case returned above.
                _Currency = ddx.LoadCached(Of Global.melredor.Common.C_Currency)(_currencyno)
            Else
                _Currency = ddx.Load(Of Global.melredor.Common.C_Currency)(_currencyno)
            End If
        End Sub
        ''' <summary>
        ''' Caches the given currency and copies its key, bypassing the setter's checks.
        ''' </summary>
        Public Sub setCurrency(ByVal ob As Global.melredor.Common.C_Currency)
            ' This decides only the notification. _Currency is replaced below on every call.
            Dim hasChanged = False
            If (isloadedCurrency()) Then
                ' The cache is set, so the getter does not load. An empty currencyno makes it
                ' return Nothing.
                If (Me.Currency IsNot ob) Then hasChanged = True
            Else
                ' With nothing cached, any call raises, including Nothing over an empty key.
                hasChanged = True
            End If

            ' Replaced before the key test, so the early return keeps the new object.
            _Currency = ob
            If (ob Is Nothing) Then
                ' No database check and no PropertyModify run when clearing this way.
                _currencyno = CType(Nothing, System.Nullable(Of Integer))
            Else
                ' A matching key returns without notification.
                If _currencyno.HasValue AndAlso _currencyno = DirectCast(ob, Common.C_Currency).__primarykey Then Return
                ' Convert.ToInt32 rounds a Decimal key half to even, for example 3.5 to 4.
                _currencyno = Convert.ToInt32(DirectCast(ob, Common.C_Currency).__primarykey)
                ' A changed key always raises the notification.
                hasChanged = True
            End If
            ' The notification names currencyno.
            If (hasChanged) Then PropertyHasChanged("currencyno")
        End Sub
        ''' <summary>
        ''' Nullable dates have no range check. Equality compares the full value down to the tick,
        ''' so a change in time of day alone counts as a change.
        ''' </summary>
        <DataMember()>
        Public Overridable Property dateaccopen() As System.Nullable(Of Date)
            Get
                Return _dateaccopen
            End Get
            Set(ByVal value As System.Nullable(Of Date))
                Dim hasChanged As Boolean = False
                ' DirectCast accepts a boxed Date or Nothing from PropertyModify. A string result
                ' throws InvalidCastException.
                value = DirectCast(Me.PropertyModify("dateaccopen", value), System.Nullable(Of Date))
                If (value Is Nothing) Then
                    If (Not (_dateaccopen Is Nothing)) Then hasChanged = True
                Else
                    ' DateTime.Equals compares ticks and ignores Kind, so a UTC value and a local
                    ' value with the same ticks count as equal.
                    If (value.Equals(_dateaccopen) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _dateaccopen = value
                    PropertyHasChanged("dateaccopen")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing date. It is Nothing when unset or loaded from DBNull.
        ''' </summary>
        Private _dateaccopen As System.Nullable(Of Date)
        ''' <summary>
        ''' Nullable date with no range check, so any Date, including Date.MinValue, is accepted.
        ''' </summary>
        <DataMember()>
        Public Overridable Property datelastbought() As System.Nullable(Of Date)
            Get
                Return _datelastbought
            End Get
            Set(ByVal value As System.Nullable(Of Date))
                Dim hasChanged As Boolean = False
                ' If PropertyModify returns Nothing, the date is cleared.
                value = DirectCast(Me.PropertyModify("datelastbought", value), System.Nullable(Of Date))
                If (value Is Nothing) Then
                    ' Clearing an already empty date is no change.
                    If (Not (_datelastbought Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_datelastbought) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _datelastbought = value
                    PropertyHasChanged("datelastbought")
                End If
            End Set
        End Property
        Private _datelastbought As System.Nullable(Of Date)
        ''' <summary>
        ''' Nullable date stored as given. Nothing compares it with dateaccopen or datelastbought.
        ''' </summary>
        <DataMember()>
        Public Overridable Property datestarted() As System.Nullable(Of Date)
            Get
                Return _datestarted
            End Get
            Set(ByVal value As System.Nullable(Of Date))
                Dim hasChanged As Boolean = False
                ' A boxed Date from PropertyModify unboxes into the Nullable, and a value of any
                ' other type throws.
                value = DirectCast(Me.PropertyModify("datestarted", value), System.Nullable(Of Date))
                If (value Is Nothing) Then
                    If (Not (_datestarted Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_datestarted) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _datestarted = value
                    PropertyHasChanged("datestarted")
                End If
            End Set
        End Property
        Private _datestarted As System.Nullable(Of Date)
        ''' <summary>
        ''' Clamped to precision 9, scale 2 outside loading.
        ''' </summary>
        <DataMember()>
        Public Overridable Property deliverytime() As Decimal
            Get
                Return _deliverytime
            End Get
            Set(ByVal value As Decimal)
                Dim hasChanged As Boolean = False
                ' Uses precision 9, scale 2 bounds, the same pair as bdcommission.
                If (value > (Main.MaxValuePrecisionScale(9, 2))) Then
                    ' Detached records, with no data context, are clamped.
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MaxValuePrecisionScale(9, 2)
                    End If
                End If
                ' Outside loading the amount is raised to the minimum. During loading a smaller
                ' value is kept.
                If (value < (Main.MinValuePrecisionScale(9, 2))) Then
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MinValuePrecisionScale(9, 2)
                    End If
                End If

                ' CDec turns a Nothing from PropertyModify into 0D.
                value = CDec(Me.PropertyModify("deliverytime", value))
                If (Not (_deliverytime = value)) Then hasChanged = True

                If (hasChanged) Then
                    _deliverytime = value
                    PropertyHasChanged("deliverytime")
                End If
            End Set
        End Property
        ''' <summary>
        ''' _FromSQLReader caps this field at the top only, and _FromDictionary not at all.
        ''' </summary>
        Private _deliverytime As Decimal
        ''' <summary>
        ''' Clamped to precision 7, scale 2 outside loading.
        ''' </summary>
        <DataMember()>
        Public Overridable Property discountmatrix() As Decimal
            Get
                Return _discountmatrix
            End Get
            Set(ByVal value As Decimal)
                Dim hasChanged As Boolean = False
                ' Uses precision 7, scale 2, like autodiscount.
                If (value > (Main.MaxValuePrecisionScale(7, 2))) Then
                    ' Applied only when not loading or when there is no context.
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MaxValuePrecisionScale(7, 2)
                    End If
                End If
                If (value < (Main.MinValuePrecisionScale(7, 2))) Then
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        ' A value below the minimum is replaced before PropertyModify runs.
                        value = Main.MinValuePrecisionScale(7, 2)
                    End If
                End If

                ' If PropertyModify returns text such as "abc", CDec throws InvalidCastException
                ' before anything is stored.
                value = CDec(Me.PropertyModify("discountmatrix", value))
                If (Not (_discountmatrix = value)) Then hasChanged = True

                If (hasChanged) Then
                    _discountmatrix = value
                    PropertyHasChanged("discountmatrix")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing amount, written directly by the bulk loaders.
        ''' </summary>
        Private _discountmatrix As Decimal
        ''' <summary>
        ''' Clamped to precision 7, scale 2 outside loading.
        ''' </summary>
        <DataMember()>
        Public Overridable Property discountonlistprice() As Decimal
            Get
                Return _discountonlistprice
            End Get
            Set(ByVal value As Decimal)
                Dim hasChanged As Boolean = False
                ' Uses precision 7, scale 2 bounds.
                If (value > (Main.MaxValuePrecisionScale(7, 2))) Then
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MaxValuePrecisionScale(7, 2)
                    End If
                End If
                ' The lower test runs even after an upper clamp, though a clamped maximum cannot
                ' fail it.
                If (value < (Main.MinValuePrecisionScale(7, 2))) Then
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MinValuePrecisionScale(7, 2)
                    End If
                End If

                ' A numeric string from PropertyModify is parsed by CDec with the current culture.
                value = CDec(Me.PropertyModify("discountonlistprice", value))
                If (Not (_discountonlistprice = value)) Then hasChanged = True

                If (hasChanged) Then
                    _discountonlistprice = value
                    PropertyHasChanged("discountonlistprice")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing amount. _FromSQLReader caps it at the precision 7 maximum.
        ''' </summary>
        Private _discountonlistprice As Decimal
        ''' <summary>
        ''' Clamped to precision 9, scale 2 outside loading.
        ''' </summary>
        <DataMember()>
        Public Overridable Property discountrate() As Decimal
            Get
                Return _discountrate
            End Get
            Set(ByVal value As Decimal)
                Dim hasChanged As Boolean = False
                ' Uses precision 9, scale 2 bounds, wider in digits than the precision 7 rate
                ' fields.
                If (value > (Main.MaxValuePrecisionScale(9, 2))) Then
                    ' A missing context counts as not loading.
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MaxValuePrecisionScale(9, 2)
                    End If
                End If
                If (value < (Main.MinValuePrecisionScale(9, 2))) Then
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MinValuePrecisionScale(9, 2)
                    End If
                End If

                ' CDec converts the PropertyModify result, and Nothing becomes 0D.
                value = CDec(Me.PropertyModify("discountrate", value))
                If (Not (_discountrate = value)) Then hasChanged = True

                If (hasChanged) Then
                    _discountrate = value
                    PropertyHasChanged("discountrate")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing amount. A DBNull read stores 0D.
        ''' </summary>
        Private _discountrate As Decimal
        ''' <summary>
        ''' Plain flag. The setter runs only PropertyModify and the equality test.
        ''' </summary>
        <DataMember()>
        Public Overridable Property dispute() As Boolean
            Get
                Return _dispute
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                ' If PropertyModify returns a nonzero number, CBool gives True.
                value = CBool(Me.PropertyModify("dispute", value))
                If (Not (_dispute = value)) Then hasChanged = True

                If (hasChanged) Then
                    _dispute = value
                    PropertyHasChanged("dispute")
                End If
            End Set
        End Property
        Private _dispute As Boolean
        ''' <summary>
        ''' Stored as given. Nothing in this class sets it automatically on change.
        ''' </summary>
        <DataMember()>
        Public Overridable Property editdate() As System.Nullable(Of Date)
            Get
                Return _editdate
            End Get
            Set(ByVal value As System.Nullable(Of Date))
                Dim hasChanged As Boolean = False
                ' No automatic timestamp is applied here. Whatever PropertyModify returns is what
                ' gets stored.
                value = DirectCast(Me.PropertyModify("editdate", value), System.Nullable(Of Date))
                If (value Is Nothing) Then
                    ' Clearing an empty editdate raises nothing.
                    If (Not (_editdate Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_editdate) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _editdate = value
                    PropertyHasChanged("editdate")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing date, filled directly by the bulk loaders.
        ''' </summary>
        Private _editdate As System.Nullable(Of Date)
        ''' <summary>
        ''' At most 250 characters.
        ''' </summary>
        <DataMember()>
        Public Overridable Property email_admin() As String
            Get
                Return _email_admin
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' The limit is 250, so a 300-character address keeps its first 250 characters.
                If (Not (value Is Nothing) AndAlso value.Length > 250) Then
                    value = value.Substring(0, 250)
                    hasChanged = True
                End If
                ' PropertyModify sees the shortened text.
                value = CStr(Me.PropertyModify("email_admin", value))
                If (value Is Nothing) Then
                    If (Not (_email_admin Is Nothing)) Then hasChanged = True
                Else
                    ' The comparison is ordinal, so a change of letter case alone counts as a
                    ' change.
                    If (value.Equals(_email_admin) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _email_admin = value
                    PropertyHasChanged("email_admin")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing text, not shortened when filled by a bulk loader.
        ''' </summary>
        Private _email_admin As String
        ''' <summary>
        ''' At most 250 characters.
        ''' </summary>
        <DataMember()>
        Public Overridable Property email_orders() As String
            Get
                Return _email_orders
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' The limit is 250, the same as email_admin. The two are stored separately.
                If (Not (value Is Nothing) AndAlso value.Length > 250) Then
                    value = value.Substring(0, 250)
                    hasChanged = True
                End If
                ' CStr keeps a Nothing result as Nothing.
                value = CStr(Me.PropertyModify("email_orders", value))
                If (value Is Nothing) Then
                    If (Not (_email_orders Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_email_orders) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _email_orders = value
                    PropertyHasChanged("email_orders")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing text for the order address.
        ''' </summary>
        Private _email_orders As String
        ''' <summary>
        ''' At most 20 characters, truncated like the other strings.
        ''' </summary>
        <DataMember()>
        Public Overridable Property emailpassword() As String
            Get
                Return _emailpassword
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' Cut to 20 characters, so a 24-character value keeps its first 20.
                If (Not (value Is Nothing) AndAlso value.Length > 20) Then
                    value = value.Substring(0, 20)
                    hasChanged = True
                End If
                ' PropertyModify receives the already shortened value.
                value = CStr(Me.PropertyModify("emailpassword", value))
                If (value Is Nothing) Then
                    If (Not (_emailpassword Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_emailpassword) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _emailpassword = value
                    PropertyHasChanged("emailpassword")
                End If
            End Set
        End Property
        Private _emailpassword As String
        ''' <summary>
        ''' Plain flag. The property, the field and the dictionary key all use the exact name
        ''' emailremiitance.
        ''' </summary>
        <DataMember()>
        Public Overridable Property emailremiitance() As Boolean
            Get
                Return _emailremiitance
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                ' CBool of a Nothing result gives False.
                value = CBool(Me.PropertyModify("emailremiitance", value))
                If (Not (_emailremiitance = value)) Then hasChanged = True

                If (hasChanged) Then
                    _emailremiitance = value
                    PropertyHasChanged("emailremiitance")
                End If
            End Set
        End Property
        Private _emailremiitance As Boolean
        ''' <summary>
        ''' At most 30 characters.
        ''' </summary>
        <DataMember()>
        Public Overridable Property faxno() As String
            Get
                Return _faxno
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' The limit is 30, so a 32-character number keeps its first 30.
                If (Not (value Is Nothing) AndAlso value.Length > 30) Then
                    value = value.Substring(0, 30)
                    hasChanged = True
                End If
                ' PropertyModify sees at most 30 characters.
                value = CStr(Me.PropertyModify("faxno", value))
                If (value Is Nothing) Then
                    If (Not (_faxno Is Nothing)) Then hasChanged = True
                Else
                    ' Ordinal comparison, so a single changed space counts as a change.
                    If (value.Equals(_faxno) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _faxno = value
                    PropertyHasChanged("faxno")
                End If
            End Set
        End Property
        Private _faxno As String
        ''' <summary>
        ''' Plain Integer with no link check. 0 is a real value.
        ''' </summary>
        <DataMember()>
        Public Overridable Property groupno() As Integer
            Get
                Return _groupno
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                ' CInt of a Nothing result stores 0.
                value = CInt(Me.PropertyModify("groupno", value))
                If (Not (_groupno = value)) Then hasChanged = True

                If (hasChanged) Then
                    _groupno = value
                    PropertyHasChanged("groupno")
                End If
            End Set
        End Property
        Private _groupno As Integer
        ''' <summary>
        ''' Clamped to precision 7, scale 2 outside loading.
        ''' </summary>
        <DataMember()>
        Public Overridable Property interestrate() As Decimal
            Get
                Return _interestrate
            End Get
            Set(ByVal value As Decimal)
                Dim hasChanged As Boolean = False
                ' Uses precision 7, scale 2 bounds.
                If (value > (Main.MaxValuePrecisionScale(7, 2))) Then
                    ' Clamped only when not loading or detached.
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MaxValuePrecisionScale(7, 2)
                    End If
                End If
                If (value < (Main.MinValuePrecisionScale(7, 2))) Then
                    ' Outside loading, a value under the minimum is raised to it.
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MinValuePrecisionScale(7, 2)
                    End If
                End If

                ' CDec of the PropertyModify result, with Nothing giving 0D.
                value = CDec(Me.PropertyModify("interestrate", value))
                If (Not (_interestrate = value)) Then hasChanged = True

                If (hasChanged) Then
                    _interestrate = value
                    PropertyHasChanged("interestrate")
                End If
            End Set
        End Property
        Private _interestrate As Decimal
        ''' <summary>
        ''' At most 160 characters.
        ''' </summary>
        <DataMember()>
        Public Overridable Property keywords() As String
            Get
                Return _keywords
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' The limit is 160. The cut happens before PropertyModify, so that call never sees
                ' more than 160 characters from the caller.
                If (Not (value Is Nothing) AndAlso value.Length > 160) Then
                    value = value.Substring(0, 160)
                    hasChanged = True
                End If
                ' A Nothing result clears the field if a value was stored.
                value = CStr(Me.PropertyModify("keywords", value))
                If (value Is Nothing) Then
                    If (Not (_keywords Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_keywords) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _keywords = value
                    PropertyHasChanged("keywords")
                End If
            End Set
        End Property
        Private _keywords As String
        ''' <summary>
        ''' At most 100 characters.
        ''' </summary>
        <DataMember()>
        Public Overridable Property nameregistered() As String
            Get
                Return _nameregistered
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' The limit is 100. A 120-character name keeps characters 0 to 99.
                If (Not (value Is Nothing) AndAlso value.Length > 100) Then
                    value = value.Substring(0, 100)
                    hasChanged = True
                End If
                ' PropertyModify receives the shortened name.
                value = CStr(Me.PropertyModify("nameregistered", value))
                If (value Is Nothing) Then
                    If (Not (_nameregistered Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_nameregistered) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _nameregistered = value
                    PropertyHasChanged("nameregistered")
                End If
            End Set
        End Property
        Private _nameregistered As String
        ''' <summary>
        ''' At most 100 characters.
        ''' </summary>
        <DataMember()>
        Public Overridable Property nametrading() As String
            Get
                Return _nametrading
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' The limit is 100, the same as nameregistered. Nothing keeps the two names in
                ' step.
                If (Not (value Is Nothing) AndAlso value.Length > 100) Then
                    value = value.Substring(0, 100)
                    hasChanged = True
                End If
                ' CStr keeps Nothing as Nothing.
                value = CStr(Me.PropertyModify("nametrading", value))
                If (value Is Nothing) Then
                    If (Not (_nametrading Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_nametrading) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _nametrading = value
                    PropertyHasChanged("nametrading")
                End If
            End Set
        End Property
        Private _nametrading As String
        ''' <summary>
        ''' No length limit is applied in the setter, so any length reaches PropertyModify and
        ''' storage.
        ''' </summary>
        <DataMember()>
        Public Overridable Property nota() As String
            Get
                Return _nota
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' With no limit, PropertyModify receives the text at full length.
                value = CStr(Me.PropertyModify("nota", value))
                If (value Is Nothing) Then
                    If (Not (_nota Is Nothing)) Then hasChanged = True
                Else
                    ' Ordinal comparison over the whole text.
                    If (value.Equals(_nota) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _nota = value
                    PropertyHasChanged("nota")
                End If
            End Set
        End Property
        Private _nota As String
        ''' <summary>
        ''' Plain flag with no limits.
        ''' </summary>
        <DataMember()>
        Public Overridable Property openitem() As Boolean
            Get
                Return _openitem
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                ' CBool of Nothing gives False.
                value = CBool(Me.PropertyModify("openitem", value))
                If (Not (_openitem = value)) Then hasChanged = True

                If (hasChanged) Then
                    _openitem = value
                    PropertyHasChanged("openitem")
                End If
            End Set
        End Property
        Private _openitem As Boolean
        ''' <summary>
        ''' Plain flag, with DBNull loading as False.
        ''' </summary>
        <DataMember()>
        Public Overridable Property pickup() As Boolean
            Get
                Return _pickup
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                ' A nonzero number from PropertyModify gives True.
                value = CBool(Me.PropertyModify("pickup", value))
                If (Not (_pickup = value)) Then hasChanged = True

                If (hasChanged) Then
                    _pickup = value
                    PropertyHasChanged("pickup")
                End If
            End Set
        End Property
        Private _pickup As Boolean
        ''' <summary>
        ''' Plain Integer with no range or link check.
        ''' </summary>
        <DataMember()>
        Public Overridable Property pricestructure() As Integer
            Get
                Return _pricestructure
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                ' CInt rounds a fractional result half to even, for example 1.5 to 2.
                value = CInt(Me.PropertyModify("pricestructure", value))
                If (Not (_pricestructure = value)) Then hasChanged = True

                If (hasChanged) Then
                    _pricestructure = value
                    PropertyHasChanged("pricestructure")
                End If
            End Set
        End Property
        Private _pricestructure As Integer
        ''' <summary>
        ''' Plain flag.
        ''' </summary>
        <DataMember()>
        Public Overridable Property printremittance() As Boolean
            Get
                Return _printremittance
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                ' CBool of Nothing gives False.
                value = CBool(Me.PropertyModify("printremittance", value))
                If (Not (_printremittance = value)) Then hasChanged = True

                If (hasChanged) Then
                    _printremittance = value
                    PropertyHasChanged("printremittance")
                End If
            End Set
        End Property
        Private _printremittance As Boolean
        ''' <summary>
        ''' Plain Integer with no check against any table.
        ''' </summary>
        <DataMember()>
        Public Overridable Property serverno() As Integer
            Get
                Return _serverno
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                ' CInt of Nothing stores 0.
                value = CInt(Me.PropertyModify("serverno", value))
                If (Not (_serverno = value)) Then hasChanged = True

                If (hasChanged) Then
                    _serverno = value
                    PropertyHasChanged("serverno")
                End If
            End Set
        End Property
        Private _serverno As Integer
        ''' <summary>
        ''' Clamped to precision 9, scale 2 outside loading.
        ''' </summary>
        <DataMember()>
        Public Overridable Property settlementdiscount() As Decimal
            Get
                Return _settlementdiscount
            End Get
            Set(ByVal value As Decimal)
                Dim hasChanged As Boolean = False
                ' Uses precision 9, scale 2 bounds.
                If (value > (Main.MaxValuePrecisionScale(9, 2))) Then
                    ' A missing context counts as not loading.
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MaxValuePrecisionScale(9, 2)
                    End If
                End If
                If (value < (Main.MinValuePrecisionScale(9, 2))) Then
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        ' Outside loading, an amount under the minimum is raised to it.
                        value = Main.MinValuePrecisionScale(9, 2)
                    End If
                End If

                ' CDec of a Nothing result gives 0D.
                value = CDec(Me.PropertyModify("settlementdiscount", value))
                If (Not (_settlementdiscount = value)) Then hasChanged = True

                If (hasChanged) Then
                    _settlementdiscount = value
                    PropertyHasChanged("settlementdiscount")
                End If
            End Set
        End Property
        Private _settlementdiscount As Decimal
        ''' <summary>
        ''' Clamped to precision 11, scale 2 outside loading. Negative amounts are limited by the
        ''' precision minimum.
        ''' </summary>
        <DataMember()>
        Public Overridable Property statementbalance() As Decimal
            Get
                Return _statementbalance
            End Get
            Set(ByVal value As Decimal)
                Dim hasChanged As Boolean = False
                ' Uses precision 11, scale 2 bounds, the same as creditlimit.
                If (value > (Main.MaxValuePrecisionScale(11, 2))) Then
                    ' A detached record is always clamped.
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MaxValuePrecisionScale(11, 2)
                    End If
                End If
                If (value < (Main.MinValuePrecisionScale(11, 2))) Then
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MinValuePrecisionScale(11, 2)
                    End If
                End If

                ' PropertyModify sees the clamped balance, and CDec converts its result.
                value = CDec(Me.PropertyModify("statementbalance", value))
                If (Not (_statementbalance = value)) Then hasChanged = True

                If (hasChanged) Then
                    _statementbalance = value
                    PropertyHasChanged("statementbalance")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing amount. _FromSQLReader caps it at the top only.
        ''' </summary>
        Private _statementbalance As Decimal
        ''' <summary>
        ''' Nullable date stored as given, with no range check.
        ''' </summary>
        <DataMember()>
        Public Overridable Property statement_date() As System.Nullable(Of Date)
            Get
                Return _statement_date
            End Get
            Set(ByVal value As System.Nullable(Of Date))
                Dim hasChanged As Boolean = False
                ' DirectCast accepts a boxed Date or Nothing, and anything else throws.
                value = DirectCast(Me.PropertyModify("statement_date", value), System.Nullable(Of Date))
                If (value Is Nothing) Then
                    If (Not (_statement_date Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_statement_date) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _statement_date = value
                    PropertyHasChanged("statement_date")
                End If
            End Set
        End Property
        Private _statement_date As System.Nullable(Of Date)
        ''' <summary>
        ''' Nullable key for CRSTATUS. Its sibling statusno2 links to the separate CRSTATUS2 table.
        ''' </summary>
        <DataMember()>
        Public Overridable Property statusno1() As System.Nullable(Of Integer)
            Get
                Return _statusno1
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                ' 0 clears the status link.
                If value = 0 Then value = Nothing
                ' If PropertyModify returns 0, that 0 is stored as a key.
                value = DirectCast(Me.PropertyModify("statusno1", value), System.Nullable(Of Integer))
                If (value Is Nothing) Then
                    ' Clearing an empty statusno1 is no change and keeps _Status1.
                    If (Not (_statusno1 Is Nothing)) Then hasChanged = True
                Else
                    ' For example, 1 over 2 is a change and is checked, while 2 over 2 is not.
                    If (value.Equals(_statusno1) = False) Then hasChanged = True
                End If
                If hasChanged Then
                    'only validate if value has actually changed..
                    If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        ' Exists is asked for CRSTATUS, not CRSTATUS2, and only under the same
                        ' conditions as the other link keys.
                        If Not _ddx.Exists(Of Global.melredor.Supplier.Crstatus)(value) Then
                            ' Throws before any field changes.
                            Throw New DatabaseNotFoundException(String.Format("CRSTATUS #{0} Does Not Exist In Database [Crmaster]", value))
                        End If
                    End If
                    ' Clears the cached status so it matches the new key on the next load.
                    _Status1 = CType(Nothing, Supplier.Crstatus)
                    _statusno1 = value
                    ' Status1 has no notification of its own. Only statusno1 is announced.
                    PropertyHasChanged("statusno1")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing key. The bulk loaders change it without clearing _Status1.
        ''' </summary>
        Private _statusno1 As System.Nullable(Of Integer)
        ''' <summary>
        ''' Linked CRSTATUS record, excluded from serialised output.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <JsonIgnore()>
        <IgnoreDataMember()>
        Public Overridable ReadOnly Property Status1 As Global.melredor.Supplier.Crstatus
            Get
                ' An empty key returns Nothing. An unloaded link loads or throws depending on
                ' __AutoLoad.
                If (Not (_statusno1.HasValue)) Then Return Nothing

                If (_Status1 Is Nothing) Then
                    If (Me.__AutoLoad = True) Then
                        ' Auto-load uses the loadStatus1 defaults.
                        Me.loadStatus1()
                    Else
                        ' Raised when a key is set, nothing is cached and __AutoLoad is off.
                        Throw New Exception("Attempted to access Status1 before calling loadStatus1 [CRSTATUS]")
                    End If
                End If

                ' Nothing is possible after an auto-load with no context or no row.
                Return _Status1
            End Get
        End Property
        ''' <summary>
        ''' Cache paired with _statusno1.
        ''' </summary>
        Private _Status1 As Global.melredor.Supplier.Crstatus = Nothing

        ''' <summary>
        ''' A key of 2 shows as "2".
        ''' </summary>
        Public ReadOnly Property statusno1_NiceID As String
            Get
                If Not statusno1.HasValue Then Return Nothing
                Return statusno1.Value.ToString()
            End Get
        End Property
        ''' <summary>
        ''' A field test only, with no load.
        ''' </summary>
        Public Function isloadedStatus1() As Boolean
            If (_Status1 Is Nothing) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' The key is kept, so the next load fetches the same row.
        ''' </summary>
        Public Sub unloadStatus1()
            _Status1 = Nothing
        End Sub
        ''' <summary>
        ''' A cached status whose key differs is loaded again even when reload is False.
        ''' </summary>
        Public Sub loadStatus1(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' The context is read once.
            Dim ddx = _ddx
            If (ddx Is Nothing) Then
                If (Me.__AutoLoad = True) Then
                    ' Reached quietly from the Status1 getter when no context is set.
                    Return
                Else
                    ' Thrown only on direct calls with __AutoLoad off.
                    Throw New Exception("_ddx DataContext not set - loadStatus1")
                End If
            End If
            If Not _statusno1.HasValue Then
                ' Drops a stale cache left after a bulk load emptied the key.
                _Status1 = Nothing
                Return
            End If
            If (Not (_Status1 Is Nothing)) Then
                If (reload = False) Then
                    If _Status1 IsNot Nothing AndAlso DirectCast(_Status1, Supplier.Crstatus).__primarykey <> _statusno1 Then
                    Else
                        Return
                    End If
                End If
            End If
            If (cached) Then
                ' The key has a value here.
                _Status1 = ddx.LoadCached(Of Global.melredor.Supplier.Crstatus)(_statusno1)
            Else
                _Status1 = ddx.Load(Of Global.melredor.Supplier.Crstatus)(_statusno1)
            End If
        End Sub
        ''' <summary>
        ''' Caches the status object and copies its key, without the existence check.
        ''' </summary>
        Public Sub setStatus1(ByVal ob As Global.melredor.Supplier.Crstatus)
            ' This governs only the notification. _Status1 is replaced on every call.
            Dim hasChanged = False
            If (isloadedStatus1()) Then
                ' The cache is set, so no load runs. An empty key makes the getter give Nothing.
                If (Me.Status1 IsNot ob) Then hasChanged = True
            Else
                ' With nothing cached, any call raises.
                hasChanged = True
            End If

            ' Replaced before the key test, so the early return keeps ob.
            _Status1 = ob
            If (ob Is Nothing) Then
                ' Clearing skips the database and PropertyModify.
                _statusno1 = CType(Nothing, System.Nullable(Of Integer))
            Else
                ' A matching key returns without notification.
                If _statusno1.HasValue AndAlso _statusno1 = DirectCast(ob, Supplier.Crstatus).__primarykey Then Return
                ' Convert.ToInt32 throws OverflowException for a key beyond the Integer range,
                ' after the cache already holds ob.
                _statusno1 = Convert.ToInt32(DirectCast(ob, Supplier.Crstatus).__primarykey)
                ' A moved key always raises the notification.
                hasChanged = True
            End If
            ' The notification names statusno1.
            If (hasChanged) Then PropertyHasChanged("statusno1")
        End Sub
        ''' <summary>
        ''' At most 35 characters.
        ''' </summary>
        <DataMember()>
        Public Overridable Property telno() As String
            Get
                Return _telno
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' The limit is 35, so a 40-character number keeps characters 0 to 34.
                If (Not (value Is Nothing) AndAlso value.Length > 35) Then
                    value = value.Substring(0, 35)
                    hasChanged = True
                End If
                ' PropertyModify receives the shortened number.
                value = CStr(Me.PropertyModify("telno", value))
                If (value Is Nothing) Then
                    If (Not (_telno Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_telno) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _telno = value
                    PropertyHasChanged("telno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing text, not shortened by the bulk loaders.
        ''' </summary>
        Private _telno As String
        ''' <summary>
        ''' Plain Integer with no range check, so negative values are stored as given.
        ''' </summary>
        <DataMember()>
        Public Overridable Property terms() As Integer
            Get
                Return _terms
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                ' CInt of Nothing stores 0.
                value = CInt(Me.PropertyModify("terms", value))
                If (Not (_terms = value)) Then hasChanged = True

                If (hasChanged) Then
                    _terms = value
                    PropertyHasChanged("terms")
                End If
            End Set
        End Property
        Private _terms As Integer
        ''' <summary>
        ''' Nullable key for EMPLOYEES. Its dictionary and column name is "useredit". It uses a
        ''' separate cache from purchaser_employeeno, even when both hold the same employee key.
        ''' </summary>
        <DataMember()>
        Public Overridable Property usereditno() As System.Nullable(Of Integer)
            Get
                Return _usereditno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                ' 0 clears the link.
                If value = 0 Then value = Nothing
                ' PropertyModify is called with "usereditno", the property name, not the column
                ' name "useredit".
                value = DirectCast(Me.PropertyModify("usereditno", value), System.Nullable(Of Integer))
                If (value Is Nothing) Then
                    ' Clearing an empty key is no change and keeps _Useredit.
                    If (Not (_usereditno Is Nothing)) Then hasChanged = True
                Else
                    ' For example, 10 over 10 is no change, while 10 over 11 is a change and is
                    ' checked.
                    If (value.Equals(_usereditno) = False) Then hasChanged = True
                End If
                If hasChanged Then
                    'only validate if value has actually changed..
                    If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        ' This checks the EMPLOYEES table, the same table purchaser_employeeno
                        ' checks.
                        If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                            ' Throws before any field changes.
                            Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Crmaster]", value))
                        End If
                    End If
                    ' Clears the cached employee so the next read matches the new key.
                    _Useredit = CType(Nothing, Employee.Employees)
                    _usereditno = value
                    ' The notification uses "usereditno". The dictionary key "useredit" is not
                    ' used here.
                    PropertyHasChanged("usereditno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing key, read and written by the bulk loaders under the name "useredit".
        ''' </summary>
        Private _usereditno As System.Nullable(Of Integer)
        ''' <summary>
        ''' Linked EMPLOYEES record, excluded from serialised output.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <JsonIgnore()>
        <IgnoreDataMember()>
        Public Overridable ReadOnly Property Useredit As Global.melredor.Employee.Employees
            Get
                ' An empty key returns Nothing. An unloaded link loads or throws depending on
                ' __AutoLoad.
                If (Not (_usereditno.HasValue)) Then Return Nothing

                If (_Useredit Is Nothing) Then
                    ' Auto-load uses the loadUseredit defaults.
                    If (Me.__AutoLoad = True) Then
                        Me.loadUseredit()
                    Else
                        ' Raised when a key is set, nothing is cached and __AutoLoad is off.
                        Throw New Exception("Attempted to access Useredit before calling loadUseredit [EMPLOYEES]")
                    End If
                End If

                ' This can be Nothing after an auto-load with no context or no row.
                Return _Useredit
            End Get
        End Property
        ''' <summary>
        ''' Cache for this link only. It is never shared with _Purchaser_Employee, even for the same
        ''' key.
        ''' </summary>
        Private _Useredit As Global.melredor.Employee.Employees = Nothing

        ''' <summary>
        ''' A key of 11 shows as "11".
        ''' </summary>
        Public ReadOnly Property usereditno_NiceID As String
            Get
                If Not usereditno.HasValue Then Return Nothing
                Return usereditno.Value.ToString()
            End Get
        End Property
        ''' <summary>
        ''' Reads the field only.
        ''' </summary>
        Public Function isloadedUseredit() As Boolean
            If (_Useredit Is Nothing) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' The key is kept.
        ''' </summary>
        Public Sub unloadUseredit()
            _Useredit = Nothing
        End Sub
        ''' <summary>
        ''' A cached employee whose key differs is loaded again even without reload.
        ''' </summary>
        Public Sub loadUseredit(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' The context is read once.
            Dim ddx = _ddx
            If (ddx Is Nothing) Then
                If (Me.__AutoLoad = True) Then
                    ' The Useredit getter's auto-load ends here quietly without a context.
                    Return
                Else
                    ' Direct calls with __AutoLoad off throw.
                    Throw New Exception("_ddx DataContext not set - loadUseredit")
                End If
            End If
            If Not _usereditno.HasValue Then
                ' Drops a stale cache after a bulk load emptied the key.
                _Useredit = Nothing
                Return
            End If
            If (Not (_Useredit Is Nothing)) Then
                If (reload = False) Then
                    ' A mismatched key falls through the empty Then to a fresh load, while a match
                    ' returns.
                    If _Useredit IsNot Nothing AndAlso DirectCast(_Useredit, Employee.Employees).__primarykey <> _usereditno Then
                    Else
                        Return
                    End If
                End If
            End If
            If (cached) Then
                ' The key has a value here.
                _Useredit = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_usereditno)
            Else
                _Useredit = ddx.Load(Of Global.melredor.Employee.Employees)(_usereditno)
            End If
        End Sub
        ''' <summary>
        ''' Sets the employee object and key together, bypassing the existence check.
        ''' </summary>
        Public Sub setUseredit(ByVal ob As Global.melredor.Employee.Employees)
            ' This governs only the notification. _Useredit is replaced on every call.
            Dim hasChanged = False
            If (isloadedUseredit()) Then
                ' The cache is set, so no load runs. An empty key makes the getter give Nothing.
                If (Me.Useredit IsNot ob) Then hasChanged = True
            Else
                ' With nothing cached, any call raises.
                hasChanged = True
            End If

            ' Replaced before the key test.
            _Useredit = ob
            If (ob Is Nothing) Then
                ' Clearing skips the database and PropertyModify.
                _usereditno = CType(Nothing, System.Nullable(Of Integer))
            Else
                ' A matching key returns without notification.
                If _usereditno.HasValue AndAlso _usereditno = DirectCast(ob, Employee.Employees).__primarykey Then Return
                ' Convert.ToInt32 converts the employee's key, rounding a Decimal half to even.
                _usereditno = Convert.ToInt32(DirectCast(ob, Employee.Employees).__primarykey)
                ' A moved key always raises the notification.
                hasChanged = True
            End If
            ' The notification is "usereditno", matching the setter.
            If (hasChanged) Then PropertyHasChanged("usereditno")
        End Sub
        ''' <summary>
        ''' Nullable key for C_VATTABLE. It is independent of is_vat_registered, and nothing here
        ''' keeps the two in step.
        ''' </summary>
        <DataMember()>
        Public Overridable Property vatno() As System.Nullable(Of Integer)
            Get
                Return _vatno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                ' 0 clears the VAT link.
                If value = 0 Then value = Nothing
                ' If PropertyModify returns 0, that 0 is stored as a key.
                value = DirectCast(Me.PropertyModify("vatno", value), System.Nullable(Of Integer))
                If (value Is Nothing) Then
                    ' Clearing an empty vatno is no change and keeps _Vat.
                    If (Not (_vatno Is Nothing)) Then hasChanged = True
                Else
                    ' For example, 1 over 1 is no change, while 1 over 2 is a change and is
                    ' checked.
                    If (value.Equals(_vatno) = False) Then hasChanged = True
                End If
                If hasChanged Then
                    'only validate if value has actually changed..
                    If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        ' Exists is asked for C_VATTABLE with the new key.
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Vattable)(value) Then
                            ' Throws before any field changes.
                            Throw New DatabaseNotFoundException(String.Format("C_VATTABLE #{0} Does Not Exist In Database [Crmaster]", value))
                        End If
                    End If
                    ' Clears the cached VAT row so it is loaded again for the new key.
                    _Vat = CType(Nothing, Common.C_Vattable)
                    _vatno = value
                    ' Only vatno is announced. is_vat_registered is not touched.
                    PropertyHasChanged("vatno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing key, changed by the bulk loaders without clearing _Vat.
        ''' </summary>
        Private _vatno As System.Nullable(Of Integer)
        ''' <summary>
        ''' Linked C_VATTABLE record, excluded from serialised output.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <JsonIgnore()>
        <IgnoreDataMember()>
        Public Overridable ReadOnly Property Vat As Global.melredor.Common.C_Vattable
            Get
                ' An empty key returns Nothing. An unloaded link loads or throws depending on
                ' __AutoLoad.
                If (Not (_vatno.HasValue)) Then Return Nothing

                If (_Vat Is Nothing) Then
                    If (Me.__AutoLoad = True) Then
                        ' Auto-load uses the loadVat defaults.
                        Me.loadVat()
                    Else
                        ' Raised when a key is set, nothing is cached and __AutoLoad is off.
                        Throw New Exception("Attempted to access Vat before calling loadVat [C_VATTABLE]")
                    End If
                End If

                ' This can be Nothing after an auto-load with no context or no row.
                Return _Vat
            End Get
        End Property
        ''' <summary>
        ''' Cache paired with _vatno.
        ''' </summary>
        Private _Vat As Global.melredor.Common.C_Vattable = Nothing

        ''' <summary>
        ''' A key of 2 shows as "2".
        ''' </summary>
        Public ReadOnly Property vatno_NiceID As String
            Get
                If Not vatno.HasValue Then Return Nothing
                Return vatno.Value.ToString()
            End Get
        End Property
        ''' <summary>
        ''' Reads the field only.
        ''' </summary>
        Public Function isloadedVat() As Boolean
            If (_Vat Is Nothing) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' The key is kept.
        ''' </summary>
        Public Sub unloadVat()
            _Vat = Nothing
        End Sub
        ''' <summary>
        ''' A cached VAT row with a different key is loaded again even when reload is False.
        ''' </summary>
        Public Sub loadVat(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' The context is read once.
            Dim ddx = _ddx
            If (ddx Is Nothing) Then
                If (Me.__AutoLoad = True) Then
                    ' The Vat getter's auto-load ends here quietly without a context.
                    Return
                Else
                    ' Direct calls with __AutoLoad off throw.
                    Throw New Exception("_ddx DataContext not set - loadVat")
                End If
            End If
            If Not _vatno.HasValue Then
                ' Drops a stale cache after a bulk load emptied the key.
                _Vat = Nothing
                Return
            End If
            If (Not (_Vat Is Nothing)) Then
                If (reload = False) Then
                    If _Vat IsNot Nothing AndAlso DirectCast(_Vat, Common.C_Vattable).__primarykey <> _vatno Then
                    Else
                        Return
                    End If
                End If
            End If
            If (cached) Then
                ' The key has a value here.
                _Vat = ddx.LoadCached(Of Global.melredor.Common.C_Vattable)(_vatno)
            Else
                _Vat = ddx.Load(Of Global.melredor.Common.C_Vattable)(_vatno)
            End If
        End Sub
        ''' <summary>
        ''' Caches the VAT object and copies its key, without the existence check.
        ''' </summary>
        Public Sub setVat(ByVal ob As Global.melredor.Common.C_Vattable)
            ' This governs only the notification. _Vat is replaced on every call.
            Dim hasChanged = False
            If (isloadedVat()) Then
                ' The cache is set, so no load runs. An empty key makes the getter give Nothing.
                If (Me.Vat IsNot ob) Then hasChanged = True
            Else
                ' With nothing cached, any call raises.
                hasChanged = True
            End If

            ' Replaced before the key test.
            _Vat = ob
            If (ob Is Nothing) Then
                ' Clearing skips the database and PropertyModify.
                _vatno = CType(Nothing, System.Nullable(Of Integer))
            Else
                ' A matching key returns without notification.
                If _vatno.HasValue AndAlso _vatno = DirectCast(ob, Common.C_Vattable).__primarykey Then Return
                ' Convert.ToInt32 rounds a Decimal key half to even and throws for keys beyond the
                ' Integer range.
                _vatno = Convert.ToInt32(DirectCast(ob, Common.C_Vattable).__primarykey)
                ' A moved key always raises the notification.
                hasChanged = True
            End If
            ' The notification names vatno.
            If (hasChanged) Then PropertyHasChanged("vatno")
        End Sub
        ''' <summary>
        ''' At most 20 characters.
        ''' </summary>
        <DataMember()>
        Public Overridable Property vatregistration() As String
            Get
                Return _vatregistration
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' The limit is 20, so a 22-character number keeps its first 20 characters.
                If (Not (value Is Nothing) AndAlso value.Length > 20) Then
                    value = value.Substring(0, 20)
                    hasChanged = True
                End If
                ' PropertyModify sees the shortened text.
                value = CStr(Me.PropertyModify("vatregistration", value))
                If (value Is Nothing) Then
                    If (Not (_vatregistration Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_vatregistration) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _vatregistration = value
                    PropertyHasChanged("vatregistration")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing text. Nothing ties it to vatno or is_vat_registered.
        ''' </summary>
        Private _vatregistration As String
        ''' <summary>
        ''' At most 500 characters.
        ''' </summary>
        <DataMember()>
        Public Overridable Property webadress() As String
            Get
                Return _webadress
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' The limit is 500, so a 520-character address keeps characters 0 to 499.
                If (Not (value Is Nothing) AndAlso value.Length > 500) Then
                    value = value.Substring(0, 500)
                    hasChanged = True
                End If
                ' PropertyModify sees at most 500 characters from the caller.
                value = CStr(Me.PropertyModify("webadress", value))
                If (value Is Nothing) Then
                    If (Not (_webadress Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_webadress) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _webadress = value
                    PropertyHasChanged("webadress")
                End If
            End Set
        End Property
        Private _webadress As String
        ''' <summary>
        ''' No length limit is applied in the setter.
        ''' </summary>
        <DataMember()>
        Public Overridable Property note_on_advise_note() As String
            Get
                Return _note_on_advise_note
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' With no limit, PropertyModify receives the full text.
                value = CStr(Me.PropertyModify("note_on_advise_note", value))
                If (value Is Nothing) Then
                    If (Not (_note_on_advise_note Is Nothing)) Then hasChanged = True
                Else
                    ' Ordinal comparison over the whole note.
                    If (value.Equals(_note_on_advise_note) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _note_on_advise_note = value
                    PropertyHasChanged("note_on_advise_note")
                End If
            End Set
        End Property
        Private _note_on_advise_note As String
        ''' <summary>
        ''' At most 255 characters.
        ''' </summary>
        <DataMember()>
        Public Overridable Property accountant_name() As String
            Get
                Return _accountant_name
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' The limit is 255, so a 260-character name keeps its first 255 characters.
                If (Not (value Is Nothing) AndAlso value.Length > 255) Then
                    value = value.Substring(0, 255)
                    hasChanged = True
                End If
                ' A Nothing result clears the field if a value was stored.
                value = CStr(Me.PropertyModify("accountant_name", value))
                If (value Is Nothing) Then
                    If (Not (_accountant_name Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_accountant_name) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _accountant_name = value
                    PropertyHasChanged("accountant_name")
                End If
            End Set
        End Property
        Private _accountant_name As String
        ''' <summary>
        ''' Nullable date stored as given.
        ''' </summary>
        <DataMember()>
        Public Overridable Property statement_date_print() As System.Nullable(Of Date)
            Get
                Return _statement_date_print
            End Get
            Set(ByVal value As System.Nullable(Of Date))
                Dim hasChanged As Boolean = False
                ' DirectCast accepts a boxed Date or Nothing.
                value = DirectCast(Me.PropertyModify("statement_date_print", value), System.Nullable(Of Date))
                If (value Is Nothing) Then
                    If (Not (_statement_date_print Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_statement_date_print) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _statement_date_print = value
                    PropertyHasChanged("statement_date_print")
                End If
            End Set
        End Property
        Private _statement_date_print As System.Nullable(Of Date)
        ''' <summary>
        ''' Plain Integer. No check keeps it inside any day range, so 0 or 40 are stored as given.
        ''' </summary>
        <DataMember()>
        Public Overridable Property payment_day_target() As Integer
            Get
                Return _payment_day_target
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                ' CInt of Nothing stores 0.
                value = CInt(Me.PropertyModify("payment_day_target", value))
                If (Not (_payment_day_target = value)) Then hasChanged = True

                If (hasChanged) Then
                    _payment_day_target = value
                    PropertyHasChanged("payment_day_target")
                End If
            End Set
        End Property
        Private _payment_day_target As Integer
        ''' <summary>
        ''' Plain Integer. Negative values are accepted.
        ''' </summary>
        <DataMember()>
        Public Overridable Property lead_time_days() As Integer
            Get
                Return _lead_time_days
            End Get
            Set(ByVal value As Integer)
                Dim hasChanged As Boolean = False
                ' CInt rounds a fractional result half to even.
                value = CInt(Me.PropertyModify("lead_time_days", value))
                If (Not (_lead_time_days = value)) Then hasChanged = True

                If (hasChanged) Then
                    _lead_time_days = value
                    PropertyHasChanged("lead_time_days")
                End If
            End Set
        End Property
        Private _lead_time_days As Integer
        ''' <summary>
        ''' Independent flag. Setting it does not touch vatno or vatregistration.
        ''' </summary>
        <DataMember()>
        Public Overridable Property is_vat_registered() As Boolean
            Get
                Return _is_vat_registered
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                ' CBool of Nothing gives False.
                value = CBool(Me.PropertyModify("is_vat_registered", value))
                If (Not (_is_vat_registered = value)) Then hasChanged = True

                If (hasChanged) Then
                    _is_vat_registered = value
                    PropertyHasChanged("is_vat_registered")
                End If
            End Set
        End Property
        Private _is_vat_registered As Boolean
        ''' <summary>
        ''' Flag with no link to brisavex_apikey in this class, so either can be set without the
        ''' other.
        ''' </summary>
        <DataMember()>
        Public Overridable Property brisavex_enable() As Boolean
            Get
                Return _brisavex_enable
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                ' CBool of Nothing gives False.
                value = CBool(Me.PropertyModify("brisavex_enable", value))
                If (Not (_brisavex_enable = value)) Then hasChanged = True

                If (hasChanged) Then
                    _brisavex_enable = value
                    PropertyHasChanged("brisavex_enable")
                End If
            End Set
        End Property
        Private _brisavex_enable As Boolean
        ''' <summary>
        ''' At most 255 characters, truncated before PropertyModify like the other strings.
        ''' </summary>
        <DataMember()>
        Public Overridable Property brisavex_apikey() As String
            Get
                Return _brisavex_apikey
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' The limit is 255, and the cut happens before PropertyModify.
                If (Not (value Is Nothing) AndAlso value.Length > 255) Then
                    value = value.Substring(0, 255)
                    hasChanged = True
                End If
                ' PropertyModify sees the shortened value.
                value = CStr(Me.PropertyModify("brisavex_apikey", value))
                If (value Is Nothing) Then
                    If (Not (_brisavex_apikey Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_brisavex_apikey) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _brisavex_apikey = value
                    PropertyHasChanged("brisavex_apikey")
                End If
            End Set
        End Property
        Private _brisavex_apikey As String
        ''' <summary>
        ''' Nullable key for C_TAX_SYSTEM. 0 means no tax system.
        ''' </summary>
        <DataMember()>
        Public Overridable Property taxsystemno() As System.Nullable(Of Integer)
            Get
                Return _taxsystemno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                ' 0 clears the link.
                If value = 0 Then value = Nothing
                ' If PropertyModify returns 0, that 0 is stored as a key.
                value = DirectCast(Me.PropertyModify("taxsystemno", value), System.Nullable(Of Integer))
                If (value Is Nothing) Then
                    ' Clearing an empty taxsystemno is no change and keeps _Taxsystem.
                    If (Not (_taxsystemno Is Nothing)) Then hasChanged = True
                Else
                    ' For example, 3 over 3 is no change, while 3 over 1 is a change and is
                    ' checked.
                    If (value.Equals(_taxsystemno) = False) Then hasChanged = True
                End If
                If hasChanged Then
                    'only validate if value has actually changed..
                    If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        ' Exists is asked for C_TAX_SYSTEM with the new key.
                        If Not _ddx.Exists(Of Global.melredor.Common.C_Tax_System)(value) Then
                            ' Throws before any field changes.
                            Throw New DatabaseNotFoundException(String.Format("C_TAX_SYSTEM #{0} Does Not Exist In Database [Crmaster]", value))
                        End If
                    End If
                    ' Clears the cached tax system so it matches the new key on the next load.
                    _Taxsystem = CType(Nothing, Common.C_Tax_System)
                    _taxsystemno = value
                    ' Only taxsystemno is announced.
                    PropertyHasChanged("taxsystemno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing key, changed by the bulk loaders without clearing _Taxsystem.
        ''' </summary>
        Private _taxsystemno As System.Nullable(Of Integer)
        ''' <summary>
        ''' Linked C_TAX_SYSTEM record, excluded from serialised output.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <JsonIgnore()>
        <IgnoreDataMember()>
        Public Overridable ReadOnly Property Taxsystem As Global.melredor.Common.C_Tax_System
            Get
                ' An empty key returns Nothing. An unloaded link loads or throws depending on
                ' __AutoLoad.
                If (Not (_taxsystemno.HasValue)) Then Return Nothing

                If (_Taxsystem Is Nothing) Then
                    If (Me.__AutoLoad = True) Then
                        ' Auto-load uses the loadTaxsystem defaults.
                        Me.loadTaxsystem()
                    Else
                        ' Raised when a key is set, nothing is cached and __AutoLoad is off.
                        Throw New Exception("Attempted to access Taxsystem before calling loadTaxsystem [C_TAX_SYSTEM]")
                    End If
                End If

                ' This can be Nothing after an auto-load with no context or no row.
                Return _Taxsystem
            End Get
        End Property
        ''' <summary>
        ''' Cache paired with _taxsystemno.
        ''' </summary>
        Private _Taxsystem As Global.melredor.Common.C_Tax_System = Nothing

        ''' <summary>
        ''' A key of 3 shows as "3".
        ''' </summary>
        Public ReadOnly Property taxsystemno_NiceID As String
            Get
                If Not taxsystemno.HasValue Then Return Nothing
                Return taxsystemno.Value.ToString()
            End Get
        End Property
        ''' <summary>
        ''' Reads the field only.
        ''' </summary>
        Public Function isloadedTaxsystem() As Boolean
            If (_Taxsystem Is Nothing) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' The key is kept.
        ''' </summary>
        Public Sub unloadTaxsystem()
            _Taxsystem = Nothing
        End Sub
        ''' <summary>
        ''' A cached tax system with a different key is loaded again even without reload.
        ''' </summary>
        Public Sub loadTaxsystem(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' The context is read once.
            Dim ddx = _ddx
            If (ddx Is Nothing) Then
                If (Me.__AutoLoad = True) Then
                    ' The Taxsystem getter's auto-load ends here quietly without a context.
                    Return
                Else
                    ' Direct calls with __AutoLoad off throw.
                    Throw New Exception("_ddx DataContext not set - loadTaxsystem")
                End If
            End If
            If Not _taxsystemno.HasValue Then
                ' Drops a stale cache after a bulk load emptied the key.
                _Taxsystem = Nothing
                Return
            End If
            If (Not (_Taxsystem Is Nothing)) Then
                If (reload = False) Then
                    If _Taxsystem IsNot Nothing AndAlso DirectCast(_Taxsystem, Common.C_Tax_System).__primarykey <> _taxsystemno Then
                    Else
                        Return
                    End If
                End If
            End If
            If (cached) Then
                ' The key has a value here.
                _Taxsystem = ddx.LoadCached(Of Global.melredor.Common.C_Tax_System)(_taxsystemno)
            Else
                _Taxsystem = ddx.Load(Of Global.melredor.Common.C_Tax_System)(_taxsystemno)
            End If
        End Sub
        ''' <summary>
        ''' Caches the object and copies its key, bypassing the existence check.
        ''' </summary>
        Public Sub setTaxsystem(ByVal ob As Global.melredor.Common.C_Tax_System)
            ' This governs only the notification. _Taxsystem is replaced on every call.
            Dim hasChanged = False
            If (isloadedTaxsystem()) Then
                ' The cache is set, so no load runs. An empty key makes the getter give Nothing.
                If (Me.Taxsystem IsNot ob) Then hasChanged = True
            Else
                ' With nothing cached, any call raises.
                hasChanged = True
            End If

            ' Replaced before the key test.
            _Taxsystem = ob
            If (ob Is Nothing) Then
                ' Clearing skips the database and PropertyModify.
                _taxsystemno = CType(Nothing, System.Nullable(Of Integer))
            Else
                ' A matching key returns without notification.
                If _taxsystemno.HasValue AndAlso _taxsystemno = DirectCast(ob, Common.C_Tax_System).__primarykey Then Return
                ' Convert.ToInt32 rounds a Decimal key half to even.
                _taxsystemno = Convert.ToInt32(DirectCast(ob, Common.C_Tax_System).__primarykey)
                ' A moved key always raises the notification.
                hasChanged = True
            End If
            ' The notification names taxsystemno.
            If (hasChanged) Then PropertyHasChanged("taxsystemno")
        End Sub
        ''' <summary>
        ''' At most 5 characters. For example, "ABCDEFG" is stored as "ABCDE".
        ''' </summary>
        <DataMember()>
        Public Overridable Property allocation_type() As String
            Get
                Return _allocation_type
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                If (Not (value Is Nothing) AndAlso value.Length > 5) Then
                    value = value.Substring(0, 5)
                    hasChanged = True
                End If
                ' PropertyModify sees at most 5 characters from the caller.
                value = CStr(Me.PropertyModify("allocation_type", value))
                If (value Is Nothing) Then
                    If (Not (_allocation_type Is Nothing)) Then hasChanged = True
                Else
                    ' Ordinal comparison, so "ab" over "AB" counts as a change.
                    If (value.Equals(_allocation_type) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _allocation_type = value
                    PropertyHasChanged("allocation_type")
                End If
            End Set
        End Property
        Private _allocation_type As String
        ''' <summary>
        ''' Plain flag.
        ''' </summary>
        <DataMember()>
        Public Overridable Property is_po_approval_required() As Boolean
            Get
                Return _is_po_approval_required
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                ' CBool of Nothing gives False.
                value = CBool(Me.PropertyModify("is_po_approval_required", value))
                If (Not (_is_po_approval_required = value)) Then hasChanged = True

                If (hasChanged) Then
                    _is_po_approval_required = value
                    PropertyHasChanged("is_po_approval_required")
                End If
            End Set
        End Property
        Private _is_po_approval_required As Boolean
        ''' <summary>
        ''' Nullable key for EMPLOYEES, cached apart from usereditno.
        ''' </summary>
        <DataMember()>
        Public Overridable Property purchaser_employeeno() As System.Nullable(Of Integer)
            Get
                Return _purchaser_employeeno
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                ' 0 clears the purchaser link.
                If value = 0 Then value = Nothing
                ' PropertyModify is called with "purchaser_employeeno", which here matches the
                ' dictionary key.
                value = DirectCast(Me.PropertyModify("purchaser_employeeno", value), System.Nullable(Of Integer))
                If (value Is Nothing) Then
                    ' Clearing an empty key is no change and keeps _Purchaser_Employee.
                    If (Not (_purchaser_employeeno Is Nothing)) Then hasChanged = True
                Else
                    ' For example, 10 over 10 is no change, while 10 over 12 is a change and is
                    ' checked.
                    If (value.Equals(_purchaser_employeeno) = False) Then hasChanged = True
                End If
                If hasChanged Then
                    'only validate if value has actually changed..
                    If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        ' This checks the same EMPLOYEES table as usereditno.
                        If Not _ddx.Exists(Of Global.melredor.Employee.Employees)(value) Then
                            ' Throws before any field changes.
                            Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Crmaster]", value))
                        End If
                    End If
                    ' Clears the cached employee so it is loaded again for the new key.
                    _Purchaser_Employee = CType(Nothing, Employee.Employees)
                    _purchaser_employeeno = value
                    ' Only purchaser_employeeno is announced.
                    PropertyHasChanged("purchaser_employeeno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing key, changed by the bulk loaders without clearing _Purchaser_Employee.
        ''' </summary>
        Private _purchaser_employeeno As System.Nullable(Of Integer)
        ''' <summary>
        ''' Linked EMPLOYEES record, excluded from serialised output.
        ''' </summary>
        <JsonIgnore()>
        <IgnoreDataMember()>
        <System.ComponentModel.Browsable(True)>
        Public Overridable ReadOnly Property Purchaser_Employee As Global.melredor.Employee.Employees
            Get
                ' An empty key returns Nothing. An unloaded link loads or throws depending on
                ' __AutoLoad.
                If (Not (_purchaser_employeeno.HasValue)) Then Return Nothing

                If (_Purchaser_Employee Is Nothing) Then
                    If (Me.__AutoLoad = True) Then
                        ' Auto-load uses the loadPurchaser_Employee defaults.
                        Me.loadPurchaser_Employee()
                    Else
                        ' Raised when a key is set, nothing is cached and __AutoLoad is off.
                        Throw New Exception("Attempted to access Purchaser_Employee before calling loadPurchaser_Employee [EMPLOYEES]")
                    End If
                End If

                ' This can be Nothing after an auto-load with no context or no row.
                Return _Purchaser_Employee
            End Get
        End Property
        ''' <summary>
        ''' Cache for this link only. It is never shared with _Useredit.
        ''' </summary>
        Private _Purchaser_Employee As Global.melredor.Employee.Employees = Nothing

        ''' <summary>
        ''' A key of 12 shows as "12".
        ''' </summary>
        Public ReadOnly Property purchaser_employeeno_NiceID As String
            Get
                If Not purchaser_employeeno.HasValue Then Return Nothing
                Return purchaser_employeeno.Value.ToString()
            End Get
        End Property
        ''' <summary>
        ''' Reads the field only.
        ''' </summary>
        Public Function isloadedPurchaser_Employee() As Boolean
            If (_Purchaser_Employee Is Nothing) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' The key is kept.
        ''' </summary>
        Public Sub unloadPurchaser_Employee()
            _Purchaser_Employee = Nothing
        End Sub
        ''' <summary>
        ''' A cached employee whose key differs is loaded again even when reload is False.
        ''' </summary>
        Public Sub loadPurchaser_Employee(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' The context is read once.
            Dim ddx = _ddx
            If (ddx Is Nothing) Then
                If (Me.__AutoLoad = True) Then
                    ' The Purchaser_Employee getter's auto-load ends here quietly without a
                    ' context.
                    Return
                Else
                    ' Direct calls with __AutoLoad off throw.
                    Throw New Exception("_ddx DataContext not set - loadPurchaser_Employee")
                End If
            End If
            If Not _purchaser_employeeno.HasValue Then
                ' Drops a stale cache after a bulk load emptied the key.
                _Purchaser_Employee = Nothing
                Return
            End If
            If (Not (_Purchaser_Employee Is Nothing)) Then
                If (reload = False) Then
                    If _Purchaser_Employee IsNot Nothing AndAlso DirectCast(_Purchaser_Employee, Employee.Employees).__primarykey <> _purchaser_employeeno Then
                    Else
                        Return
                    End If
                End If
            End If
            If (cached) Then
                ' The key has a value here.
                _Purchaser_Employee = ddx.LoadCached(Of Global.melredor.Employee.Employees)(_purchaser_employeeno)
            Else
                _Purchaser_Employee = ddx.Load(Of Global.melredor.Employee.Employees)(_purchaser_employeeno)
            End If
        End Sub
        ''' <summary>
        ''' Sets the purchaser object and key together, without the existence check.
        ''' </summary>
        Public Sub setPurchaser_Employee(ByVal ob As Global.melredor.Employee.Employees)
            ' This governs only the notification. _Purchaser_Employee is replaced on every call.
            Dim hasChanged = False
            If (isloadedPurchaser_Employee()) Then
                ' The cache is set, so no load runs. An empty key makes the getter give Nothing.
                If (Me.Purchaser_Employee IsNot ob) Then hasChanged = True
            Else
                ' With nothing cached, any call raises.
                hasChanged = True
            End If

            ' Replaced before the key test.
            _Purchaser_Employee = ob
            If (ob Is Nothing) Then
                ' Clearing skips the database and PropertyModify.
                _purchaser_employeeno = CType(Nothing, System.Nullable(Of Integer))
            Else
                ' A matching key returns without notification.
                If _purchaser_employeeno.HasValue AndAlso _purchaser_employeeno = DirectCast(ob, Employee.Employees).__primarykey Then Return
                ' Convert.ToInt32 rounds a Decimal key half to even.
                _purchaser_employeeno = Convert.ToInt32(DirectCast(ob, Employee.Employees).__primarykey)
                ' A moved key always raises the notification.
                hasChanged = True
            End If
            ' The notification names purchaser_employeeno.
            If (hasChanged) Then PropertyHasChanged("purchaser_employeeno")
        End Sub
        ''' <summary>
        ''' Nullable date stored as given.
        ''' </summary>
        <DataMember()>
        Public Overridable Property last_price_increase() As System.Nullable(Of Date)
            Get
                Return _last_price_increase
            End Get
            Set(ByVal value As System.Nullable(Of Date))
                Dim hasChanged As Boolean = False
                ' DirectCast accepts a boxed Date or Nothing.
                value = DirectCast(Me.PropertyModify("last_price_increase", value), System.Nullable(Of Date))
                If (value Is Nothing) Then
                    If (Not (_last_price_increase Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_last_price_increase) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _last_price_increase = value
                    PropertyHasChanged("last_price_increase")
                End If
            End Set
        End Property
        Private _last_price_increase As System.Nullable(Of Date)
        ''' <summary>
        ''' Stored independently of last_price_increase. Nothing orders the two dates.
        ''' </summary>
        <DataMember()>
        Public Overridable Property next_price_increase() As System.Nullable(Of Date)
            Get
                Return _next_price_increase
            End Get
            Set(ByVal value As System.Nullable(Of Date))
                Dim hasChanged As Boolean = False
                ' A Nothing result clears the date.
                value = DirectCast(Me.PropertyModify("next_price_increase", value), System.Nullable(Of Date))
                If (value Is Nothing) Then
                    If (Not (_next_price_increase Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_next_price_increase) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _next_price_increase = value
                    PropertyHasChanged("next_price_increase")
                End If
            End Set
        End Property
        Private _next_price_increase As System.Nullable(Of Date)
        ''' <summary>
        ''' No length limit is applied in the setter.
        ''' </summary>
        <DataMember()>
        Public Overridable Property internal_note() As String
            Get
                Return _internal_note
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' With no limit, PropertyModify receives the full text.
                value = CStr(Me.PropertyModify("internal_note", value))
                If (value Is Nothing) Then
                    If (Not (_internal_note Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_internal_note) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _internal_note = value
                    PropertyHasChanged("internal_note")
                End If
            End Set
        End Property
        Private _internal_note As String
        ''' <summary>
        ''' Clamped to precision 11, scale 2 outside loading.
        ''' </summary>
        <DataMember()>
        Public Overridable Property min_order_value() As Decimal
            Get
                Return _min_order_value
            End Get
            Set(ByVal value As Decimal)
                Dim hasChanged As Boolean = False
                ' Uses precision 11, scale 2 bounds.
                If (value > (Main.MaxValuePrecisionScale(11, 2))) Then
                    ' A detached record is always clamped.
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MaxValuePrecisionScale(11, 2)
                    End If
                End If
                If (value < (Main.MinValuePrecisionScale(11, 2))) Then
                    ' Outside loading, an amount under the minimum is raised to it.
                    If (_ddx Is Nothing OrElse _ddx._loading = False) Then
                        value = Main.MinValuePrecisionScale(11, 2)
                    End If
                End If

                ' CDec of a Nothing result gives 0D.
                value = CDec(Me.PropertyModify("min_order_value", value))
                If (Not (_min_order_value = value)) Then hasChanged = True

                If (hasChanged) Then
                    _min_order_value = value
                    PropertyHasChanged("min_order_value")
                End If
            End Set
        End Property
        Private _min_order_value As Decimal
        ''' <summary>
        ''' At most 255 characters.
        ''' </summary>
        <DataMember()>
        Public Overridable Property bank_reference() As String
            Get
                Return _bank_reference
            End Get
            Set(ByVal value As String)
                Dim hasChanged As Boolean = False
                ' The limit is 255, so a 256-character reference loses its last character.
                If (Not (value Is Nothing) AndAlso value.Length > 255) Then
                    value = value.Substring(0, 255)
                    hasChanged = True
                End If
                ' PropertyModify sees the shortened text.
                value = CStr(Me.PropertyModify("bank_reference", value))
                If (value Is Nothing) Then
                    If (Not (_bank_reference Is Nothing)) Then hasChanged = True
                Else
                    If (value.Equals(_bank_reference) = False) Then hasChanged = True
                End If

                If (hasChanged) Then
                    _bank_reference = value
                    PropertyHasChanged("bank_reference")
                End If
            End Set
        End Property
        Private _bank_reference As String
        ''' <summary>
        ''' Plain flag.
        ''' </summary>
        <DataMember()>
        Public Overridable Property grn_update_supplier_listprice() As Boolean
            Get
                Return _grn_update_supplier_listprice
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                ' CBool of Nothing gives False.
                value = CBool(Me.PropertyModify("grn_update_supplier_listprice", value))
                If (Not (_grn_update_supplier_listprice = value)) Then hasChanged = True

                If (hasChanged) Then
                    _grn_update_supplier_listprice = value
                    PropertyHasChanged("grn_update_supplier_listprice")
                End If
            End Set
        End Property
        Private _grn_update_supplier_listprice As Boolean
        ''' <summary>
        ''' Nullable key for CRSTATUS2, a different table from statusno1's CRSTATUS.
        ''' </summary>
        <DataMember()>
        Public Overridable Property statusno2() As System.Nullable(Of Integer)
            Get
                Return _statusno2
            End Get
            Set(ByVal value As System.Nullable(Of Integer))
                Dim hasChanged As Boolean = False
                ' 0 clears the link.
                If value = 0 Then value = Nothing
                ' If PropertyModify returns 0, that 0 is stored as a key.
                value = DirectCast(Me.PropertyModify("statusno2", value), System.Nullable(Of Integer))
                If (value Is Nothing) Then
                    ' Clearing an empty statusno2 is no change and keeps _Status2.
                    If (Not (_statusno2 Is Nothing)) Then hasChanged = True
                Else
                    ' For example, 4 over 4 is no change, while 4 over 5 is a change and is
                    ' checked.
                    If (value.Equals(_statusno2) = False) Then hasChanged = True
                End If
                If hasChanged Then
                    'only validate if value has actually changed..
                    If Not _ddx Is Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And Me.__checkForeignExists) Then
                        ' Exists is asked for CRSTATUS2, not the CRSTATUS table used by statusno1.
                        If Not _ddx.Exists(Of Global.melredor.Supplier.Crstatus2)(value) Then
                            ' Throws before any field changes.
                            Throw New DatabaseNotFoundException(String.Format("CRSTATUS2 #{0} Does Not Exist In Database [Crmaster]", value))
                        End If
                    End If
                    ' Clears the cached status so the next read matches the new key.
                    _Status2 = CType(Nothing, Supplier.Crstatus2)
                    _statusno2 = value
                    ' Only statusno2 is announced.
                    PropertyHasChanged("statusno2")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Backing key, changed by the bulk loaders without clearing _Status2.
        ''' </summary>
        Private _statusno2 As System.Nullable(Of Integer)
        ''' <summary>
        ''' Linked CRSTATUS2 record, excluded from serialised output.
        ''' </summary>
        <System.ComponentModel.Browsable(True)>
        <JsonIgnore()>
        <IgnoreDataMember()>
        Public Overridable ReadOnly Property Status2 As Global.melredor.Supplier.Crstatus2
            Get
                ' An empty key returns Nothing. An unloaded link loads or throws depending on
                ' __AutoLoad.
                If (Not (_statusno2.HasValue)) Then Return Nothing

                If (_Status2 Is Nothing) Then
                    If (Me.__AutoLoad = True) Then
                        ' Auto-load uses the loadStatus2 defaults.
                        Me.loadStatus2()
                    Else
                        ' Raised when a key is set, nothing is cached and __AutoLoad is off.
                        Throw New Exception("Attempted to access Status2 before calling loadStatus2 [CRSTATUS2]")
                    End If
                End If

                ' This can be Nothing after an auto-load with no context or no row.
                Return _Status2
            End Get
        End Property
        ''' <summary>
        ''' Cache paired with _statusno2.
        ''' </summary>
        Private _Status2 As Global.melredor.Supplier.Crstatus2 = Nothing

        ''' <summary>
        ''' A key of 5 shows as "5".
        ''' </summary>
        Public ReadOnly Property statusno2_NiceID As String
            Get
                If Not statusno2.HasValue Then Return Nothing
                Return statusno2.Value.ToString()
            End Get
        End Property
        ''' <summary>
        ''' Reads the field only.
        ''' </summary>
        Public Function isloadedStatus2() As Boolean
            If (_Status2 Is Nothing) Then Return False
            Return True
        End Function

        ''' <summary>
        ''' The key is kept.
        ''' </summary>
        Public Sub unloadStatus2()
            _Status2 = Nothing
        End Sub
        ''' <summary>
        ''' A cached status whose key differs is loaded again even without reload.
        ''' </summary>
        Public Sub loadStatus2(Optional reload As Boolean = False, Optional cached As Boolean = False)
            ' The context is read once.
            Dim ddx = _ddx
            If (ddx Is Nothing) Then
                If (Me.__AutoLoad = True) Then
                    ' The Status2 getter's auto-load ends here quietly without a context.
                    Return
                Else
                    ' Direct calls with __AutoLoad off throw.
                    Throw New Exception("_ddx DataContext not set - loadStatus2")
                End If
            End If
            If Not _statusno2.HasValue Then
                ' Drops a stale cache after a bulk load emptied the key.
                _Status2 = Nothing
                Return
            End If
            If (Not (_Status2 Is Nothing)) Then
                If (reload = False) Then
                    If _Status2 IsNot Nothing AndAlso DirectCast(_Status2, Supplier.Crstatus2).__primarykey <> _statusno2 Then
                    Else
                        Return
                    End If
                End If
            End If
            If (cached) Then
                ' The key has a value here.
                _Status2 = ddx.LoadCached(Of Global.melredor.Supplier.Crstatus2)(_statusno2)
            Else
                _Status2 = ddx.Load(Of Global.melredor.Supplier.Crstatus2)(_statusno2)
            End If
        End Sub
        ''' <summary>
        ''' Caches the status object and copies its key, bypassing the existence check.
        ''' </summary>
        Public Sub setStatus2(ByVal ob As Global.melredor.Supplier.Crstatus2)
            ' This governs only the notification. _Status2 is replaced on every call.
            Dim hasChanged = False
            If (isloadedStatus2()) Then
                ' The cache is set, so no load runs. An empty key makes the getter give Nothing.
                If (Me.Status2 IsNot ob) Then hasChanged = True
            Else
                ' With nothing cached, any call raises.
                hasChanged = True
            End If

            ' Replaced before the key test.
            _Status2 = ob
            If (ob Is Nothing) Then
                ' Clearing skips the database and PropertyModify.
                _statusno2 = CType(Nothing, System.Nullable(Of Integer))
            Else
                ' A matching key returns without notification.
                If _statusno2.HasValue AndAlso _statusno2 = DirectCast(ob, Supplier.Crstatus2).__primarykey Then Return
                ' Convert.ToInt32 rounds a Decimal key half to even.
                _statusno2 = Convert.ToInt32(DirectCast(ob, Supplier.Crstatus2).__primarykey)
                ' A moved key always raises the notification.
                hasChanged = True
            End If
            ' The notification names statusno2.
            If (hasChanged) Then PropertyHasChanged("statusno2")
        End Sub
        ''' <summary>
        ''' The first of four plain flags with identical handling.
        ''' </summary>
        <DataMember()>
        Public Overridable Property custom_bool_1() As Boolean
            Get
                Return _custom_bool_1
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                ' CBool of Nothing gives False.
                value = CBool(Me.PropertyModify("custom_bool_1", value))
                If (Not (_custom_bool_1 = value)) Then hasChanged = True

                If (hasChanged) Then
                    _custom_bool_1 = value
                    PropertyHasChanged("custom_bool_1")
                End If
            End Set
        End Property
        Private _custom_bool_1 As Boolean
        ''' <summary>
        ''' Plain flag, stored separately from custom_bool_1.
        ''' </summary>
        <DataMember()>
        Public Overridable Property custom_bool_2() As Boolean
            Get
                Return _custom_bool_2
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                value = CBool(Me.PropertyModify("custom_bool_2", value))
                If (Not (_custom_bool_2 = value)) Then hasChanged = True

                If (hasChanged) Then
                    _custom_bool_2 = value
                    PropertyHasChanged("custom_bool_2")
                End If
            End Set
        End Property
        Private _custom_bool_2 As Boolean
        ''' <summary>
        ''' Plain flag.
        ''' </summary>
        <DataMember()>
        Public Overridable Property custom_bool_3() As Boolean
            Get
                Return _custom_bool_3
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                value = CBool(Me.PropertyModify("custom_bool_3", value))
                If (Not (_custom_bool_3 = value)) Then hasChanged = True

                If (hasChanged) Then
                    _custom_bool_3 = value
                    PropertyHasChanged("custom_bool_3")
                End If
            End Set
        End Property
        Private _custom_bool_3 As Boolean
        ''' <summary>
        ''' Plain flag. It is the last column read by both bulk loaders.
        ''' </summary>
        <DataMember()>
        Public Overridable Property custom_bool_4() As Boolean
            Get
                Return _custom_bool_4
            End Get
            Set(ByVal value As Boolean)
                Dim hasChanged As Boolean = False
                value = CBool(Me.PropertyModify("custom_bool_4", value))
                If (Not (_custom_bool_4 = value)) Then hasChanged = True

                If (hasChanged) Then
                    _custom_bool_4 = value
                    PropertyHasChanged("custom_bool_4")
                End If
            End Set
        End Property
        Private _custom_bool_4 As Boolean

        ''' <summary>
        ''' Lists every name SanitizeDictionary may keep, together with its expected type. It is
        ''' built fresh on each call, so each sanitise pays for 90 Add calls.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' 78 is only the starting capacity. The dictionary grows as needed to hold the 90
            ' entries below.
            Dim c As New Dictionary(Of String, Type)(78)
            ' The keys are the strings _FromDictionary looks up. A column added there also needs
            ' an entry here, since only listed names can survive sanitising.
            c.Add("creditorno", GetType(Integer))
            c.Add("addressno", GetType(Integer))
            c.Add("aktief", GetType(Boolean))
            ' Decimal columns are listed as Decimal, the type CDec produces in _FromDictionary.
            c.Add("autodiscount", GetType(Decimal))
            c.Add("backorder", GetType(Boolean))
            c.Add("bankaccno", GetType(String))
            ' Key columns are typed Nullable(Of Integer), the type the DirectCast in
            ' _FromDictionary expects.
            c.Add("bankbranchno", GetType(System.Nullable(Of Integer)))
            ' Each link property name is listed next to its key column and typed as the key's
            ' type, Nullable(Of Integer), not as the linked record type.
            c.Add("Bankbranch", GetType(System.Nullable(Of Integer)))
            c.Add("bankno", GetType(System.Nullable(Of Integer)))
            c.Add("Bank", GetType(System.Nullable(Of Integer)))
            c.Add("banktypeno", GetType(System.Nullable(Of Integer)))
            c.Add("Banktype", GetType(System.Nullable(Of Integer)))
            c.Add("bdcommission", GetType(Decimal))
            c.Add("bdcommission2", GetType(Decimal))
            c.Add("branchno", GetType(System.Nullable(Of Integer)))
            c.Add("Branch", GetType(System.Nullable(Of Integer)))
            c.Add("businessformno", GetType(System.Nullable(Of Integer)))
            c.Add("Businessform", GetType(System.Nullable(Of Integer)))
            c.Add("claims", GetType(Boolean))
            c.Add("companyno", GetType(String))
            c.Add("contactno", GetType(Integer))
            c.Add("craccnoatsup", GetType(String))
            c.Add("crcode", GetType(String))
            c.Add("creditlimit", GetType(Decimal))
            c.Add("currencyno", GetType(System.Nullable(Of Integer)))
            c.Add("Currency", GetType(System.Nullable(Of Integer)))
            ' Date columns are Nullable(Of Date), matching the DirectCast in _FromDictionary.
            c.Add("dateaccopen", GetType(System.Nullable(Of Date)))
            c.Add("datelastbought", GetType(System.Nullable(Of Date)))
            c.Add("datestarted", GetType(System.Nullable(Of Date)))
            c.Add("deliverytime", GetType(Decimal))
            c.Add("discountmatrix", GetType(Decimal))
            c.Add("discountonlistprice", GetType(Decimal))
            c.Add("discountrate", GetType(Decimal))
            c.Add("dispute", GetType(Boolean))
            c.Add("editdate", GetType(System.Nullable(Of Date)))
            c.Add("email_admin", GetType(String))
            c.Add("email_orders", GetType(String))
            c.Add("emailpassword", GetType(String))
            c.Add("emailremiitance", GetType(Boolean))
            c.Add("faxno", GetType(String))
            c.Add("groupno", GetType(Integer))
            c.Add("interestrate", GetType(Decimal))
            c.Add("keywords", GetType(String))
            c.Add("nameregistered", GetType(String))
            c.Add("nametrading", GetType(String))
            c.Add("nota", GetType(String))
            c.Add("openitem", GetType(Boolean))
            c.Add("pickup", GetType(Boolean))
            c.Add("pricestructure", GetType(Integer))
            c.Add("printremittance", GetType(Boolean))
            c.Add("serverno", GetType(Integer))
            c.Add("settlementdiscount", GetType(Decimal))
            c.Add("statementbalance", GetType(Decimal))
            c.Add("statement_date", GetType(System.Nullable(Of Date)))
            ' statusno1 and its link name Status1 both appear, as with every other link key.
            c.Add("statusno1", GetType(System.Nullable(Of Integer)))
            c.Add("Status1", GetType(System.Nullable(Of Integer)))
            c.Add("telno", GetType(String))
            c.Add("terms", GetType(Integer))
            ' "useredit" and "Useredit" are two separate keys, because the default string comparer
            ' is case-sensitive. Add throws ArgumentException on an exact duplicate.
            c.Add("useredit", GetType(System.Nullable(Of Integer)))
            c.Add("Useredit", GetType(System.Nullable(Of Integer)))
            c.Add("vatno", GetType(System.Nullable(Of Integer)))
            c.Add("Vat", GetType(System.Nullable(Of Integer)))
            c.Add("vatregistration", GetType(String))
            c.Add("webadress", GetType(String))
            c.Add("note_on_advise_note", GetType(String))
            c.Add("accountant_name", GetType(String))
            c.Add("statement_date_print", GetType(System.Nullable(Of Date)))
            c.Add("payment_day_target", GetType(Integer))
            c.Add("lead_time_days", GetType(Integer))
            c.Add("is_vat_registered", GetType(Boolean))
            c.Add("brisavex_enable", GetType(Boolean))
            c.Add("brisavex_apikey", GetType(String))
            c.Add("taxsystemno", GetType(System.Nullable(Of Integer)))
            c.Add("Taxsystem", GetType(System.Nullable(Of Integer)))
            c.Add("allocation_type", GetType(String))
            c.Add("is_po_approval_required", GetType(Boolean))
            ' purchaser_employeeno uses its property name as the key, unlike usereditno, which
            ' uses "useredit".
            c.Add("purchaser_employeeno", GetType(System.Nullable(Of Integer)))
            c.Add("Purchaser_Employee", GetType(System.Nullable(Of Integer)))
            c.Add("last_price_increase", GetType(System.Nullable(Of Date)))
            c.Add("next_price_increase", GetType(System.Nullable(Of Date)))
            c.Add("internal_note", GetType(String))
            c.Add("min_order_value", GetType(Decimal))
            c.Add("bank_reference", GetType(String))
            c.Add("grn_update_supplier_listprice", GetType(Boolean))
            c.Add("statusno2", GetType(System.Nullable(Of Integer)))
            c.Add("Status2", GetType(System.Nullable(Of Integer)))
            c.Add("custom_bool_1", GetType(Boolean))
            c.Add("custom_bool_2", GetType(Boolean))
            c.Add("custom_bool_3", GetType(Boolean))
            c.Add("custom_bool_4", GetType(Boolean))
            ' A new dictionary is returned on each call, so callers can change it freely.
            Return c
        End Function

        ''' <summary>
        ''' Drops or converts dictionary entries according to _Fields before _FromDictionary reads
        ''' them. Link property names such as "Bankbranch" are listed there but never read back.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            ' Declared Shared, so a dictionary can be sanitised before any Crmaster instance
            ' exists.
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Lookups use whatever comparer the caller's dictionary was built with. With the default
        ''' comparer, "CreditorNo" does not match "creditorno".
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' Sanitising replaces only the local reference. The caller's dictionary is passed to
            ' DDbase.SanitizeDictionary together with _Fields, and the result is what gets read
            ' below.
            If (sanitize) Then dict = _SanitizeDictionary(dict)
            ' The initial Object is only a placeholder. Each TryGetValue overwrites o, and a miss
            ' sets it to Nothing.
            Dim o As New Object
            ' Every key here writes the backing field directly. That bypasses truncation, decimal
            ' clamping, PropertyModify, the foreign-key checks and change notification. A missing
            ' key leaves the field as it was.
            If (dict.TryGetValue("creditorno", o)) Then
                ' A key that is present but holds Nothing is not DBNull, so it takes the Else
                ' branch, where CInt(Nothing) still gives 0.
                If (o Is System.DBNull.Value) Then
                    ' DBNull maps to each field's default: 0 for Integer, False for Boolean, 0D
                    ' for Decimal, and Nothing for String, Nullable Integer and Nullable Date.
                    _creditorno = 0
                Else
                    ' CInt converts strings and other numbers, with banker's rounding for
                    ' fractions. For example, 2.5 becomes 2 and 3.5 becomes 4. A value outside the
                    ' Integer range throws OverflowException.
                    _creditorno = CInt(o)
                End If
            End If
            If (dict.TryGetValue("addressno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _addressno = 0
                Else
                    ' CInt also accepts a numeric string, so "17" gives 17. Text such as "x"
                    ' throws InvalidCastException and stops the load part way.
                    _addressno = CInt(o)
                End If
            End If
            If (dict.TryGetValue("aktief", o)) Then
                If (o Is System.DBNull.Value) Then
                    _aktief = False
                Else
                    ' CBool of a number gives True for anything nonzero, so 2 loads as True.
                    _aktief = CBool(o)
                End If
            End If
            If (dict.TryGetValue("autodiscount", o)) Then
                If (o Is System.DBNull.Value) Then
                    ' Assigning Nothing to a Decimal stores 0D, so a DBNull amount reads back as
                    ' zero and not as "no value".
                    _autodiscount = Nothing
                Else
                    ' No clamping applies here, so an amount above the setter's bound is stored in
                    ' full.
                    _autodiscount = CDec(o)
                End If
            End If
            If (dict.TryGetValue("backorder", o)) Then
                If (o Is System.DBNull.Value) Then
                    _backorder = False
                Else
                    _backorder = CBool(o)
                End If
            End If
            If (dict.TryGetValue("bankaccno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _bankaccno = Nothing
                Else
                    ' CStr formats a number as text, so 123 becomes "123". No length cut applies.
                    _bankaccno = CStr(o)
                End If
            End If
            ' The cached Bankbranch object is not cleared here, so an object loaded earlier can
            ' sit next to a different key until loadBankbranch compares the two.
            If (dict.TryGetValue("bankbranchno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _bankbranchno = Nothing
                Else
                    ' DirectCast only unboxes an Integer or Nothing into Nullable(Of Integer). A
                    ' boxed Long, Decimal or String throws InvalidCastException. A stored 0 is
                    ' kept as 0 here, because only the setter maps 0 to an empty key.
                    _bankbranchno = DirectCast(o, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("bankno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _bankno = Nothing
                Else
                    ' Like bankbranchno, this does not clear _Bank, so a cached Bank can disagree
                    ' with the new key until loadBank runs.
                    _bankno = DirectCast(o, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("banktypeno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _banktypeno = Nothing
                Else
                    ' Leaves _Banktype as it was.
                    _banktypeno = DirectCast(o, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("bdcommission", o)) Then
                If (o Is System.DBNull.Value) Then
                    _bdcommission = Nothing
                Else
                    ' No clamping on this path.
                    _bdcommission = CDec(o)
                End If
            End If
            If (dict.TryGetValue("bdcommission2", o)) Then
                If (o Is System.DBNull.Value) Then
                    _bdcommission2 = Nothing
                Else
                    _bdcommission2 = CDec(o)
                End If
            End If
            If (dict.TryGetValue("branchno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _branchno = Nothing
                Else
                    ' Leaves _Branch as it was.
                    _branchno = DirectCast(o, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("businessformno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _businessformno = Nothing
                Else
                    ' Leaves _Businessform as it was.
                    _businessformno = DirectCast(o, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("claims", o)) Then
                If (o Is System.DBNull.Value) Then
                    _claims = False
                Else
                    ' A Nothing value gives False through CBool.
                    _claims = CBool(o)
                End If
            End If
            If (dict.TryGetValue("companyno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _companyno = Nothing
                Else
                    ' Stored at full length, even past 20 characters.
                    _companyno = CStr(o)
                End If
            End If
            If (dict.TryGetValue("contactno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _contactno = 0
                Else
                    ' CInt of Nothing gives 0.
                    _contactno = CInt(o)
                End If
            End If
            If (dict.TryGetValue("craccnoatsup", o)) Then
                If (o Is System.DBNull.Value) Then
                    _craccnoatsup = Nothing
                Else
                    _craccnoatsup = CStr(o)
                End If
            End If
            If (dict.TryGetValue("crcode", o)) Then
                If (o Is System.DBNull.Value) Then
                    _crcode = Nothing
                Else
                    _crcode = CStr(o)
                End If
            End If
            If (dict.TryGetValue("creditlimit", o)) Then
                If (o Is System.DBNull.Value) Then
                    _creditlimit = Nothing
                Else
                    ' No clamping to the precision 11 bounds on this path.
                    _creditlimit = CDec(o)
                End If
            End If
            If (dict.TryGetValue("currencyno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _currencyno = Nothing
                Else
                    ' Leaves _Currency as it was.
                    _currencyno = DirectCast(o, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("dateaccopen", o)) Then
                If (o Is System.DBNull.Value) Then
                    _dateaccopen = Nothing
                Else
                    ' DirectCast needs a boxed Date or Nothing. A date given as a string throws
                    ' InvalidCastException instead of being parsed.
                    _dateaccopen = DirectCast(o, System.Nullable(Of Date))
                End If
            End If
            If (dict.TryGetValue("datelastbought", o)) Then
                If (o Is System.DBNull.Value) Then
                    _datelastbought = Nothing
                Else
                    _datelastbought = DirectCast(o, System.Nullable(Of Date))
                End If
            End If
            If (dict.TryGetValue("datestarted", o)) Then
                If (o Is System.DBNull.Value) Then
                    _datestarted = Nothing
                Else
                    _datestarted = DirectCast(o, System.Nullable(Of Date))
                End If
            End If
            If (dict.TryGetValue("deliverytime", o)) Then
                If (o Is System.DBNull.Value) Then
                    _deliverytime = Nothing
                Else
                    ' No clamping on this path.
                    _deliverytime = CDec(o)
                End If
            End If
            If (dict.TryGetValue("discountmatrix", o)) Then
                If (o Is System.DBNull.Value) Then
                    _discountmatrix = Nothing
                Else
                    _discountmatrix = CDec(o)
                End If
            End If
            If (dict.TryGetValue("discountonlistprice", o)) Then
                If (o Is System.DBNull.Value) Then
                    _discountonlistprice = Nothing
                Else
                    _discountonlistprice = CDec(o)
                End If
            End If
            If (dict.TryGetValue("discountrate", o)) Then
                If (o Is System.DBNull.Value) Then
                    _discountrate = Nothing
                Else
                    _discountrate = CDec(o)
                End If
            End If
            If (dict.TryGetValue("dispute", o)) Then
                If (o Is System.DBNull.Value) Then
                    _dispute = False
                Else
                    _dispute = CBool(o)
                End If
            End If
            If (dict.TryGetValue("editdate", o)) Then
                If (o Is System.DBNull.Value) Then
                    _editdate = Nothing
                Else
                    _editdate = DirectCast(o, System.Nullable(Of Date))
                End If
            End If
            If (dict.TryGetValue("email_admin", o)) Then
                If (o Is System.DBNull.Value) Then
                    _email_admin = Nothing
                Else
                    ' Stored at full length, even past 250 characters.
                    _email_admin = CStr(o)
                End If
            End If
            If (dict.TryGetValue("email_orders", o)) Then
                If (o Is System.DBNull.Value) Then
                    _email_orders = Nothing
                Else
                    _email_orders = CStr(o)
                End If
            End If
            If (dict.TryGetValue("emailpassword", o)) Then
                If (o Is System.DBNull.Value) Then
                    _emailpassword = Nothing
                Else
                    _emailpassword = CStr(o)
                End If
            End If
            If (dict.TryGetValue("emailremiitance", o)) Then
                If (o Is System.DBNull.Value) Then
                    _emailremiitance = False
                Else
                    _emailremiitance = CBool(o)
                End If
            End If
            If (dict.TryGetValue("faxno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _faxno = Nothing
                Else
                    _faxno = CStr(o)
                End If
            End If
            If (dict.TryGetValue("groupno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _groupno = 0
                Else
                    _groupno = CInt(o)
                End If
            End If
            If (dict.TryGetValue("interestrate", o)) Then
                If (o Is System.DBNull.Value) Then
                    _interestrate = Nothing
                Else
                    _interestrate = CDec(o)
                End If
            End If
            If (dict.TryGetValue("keywords", o)) Then
                If (o Is System.DBNull.Value) Then
                    _keywords = Nothing
                Else
                    _keywords = CStr(o)
                End If
            End If
            If (dict.TryGetValue("nameregistered", o)) Then
                If (o Is System.DBNull.Value) Then
                    _nameregistered = Nothing
                Else
                    _nameregistered = CStr(o)
                End If
            End If
            If (dict.TryGetValue("nametrading", o)) Then
                If (o Is System.DBNull.Value) Then
                    _nametrading = Nothing
                Else
                    _nametrading = CStr(o)
                End If
            End If
            If (dict.TryGetValue("nota", o)) Then
                If (o Is System.DBNull.Value) Then
                    _nota = Nothing
                Else
                    ' Stored at full length.
                    _nota = CStr(o)
                End If
            End If
            If (dict.TryGetValue("openitem", o)) Then
                If (o Is System.DBNull.Value) Then
                    _openitem = False
                Else
                    _openitem = CBool(o)
                End If
            End If
            If (dict.TryGetValue("pickup", o)) Then
                If (o Is System.DBNull.Value) Then
                    _pickup = False
                Else
                    _pickup = CBool(o)
                End If
            End If
            If (dict.TryGetValue("pricestructure", o)) Then
                If (o Is System.DBNull.Value) Then
                    _pricestructure = 0
                Else
                    _pricestructure = CInt(o)
                End If
            End If
            If (dict.TryGetValue("printremittance", o)) Then
                If (o Is System.DBNull.Value) Then
                    _printremittance = False
                Else
                    _printremittance = CBool(o)
                End If
            End If
            If (dict.TryGetValue("serverno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _serverno = 0
                Else
                    _serverno = CInt(o)
                End If
            End If
            If (dict.TryGetValue("settlementdiscount", o)) Then
                If (o Is System.DBNull.Value) Then
                    _settlementdiscount = Nothing
                Else
                    _settlementdiscount = CDec(o)
                End If
            End If
            If (dict.TryGetValue("statementbalance", o)) Then
                If (o Is System.DBNull.Value) Then
                    _statementbalance = Nothing
                Else
                    ' No clamping on this path.
                    _statementbalance = CDec(o)
                End If
            End If
            If (dict.TryGetValue("statement_date", o)) Then
                If (o Is System.DBNull.Value) Then
                    _statement_date = Nothing
                Else
                    _statement_date = DirectCast(o, System.Nullable(Of Date))
                End If
            End If
            If (dict.TryGetValue("statusno1", o)) Then
                If (o Is System.DBNull.Value) Then
                    _statusno1 = Nothing
                Else
                    ' Leaves _Status1 as it was.
                    _statusno1 = DirectCast(o, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("telno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _telno = Nothing
                Else
                    _telno = CStr(o)
                End If
            End If
            If (dict.TryGetValue("terms", o)) Then
                If (o Is System.DBNull.Value) Then
                    _terms = 0
                Else
                    _terms = CInt(o)
                End If
            End If
            ' This field is read from the key "useredit", not "usereditno". The same key is used
            ' in _Fields, _ToDictionary and _FromSQLReader, so all four must change together.
            If (dict.TryGetValue("useredit", o)) Then
                If (o Is System.DBNull.Value) Then
                    _usereditno = Nothing
                Else
                    ' Leaves _Useredit as it was.
                    _usereditno = DirectCast(o, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("vatno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _vatno = Nothing
                Else
                    ' Leaves _Vat as it was.
                    _vatno = DirectCast(o, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("vatregistration", o)) Then
                If (o Is System.DBNull.Value) Then
                    _vatregistration = Nothing
                Else
                    _vatregistration = CStr(o)
                End If
            End If
            If (dict.TryGetValue("webadress", o)) Then
                If (o Is System.DBNull.Value) Then
                    _webadress = Nothing
                Else
                    _webadress = CStr(o)
                End If
            End If
            If (dict.TryGetValue("note_on_advise_note", o)) Then
                If (o Is System.DBNull.Value) Then
                    _note_on_advise_note = Nothing
                Else
                    _note_on_advise_note = CStr(o)
                End If
            End If
            If (dict.TryGetValue("accountant_name", o)) Then
                If (o Is System.DBNull.Value) Then
                    _accountant_name = Nothing
                Else
                    _accountant_name = CStr(o)
                End If
            End If
            If (dict.TryGetValue("statement_date_print", o)) Then
                If (o Is System.DBNull.Value) Then
                    _statement_date_print = Nothing
                Else
                    _statement_date_print = DirectCast(o, System.Nullable(Of Date))
                End If
            End If
            If (dict.TryGetValue("payment_day_target", o)) Then
                If (o Is System.DBNull.Value) Then
                    _payment_day_target = 0
                Else
                    _payment_day_target = CInt(o)
                End If
            End If
            If (dict.TryGetValue("lead_time_days", o)) Then
                If (o Is System.DBNull.Value) Then
                    _lead_time_days = 0
                Else
                    _lead_time_days = CInt(o)
                End If
            End If
            If (dict.TryGetValue("is_vat_registered", o)) Then
                If (o Is System.DBNull.Value) Then
                    _is_vat_registered = False
                Else
                    _is_vat_registered = CBool(o)
                End If
            End If
            If (dict.TryGetValue("brisavex_enable", o)) Then
                If (o Is System.DBNull.Value) Then
                    _brisavex_enable = False
                Else
                    _brisavex_enable = CBool(o)
                End If
            End If
            If (dict.TryGetValue("brisavex_apikey", o)) Then
                If (o Is System.DBNull.Value) Then
                    _brisavex_apikey = Nothing
                Else
                    _brisavex_apikey = CStr(o)
                End If
            End If
            If (dict.TryGetValue("taxsystemno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _taxsystemno = Nothing
                Else
                    ' Leaves _Taxsystem as it was.
                    _taxsystemno = DirectCast(o, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("allocation_type", o)) Then
                If (o Is System.DBNull.Value) Then
                    _allocation_type = Nothing
                Else
                    ' Stored at full length, even past 5 characters.
                    _allocation_type = CStr(o)
                End If
            End If
            If (dict.TryGetValue("is_po_approval_required", o)) Then
                If (o Is System.DBNull.Value) Then
                    _is_po_approval_required = False
                Else
                    _is_po_approval_required = CBool(o)
                End If
            End If
            If (dict.TryGetValue("purchaser_employeeno", o)) Then
                If (o Is System.DBNull.Value) Then
                    _purchaser_employeeno = Nothing
                Else
                    ' Leaves _Purchaser_Employee as it was.
                    _purchaser_employeeno = DirectCast(o, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("last_price_increase", o)) Then
                If (o Is System.DBNull.Value) Then
                    _last_price_increase = Nothing
                Else
                    _last_price_increase = DirectCast(o, System.Nullable(Of Date))
                End If
            End If
            If (dict.TryGetValue("next_price_increase", o)) Then
                If (o Is System.DBNull.Value) Then
                    _next_price_increase = Nothing
                Else
                    _next_price_increase = DirectCast(o, System.Nullable(Of Date))
                End If
            End If
            If (dict.TryGetValue("internal_note", o)) Then
                If (o Is System.DBNull.Value) Then
                    _internal_note = Nothing
                Else
                    _internal_note = CStr(o)
                End If
            End If
            If (dict.TryGetValue("min_order_value", o)) Then
                If (o Is System.DBNull.Value) Then
                    _min_order_value = Nothing
                Else
                    ' No clamping on this path.
                    _min_order_value = CDec(o)
                End If
            End If
            If (dict.TryGetValue("bank_reference", o)) Then
                If (o Is System.DBNull.Value) Then
                    _bank_reference = Nothing
                Else
                    _bank_reference = CStr(o)
                End If
            End If
            If (dict.TryGetValue("grn_update_supplier_listprice", o)) Then
                If (o Is System.DBNull.Value) Then
                    _grn_update_supplier_listprice = False
                Else
                    _grn_update_supplier_listprice = CBool(o)
                End If
            End If
            If (dict.TryGetValue("statusno2", o)) Then
                If (o Is System.DBNull.Value) Then
                    _statusno2 = Nothing
                Else
                    ' Leaves _Status2 as it was.
                    _statusno2 = DirectCast(o, System.Nullable(Of Integer))
                End If
            End If
            If (dict.TryGetValue("custom_bool_1", o)) Then
                If (o Is System.DBNull.Value) Then
                    _custom_bool_1 = False
                Else
                    _custom_bool_1 = CBool(o)
                End If
            End If
            If (dict.TryGetValue("custom_bool_2", o)) Then
                If (o Is System.DBNull.Value) Then
                    _custom_bool_2 = False
                Else
                    _custom_bool_2 = CBool(o)
                End If
            End If
            If (dict.TryGetValue("custom_bool_3", o)) Then
                If (o Is System.DBNull.Value) Then
                    _custom_bool_3 = False
                Else
                    _custom_bool_3 = CBool(o)
                End If
            End If
            If (dict.TryGetValue("custom_bool_4", o)) Then
                If (o Is System.DBNull.Value) Then
                    _custom_bool_4 = False
                Else
                    ' This is the last key read. Keys in the dictionary that none of these lookups
                    ' name are ignored.
                    _custom_bool_4 = CBool(o)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Returns the stored column values only, under the same keys that _FromDictionary reads,
        ''' so the output can be fed straight back in. Loaded linked objects and the NiceID
        ''' properties are not included.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' The capacity matches the 78 entries added below.
            Dim c As New Dictionary(Of String, Object)(78)
            ' The values are boxed copies of the fields, so changing the dictionary afterwards
            ' does not change the record.
            c.Add("creditorno", _creditorno)
            c.Add("addressno", _addressno)
            c.Add("aktief", _aktief)
            ' Decimal fields are added as stored, including amounts that _FromDictionary left
            ' unclamped.
            c.Add("autodiscount", _autodiscount)
            c.Add("backorder", _backorder)
            ' A Nothing string stays Nothing, not DBNull.
            c.Add("bankaccno", _bankaccno)
            ' An empty Nullable is boxed as Nothing, not DBNull. Code that writes these values to
            ' a database parameter has to map Nothing itself.
            c.Add("bankbranchno", _bankbranchno)
            c.Add("bankno", _bankno)
            c.Add("banktypeno", _banktypeno)
            c.Add("bdcommission", _bdcommission)
            c.Add("bdcommission2", _bdcommission2)
            c.Add("branchno", _branchno)
            c.Add("businessformno", _businessformno)
            c.Add("claims", _claims)
            c.Add("companyno", _companyno)
            c.Add("contactno", _contactno)
            c.Add("craccnoatsup", _craccnoatsup)
            c.Add("crcode", _crcode)
            c.Add("creditlimit", _creditlimit)
            c.Add("currencyno", _currencyno)
            ' An empty date is boxed as Nothing, and a set date as Date, which the DirectCast in
            ' _FromDictionary accepts.
            c.Add("dateaccopen", _dateaccopen)
            c.Add("datelastbought", _datelastbought)
            c.Add("datestarted", _datestarted)
            c.Add("deliverytime", _deliverytime)
            c.Add("discountmatrix", _discountmatrix)
            c.Add("discountonlistprice", _discountonlistprice)
            c.Add("discountrate", _discountrate)
            c.Add("dispute", _dispute)
            c.Add("editdate", _editdate)
            c.Add("email_admin", _email_admin)
            c.Add("email_orders", _email_orders)
            c.Add("emailpassword", _emailpassword)
            c.Add("emailremiitance", _emailremiitance)
            c.Add("faxno", _faxno)
            c.Add("groupno", _groupno)
            c.Add("interestrate", _interestrate)
            c.Add("keywords", _keywords)
            c.Add("nameregistered", _nameregistered)
            c.Add("nametrading", _nametrading)
            c.Add("nota", _nota)
            c.Add("openitem", _openitem)
            c.Add("pickup", _pickup)
            c.Add("pricestructure", _pricestructure)
            c.Add("printremittance", _printremittance)
            c.Add("serverno", _serverno)
            c.Add("settlementdiscount", _settlementdiscount)
            c.Add("statementbalance", _statementbalance)
            c.Add("statement_date", _statement_date)
            c.Add("statusno1", _statusno1)
            c.Add("telno", _telno)
            c.Add("terms", _terms)
            ' The key is "useredit", to match _FromDictionary and _FromSQLReader.
            c.Add("useredit", _usereditno)
            c.Add("vatno", _vatno)
            c.Add("vatregistration", _vatregistration)
            c.Add("webadress", _webadress)
            c.Add("note_on_advise_note", _note_on_advise_note)
            c.Add("accountant_name", _accountant_name)
            c.Add("statement_date_print", _statement_date_print)
            c.Add("payment_day_target", _payment_day_target)
            c.Add("lead_time_days", _lead_time_days)
            c.Add("is_vat_registered", _is_vat_registered)
            c.Add("brisavex_enable", _brisavex_enable)
            c.Add("brisavex_apikey", _brisavex_apikey)
            c.Add("taxsystemno", _taxsystemno)
            c.Add("allocation_type", _allocation_type)
            c.Add("is_po_approval_required", _is_po_approval_required)
            c.Add("purchaser_employeeno", _purchaser_employeeno)
            c.Add("last_price_increase", _last_price_increase)
            c.Add("next_price_increase", _next_price_increase)
            c.Add("internal_note", _internal_note)
            c.Add("min_order_value", _min_order_value)
            c.Add("bank_reference", _bank_reference)
            c.Add("grn_update_supplier_listprice", _grn_update_supplier_listprice)
            c.Add("statusno2", _statusno2)
            c.Add("custom_bool_1", _custom_bool_1)
            c.Add("custom_bool_2", _custom_bool_2)
            c.Add("custom_bool_3", _custom_bool_3)
            c.Add("custom_bool_4", _custom_bool_4)
            ' A new dictionary is returned on each call.
            Return c
        End Function

        ''' <summary>
        ''' Fills the backing fields from the reader's current row. colidx maps a column name to its
        ''' ordinal, and columns absent from colidx are skipped. Like _FromDictionary, it bypasses
        ''' every setter rule and raises no change notifications.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            ' o receives each ordinal from colidx. A miss sets it to 0, but the branch is then
            ' skipped, so that 0 is never used.
            Dim o As Integer = 0
            If (colidx.TryGetValue("creditorno", o)) Then
                ' IsDBNull runs before the typed getter, so a null column never reaches GetInt32.
                If (reader.IsDBNull(o)) Then
                    _creditorno = 0
                Else
                    ' The typed getters need the provider type to match. For example, GetInt32 on
                    ' a bigint column or GetBoolean on a non-bit column throws
                    ' InvalidCastException.
                    _creditorno = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("addressno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _addressno = 0
                Else
                    ' GetInt32 needs an integer column of matching type.
                    _addressno = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("aktief", o)) Then
                If (reader.IsDBNull(o)) Then
                    _aktief = False
                Else
                    ' GetBoolean needs a bit-style column.
                    _aktief = reader.GetBoolean(o)
                End If
            End If
            If (colidx.TryGetValue("autodiscount", o)) Then
                If (reader.IsDBNull(o)) Then
                    _autodiscount = Nothing
                Else
                    ' Only the upper limit is applied on read, and it is applied whatever the
                    ' loading state is. A larger stored amount comes back as the maximum for
                    ' precision 7, scale 2.
                    _autodiscount = Math.Min(reader.GetDecimal(o), Main.MaxValuePrecisionScale(7, 2))
                End If
            End If
            If (colidx.TryGetValue("backorder", o)) Then
                If (reader.IsDBNull(o)) Then
                    _backorder = False
                Else
                    _backorder = reader.GetBoolean(o)
                End If
            End If
            If (colidx.TryGetValue("bankaccno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _bankaccno = Nothing
                Else
                    ' Strings are read at full length. The setter's length limits are not applied
                    ' on this path.
                    _bankaccno = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("bankbranchno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _bankbranchno = Nothing
                Else
                    ' A stored 0 stays 0 here. The 0-to-empty rule exists only in the setter.
                    _bankbranchno = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("bankno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _bankno = Nothing
                Else
                    ' A stored 0 stays 0, and _Bank is not cleared.
                    _bankno = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("banktypeno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _banktypeno = Nothing
                Else
                    _banktypeno = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("bdcommission", o)) Then
                If (reader.IsDBNull(o)) Then
                    _bdcommission = Nothing
                Else
                    ' Capped at the precision 9 maximum. A value below the minimum is kept as
                    ' read.
                    _bdcommission = Math.Min(reader.GetDecimal(o), Main.MaxValuePrecisionScale(9, 2))
                End If
            End If
            If (colidx.TryGetValue("bdcommission2", o)) Then
                If (reader.IsDBNull(o)) Then
                    _bdcommission2 = Nothing
                Else
                    _bdcommission2 = Math.Min(reader.GetDecimal(o), Main.MaxValuePrecisionScale(9, 2))
                End If
            End If
            If (colidx.TryGetValue("branchno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _branchno = Nothing
                Else
                    _branchno = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("businessformno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _businessformno = Nothing
                Else
                    _businessformno = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("claims", o)) Then
                If (reader.IsDBNull(o)) Then
                    _claims = False
                Else
                    _claims = reader.GetBoolean(o)
                End If
            End If
            If (colidx.TryGetValue("companyno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _companyno = Nothing
                Else
                    ' Read at full length.
                    _companyno = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("contactno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _contactno = 0
                Else
                    _contactno = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("craccnoatsup", o)) Then
                If (reader.IsDBNull(o)) Then
                    _craccnoatsup = Nothing
                Else
                    _craccnoatsup = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("crcode", o)) Then
                If (reader.IsDBNull(o)) Then
                    _crcode = Nothing
                Else
                    _crcode = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("creditlimit", o)) Then
                If (reader.IsDBNull(o)) Then
                    _creditlimit = Nothing
                Else
                    ' A stored limit below the precision 11 minimum is kept as read.
                    _creditlimit = Math.Min(reader.GetDecimal(o), Main.MaxValuePrecisionScale(11, 2))
                End If
            End If
            If (colidx.TryGetValue("currencyno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _currencyno = Nothing
                Else
                    ' _Currency is not cleared.
                    _currencyno = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("dateaccopen", o)) Then
                If (reader.IsDBNull(o)) Then
                    _dateaccopen = Nothing
                Else
                    ' GetDateTime returns the value as the provider gives it, so its Kind depends
                    ' on the provider.
                    _dateaccopen = reader.GetDateTime(o)
                End If
            End If
            If (colidx.TryGetValue("datelastbought", o)) Then
                If (reader.IsDBNull(o)) Then
                    _datelastbought = Nothing
                Else
                    _datelastbought = reader.GetDateTime(o)
                End If
            End If
            If (colidx.TryGetValue("datestarted", o)) Then
                If (reader.IsDBNull(o)) Then
                    _datestarted = Nothing
                Else
                    _datestarted = reader.GetDateTime(o)
                End If
            End If
            If (colidx.TryGetValue("deliverytime", o)) Then
                If (reader.IsDBNull(o)) Then
                    _deliverytime = Nothing
                Else
                    _deliverytime = Math.Min(reader.GetDecimal(o), Main.MaxValuePrecisionScale(9, 2))
                End If
            End If
            If (colidx.TryGetValue("discountmatrix", o)) Then
                If (reader.IsDBNull(o)) Then
                    _discountmatrix = Nothing
                Else
                    _discountmatrix = Math.Min(reader.GetDecimal(o), Main.MaxValuePrecisionScale(7, 2))
                End If
            End If
            If (colidx.TryGetValue("discountonlistprice", o)) Then
                If (reader.IsDBNull(o)) Then
                    _discountonlistprice = Nothing
                Else
                    _discountonlistprice = Math.Min(reader.GetDecimal(o), Main.MaxValuePrecisionScale(7, 2))
                End If
            End If
            If (colidx.TryGetValue("discountrate", o)) Then
                If (reader.IsDBNull(o)) Then
                    _discountrate = Nothing
                Else
                    ' Capped at the top only.
                    _discountrate = Math.Min(reader.GetDecimal(o), Main.MaxValuePrecisionScale(9, 2))
                End If
            End If
            If (colidx.TryGetValue("dispute", o)) Then
                If (reader.IsDBNull(o)) Then
                    _dispute = False
                Else
                    _dispute = reader.GetBoolean(o)
                End If
            End If
            If (colidx.TryGetValue("editdate", o)) Then
                If (reader.IsDBNull(o)) Then
                    _editdate = Nothing
                Else
                    _editdate = reader.GetDateTime(o)
                End If
            End If
            If (colidx.TryGetValue("email_admin", o)) Then
                If (reader.IsDBNull(o)) Then
                    _email_admin = Nothing
                Else
                    _email_admin = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("email_orders", o)) Then
                If (reader.IsDBNull(o)) Then
                    _email_orders = Nothing
                Else
                    _email_orders = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("emailpassword", o)) Then
                If (reader.IsDBNull(o)) Then
                    _emailpassword = Nothing
                Else
                    _emailpassword = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("emailremiitance", o)) Then
                If (reader.IsDBNull(o)) Then
                    _emailremiitance = False
                Else
                    _emailremiitance = reader.GetBoolean(o)
                End If
            End If
            If (colidx.TryGetValue("faxno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _faxno = Nothing
                Else
                    ' Read at full length, even past 30 characters.
                    _faxno = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("groupno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _groupno = 0
                Else
                    _groupno = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("interestrate", o)) Then
                If (reader.IsDBNull(o)) Then
                    _interestrate = Nothing
                Else
                    _interestrate = Math.Min(reader.GetDecimal(o), Main.MaxValuePrecisionScale(7, 2))
                End If
            End If
            If (colidx.TryGetValue("keywords", o)) Then
                If (reader.IsDBNull(o)) Then
                    _keywords = Nothing
                Else
                    _keywords = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("nameregistered", o)) Then
                If (reader.IsDBNull(o)) Then
                    _nameregistered = Nothing
                Else
                    _nameregistered = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("nametrading", o)) Then
                If (reader.IsDBNull(o)) Then
                    _nametrading = Nothing
                Else
                    _nametrading = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("nota", o)) Then
                If (reader.IsDBNull(o)) Then
                    _nota = Nothing
                Else
                    ' Read at full length.
                    _nota = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("openitem", o)) Then
                If (reader.IsDBNull(o)) Then
                    _openitem = False
                Else
                    _openitem = reader.GetBoolean(o)
                End If
            End If
            If (colidx.TryGetValue("pickup", o)) Then
                If (reader.IsDBNull(o)) Then
                    _pickup = False
                Else
                    _pickup = reader.GetBoolean(o)
                End If
            End If
            If (colidx.TryGetValue("pricestructure", o)) Then
                If (reader.IsDBNull(o)) Then
                    _pricestructure = 0
                Else
                    _pricestructure = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("printremittance", o)) Then
                If (reader.IsDBNull(o)) Then
                    _printremittance = False
                Else
                    _printremittance = reader.GetBoolean(o)
                End If
            End If
            If (colidx.TryGetValue("serverno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _serverno = 0
                Else
                    _serverno = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("settlementdiscount", o)) Then
                If (reader.IsDBNull(o)) Then
                    _settlementdiscount = Nothing
                Else
                    _settlementdiscount = Math.Min(reader.GetDecimal(o), Main.MaxValuePrecisionScale(9, 2))
                End If
            End If
            If (colidx.TryGetValue("statementbalance", o)) Then
                If (reader.IsDBNull(o)) Then
                    _statementbalance = Nothing
                Else
                    ' Capped at the precision 11 maximum. A negative balance below the minimum is
                    ' kept.
                    _statementbalance = Math.Min(reader.GetDecimal(o), Main.MaxValuePrecisionScale(11, 2))
                End If
            End If
            If (colidx.TryGetValue("statement_date", o)) Then
                If (reader.IsDBNull(o)) Then
                    _statement_date = Nothing
                Else
                    _statement_date = reader.GetDateTime(o)
                End If
            End If
            If (colidx.TryGetValue("statusno1", o)) Then
                If (reader.IsDBNull(o)) Then
                    _statusno1 = Nothing
                Else
                    ' _Status1 is not cleared.
                    _statusno1 = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("telno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _telno = Nothing
                Else
                    _telno = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("terms", o)) Then
                If (reader.IsDBNull(o)) Then
                    _terms = 0
                Else
                    _terms = reader.GetInt32(o)
                End If
            End If
            ' The column name here is "useredit", not "usereditno".
            If (colidx.TryGetValue("useredit", o)) Then
                If (reader.IsDBNull(o)) Then
                    _usereditno = Nothing
                Else
                    _usereditno = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("vatno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _vatno = Nothing
                Else
                    ' _Vat is not cleared.
                    _vatno = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("vatregistration", o)) Then
                If (reader.IsDBNull(o)) Then
                    _vatregistration = Nothing
                Else
                    _vatregistration = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("webadress", o)) Then
                If (reader.IsDBNull(o)) Then
                    _webadress = Nothing
                Else
                    _webadress = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("note_on_advise_note", o)) Then
                If (reader.IsDBNull(o)) Then
                    _note_on_advise_note = Nothing
                Else
                    _note_on_advise_note = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("accountant_name", o)) Then
                If (reader.IsDBNull(o)) Then
                    _accountant_name = Nothing
                Else
                    _accountant_name = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("statement_date_print", o)) Then
                If (reader.IsDBNull(o)) Then
                    _statement_date_print = Nothing
                Else
                    _statement_date_print = reader.GetDateTime(o)
                End If
            End If
            If (colidx.TryGetValue("payment_day_target", o)) Then
                If (reader.IsDBNull(o)) Then
                    _payment_day_target = 0
                Else
                    _payment_day_target = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("lead_time_days", o)) Then
                If (reader.IsDBNull(o)) Then
                    _lead_time_days = 0
                Else
                    _lead_time_days = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("is_vat_registered", o)) Then
                If (reader.IsDBNull(o)) Then
                    _is_vat_registered = False
                Else
                    _is_vat_registered = reader.GetBoolean(o)
                End If
            End If
            If (colidx.TryGetValue("brisavex_enable", o)) Then
                If (reader.IsDBNull(o)) Then
                    _brisavex_enable = False
                Else
                    _brisavex_enable = reader.GetBoolean(o)
                End If
            End If
            If (colidx.TryGetValue("brisavex_apikey", o)) Then
                If (reader.IsDBNull(o)) Then
                    _brisavex_apikey = Nothing
                Else
                    _brisavex_apikey = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("taxsystemno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _taxsystemno = Nothing
                Else
                    ' _Taxsystem is not cleared.
                    _taxsystemno = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("allocation_type", o)) Then
                If (reader.IsDBNull(o)) Then
                    _allocation_type = Nothing
                Else
                    _allocation_type = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("is_po_approval_required", o)) Then
                If (reader.IsDBNull(o)) Then
                    _is_po_approval_required = False
                Else
                    _is_po_approval_required = reader.GetBoolean(o)
                End If
            End If
            If (colidx.TryGetValue("purchaser_employeeno", o)) Then
                If (reader.IsDBNull(o)) Then
                    _purchaser_employeeno = Nothing
                Else
                    ' _Purchaser_Employee is not cleared.
                    _purchaser_employeeno = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("last_price_increase", o)) Then
                If (reader.IsDBNull(o)) Then
                    _last_price_increase = Nothing
                Else
                    _last_price_increase = reader.GetDateTime(o)
                End If
            End If
            If (colidx.TryGetValue("next_price_increase", o)) Then
                If (reader.IsDBNull(o)) Then
                    _next_price_increase = Nothing
                Else
                    _next_price_increase = reader.GetDateTime(o)
                End If
            End If
            If (colidx.TryGetValue("internal_note", o)) Then
                If (reader.IsDBNull(o)) Then
                    _internal_note = Nothing
                Else
                    _internal_note = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("min_order_value", o)) Then
                If (reader.IsDBNull(o)) Then
                    _min_order_value = Nothing
                Else
                    ' Capped at the top only.
                    _min_order_value = Math.Min(reader.GetDecimal(o), Main.MaxValuePrecisionScale(11, 2))
                End If
            End If
            If (colidx.TryGetValue("bank_reference", o)) Then
                If (reader.IsDBNull(o)) Then
                    _bank_reference = Nothing
                Else
                    _bank_reference = reader.GetString(o)
                End If
            End If
            If (colidx.TryGetValue("grn_update_supplier_listprice", o)) Then
                If (reader.IsDBNull(o)) Then
                    _grn_update_supplier_listprice = False
                Else
                    _grn_update_supplier_listprice = reader.GetBoolean(o)
                End If
            End If
            If (colidx.TryGetValue("statusno2", o)) Then
                If (reader.IsDBNull(o)) Then
                    _statusno2 = Nothing
                Else
                    ' _Status2 is not cleared.
                    _statusno2 = reader.GetInt32(o)
                End If
            End If
            If (colidx.TryGetValue("custom_bool_1", o)) Then
                If (reader.IsDBNull(o)) Then
                    _custom_bool_1 = False
                Else
                    _custom_bool_1 = reader.GetBoolean(o)
                End If
            End If
            If (colidx.TryGetValue("custom_bool_2", o)) Then
                If (reader.IsDBNull(o)) Then
                    _custom_bool_2 = False
                Else
                    _custom_bool_2 = reader.GetBoolean(o)
                End If
            End If
            If (colidx.TryGetValue("custom_bool_3", o)) Then
                If (reader.IsDBNull(o)) Then
                    _custom_bool_3 = False
                Else
                    _custom_bool_3 = reader.GetBoolean(o)
                End If
            End If
            If (colidx.TryGetValue("custom_bool_4", o)) Then
                If (reader.IsDBNull(o)) Then
                    _custom_bool_4 = False
                Else
                    ' This is the last column read. Columns not listed in colidx leave their
                    ' fields unchanged.
                    _custom_bool_4 = reader.GetBoolean(o)
                End If
            End If

        End Sub

    End Class

End Namespace
