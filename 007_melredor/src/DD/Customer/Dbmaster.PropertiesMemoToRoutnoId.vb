' Holds a run of Dbmaster's column properties and the navigation members for its links to lead
' status, a paying Dbmaster, payment terms, sales pipeline, an employee rep and a route. Every
' property setter passes the incoming value through PropertyModify, compares the result with the
' backing field and calls PropertyHasChanged only when something differs, so change tracking sees
' only real edits. The key setters shown pair an Integer? key with a cached related object:
' assigning a key clears that object, the set methods assign object and key together, and the load
' methods fill the object from the _ddx data context. Reading a navigation property before loading
' either loads on demand when __AutoLoad is on or throws, so callers without auto-load must call
' the matching load method first.
Imports melredor.Components
Imports melredor.Extensions
Imports melredor.DD.Employee
Imports melredor.DD.Customer

Namespace DD.Customer
Partial Public Class Dbmaster
    Inherits DDbase


#Region " LEADSTATUSNO "
#End Region
#Region " LEADSTATUS  Of type Dbleadstatus   "

    ''' <summary>
    ''' Fills _Leadstatus for the current _leadstatusno. With no data context it returns quietly
    ''' under __AutoLoad, leaving the object as it was, and throws otherwise; a missing key clears
    ''' the object; cached picks LoadCached over Load.
    ''' </summary>
    Public Sub loadLeadstatus(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim ddx = _ddx : If ddx Is Nothing Then If __AutoLoad = True Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadLeadstatus")
        If _leadstatusno Is Nothing Then _Leadstatus = Nothing : Exit Sub
        ' Skips the query only when an object is held, reload is False and its key matches.
        ' Example: object #4 held and _leadstatusno still 4 returns at once; if the key has since
        ' become 9, the keys differ and it reloads even with reload False.
        If _Leadstatus IsNot Nothing Then If reload = False Then If _Leadstatus IsNot Nothing AndAlso _Leadstatus.__primarykey = _leadstatusno Then Exit Sub
        If cached Then _Leadstatus = ddx.LoadCached(Of melredor.Customer.Dbleadstatus)(_leadstatusno) Else _Leadstatus = ddx.Load(Of melredor.Customer.Dbleadstatus)(_leadstatusno)
    End Sub
    ''' <summary>
    ''' Assigns the lead status object and keeps _leadstatusno in step with its primary key. The
    ''' notification flag starts from whether a different instance is being attached, then the key
    ''' comparison below can override it.
    ''' </summary>
    Public Sub setLeadstatus(ob As melredor.Customer.Dbleadstatus)
        Dim setchanged As Boolean
        ' With an object already loaded, reattaching the same instance counts as no change; with
        ' none loaded, every call starts out as a change.
        If isloadedLeadstatus() Then
            If Object.ReferenceEquals(Me.Leadstatus, ob) = False Then setchanged = True Else setchanged = False
        Else
            setchanged = True
        End If
        _Leadstatus = ob
        ' Passing Nothing clears the key and keeps the earlier flag, so with nothing loaded this
        ' reports a change even when the key was already empty.
        If ob Is Nothing Then _leadstatusno = Nothing : GoTo done
        ' A different instance carrying the same key is not a change: loaded status #5 replaced by
        ' another copy of #5 swaps the object but raises nothing.
        If _leadstatusno IsNot Nothing AndAlso _leadstatusno = ob.__primarykey Then setchanged = False : GoTo done
        ' The key is converted to Int32, so a primary key that cannot convert throws here after
        ' _Leadstatus has already been replaced.
        _leadstatusno = Convert.ToInt32(ob.__primarykey)
        setchanged = True
done:
        If setchanged Then PropertyHasChanged("leadstatusno")
    End Sub
