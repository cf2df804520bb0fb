' Represents one row of the INV_RULE_REQ table as an object with change-tracked properties and
' three optional foreign keys: a rule, a stock group and a stock master. Each key has a cached
' related object that is loaded through the _ddx context. Every setter passes the new value
' through PropertyModify before comparing it, and raises PropertyHasChanged only when the stored
' value actually differs. The nullable key setters treat 0 as no reference, and outside loading
' they may confirm that the referenced row exists. setX methods write the related object and its
' key together. Rows arrive through _FromDictionary or _FromSQLReader, which write the backing
' fields directly, and leave through _ToDictionary.
Imports System.ComponentModel
Imports melredor.Helpers
Imports melredor.DD.Stock
Imports melredor.Invoice
Imports Newtonsoft.Json

Namespace DD.Invoice
<Serializable()> <System.Runtime.Serialization.DataContract()> Public Class Inv_Rule_Req
    Inherits DDbase

#Region "fields"

#Region "rulereqno"

''' <summary>
''' Primary key value; stays 0 for a record that has none yet or whose column came back DBNull.
''' </summary>
Dim _rulereqno As Integer

''' <summary>
''' Database Column INV_RULE_REQ.RULEREQNO, integer
''' </summary>
<System.Runtime.Serialization.DataMember()> _
Overridable Property rulereqno As integer
    Get
        Return _rulereqno
    End Get
    Set(value As integer)
        ' PropertyModify may replace the incoming value, and the comparison uses its result, so
        ' setting 5 when the stored value is already 5 raises no change event.
        Dim e As Boolean = False
        Dim ndc = PropertyModify("rulereqno",value)
        value = ndc

        If _rulereqno <> value Then
            e = True
        End If

        If e Then
            _rulereqno = value
            PropertyHasChanged("rulereqno")
        End If
    End Set
End Property

''' <summary>
''' Always returns a string, so a new record with no key yields "0" rather than Nothing.
''' </summary>
Public ReadOnly Property rulereqno_NiceID As String
    Get
        Return rulereqno.ToString
    End Get
End Property

#End Region

#Region "ruleno"

Dim _ruleno As Integer?

''' <summary>
''' Database Column INV_RULE_REQ.RULENO, integer
''' </summary>
<System.Runtime.Serialization.DataMember()> _
Overridable Property ruleno As Integer?
    Get
        Return _ruleno
    End Get
    Set(value As Integer?)
        ' A key of 0 is normalised to Nothing before anything else, so ruleno = 0 stores no rule
        ' and ruleno_NiceID returns Nothing; this happens before PropertyModify, whose result is
        ' not normalised again.
        If value=0 Then value = Nothing
        Dim e As Boolean = False
        Dim ndc = PropertyModify("ruleno",value)
        value = ndc


        If value Is Nothing Then
            If _ruleno IsNot Nothing Then
                e = True
            End If
        Else
            ' Equals on a nullable compares the numbers, so assigning 7 over a stored 7 counts as
            ' unchanged and leaves the cached Rule in place.
            If Not value.Equals(_ruleno) Then
                e = True
            End If
        End If

        If e Then
            ' The existence check runs only with a context, a non-null key, no load in progress
            ' and __checkForeignExists on; it throws before any field is touched, so a failed set
            ' keeps the old key and cached Rule.
            If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Invoice.Inv_Rule)(value) Then Throw New DatabaseNotFoundException("INV_RULE #" & value.ToString  & " Does Not Exist In Database [Inv_Rule_Req]")
            ' Dropping the cached object ensures the next Rule access fetches the row for the new
            ' key instead of returning the one for the old key.
            _Rule = Nothing
            _ruleno = value
            PropertyHasChanged("ruleno")
        End If
    End Set
End Property

Public ReadOnly Property ruleno_NiceID As String
    Get
        If ruleno Is Nothing Then Return Nothing
        Return ruleno.ToString
    End Get
End Property

Dim _Rule As melredor.Invoice.Inv_Rule = Nothing

