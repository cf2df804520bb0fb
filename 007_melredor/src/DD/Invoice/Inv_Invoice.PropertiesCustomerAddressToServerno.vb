' Holds one part of an invoice record: customer snapshot text, money amounts, dates, and the ids
' that link it to a customer, a jobcard and two employees. Every property setter runs the same
' pipeline: trim or clamp the value, pass it through PropertyModify, compare it with the stored
' field, and only on a difference store it and call PropertyHasChanged with the column name. Each
' link id is paired with a cached related object. Changing the id drops the cached object, the
' load method fetches it from the _ddx context by id, and the set method writes the object's
' __primarykey back into the id. The read-only navigation getters load on demand only when
' __AutoLoad is on and throw otherwise, so code without AutoLoad must call the load method before
' reading them.
Imports melredor.Utils
Imports melredor.DD
Imports melredor.DD.DbExtensions
Imports melredor.DD.SqlCondition
Imports Newtonsoft.Json
Imports System.Runtime.Serialization

Namespace DD.Invoice
Partial Public Class Inv_Invoice
    Inherits DDbase
 

    ''' <summary>
    ''' True only when a customer object is cached; it does not check that the object's key still
    ''' matches _custno.
    ''' </summary>
    Public Function isloadedCust() As Boolean
        If _Cust Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Keeps _custno and only drops the cached object, so the next load fetches it again from the
    ''' context.
    ''' </summary>
    Public Sub unloadCust()
        _Cust = Nothing
    End Sub

    ''' <summary>
    ''' Without a context this throws when __AutoLoad is off and returns silently when it is on,
    ''' leaving any cached object as it was; with a context it fills _Cust from _custno.
    ''' </summary>
    Public Sub loadCust(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad = False Then
                Throw New Exception("_ddx DataContext not set - loadCust")
            End If
            Exit Sub
        End If

        If _custno IsNot Nothing Then
            ' The fetch is skipped only when an object is cached, reload is False and the cached
            ' key equals _custno. For example, with _custno 42 a cached key of 42 exits early,
            ' while a cached key of 7 or reload True fetches again.
            If _Cust IsNot Nothing AndAlso Not reload Then
                If _Cust Is Nothing OrElse _Cust.__primarykey <> _custno Then
                Else
                    Exit Sub
                End If
            End If
            ' cached chooses the context's LoadCached over Load, and either result is assigned to
            ' _Cust as returned.
            If cached Then
                _Cust = ddx.LoadCached(Of Global.melredor.Customer.Dbmaster)(_custno)
            Else
                _Cust = ddx.Load(Of Global.melredor.Customer.Dbmaster)(_custno)
            End If
        Else
            ' A null id clears the cached object so the object and the id cannot disagree.
            _Cust = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Links a customer object and raises the "custno" change only when the stored key really
    ''' moves. For example, with _custno 42, passing a different instance whose key is 42 gives no
    ''' notification, while passing one with key 43 sets _custno to 43 and notifies. Passing Nothing
    ''' clears both the object and the id.
    ''' </summary>
    Public Sub setCust(ByVal ob As Global.melredor.Customer.Dbmaster)
        Dim _saveObchange As Boolean
        ' isloadedCust is tested first, so the navigation getter is read only when an object is
        ' already cached and setting never triggers a load or its exception.
        If isloadedCust() Then
            If Cust IsNot ob Then
                _saveObchange = True
            Else
                _saveObchange = False
            End If
        Else
            _saveObchange = True
        End If
        _Cust = ob
        If ob Is Nothing Then
            _custno = Nothing
        Else
            ' The key comparison overrides the instance comparison above, so an equal key never
            ' notifies even when the object instance changed.
            If _custno IsNot Nothing AndAlso _custno = ob.__primarykey Then
                _saveObchange = False
            Else
                _custno = ob.__primarykey
                _saveObchange = True
            End If
        End If
        If _saveObchange Then
            ' The notification uses the id column name, because the id is the stored value.
            PropertyHasChanged("custno")
        End If
    End Sub

    ''' <summary>
    ''' Free-text setter capped at 1000 characters. Truncation forces a change on its own, so if the
    ''' stored value is the first 1000 characters of a 1005-character input, the store and
    ''' notification still happen.
    ''' </summary>
    <DataMember()> Public Overridable Property customer_address() As String
        Get
            Return _customer_address
        End Get
        Set(ByVal Value As String)
            Dim _saveObchange As Boolean = False
            If Value IsNot Nothing AndAlso Value.Length > 1000 Then
                Value = Value.Substring(0, 1000)
                _saveObchange = True
            End If

            ' PropertyModify may replace the value. Its result is what gets compared and stored,
            ' and it is not truncated again.
            Value = PropertyModify("customer_address", Value)

            If Value Is Nothing Then
                If _customer_address IsNot Nothing Then
                    _saveObchange = True
                End If
            Else
                ' String.Equals is ordinal and case-sensitive, so "Main St" replacing "main st"
                ' counts as a change.
                If Not Value.Equals(_customer_address) Then
                    _saveObchange = True
                End If
            End If

            If _saveObchange Then
                _customer_address = Value
                PropertyHasChanged("customer_address")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pipeline as customer_address, with a 100-character cap.
    ''' </summary>
    <DataMember()> Public Overridable Property customer_name() As String
        Get
            Return _customer_name
        End Get
        Set(ByVal Value As String)
            Dim _saveObchange As Boolean = False
            If Value IsNot Nothing AndAlso Value.Length > 100 Then
                Value = Value.Substring(0, 100)
                _saveObchange = True
            End If

            Value = PropertyModify("customer_name", Value)

            If Value Is Nothing Then
                If _customer_name IsNot Nothing Then
                    _saveObchange = True
                End If
            Else
                If Not Value.Equals(_customer_name) Then
                    _saveObchange = True
                End If
            End If

            If _saveObchange Then
                _customer_name = Value
                PropertyHasChanged("customer_name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pipeline, with a 50-character cap.
    ''' </summary>
    <DataMember()> Public Overridable Property customer_vatno() As String
        Get
            Return _customer_vatno
        End Get
        Set(ByVal Value As String)
            Dim _saveObchange As Boolean = False
            If Value IsNot Nothing AndAlso Value.Length > 50 Then
                Value = Value.Substring(0, 50)
                _saveObchange = True
            End If

            Value = PropertyModify("customer_vatno", Value)

            If Value Is Nothing Then
                If _customer_vatno IsNot Nothing Then
                    _saveObchange = True
                End If
            Else
                If Not Value.Equals(_customer_vatno) Then
                    _saveObchange = True
                End If
            End If

            If _saveObchange Then
                _customer_vatno = Value
                PropertyHasChanged("customer_vatno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pipeline, with a 200-character cap.
    ''' </summary>
    <DataMember()> Public Overridable Property customer_email() As String
        Get
            Return _customer_email
        End Get
        Set(ByVal Value As String)
            Dim _saveObchange As Boolean = False
            If Value IsNot Nothing AndAlso Value.Length > 200 Then
                Value = Value.Substring(0, 200)
                _saveObchange = True
            End If

            Value = PropertyModify("customer_email", Value)

            If Value Is Nothing Then
                If _customer_email IsNot Nothing Then
                    _saveObchange = True
                End If
            Else
                If Not Value.Equals(_customer_email) Then
                    _saveObchange = True
                End If
            End If

            If _saveObchange Then
                _customer_email = Value
                PropertyHasChanged("customer_email")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal setter limited to the range that MaxValuePrecisionScale(12, 2) and
    ''' MinValuePrecisionScale(12, 2) return. Unlike string truncation, clamping does not force a
    ''' change: if the field already holds the maximum and a larger value arrives, it is clamped to
    ''' that maximum, compares equal, and nothing is notified.
    ''' </summary>
    <DataMember()> Public Overridable Property discount_amount() As Decimal
        Get
            Return _discount_amount
        End Get
        Set(ByVal Value As Decimal)
            Dim _saveObchange As Boolean = False
            If Value > MaxValuePrecisionScale(12, 2) Then
                ' Clamping is skipped while the context is loading, so values read from storage
                ' are kept exactly as read.
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = MinValuePrecisionScale(12, 2)
                End If
            End If

            ' The PropertyModify result is not clamped again.
            Value = PropertyModify("discount_amount", Value)

            If _discount_amount <> Value Then
                _saveObchange = True
            End If

            If _saveObchange Then
                _discount_amount = Value
                PropertyHasChanged("discount_amount")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same range as the money amounts; nothing here bounds the percentage to 0 through 100.
    ''' </summary>
    <DataMember()> Public Overridable Property discount_percent() As Decimal
        Get
            Return _discount_percent
        End Get
        Set(ByVal Value As Decimal)
            Dim _saveObchange As Boolean = False
            If Value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = MinValuePrecisionScale(12, 2)
                End If
            End If

            Value = PropertyModify("discount_percent", Value)

            If _discount_percent <> Value Then
                _saveObchange = True
            End If

            If _saveObchange Then
                _discount_percent = Value
                PropertyHasChanged("discount_percent")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same clamp, modify and compare pipeline as discount_amount.
    ''' </summary>
    <DataMember()> Public Overridable Property due() As Decimal
        Get
            Return _due
        End Get
        Set(ByVal Value As Decimal)
            Dim _saveObchange As Boolean = False
            If Value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = MinValuePrecisionScale(12, 2)
                End If
            End If

            Value = PropertyModify("due", Value)

            If _due <> Value Then
                _saveObchange = True
            End If

            If _saveObchange Then
                _due = Value
                PropertyHasChanged("due")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nullable date setter with no range check. Nothing replacing Nothing is not a change, and
    ''' Nothing replacing a date is one.
    ''' </summary>
    <DataMember()> Public Overridable Property editdate() As Date?
        Get
            Return _editdate
        End Get
        Set(ByVal Value As Date?)
            Dim _saveObchange As Boolean = False

            Value = PropertyModify("editdate", Value)

            If Value Is Nothing Then
                If _editdate IsNot Nothing Then
                    _saveObchange = True
                End If
            Else
                ' Nullable Equals compares the full date and time, so two values that differ by
                ' one millisecond count as a change.
                If Not Value.Equals(_editdate) Then
                    _saveObchange = True
                End If
            End If

            If _saveObchange Then
                _editdate = Value
                PropertyHasChanged("editdate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same clamp, modify and compare pipeline as discount_amount.
    ''' </summary>
    <DataMember()> Public Overridable Property invoiceamt() As Decimal
        Get
            Return _invoiceamt
        End Get
        Set(ByVal Value As Decimal)
            Dim _saveObchange As Boolean = False
            If Value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = MinValuePrecisionScale(12, 2)
                End If
            End If

            Value = PropertyModify("invoiceamt", Value)

            If _invoiceamt <> Value Then
                _saveObchange = True
            End If

            If _saveObchange Then
                _invoiceamt = Value
                PropertyHasChanged("invoiceamt")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pipeline as editdate.
    ''' </summary>
    <DataMember()> Public Overridable Property invoicedate() As Date?
        Get
            Return _invoicedate
        End Get
        Set(ByVal Value As Date?)
            Dim _saveObchange As Boolean = False

            Value = PropertyModify("invoicedate", Value)

            If Value Is Nothing Then
                If _invoicedate IsNot Nothing Then
                    _saveObchange = True
                End If
            Else
                If Not Value.Equals(_invoicedate) Then
                    _saveObchange = True
                End If
            End If

            If _saveObchange Then
                _invoicedate = Value
                PropertyHasChanged("invoicedate")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same string pipeline, with a 255-character cap.
    ''' </summary>
    <DataMember()> Public Overridable Property invoicetype() As String
        Get
            Return _invoicetype
        End Get
        Set(ByVal Value As String)
            Dim _saveObchange As Boolean = False
            If Value IsNot Nothing AndAlso Value.Length > 255 Then
                Value = Value.Substring(0, 255)
                _saveObchange = True
            End If

            Value = PropertyModify("invoicetype", Value)

            If Value Is Nothing Then
                If _invoicetype IsNot Nothing Then
                    _saveObchange = True
                End If
            Else
                If Not Value.Equals(_invoicetype) Then
                    _saveObchange = True
                End If
            End If

            If _saveObchange Then
                _invoicetype = Value
                PropertyHasChanged("invoicetype")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Link id to a jobcard. Setting it keeps the id and the cached Jobcard object consistent.
    ''' </summary>
    <DataMember()> Public Overridable Property jobcardno() As Integer?
        Get
            Return _jobcardno
        End Get
        Set(ByVal Value As Integer?)
            Dim _saveObchange = False
            ' Zero is treated as no link, so assigning 0 clears the reference. A Nothing input
            ' stays Nothing because the comparison yields Nothing, which If treats as False.
            If Value = 0 Then Value = Nothing

            Value = PropertyModify("jobcardno", Value)

            If Value Is Nothing Then
                If _jobcardno IsNot Nothing Then
                    _saveObchange = True
                End If
            Else
                If Not Value.Equals(_jobcardno) Then
                    _saveObchange = True
                End If
            End If

            If _saveObchange Then
                ' The existence check runs only with a context, a non-null id, the context not
                ' loading and __checkForeignExists on. It throws before any field is touched, so a
                ' failed set leaves the old id and the cached object in place.
                If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Jobcard_.Jobcard)(Value) Then Throw New DatabaseNotFoundException(String.Format("JOBCARD #{0} Does Not Exist In Database [Inv_Invoice]", Value))
                ' Drops the object cached for the old id, so the getter loads the new one rather
                ' than returning a stale record.
                _Jobcard = Nothing
                _jobcardno = Value
                PropertyHasChanged("jobcardno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing when there is no id. With an id but no cached object, it loads under
    ''' __AutoLoad and throws otherwise. If loadJobcard exits without a context, this still returns
    ''' Nothing.
    ''' </summary>
    <IgnoreDataMember()> <JsonIgnore()> <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property Jobcard() As Global.melredor.Jobcard_.Jobcard
        Get
            If Not _jobcardno Is Nothing Then
                If _Jobcard Is Nothing Then
                    If Me.__AutoLoad Then
                        loadJobcard()
                    Else
                        Throw New Exception("Attempted to access Jobcard before calling loadJobcard [JOBCARD]")
                    End If
                End If
                Return _Jobcard
            End If
            Return Nothing

        End Get
    End Property

    'ReadOnly property for jobcardno NiceID
    Public ReadOnly Property jobcardno_NiceID As String
        Get
            ' Formats the id through Long as plain digits, for example 1234 becomes "1234", and
            ' gives Nothing when there is no link.
            If Me.jobcardno Is Nothing Then
                Return Nothing
            End If
            Return CType(Me.jobcardno, Long).ToString
        End Get
    End Property

    ''' <summary>
    ''' True only when a jobcard object is cached, whatever _jobcardno holds.
    ''' </summary>
    Public Function isloadedJobcard() As Boolean
        If _Jobcard Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Clears the cached jobcard but keeps _jobcardno, so the next access loads again.
    ''' </summary>
    Public Sub unloadJobcard()
        _Jobcard = Nothing
    End Sub

    ''' <summary>
    ''' Same flow as loadCust. When the jobcard getter calls this with AutoLoad on but no context,
    ''' the silent exit leaves _Jobcard as Nothing.
    ''' </summary>
    Public Sub loadJobcard(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad = False Then
                Throw New Exception("_ddx DataContext not set - loadJobcard")
            End If
            Exit Sub
        End If

        If _jobcardno IsNot Nothing Then
            ' Skips the fetch only when the cached key matches _jobcardno and reload is False.
            If _Jobcard IsNot Nothing AndAlso Not reload Then
                If _Jobcard Is Nothing OrElse _Jobcard.__primarykey <> _jobcardno Then
                Else
                    Exit Sub
                End If
            End If
            If cached Then
                _Jobcard = ddx.LoadCached(Of Global.melredor.Jobcard_.Jobcard)(_jobcardno)
            Else
                _Jobcard = ddx.Load(Of Global.melredor.Jobcard_.Jobcard)(_jobcardno)
            End If
        Else
            _Jobcard = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Links an object directly. Unlike the jobcardno setter, it skips the zero-to-Nothing mapping,
    ''' PropertyModify and the existence check, and takes the key straight from ob.__primarykey.
    ''' </summary>
    Public Sub setJobcard(ByVal ob As Global.melredor.Jobcard_.Jobcard)
        Dim _saveObchange As Boolean
        If isloadedJobcard() Then
            If Jobcard IsNot ob Then
                _saveObchange = True
            Else
                _saveObchange = False
            End If
        Else
            _saveObchange = True
        End If
        _Jobcard = ob
        If ob Is Nothing Then
            _jobcardno = Nothing
        Else
            ' A matching key suppresses the "jobcardno" notification even when the instance is
            ' new.
            If _jobcardno IsNot Nothing AndAlso _jobcardno = ob.__primarykey Then
                _saveObchange = False
            Else
                _jobcardno = ob.__primarykey
                _saveObchange = True
            End If
        End If
        If _saveObchange Then
            PropertyHasChanged("jobcardno")
        End If
    End Sub

    ''' <summary>
    ''' No length cap here; only PropertyModify and the comparison decide whether a change occurs.
    ''' </summary>
    <DataMember()> Public Overridable Property memo() As String
        Get
            Return _memo
        End Get
        Set(ByVal Value As String)
            Dim _saveObchange As Boolean = False

            Value = PropertyModify("memo", Value)

            If Value Is Nothing Then
                If _memo IsNot Nothing Then
                    _saveObchange = True
                End If
            Else
                If Not Value.Equals(_memo) Then
                    _saveObchange = True
                End If
            End If

            If _saveObchange Then
                _memo = Value
                PropertyHasChanged("memo")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same string pipeline, with a 100-character cap.
    ''' </summary>
    <DataMember()> Public Overridable Property note() As String
        Get
            Return _note
        End Get
        Set(ByVal Value As String)
            Dim _saveObchange As Boolean = False
            If Value IsNot Nothing AndAlso Value.Length > 100 Then
                Value = Value.Substring(0, 100)
                _saveObchange = True
            End If

            Value = PropertyModify("note", Value)

            If Value Is Nothing Then
                If _note IsNot Nothing Then
                    _saveObchange = True
                End If
            Else
                If Not Value.Equals(_note) Then
                    _saveObchange = True
                End If
            End If

            If _saveObchange Then
                _note = Value
                PropertyHasChanged("note")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same string pipeline, with a 50-character cap.
    ''' </summary>
    <DataMember()> Public Overridable Property orderno() As String
        Get
            Return _orderno
        End Get
        Set(ByVal Value As String)
            Dim _saveObchange As Boolean = False
            If Value IsNot Nothing AndAlso Value.Length > 50 Then
                Value = Value.Substring(0, 50)
                _saveObchange = True
            End If

            Value = PropertyModify("orderno", Value)

            If Value Is Nothing Then
                If _orderno IsNot Nothing Then
                    _saveObchange = True
                End If
            Else
                If Not Value.Equals(_orderno) Then
                    _saveObchange = True
                End If
            End If

            If _saveObchange Then
                _orderno = Value
                PropertyHasChanged("orderno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same string pipeline, with a 40-character cap.
    ''' </summary>
    <DataMember()> Public Overridable Property reference() As String
        Get
            Return _reference
        End Get
        Set(ByVal Value As String)
            Dim _saveObchange As Boolean = False
            If Value IsNot Nothing AndAlso Value.Length > 40 Then
                Value = Value.Substring(0, 40)
                _saveObchange = True
            End If

            Value = PropertyModify("reference", Value)

            If Value Is Nothing Then
                If _reference IsNot Nothing Then
                    _saveObchange = True
                End If
            Else
                If Not Value.Equals(_reference) Then
                    _saveObchange = True
                End If
            End If

            If _saveObchange Then
                _reference = Value
                PropertyHasChanged("reference")
            End If
        End Set
    End Property

    ''' <summary>
    ''' First employee link. It follows the jobcardno rules, so 0 clears it and a non-null id is
    ''' checked against the Employees table.
    ''' </summary>
    <DataMember()> Public Overridable Property repno() As Integer?
        Get
            Return _repno
        End Get
        Set(ByVal Value As Integer?)
            Dim _saveObchange = False
            If Value = 0 Then Value = Nothing

            Value = PropertyModify("repno", Value)

            If Value Is Nothing Then
                If _repno IsNot Nothing Then
                    _saveObchange = True
                End If
            Else
                If Not Value.Equals(_repno) Then
                    _saveObchange = True
                End If
            End If

            If _saveObchange Then
                ' Throws DatabaseNotFoundException before any state change when the checks are
                ' active and no such employee exists.
                If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(Value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Inv_Invoice]", Value))
                ' Drops the employee object cached for the old id.
                _Rep = Nothing
                _repno = Value
                PropertyHasChanged("repno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Lazy getter with the same rules as Jobcard: Nothing without an id, and without AutoLoad it
    ''' throws unless loadRep was called first.
    ''' </summary>
    <JsonIgnore()> <System.ComponentModel.Browsable(True)> <IgnoreDataMember()> Public Overridable ReadOnly Property Rep() As melredor.Employee.Employees
        Get
            If Not _repno Is Nothing Then
                If _Rep Is Nothing Then
                    If Me.__AutoLoad Then
                        loadRep()
                    Else
                        Throw New Exception("Attempted to access Rep before calling loadRep [EMPLOYEES]")
                    End If
                End If
                Return _Rep
            End If
            Return Nothing

        End Get
    End Property

    'ReadOnly property for repno NiceID
    Public ReadOnly Property repno_NiceID As String
        Get
            ' Plain-digit text of repno through Long, or Nothing when unset.
            If Me.repno Is Nothing Then
                Return Nothing
            End If
            Return CType(Me.repno, Long).ToString
        End Get
    End Property

    ''' <summary>
    ''' True only when an employee object is cached for this link.
    ''' </summary>
    Public Function isloadedRep() As Boolean
        If _Rep Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Clears the cached employee but keeps repno.
    ''' </summary>
    Public Sub unloadRep()
        _Rep = Nothing
    End Sub

    ''' <summary>
    ''' With a context and an id, this fetches unless the cached key already matches and reload is
    ''' False. reload True always fetches again.
    ''' </summary>
    Public Sub loadRep(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad = False Then
                Throw New Exception("_ddx DataContext not set - loadRep")
            End If
            Exit Sub
        End If

        If _repno IsNot Nothing Then
            If _Rep IsNot Nothing AndAlso Not reload Then
                If _Rep Is Nothing OrElse _Rep.__primarykey <> _repno Then
                Else
                    Exit Sub
                End If
            End If
            If cached Then
                _Rep = ddx.LoadCached(Of melredor.Employee.Employees)(_repno)
            Else
                _Rep = ddx.Load(Of melredor.Employee.Employees)(_repno)
            End If
        Else
            _Rep = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Same key-based notification rules as setCust, raising "repno". It does not run the existence
    ''' check or PropertyModify.
    ''' </summary>
    Public Sub setRep(ByVal ob As melredor.Employee.Employees)
        Dim _saveObchange As Boolean
        If isloadedRep() Then
            If Rep IsNot ob Then
                _saveObchange = True
            Else
                _saveObchange = False
            End If
        Else
            _saveObchange = True
        End If
        _Rep = ob
        If ob Is Nothing Then
            _repno = Nothing
        Else
            If _repno IsNot Nothing AndAlso _repno = ob.__primarykey Then
                _saveObchange = False
            Else
                _repno = ob.__primarykey
                _saveObchange = True
            End If
        End If
        If _saveObchange Then
            PropertyHasChanged("repno")
        End If
    End Sub

    ''' <summary>
    ''' Second employee link with its own id and cached object. Nothing here stops it from holding
    ''' the same employee id as repno.
    ''' </summary>
    <DataMember()> Public Overridable Property rep2no() As Integer?
        Get
            Return _rep2no
        End Get
        Set(ByVal Value As Integer?)
            Dim _saveObchange = False
            ' Zero clears the link, as with repno.
            If Value = 0 Then Value = Nothing

            Value = PropertyModify("rep2no", Value)

            If Value Is Nothing Then
                If _rep2no IsNot Nothing Then
                    _saveObchange = True
                End If
            Else
                If Not Value.Equals(_rep2no) Then
                    _saveObchange = True
                End If
            End If

            If _saveObchange Then
                ' Existence check against Employees, under the same conditions as repno.
                If _ddx IsNot Nothing AndAlso Value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Employee.Employees)(Value) Then Throw New DatabaseNotFoundException(String.Format("EMPLOYEES #{0} Does Not Exist In Database [Inv_Invoice]", Value))
                ' Drops the cached second employee so it cannot disagree with the new id.
                _Rep2 = Nothing
                _rep2no = Value
                PropertyHasChanged("rep2no")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Lazy getter for the second employee, following the same AutoLoad-or-throw rule as Rep.
    ''' </summary>
    <IgnoreDataMember()> <JsonIgnore()> <System.ComponentModel.Browsable(True)> Public Overridable ReadOnly Property Rep2() As melredor.Employee.Employees
        Get
            If Not _rep2no Is Nothing Then
                If _Rep2 Is Nothing Then
                    If Me.__AutoLoad Then
                        loadRep2()
                    Else
                        Throw New Exception("Attempted to access Rep2 before calling loadRep2 [EMPLOYEES]")
                    End If
                End If
                Return _Rep2
            End If
            Return Nothing

        End Get
    End Property

    'ReadOnly property for rep2no NiceID
    Public ReadOnly Property rep2no_NiceID As String
        Get
            ' Plain-digit text of rep2no, or Nothing when unset.
            If Me.rep2no Is Nothing Then
                Return Nothing
            End If
            Return CType(Me.rep2no, Long).ToString
        End Get
    End Property

    ''' <summary>
    ''' True only when the second employee object is cached.
    ''' </summary>
    Public Function isloadedRep2() As Boolean
        If _Rep2 Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Clears the cached second employee but keeps rep2no.
    ''' </summary>
    Public Sub unloadRep2()
        _Rep2 = Nothing
    End Sub

    ''' <summary>
    ''' Same load flow as loadRep, writing into _Rep2 from _rep2no.
    ''' </summary>
    Public Sub loadRep2(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
        Dim ddx As MelreDorContext = Me._ddx
        If ddx Is Nothing Then
            If Me.__AutoLoad = False Then
                Throw New Exception("_ddx DataContext not set - loadRep2")
            End If
            Exit Sub
        End If

        If _rep2no IsNot Nothing Then
            If _Rep2 IsNot Nothing AndAlso Not reload Then
                If _Rep2 Is Nothing OrElse _Rep2.__primarykey <> _rep2no Then
                Else
                    Exit Sub
                End If
            End If
            If cached Then
                _Rep2 = ddx.LoadCached(Of melredor.Employee.Employees)(_rep2no)
            Else
                _Rep2 = ddx.Load(Of melredor.Employee.Employees)(_rep2no)
            End If
        Else
            _Rep2 = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Same rules as setRep, raising "rep2no". Passing the same instance as Rep is allowed.
    ''' </summary>
    Public Sub setRep2(ByVal ob As melredor.Employee.Employees)
        Dim _saveObchange As Boolean
        If isloadedRep2() Then
            If Rep2 IsNot ob Then
                _saveObchange = True
            Else
                _saveObchange = False
            End If
        Else
            _saveObchange = True
        End If
        _Rep2 = ob
        If ob Is Nothing Then
            _rep2no = Nothing
        Else
            If _rep2no IsNot Nothing AndAlso _rep2no = ob.__primarykey Then
                _saveObchange = False
            Else
                _rep2no = ob.__primarykey
                _saveObchange = True
            End If
        End If
        If _saveObchange Then
            PropertyHasChanged("rep2no")
        End If
    End Sub

    ''' <summary>
    ''' Same clamp, modify and compare pipeline as discount_amount, so negative values down to the
    ''' minimum are accepted.
    ''' </summary>
    <DataMember()> Public Overridable Property rounding() As Decimal
        Get
            Return _rounding
        End Get
        Set(ByVal Value As Decimal)
            Dim _saveObchange As Boolean = False
            If Value > MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = MinValuePrecisionScale(12, 2)
                End If
            End If

            Value = PropertyModify("rounding", Value)

            If _rounding <> Value Then
                _saveObchange = True
            End If

            If _saveObchange Then
                _rounding = Value
                PropertyHasChanged("rounding")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Non-nullable integer with no range check and no zero mapping, so 0 is stored as a real
    ''' value, unlike the link ids. Only PropertyModify and the comparison decide whether a change
    ''' occurs.
    ''' </summary>
    <DataMember()> Public Overridable Property serverno() As Integer
        Get
            Return _serverno
        End Get
        Set(ByVal Value As Integer)
            Dim _saveObchange As Boolean = False

            Value = PropertyModify("serverno", Value)

            If _serverno <> Value Then
                _saveObchange = True
            End If

            If _saveObchange Then
                _serverno = Value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property

End Class
End Namespace