#End Region
#Region " MEMO "
''' <summary>
''' Free-text column with no length cut.
''' </summary>
<System.Runtime.Serialization.DataMember>
    Public Overridable Property memo As String
        Get
            Return _memo
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' PropertyModify may replace the incoming value, so the change test below works on its
            ' result, not on what the caller passed.
            value = CStr(Me.PropertyModify("memo", value))
            If (value Is Nothing) AndAlso (Not (_memo) Is Nothing) Then changed = True
            ' String.Equals is ordinal and case-sensitive: changing "abc" to "ABC" counts as a
            ' change, while assigning an equal string, or Nothing over Nothing, does nothing.
            If (Not (value) Is Nothing) AndAlso Not value.Equals(_memo) Then changed = True
            If changed Then
                _memo = value
                PropertyHasChanged("memo")
            End If
        End Set
    End Property
#End Region
#Region " NAME "
''' <summary>
''' Limited to 150 characters.
''' </summary>
<System.Runtime.Serialization.DataMember>
    Public Overridable Property name As String
        Get
            Return _name
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' Truncation runs before PropertyModify and marks the value changed by itself: a
            ' 160-character string whose first 150 characters equal the stored name still raises
            ' PropertyHasChanged. Whatever PropertyModify returns is not checked against the limit
            ' again.
            If (Not (value) Is Nothing) AndAlso value.Length > 150 Then value = value.Substring(0, 150) : changed = True
            value = CStr(Me.PropertyModify("name", value))
            If (value Is Nothing) AndAlso (Not (_name) Is Nothing) Then changed = True
            If (Not (value) Is Nothing) AndAlso Not value.Equals(_name) Then changed = True
            If changed Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property