<Browsable(True)>
<System.Runtime.Serialization.IgnoreDataMember()>
<JsonIgnore()>
Overridable ReadOnly Property Rule As melredor.Invoice.Inv_Rule
    Get
        ' With no key the getter returns Nothing at once, without needing _ddx or __AutoLoad.
        If _ruleno Is Nothing Then Return Nothing
        If _Rule Is Nothing Then
            ' In auto-load mode a missing _ddx makes loadRule return quietly, so the getter then
            ' returns Nothing instead of throwing.
            If __AutoLoad Then 
                loadRule()
            Else
                Throw New Exception("Attempted to access Rule before calling loadRule [INV_RULE]")
            End If
        End If
        Return _Rule
    End Get
End Property

Public Function isloadedRule() As Boolean
        If _Rule Is Nothing Then Return False
        Return True
    End Function

Public Sub unloadRule()
        _Rule = Nothing
    End Sub

''' <summary>
''' reload forces a fresh fetch even when the cached object already matches the key; cached picks
''' LoadCached over Load.
''' </summary>
Public Sub loadRule(Optional reload As Boolean = False, Optional cached as Boolean=False)
        If _ddx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadRule")
        End If
        If _ruleno Is Nothing Then _Rule = Nothing : Exit Sub
        ' Skips the fetch when the cached object's primary key already equals _ruleno, unless
        ' reload is requested.
        If _Rule IsNot Nothing AndAlso Not reload AndAlso _Rule IsNot Nothing AndAlso _Rule.__primarykey = _ruleno Then Exit Sub
        If cached Then
            _Rule =_ddx.LoadCached(Of melredor.Invoice.Inv_Rule)(_ruleno)
        Else
            _Rule = _ddx.Load(Of melredor.Invoice.Inv_Rule)(_ruleno)
        End If
End Sub

    Public Sub setRule(ob As melredor.Invoice.Inv_Rule)
        Dim changed As Boolean
        If isloadedRule() Then
            ' Reference comparison against the loaded object; reading Rule here cannot trigger a
            ' load because isloadedRule was just true.
            If Rule IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Rule = ob
        If ob Is Nothing Then
            ' Clearing the key keeps the earlier verdict, so setRule(Nothing) on a record whose
            ' Rule was never loaded still raises a change event even if ruleno was already
            ' Nothing.
            _ruleno = Nothing 
        Else
            ' A matching key suppresses the event even for a different instance: with _ruleno 7
            ' and ob.__primarykey 7 nothing is raised. setRule bypasses PropertyModify and the
            ' existence check entirely.
            If _ruleno IsNot Nothing AndAlso _ruleno = ob.__primarykey Then
                changed = False
            Else
                ' __primarykey is typed Object, so it is converted to Integer before being stored
                ' as the key.
                _ruleno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed = True Then PropertyHasChanged("ruleno")
End Sub

#End Region

#Region "groupno"

Dim _groupno As Integer?

''' <summary>
''' Database Column INV_RULE_REQ.GROUPNO, integer
''' </summary>
<System.Runtime.Serialization.DataMember()> _
Overridable Property groupno As Integer?
    Get
        Return _groupno
    End Get
    Set(value As Integer?)
        ' Same rules as ruleno: 0 becomes Nothing, PropertyModify runs next, and only a real
        ' change clears the cached Group and raises the event.
        If value=0 Then value = Nothing
        Dim e As Boolean = False
        Dim ndc = PropertyModify("groupno",value)
        value = ndc


        If value Is Nothing Then
            If _groupno IsNot Nothing Then
                e = True
            End If
        Else
            If Not value.Equals(_groupno) Then
                e = True
            End If
        End If

        If e Then
            ' The existence check is against the stock group table, under the same conditions as
            ' the rule key, and it throws before any state changes.
            If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stgroups)(value) Then Throw New DatabaseNotFoundException("STGROUPS #" & value.ToString  & " Does Not Exist In Database [Inv_Rule_Req]")
            _Group = Nothing
            _groupno = value
            PropertyHasChanged("groupno")
        End If
    End Set
End Property

Dim _Group As melredor.Stock.Stgroups = Nothing

<JsonIgnore()>
<System.Runtime.Serialization.IgnoreDataMember()>
<Browsable(True)>
Overridable ReadOnly Property Group As melredor.Stock.Stgroups
    Get
        ' Same lazy-load contract as Rule: Nothing without a key, an auto-load attempt when
        ' __AutoLoad is set, otherwise an exception.
        If _groupno Is Nothing Then Return Nothing
        If _Group Is Nothing Then
            If __AutoLoad Then 
                loadGroup()
            Else
                Throw New Exception("Attempted to access Group before calling loadGroup [STGROUPS]")
            End If
        End If
        Return _Group
    End Get
End Property

Public ReadOnly Property groupno_NiceID As String
    Get
        If groupno Is Nothing Then Return Nothing
        Return groupno.ToString
    End Get
End Property

Public Function isloadedGroup() As Boolean
        If _Group Is Nothing Then Return False
        Return True
    End Function

Public Sub unloadGroup()
        _Group = Nothing
    End Sub

Public Sub loadGroup(Optional reload As Boolean = False, Optional cached as Boolean=False)
        If _ddx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadGroup")
        End If
        If _groupno Is Nothing Then _Group = Nothing : Exit Sub
        ' Reuses the cached group when its primary key still matches _groupno and reload is False.
        If _Group IsNot Nothing AndAlso Not reload AndAlso _Group IsNot Nothing AndAlso _Group.__primarykey = _groupno Then Exit Sub
        If cached Then
            _Group =_ddx.LoadCached(Of melredor.Stock.Stgroups)(_groupno)
        Else
            _Group = _ddx.Load(Of melredor.Stock.Stgroups)(_groupno)
        End If
End Sub

    Public Sub setGroup(ob As melredor.Stock.Stgroups)
        Dim changed As Boolean
        If isloadedGroup() Then
            ' Reading Group here returns the cached object, because isloadedGroup confirmed it is
            ' present.
            If Group IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Group = ob
        If ob Is Nothing Then
            _groupno = Nothing 
        Else
            ' Same suppression as setRule: an object whose key equals the stored groupno raises no
            ' event, whichever instance it is.
            If _groupno IsNot Nothing AndAlso _groupno = ob.__primarykey Then
                changed = False
            Else
                _groupno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed = True Then PropertyHasChanged("groupno")
End Sub

#End Region

#Region "is_subgroup"

''' <summary>
''' Plain flag with no related object; DBNull loads as False.
''' </summary>
Dim _is_subgroup As Boolean

''' <summary>
''' Database Column INV_RULE_REQ.IS_SUBGROUP, boolean
''' </summary>
<System.Runtime.Serialization.DataMember()> _
Overridable Property is_subgroup As boolean
    Get
        Return _is_subgroup
    End Get
    Set(value As boolean)
        Dim e As Boolean = False
        ' The result of PropertyModify is compared, so a substituted value equal to the current
        ' flag raises nothing.
        Dim ndc = PropertyModify("is_subgroup",value)
        value = ndc

        If _is_subgroup <> value Then
            e = True
        End If

        If e Then
            _is_subgroup = value
            PropertyHasChanged("is_subgroup")
        End If
    End Set
End Property

#End Region

#Region "stockno"

Dim _stockno As Integer?

''' <summary>
''' Database Column INV_RULE_REQ.STOCKNO, integer
''' </summary>
<System.Runtime.Serialization.DataMember()> _
Overridable Property stockno As Integer?
    Get
        Return _stockno
    End Get
    Set(value As Integer?)
        ' Same handling as the other keys: 0 means no stock item, and only a real change clears
        ' _Stock and raises the event.
        If value=0 Then value = Nothing
        Dim e As Boolean = False
        Dim ndc = PropertyModify("stockno",value)
        value = ndc


        If value Is Nothing Then
            If _stockno IsNot Nothing Then
                e = True
            End If
        Else
            If Not value.Equals(_stockno) Then
                e = True
            End If
        End If

        If e Then
            ' The existence check is against the stock master table, under the same conditions as
            ' ruleno and groupno.
            If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stmaster)(value) Then Throw New DatabaseNotFoundException("STMASTER #" & value.ToString  & " Does Not Exist In Database [Inv_Rule_Req]")
            _Stock = Nothing
            _stockno = value
            PropertyHasChanged("stockno")
        End If
    End Set