#End Region
#Region " NAMEREGISTERED "
''' <summary>
''' Same 150-character cut as name, applied before PropertyModify and counted as a change.
''' </summary>
<System.Runtime.Serialization.DataMember>
    Public Overridable Property nameregistered As String
        Get
            Return _nameregistered
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If (Not (value) Is Nothing) AndAlso value.Length > 150 Then value = value.Substring(0, 150) : changed = True
            value = CStr(Me.PropertyModify("nameregistered", value))
            If (value Is Nothing) AndAlso (Not (_nameregistered) Is Nothing) Then changed = True
            If (Not (value) Is Nothing) AndAlso Not value.Equals(_nameregistered) Then changed = True
            If changed Then
                _nameregistered = value
                PropertyHasChanged("nameregistered")
            End If
        End Set
    End Property
#End Region
#Region " OPENITEM "
<System.Runtime.Serialization.DataMember>
    Public Overridable Property openitem As Boolean
        Get
            Return _openitem
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' CBool turns whatever PropertyModify returns back into a Boolean; the notification
            ' fires only when that converted value differs from the stored one.
            value = CBool(Me.PropertyModify("openitem", value))
            If _openitem <> value Then changed = True
            If changed Then
                _openitem = value
                PropertyHasChanged("openitem")
            End If
        End Set
    End Property
#End Region
#Region " PAIDBYNO "
''' <summary>
''' Key of another Dbmaster row, verified against the Dbmaster table itself and paired with the
''' Paidby object below.
''' </summary>
<System.Runtime.Serialization.DataMember>
    Public Overridable Property paidbyno As Nullable(Of Integer)
        Get
            Return _paidbyno
        End Get
        Set(value As Nullable(Of Integer))
            ' Zero is treated as no link. Comparing a null Integer? with 0 yields Nothing, which
            ' If treats as False, so null passes through; both 0 and Nothing end up stored as
            ' Nothing.
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            ' DirectCast needs PropertyModify to hand back a boxed Integer or Nothing; any other
            ' type throws InvalidCastException.
            value = DirectCast(Me.PropertyModify("paidbyno", value), Integer?)
            If value Is Nothing Then
                If _paidbyno IsNot Nothing Then changed = True
            ElseIf value.Equals(_paidbyno) = False Then
                changed = True
            End If
            If changed Then
                ' The existence check runs only with a data context that is not mid-load and with
                ' __checkForeignExists on. It throws before any field is touched, so a rejected id
                ' such as 999 leaves the old key and the loaded object in place.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso _ddx._loading = False And __checkForeignExists = True Then If _ddx.Exists(Of melredor.Customer.Dbmaster)(value) = False Then Throw New DatabaseNotFoundException(String.Format("DBMASTER #{0} Does Not Exist In Database [Dbmaster]", value))
                ' Dropping the cached object makes the next Paidby read load the row for the new
                ' key instead of returning the previous one.
                _Paidby = Nothing
                _paidbyno = value
                PropertyHasChanged("paidbyno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Excluded from JSON and data-contract output; only the paidbyno key is serialised.
    ''' </summary>
    <ComponentModel.Browsable(True)>
    <Newtonsoft.Json.JsonIgnore>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overridable ReadOnly Property Paidby As melredor.Customer.Dbmaster
        Get
            ' An empty key returns Nothing without touching the data context.
            If _paidbyno Is Nothing Then Return Nothing
            If _Paidby Is Nothing Then
                ' With __AutoLoad on but no _ddx, loadPaidby returns without loading, so this
                ' getter can return Nothing even though paidbyno is set.
                If __AutoLoad Then
                    loadPaidby(, )
                Else
                    Throw New Exception("Attempted to access Paidby before calling loadPaidby [DBMASTER]")
                End If
            End If
            Return _Paidby
        End Get
    End Property
    ''' <summary>
    ''' Key as text through the paidbyno getter, e.g. 42 gives "42"; Nothing when there is no key.
    ''' </summary>
    Public ReadOnly Property paidbyno_NiceID As String
        Get
            If paidbyno Is Nothing Then Return Nothing
            Return paidbyno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Reports only whether an object is held, not whether it matches paidbyno; the key setter and
    ''' unloadPaidby keep the two consistent by clearing the object.
    ''' </summary>
    Public Function isloadedPaidby() As Boolean
        If _Paidby Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Frees the object but keeps the key, so the next Paidby read reloads it, or throws without
    ''' __AutoLoad.
    ''' </summary>
    Public Sub unloadPaidby()
        _Paidby = Nothing
    End Sub
    ''' <summary>
    ''' Same load rules as loadLeadstatus, for the Dbmaster row named by _paidbyno.
    ''' </summary>
    Public Sub loadPaidby(Optional reload As Boolean = False, Optional cached As Boolean = False )
        Dim ddx = _ddx : If ddx Is Nothing Then If __AutoLoad = True Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadPaidby")
        If _paidbyno Is Nothing Then _Paidby = Nothing : Exit Sub
        If _Paidby IsNot Nothing Then If reload = False Then If _Paidby IsNot Nothing AndAlso _Paidby.__primarykey = _paidbyno Then Exit Sub
        If cached Then _Paidby = ddx.LoadCached(Of melredor.Customer.Dbmaster)(_paidbyno) Else _Paidby = ddx.Load(Of melredor.Customer.Dbmaster)(_paidbyno)
    End Sub
    ''' <summary>
    ''' Unlike assigning paidbyno, this skips the existence check and the zero-to-Nothing step,
    ''' taking the key straight from the object. It reads Me.Paidby only when an object is already
    ''' held, so that comparison does not trigger a load.
    ''' </summary>
    Public Sub setPaidby(ob As melredor.Customer.Dbmaster)
        Dim setchanged As Boolean
        If isloadedPaidby() Then
            If Object.ReferenceEquals(Me.Paidby, ob) = False Then setchanged = True Else setchanged = False
        Else
            setchanged = True
        End If
        _Paidby = ob
        If ob Is Nothing Then _paidbyno = Nothing : GoTo done
        ' Example: paidbyno 12 and a fresh copy of row 12 passed in replaces the object with no
        ' notification.
        If _paidbyno IsNot Nothing AndAlso _paidbyno = ob.__primarykey Then setchanged = False : GoTo done
        ' Convert.ToInt32 accepts any convertible key: a key boxed as Long 7 becomes 7, while one
        ' outside the Int32 range throws OverflowException.
        _paidbyno = Convert.ToInt32(ob.__primarykey)
        setchanged = True
done:
        If setchanged Then PropertyHasChanged("paidbyno")
    End Sub

#End Region
#Region " PASSWORD_ "
''' <summary>
''' Cut to 15 characters before PropertyModify and serialised as a data member like the other
''' columns.
''' </summary>
<System.Runtime.Serialization.DataMember>
    Public Overridable Property password_ As String
        Get
            Return _password_
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' A 20-character value keeps its first 15 characters and counts as changed even if
            ' those 15 match what is stored.
            If (Not (value) Is Nothing) AndAlso value.Length > 15 Then value = value.Substring(0, 15) : changed = True
            value = CStr(Me.PropertyModify("password_", value))
            If (value Is Nothing) AndAlso (Not (_password_) Is Nothing) Then changed = True
            If (Not (value) Is Nothing) AndAlso Not value.Equals(_password_) Then changed = True
            If changed Then
                _password_ = value
                PropertyHasChanged("password_")
            End If
        End Set
    End Property
#End Region
#Region " PASSWORDEMAILSTATEMENT "
''' <summary>
''' Limited to 50 characters, cut before PropertyModify.
''' </summary>
<System.Runtime.Serialization.DataMember>
    Public Overridable Property passwordemailstatement As String
        Get
            Return _passwordemailstatement
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If (Not (value) Is Nothing) AndAlso value.Length > 50 Then value = value.Substring(0, 50) : changed = True
            value = CStr(Me.PropertyModify("passwordemailstatement", value))
            If (value Is Nothing) AndAlso (Not (_passwordemailstatement) Is Nothing) Then changed = True
            If (Not (value) Is Nothing) AndAlso Not value.Equals(_passwordemailstatement) Then changed = True
            If changed Then
                _passwordemailstatement = value
                PropertyHasChanged("passwordemailstatement")
            End If
        End Set
    End Property