End Property

Dim _Stock As melredor.Stock.Stmaster = Nothing

<JsonIgnore()>
<System.Runtime.Serialization.IgnoreDataMember()>
<Browsable(True)>
Overridable ReadOnly Property Stock As melredor.Stock.Stmaster
    Get
        ' Same lazy-load contract as Rule and Group, failing with an exception when auto-load is
        ' off.
        If _stockno Is Nothing Then Return Nothing
        If _Stock Is Nothing Then
            If __AutoLoad Then 
                loadStock()
            Else
                Throw New Exception("Attempted to access Stock before calling loadStock [STMASTER]")
            End If
        End If
        Return _Stock
    End Get
End Property

Public ReadOnly Property stockno_NiceID As String
    Get
        If stockno Is Nothing Then Return Nothing
        Return stockno.ToString
    End Get
End Property

Public Function isloadedStock() As Boolean
        If _Stock Is Nothing Then Return False
        Return True
    End Function

Public Sub unloadStock()
        _Stock = Nothing
    End Sub

Public Sub loadStock(Optional reload As Boolean = False, Optional cached as Boolean=False)
        If _ddx Is Nothing Then
            If __AutoLoad Then Return
            Throw New Exception("_ddx DataContext not set - loadStock")
        End If
        If _stockno Is Nothing Then _Stock = Nothing : Exit Sub
        ' Reuses the cached stock object when its key still matches and reload is False.
        If _Stock IsNot Nothing AndAlso Not reload AndAlso _Stock IsNot Nothing AndAlso _Stock.__primarykey = _stockno Then Exit Sub
        If cached Then
            _Stock =_ddx.LoadCached(Of melredor.Stock.Stmaster)(_stockno)
        Else
            _Stock = _ddx.Load(Of melredor.Stock.Stmaster)(_stockno)
        End If
End Sub

    Public Sub setStock(ob As melredor.Stock.Stmaster)
        Dim changed As Boolean
        If isloadedStock() Then
            If Stock IsNot ob Then changed = True Else changed = False
        Else
            changed = True
        End If
        _Stock = ob
        If ob Is Nothing Then
            _stockno = Nothing 
        Else
            ' A stock object with the same key as the stored stockno raises no event, even when it
            ' is a different instance.
            If _stockno IsNot Nothing AndAlso _stockno = ob.__primarykey Then
                changed = False
            Else
                _stockno = Convert.ToInt32(ob.__primarykey)
                changed = True
            End If
        End If
        If changed = True Then PropertyHasChanged("stockno")
End Sub

#End Region


#End Region