#End Region
#Region " PAYMENTTERMSNO "
''' <summary>
''' Key into Dbpaymentterms, with the same zero-normalise, verify and clear-cache sequence as
''' paidbyno.
''' </summary>
<System.Runtime.Serialization.DataMember>
    Public Overridable Property paymenttermsno As Nullable(Of Integer)
        Get
            Return _paymenttermsno
        End Get
        Set(value As Nullable(Of Integer))
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = DirectCast(Me.PropertyModify("paymenttermsno", value), Integer?)
            If value Is Nothing Then
                If _paymenttermsno IsNot Nothing Then changed = True
            ElseIf value.Equals(_paymenttermsno) = False Then
                changed = True
            End If
            If changed Then
                ' Verification is skipped while _ddx._loading is set, so rows being read in from
                ' the database are not checked key by key through Exists.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso _ddx._loading = False And __checkForeignExists = True Then If _ddx.Exists(Of melredor.Customer.Dbpaymentterms)(value) = False Then Throw New DatabaseNotFoundException(String.Format("DBPAYMENTTERMS #{0} Does Not Exist In Database [Dbmaster]", value))
                _Paymentterms = Nothing
                _paymenttermsno = value
                PropertyHasChanged("paymenttermsno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loads on demand only under __AutoLoad; otherwise reading it for a set key before
    ''' loadPaymentterms throws.
    ''' </summary>
    <ComponentModel.Browsable(True)>
    <Newtonsoft.Json.JsonIgnore>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overridable ReadOnly Property Paymentterms As melredor.Customer.Dbpaymentterms
        Get
            If _paymenttermsno Is Nothing Then Return Nothing
            If _Paymentterms Is Nothing Then
                If __AutoLoad Then
                    loadPaymentterms(, )
                Else
                    Throw New Exception("Attempted to access Paymentterms before calling loadPaymentterms [DBPAYMENTTERMS]")
                End If
            End If
            Return _Paymentterms
        End Get
    End Property
    Public ReadOnly Property paymenttermsno_NiceID As String
        Get
            If paymenttermsno Is Nothing Then Return Nothing
            Return paymenttermsno.ToString
        End Get
    End Property
    ''' <summary>
    ''' True whenever an object is held, including one attached through setPaymentterms without a
    ''' database read.
    ''' </summary>
    Public Function isloadedPaymentterms() As Boolean
        If _Paymentterms Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Keeps paymenttermsno; only the cached object is released.
    ''' </summary>
    Public Sub unloadPaymentterms()
        _Paymentterms = Nothing
    End Sub
    ''' <summary>
    ''' reload True forces a fresh fetch even when the held object's key matches; cached True goes
    ''' through LoadCached instead of Load.
    ''' </summary>
    Public Sub loadPaymentterms(Optional reload As Boolean = False, Optional cached As Boolean = False )
        Dim ddx = _ddx : If ddx Is Nothing Then If __AutoLoad = True Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadPaymentterms")
        If _paymenttermsno Is Nothing Then _Paymentterms = Nothing : Exit Sub
        If _Paymentterms IsNot Nothing Then If reload = False Then If _Paymentterms IsNot Nothing AndAlso _Paymentterms.__primarykey = _paymenttermsno Then Exit Sub
        If cached Then _Paymentterms = ddx.LoadCached(Of melredor.Customer.Dbpaymentterms)(_paymenttermsno) Else _Paymentterms = ddx.Load(Of melredor.Customer.Dbpaymentterms)(_paymenttermsno)
    End Sub
    ''' <summary>
    ''' Passing Nothing clears both the object and paymenttermsno and raises the paymenttermsno
    ''' notification when the flag calls for it.
    ''' </summary>
    Public Sub setPaymentterms(ob As melredor.Customer.Dbpaymentterms)
        Dim setchanged As Boolean
        If isloadedPaymentterms() Then
            If Object.ReferenceEquals(Me.Paymentterms, ob) = False Then setchanged = True Else setchanged = False
        Else
            setchanged = True
        End If
        _Paymentterms = ob
        If ob Is Nothing Then _paymenttermsno = Nothing : GoTo done
        If _paymenttermsno IsNot Nothing AndAlso _paymenttermsno = ob.__primarykey Then setchanged = False : GoTo done
        _paymenttermsno = Convert.ToInt32(ob.__primarykey)
        setchanged = True
done:
        If setchanged Then PropertyHasChanged("paymenttermsno")
    End Sub

#End Region
#Region " PIPELINENO "
''' <summary>
''' Key into Dbsalespipeline; 0 is stored as no pipeline.
''' </summary>
<System.Runtime.Serialization.DataMember>
    Public Overridable Property pipelineno As Nullable(Of Integer)
        Get
            Return _pipelineno
        End Get
        Set(value As Nullable(Of Integer))
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = DirectCast(Me.PropertyModify("pipelineno", value), Integer?)
            If value Is Nothing Then
                If _pipelineno IsNot Nothing Then changed = True
            ElseIf value.Equals(_pipelineno) = False Then
                changed = True
            End If
            If changed Then
                ' An unknown id such as 8 throws DatabaseNotFoundException naming DBSALESPIPELINE
                ' #8, and the previous pipeline stays assigned.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso _ddx._loading = False And __checkForeignExists = True Then If _ddx.Exists(Of melredor.Customer.Dbsalespipeline)(value) = False Then Throw New DatabaseNotFoundException(String.Format("DBSALESPIPELINE #{0} Does Not Exist In Database [Dbmaster]", value))
                _Pipeline = Nothing
                _pipelineno = value
                PropertyHasChanged("pipelineno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Navigation to the pipeline row; not serialised, loaded on first read only under __AutoLoad.
    ''' </summary>
    <ComponentModel.Browsable(True)>
    <System.Runtime.Serialization.IgnoreDataMember>
    <Newtonsoft.Json.JsonIgnore>
    Public Overridable ReadOnly Property Pipeline As melredor.Customer.Dbsalespipeline
        Get
            If _pipelineno Is Nothing Then Return Nothing
            If _Pipeline Is Nothing Then
                If __AutoLoad Then
                    loadPipeline(, )
                Else
                    Throw New Exception("Attempted to access Pipeline before calling loadPipeline [DBSALESPIPELINE]")
                End If
            End If
            Return _Pipeline
        End Get
    End Property
    Public ReadOnly Property pipelineno_NiceID As String
        Get
            If pipelineno Is Nothing Then Return Nothing
            Return pipelineno.ToString
        End Get
    End Property
    ''' <summary>
    ''' Does not look at pipelineno, so a held object after an external key change would still count
    ''' as loaded; the pipelineno setter prevents that by clearing it.
    ''' </summary>
    Public Function isloadedPipeline() As Boolean
        If _Pipeline Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadPipeline()
        _Pipeline = Nothing
    End Sub
    ''' <summary>
    ''' Same early exits as the other load methods: no context, no key, or a matching object already
    ''' held.
    ''' </summary>
    Public Sub loadPipeline(Optional reload As Boolean = False, Optional cached As Boolean = False )
        Dim ddx = _ddx : If ddx Is Nothing Then If __AutoLoad = True Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadPipeline")
        If _pipelineno Is Nothing Then _Pipeline = Nothing : Exit Sub
        If _Pipeline IsNot Nothing Then If reload = False Then If _Pipeline IsNot Nothing AndAlso _Pipeline.__primarykey = _pipelineno Then Exit Sub
        If cached Then _Pipeline = ddx.LoadCached(Of melredor.Customer.Dbsalespipeline)(_pipelineno) Else _Pipeline = ddx.Load(Of melredor.Customer.Dbsalespipeline)(_pipelineno)
    End Sub
    ''' <summary>
    ''' Sets the pipeline object and copies its primary key into pipelineno in one step.
    ''' </summary>
    Public Sub setPipeline(ob As melredor.Customer.Dbsalespipeline)
        Dim setchanged As Boolean
        If isloadedPipeline() Then
            If Object.ReferenceEquals(Me.Pipeline, ob) = False Then setchanged = True Else setchanged = False
        Else
            setchanged = True
        End If
        _Pipeline = ob
        If ob Is Nothing Then _pipelineno = Nothing : GoTo done
        If _pipelineno IsNot Nothing AndAlso _pipelineno = ob.__primarykey Then setchanged = False : GoTo done
        _pipelineno = Convert.ToInt32(ob.__primarykey)
        setchanged = True
done:
        If setchanged Then PropertyHasChanged("pipelineno")
    End Sub

#End Region
#Region " PRICELEVEL "
''' <summary>
''' Plain Integer with no range check; unlike the key columns, 0 is kept as a real value.
''' </summary>
<System.Runtime.Serialization.DataMember>
    Public Overridable Property pricelevel As Integer
        Get
            Return _pricelevel
        End Get
        Set(value As Integer)
            Dim changed As Boolean = False
            value = CInt(Me.PropertyModify("pricelevel", value))
            If _pricelevel <> value Then changed = True
            If changed Then
                _pricelevel = value
                PropertyHasChanged("pricelevel")
            End If
        End Set
    End Property
#End Region
#Region " RDCHEQUE "
''' <summary>
''' Boolean column; a notification fires only when the converted value flips.
''' </summary>
<System.Runtime.Serialization.DataMember>
    Public Overridable Property rdcheque As Boolean
        Get
            Return _rdcheque
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            value = CBool(Me.PropertyModify("rdcheque", value))
            If _rdcheque <> value Then changed = True
            If changed Then
                _rdcheque = value
                PropertyHasChanged("rdcheque")
            End If
        End Set
    End Property
#End Region
#Region " REP_EMPNO "
''' <summary>
''' Key into the Employees table of the employee namespace, under the same rules as the other key
''' columns.
''' </summary>
<System.Runtime.Serialization.DataMember>
    Public Overridable Property rep_empno As Nullable(Of Integer)
        Get
            Return _rep_empno
        End Get
        Set(value As Nullable(Of Integer))
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = DirectCast(Me.PropertyModify("rep_empno", value), Integer?)
            If value Is Nothing Then
                If _rep_empno IsNot Nothing Then changed = True
            ElseIf value.Equals(_rep_empno) = False Then
                changed = True
            End If
            If changed Then
                ' The message names the table and id, so an unknown id 31 reports EMPLOYEES #31
                ' and leaves the current rep untouched.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso _ddx._loading = False And __checkForeignExists = True Then If _ddx.Exists(Of melredor.Employee.Employees)(value) = False Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Dbmaster]", value))
                _Rep_Emp = Nothing
                _rep_empno = value
                PropertyHasChanged("rep_empno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Navigation to the rep's Employees row; reading it loads on demand only under __AutoLoad.
    ''' </summary>
    <ComponentModel.Browsable(True)>
    <Newtonsoft.Json.JsonIgnore>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overridable ReadOnly Property Rep_Emp As melredor.Employee.Employees
        Get
            If _rep_empno Is Nothing Then Return Nothing
            If _Rep_Emp Is Nothing Then
                If __AutoLoad Then
                    loadRep_Emp(, )
                Else
                    Throw New Exception("Attempted to access Rep_Emp before calling loadRep_Emp [EMPLOYEES]")
                End If
            End If
            Return _Rep_Emp
        End Get
    End Property
    Public ReadOnly Property rep_empno_NiceID As String
        Get
            If rep_empno Is Nothing Then Return Nothing
            Return rep_empno.ToString
        End Get
    End Property
    Public Function isloadedRep_Emp() As Boolean
        If _Rep_Emp Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Leaves rep_empno set, so a later Rep_Emp read fetches the employee again.
    ''' </summary>
    Public Sub unloadRep_Emp()
        _Rep_Emp = Nothing
    End Sub
    ''' <summary>
    ''' Fills _Rep_Emp from Load or LoadCached keyed by _rep_empno, unless an object for that key is
    ''' held and reload is False.
    ''' </summary>
    Public Sub loadRep_Emp(Optional reload As Boolean = False, Optional cached As Boolean = False )
        Dim ddx = _ddx : If ddx Is Nothing Then If __AutoLoad = True Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadRep_Emp")
        If _rep_empno Is Nothing Then _Rep_Emp = Nothing : Exit Sub
        If _Rep_Emp IsNot Nothing Then If reload = False Then If _Rep_Emp IsNot Nothing AndAlso _Rep_Emp.__primarykey = _rep_empno Then Exit Sub
        If cached Then _Rep_Emp = ddx.LoadCached(Of melredor.Employee.Employees)(_rep_empno) Else _Rep_Emp = ddx.Load(Of melredor.Employee.Employees)(_rep_empno)
    End Sub
    ''' <summary>
    ''' Keeps rep_empno and the held employee in step; a replacement employee with the same key
    ''' swaps the object silently.
    ''' </summary>
    Public Sub setRep_Emp(ob As melredor.Employee.Employees)
        Dim setchanged As Boolean
        If isloadedRep_Emp() Then
            If Object.ReferenceEquals(Me.Rep_Emp, ob) = False Then setchanged = True Else setchanged = False
        Else
            setchanged = True
        End If
        _Rep_Emp = ob
        If ob Is Nothing Then _rep_empno = Nothing : GoTo done
        If _rep_empno IsNot Nothing AndAlso _rep_empno = ob.__primarykey Then setchanged = False : GoTo done
        _rep_empno = Convert.ToInt32(ob.__primarykey)
        setchanged = True
done:
        If setchanged Then PropertyHasChanged("rep_empno")
    End Sub

#End Region
#Region " ROUTNO_ID "
''' <summary>
''' Key into Dbroute; its navigation property is Rout_Id and 0 is stored as no route.
''' </summary>
<System.Runtime.Serialization.DataMember>
    Public Overridable Property routno_id As Nullable(Of Integer)
        Get
            Return _routno_id
        End Get
        Set(value As Nullable(Of Integer))
            If value = 0 Then value = Nothing
            Dim changed As Boolean = False
            value = DirectCast(Me.PropertyModify("routno_id", value), Integer?)
            If value Is Nothing Then
                If _routno_id IsNot Nothing Then changed = True
            ElseIf value.Equals(_routno_id) = False Then
                changed = True
            End If
            If changed Then
                ' Checked against Dbroute only outside loading and with __checkForeignExists on; a
                ' missing route throws before the key changes.
                If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso _ddx._loading = False And __checkForeignExists = True Then If _ddx.Exists(Of melredor.Customer.Dbroute)(value) = False Then Throw New DatabaseNotFoundException(String.Format("DBROUTE #{0} Does Not Exist In Database [Dbmaster]", value))
                _Rout_Id = Nothing
                _routno_id = value
                PropertyHasChanged("routno_id")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Route object for routno_id; Nothing when there is no key.
    ''' </summary>
    <ComponentModel.Browsable(True)>
    <Newtonsoft.Json.JsonIgnore>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overridable ReadOnly Property Rout_Id As melredor.Customer.Dbroute
        Get
            If _routno_id Is Nothing Then Return Nothing
            If _Rout_Id Is Nothing Then
                If __AutoLoad Then
                    loadRout_Id(, )
                Else
                    Throw New Exception("Attempted to access Rout_Id before calling loadRout_Id [DBROUTE]")
                End If
            End If
            Return _Rout_Id
        End Get
    End Property
    Public ReadOnly Property routno_id_NiceID As String
        Get
            If routno_id Is Nothing Then Return Nothing
            Return routno_id.ToString
        End Get
    End Property
    Public Function isloadedRout_Id() As Boolean
        If _Rout_Id Is Nothing Then Return False
        Return True
    End Function
    Public Sub unloadRout_Id()
        _Rout_Id = Nothing
    End Sub
    ''' <summary>
    ''' Loads the Dbroute row for _routno_id, quietly doing nothing under __AutoLoad when no data
    ''' context is set.
    ''' </summary>
    Public Sub loadRout_Id(Optional reload As Boolean = False, Optional cached As Boolean = False )
        Dim ddx = _ddx : If ddx Is Nothing Then If __AutoLoad = True Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadRout_Id")
        If _routno_id Is Nothing Then _Rout_Id = Nothing : Exit Sub
        If _Rout_Id IsNot Nothing Then If reload = False Then If _Rout_Id IsNot Nothing AndAlso _Rout_Id.__primarykey = _routno_id Then Exit Sub
        If cached Then _Rout_Id = ddx.LoadCached(Of melredor.Customer.Dbroute)(_routno_id) Else _Rout_Id = ddx.Load(Of melredor.Customer.Dbroute)(_routno_id)
    End Sub
    ''' <summary>
    ''' Attaches a route object and derives routno_id from its primary key, skipping the existence
    ''' check the routno_id setter performs.
    ''' </summary>
    Public Sub setRout_Id(ob As melredor.Customer.Dbroute)
        Dim setchanged As Boolean
        If isloadedRout_Id() Then
            If Object.ReferenceEquals(Me.Rout_Id, ob) = False Then setchanged = True Else setchanged = False
        Else
            setchanged = True
        End If
        _Rout_Id = ob
        If ob Is Nothing Then _routno_id = Nothing : GoTo done
        If _routno_id IsNot Nothing AndAlso _routno_id = ob.__primarykey Then setchanged = False : GoTo done
        _routno_id = Convert.ToInt32(ob.__primarykey)
        setchanged = True
done:
        ' The notification names the key column, so listeners see routno_id change whether the key
        ' or the object was assigned.
        If setchanged Then PropertyHasChanged("routno_id")
    End Sub

#End Region




End Class


End Namespace