#Region "Sanitize and APIStructure"

            ''' <summary>
            ''' Name-to-type map handed to DDbase.SanitizeDictionary; each navigation name Rule,
            ''' Group and Stock is listed with the Integer? type of its key beside the key column.
            ''' </summary>
            Private Shared Function _Fields() As Dictionary(Of String, Type)
                Dim flds As New Dictionary(Of String, Type)(5)
        flds("rulereqno") = GetType(Integer)
        flds("ruleno") = GetType(Integer?)
        flds("Rule") = GetType(Integer?)
        flds("groupno") = GetType(Integer?)
        flds("Group") = GetType(Integer?)
        flds("is_subgroup") = GetType(Boolean)
        flds("stockno") = GetType(Integer?)
        flds("Stock") = GetType(Integer?)
                Return flds
            End Function

            ''' <summary>
            ''' Shared so callers can sanitise an incoming dictionary before any instance exists.
            ''' </summary>
            Shared Function _SanitizeDictionary(dict As Dictionary(Of String,Object)) As Dictionary(Of String, Object)
                Return DDbase.SanitizeDictionary(_Fields,dict)
            End Function

#End Region

#Region "Reading And Writing DB"

''' <summary>
''' Writes backing fields directly, with no PropertyModify, no change events, no zero-to-Nothing
''' step and no existence check; a name missing from dict leaves its field untouched.
''' </summary>
Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)

            Dim vl As Object = Nothing

                If dict.TryGetValue("rulereqno",vl) Then
                    If vl Is DBNull.Value Then
                        _rulereqno = 0
                    Else
                        ' The dictionary value is converted to Integer on assignment, so a value
                        ' that cannot convert throws here.
                        _rulereqno = vl
                    End If
                End If

                If dict.TryGetValue("ruleno",vl) Then
                    If vl Is DBNull.Value Then
                        _ruleno = Nothing
                    Else
                        ' CType to Integer? keeps a stored 0 as 0, unlike the property setter,
                        ' which would turn it into Nothing.
                        _ruleno = CType(vl,Integer?)
                    End If
                End If

                If dict.TryGetValue("groupno",vl) Then
                    If vl Is DBNull.Value Then
                        _groupno = Nothing
                    Else
                        _groupno = CType(vl,Integer?)
                    End If
                End If

                If dict.TryGetValue("is_subgroup",vl) Then
                    If vl Is DBNull.Value Then
                        _is_subgroup = False
                    Else
                        _is_subgroup = vl
                    End If
                End If

                If dict.TryGetValue("stockno",vl) Then
                    If vl Is DBNull.Value Then
                        _stockno = Nothing
                    Else
                        _stockno = CType(vl,Integer?)
                    End If
                End If

        End Sub

        ''' <summary>
        ''' Only the five column values are emitted, never the related objects, and an absent key is
        ''' written as Nothing rather than DBNull.
        ''' </summary>
        Overrides Function _ToDictionary() As Dictionary(Of String, Object)

            Dim dict As New Dictionary(Of String,Object)(5)
            dict("rulereqno") = _rulereqno
            dict("ruleno") = _ruleno
            dict("groupno") = _groupno
            dict("is_subgroup") = _is_subgroup
            dict("stockno") = _stockno
            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals; columns missing from the result set are
        ''' skipped and keep their current values.
        ''' </summary>
        Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))

            Dim idx As Integer = 0

                If colidx.TryGetValue("rulereqno", idx) Then
                    If reader.IsDBNull(idx) Then
                        _rulereqno = 0
                    Else
                        ' GetInt32 expects an integer column at that ordinal; other column types
                        ' make the read fail.
                        _rulereqno = reader.GetInt32(idx)
                    End If
                End If

                If colidx.TryGetValue("ruleno", idx) Then
                    If reader.IsDBNull(idx) Then
                        _ruleno = Nothing
                    Else
                        _ruleno = reader.GetInt32(idx)
                    End If
                End If

                If colidx.TryGetValue("groupno", idx) Then
                    If reader.IsDBNull(idx) Then
                        _groupno = Nothing
                    Else
                        _groupno = reader.GetInt32(idx)
                    End If
                End If

                If colidx.TryGetValue("is_subgroup", idx) Then
                    If reader.IsDBNull(idx) Then
                        _is_subgroup = False
                    Else
                        _is_subgroup = reader.GetBoolean(idx)
                    End If
                End If

                If colidx.TryGetValue("stockno", idx) Then
                    If reader.IsDBNull(idx) Then
                        _stockno = Nothing
                    Else
                        _stockno = reader.GetInt32(idx)
                    End If
                End If

        End Sub


#End Region

#Region "Table And Primary Key"
    <System.Runtime.Serialization.IgnoreDataMember()> Overrides ReadOnly Property __table As String
        Get
            Return "INV_RULE_REQ"
        End Get
    End Property

    ''' <summary>
    ''' Setting the key goes through the rulereqno property, so PropertyModify and the change event
    ''' apply; CInt throws when the value cannot convert.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> Overrides Property __primarykey As Object
        Get
            Return Me.rulereqno
        End Get
        Set(value As Object)
            Me.rulereqno = CInt(value)
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> Overrides ReadOnly Property __pkcolname As String
        Get
            Return "rulereqno"
        End Get
    End Property

#End Region

End Class
End Namespace
