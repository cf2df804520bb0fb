' Holds one row of the EMP_VEHICLE table as a DDbase entity, with one typed property per column
' and vehicleno as the key. Each public setter first bounds its input: strings are cut to their
' column length, and decimals are held between the MinValuePrecisionScale and
' MaxValuePrecisionScale limits for (11, 2). The value then goes through PropertyModify, and it is
' stored and announced with PropertyHasChanged only when it differs from what is held.
' _FromDictionary and _FromSQLReader instead write the private backing fields directly, so a load
' runs no hook, no bounding and no notification, and _ToDictionary exports those same fields. The
' same 26 lowercase column names are spelled out in the properties, _Fields, _FromDictionary,
' _ToDictionary and _FromSQLReader, so adding or renaming a column means editing every one of
' them.
Namespace DD.Employee
''' <summary>
''' Serializable makes field-based serializers copy the private backing fields. DataContract limits
''' contract serialization to members marked DataMember, so the __ metadata properties and
''' vehicleno_NiceID are not sent in that form.
''' </summary>
<Serializable()> _
<System.Runtime.Serialization.DataContract()> _
Public Class Emp_Vehicle
    Inherits DDbase
#Region " Properties "

    ''' <summary>
    ''' A constant, so every instance of this type reports the same table name to DDbase.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember> _
    Public Overrides ReadOnly Property __table As String
        Get
            Return "EMP_VEHICLE"
        End Get
    End Property

    ''' <summary>
    ''' Generic key access: the getter boxes vehicleno, and the setter writes through the vehicleno
    ''' property rather than the field, so a key set this way still runs PropertyModify and can
    ''' raise PropertyHasChanged.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember> _
    Public Overrides Property __primarykey As Object
        Get
            Return vehicleno
        End Get
        Set(value As Object)
            ' CInt rounds a fractional number to the nearest even integer (2.5 gives 2, 3.5 gives
            ' 4), turns Nothing into 0, and throws InvalidCastException for text that is not
            ' numeric.
            vehicleno = CInt(value)
        End Set
    End Property

    ''' <summary>
    ''' Spelled the same as the vehicleno key used in _Fields, _ToDictionary, _FromDictionary and
    ''' the colidx lookup in _FromSQLReader.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember> _
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "vehicleno"
        End Get
    End Property

    ''' <summary>
    ''' Returns the key as plain text, for example 1042 gives "1042". The property has no setter and
    ''' no DataMember attribute, so contract serialization leaves it out.
    ''' </summary>
    Public ReadOnly Property vehicleno_NiceID As String
        Get
            Return vehicleno.ToString
        End Get
    End Property

    '''<summary>
    '''VEHICLENO  INTEGER
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property vehicleno As Integer
        Get
            Return _vehicleno
        End Get
        Set(ByVal value As Integer)
            Dim mustChange As Boolean = False
            ' PropertyModify may replace the incoming value. Its result, not the caller's
            ' argument, is what gets compared and stored.
            value = PropertyModify("vehicleno", value)
            ' Plain integer comparison: assigning the value already held changes nothing and
            ' raises no notification. No range check is applied to integer columns before or after
            ' the hook.
            If _vehicleno <> value Then
                mustChange = True
            End If
            If mustChange Then
                _vehicleno = value
                ' Raised only after the backing field holds the new value, so a handler that reads
                ' vehicleno sees the updated key.
                PropertyHasChanged("vehicleno")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written directly by _FromDictionary and _FromSQLReader, which bypass the setter's hook and
    ''' notification. On a new instance it starts at 0.
    ''' </summary>
    Private _vehicleno As Integer

    '''<summary>
    '''ACQUISITIONDATE  DATE
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property acquisitiondate As System.Nullable(Of Date)
        Get
            Return _acquisitiondate
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim mustChange As Boolean = False
            ' Nullable dates have no bounding step, so PropertyModify receives the caller's value
            ' unchanged.
            value = PropertyModify("acquisitiondate", value)
            ' Clearing to Nothing counts as a change only when a date is currently held. Assigning
            ' Nothing over Nothing is a no-op.
            If Not value.HasValue Then
                If _acquisitiondate.HasValue Then mustChange = True
            ElseIf Not value.Equals(_acquisitiondate) Then
                mustChange = True
            End If
            If mustChange Then
                _acquisitiondate = value
                PropertyHasChanged("acquisitiondate")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nothing represents a NULL column. Both loaders map DBNull to it.
    ''' </summary>
    Private _acquisitiondate As System.Nullable(Of Date)

    '''<summary>
    '''BRANCHNO  INTEGER  NOT NULL
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property branchno As Integer
        Get
            Return _branchno
        End Get
        Set(ByVal value As Integer)
            Dim mustChange As Boolean = False
            value = PropertyModify("branchno", value)
            ' Same pattern as vehicleno. The column note says NOT NULL, but 0 is accepted here
            ' like any other integer. 0 is also the default of a new instance and what both
            ' loaders store for DBNull.
            If _branchno <> value Then
                mustChange = True
            End If
            If mustChange Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property
    Private _branchno As Integer

    '''<summary>
    '''EDITDATE  TIMESTAMP
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property editdate As System.Nullable(Of Date)
        Get
            Return _editdate
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim mustChange As Boolean = False
            ' Follows the acquisitiondate rules. Nothing in this class stamps editdate
            ' automatically; it changes only through this setter or the loaders.
            value = PropertyModify("editdate", value)
            If Not value.HasValue Then
                If _editdate.HasValue Then mustChange = True
            ElseIf Not value.Equals(_editdate) Then
                mustChange = True
            End If
            If mustChange Then
                _editdate = value
                PropertyHasChanged("editdate")
            End If
        End Set
    End Property
    Private _editdate As System.Nullable(Of Date)

    '''<summary>
    '''EMPFUELNO  VARCHAR(40)
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property empfuelno As String
        Get
            Return _empfuelno
        End Get
        Set(ByVal value As String)
            Dim mustChange As Boolean = False
            ' Overlong text is cut to the VARCHAR(40) limit before PropertyModify sees it. For
            ' example, a 45-character value keeps its first 40 characters. Nothing and shorter
            ' text pass through unchanged.
            If (Not value Is Nothing) AndAlso (value.Length > 40) Then
                value = value.Substring(0, 40)
                ' Truncation alone marks the assignment as a change. PropertyHasChanged therefore
                ' fires even when the cut text equals the stored value, or when PropertyModify
                ' maps it back to the stored value.
                mustChange = True
            End If
            value = PropertyModify("empfuelno", value)
            ' Nothing replacing a stored string is a change; Nothing over Nothing is not.
            If value Is Nothing Then
                If _empfuelno IsNot Nothing Then mustChange = True
            ElseIf Not value.Equals(_empfuelno) Then
                mustChange = True
            End If
            If mustChange Then
                ' The stored value is the truncated and modified one, so reading empfuelno back
                ' may differ from what the caller assigned.
                _empfuelno = value
                PropertyHasChanged("empfuelno")
            End If
        End Set
    End Property
    Private _empfuelno As String

    '''<summary>
    '''EMPNO  INTEGER  NOT NULL
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property empno As Integer
        Get
            Return _empno
        End Get
        Set(ByVal value As Integer)
            Dim mustChange As Boolean = False
            value = PropertyModify("empno", value)
            ' Any Integer is accepted. The only filtering is whatever PropertyModify applies.
            If _empno <> value Then
                mustChange = True
            End If
            If mustChange Then
                _empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property
    Private _empno As Integer

    '''<summary>
    '''INSURANCEFUND  VARCHAR(60)
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property insurancefund As String
        Get
            Return _insurancefund
        End Get
        Set(ByVal value As String)
            Dim mustChange As Boolean = False
            ' The limit here is 60, so a 75-character value is reduced to its first 60 characters
            ' before the hook runs.
            If (Not value Is Nothing) AndAlso (value.Length > 60) Then
                value = value.Substring(0, 60)
                mustChange = True
            End If
            value = PropertyModify("insurancefund", value)
            If value Is Nothing Then
                If _insurancefund IsNot Nothing Then mustChange = True
            ElseIf Not value.Equals(_insurancefund) Then
                mustChange = True
            End If
            If mustChange Then
                _insurancefund = value
                PropertyHasChanged("insurancefund")
            End If
        End Set
    End Property
    Private _insurancefund As String

    '''<summary>
    '''INSURANCEREF  VARCHAR(60)
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property insuranceref As String
        Get
            Return _insuranceref
        End Get
        Set(ByVal value As String)
            Dim mustChange As Boolean = False
            ' Same 60-character cut as insurancefund, applied before PropertyModify, so the hook
            ' is never handed more than 60 characters.
            If (Not value Is Nothing) AndAlso (value.Length > 60) Then
                value = value.Substring(0, 60)
                mustChange = True
            End If
            value = PropertyModify("insuranceref", value)
            If value Is Nothing Then
                If _insuranceref IsNot Nothing Then mustChange = True
            ElseIf Not value.Equals(_insuranceref) Then
                mustChange = True
            End If
            If mustChange Then
                _insuranceref = value
                PropertyHasChanged("insuranceref")
            End If
        End Set
    End Property
    Private _insuranceref As String

    '''<summary>
    '''ISSUEDATE  DATE
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property issuedate As System.Nullable(Of Date)
        Get
            Return _issuedate
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim mustChange As Boolean = False
            ' Dates are stored as given. Nothing in this class compares issuedate with returndate
            ' or replacementdate.
            value = PropertyModify("issuedate", value)
            If Not value.HasValue Then
                If _issuedate.HasValue Then mustChange = True
            ElseIf Not value.Equals(_issuedate) Then
                mustChange = True
            End If
            If mustChange Then
                _issuedate = value
                PropertyHasChanged("issuedate")
            End If
        End Set
    End Property
    Private _issuedate As System.Nullable(Of Date)

    '''<summary>
    '''LEASEORPURCHASE  SMALLINT  NOT NULL
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property leaseorpurchase As Integer
        Get
            Return _leaseorpurchase
        End Get
        Set(ByVal value As Integer)
            Dim mustChange As Boolean = False
            ' The column note says SMALLINT, but the property is Integer and has no bounding step,
            ' unlike the decimal columns. A value such as 40000 reaches PropertyModify unchanged.
            value = PropertyModify("leaseorpurchase", value)
            If _leaseorpurchase <> value Then
                mustChange = True
            End If
            If mustChange Then
                _leaseorpurchase = value
                PropertyHasChanged("leaseorpurchase")
            End If
        End Set
    End Property
    Private _leaseorpurchase As Integer

    '''<summary>
    '''LEASEREF  VARCHAR(60)
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property leaseref As String
        Get
            Return _leaseref
        End Get
        Set(ByVal value As String)
            Dim mustChange As Boolean = False
            ' 60-character limit, with the same order of steps as the other strings: cut, then
            ' PropertyModify, then compare.
            If (Not value Is Nothing) AndAlso (value.Length > 60) Then
                value = value.Substring(0, 60)
                mustChange = True
            End If
            value = PropertyModify("leaseref", value)
            If value Is Nothing Then
                If _leaseref IsNot Nothing Then mustChange = True
            ElseIf Not value.Equals(_leaseref) Then
                mustChange = True
            End If
            If mustChange Then
                _leaseref = value
                PropertyHasChanged("leaseref")
            End If
        End Set
    End Property
    Private _leaseref As String

    '''<summary>
    '''MAINTNO  VARCHAR(40)
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property maintno As String
        Get
            Return _maintno
        End Get
        Set(ByVal value As String)
            Dim mustChange As Boolean = False
            ' 40-character limit, matching empfuelno.
            If (Not value Is Nothing) AndAlso (value.Length > 40) Then
                value = value.Substring(0, 40)
                mustChange = True
            End If
            value = PropertyModify("maintno", value)
            If value Is Nothing Then
                If _maintno IsNot Nothing Then mustChange = True
            ElseIf Not value.Equals(_maintno) Then
                mustChange = True
            End If
            If mustChange Then
                _maintno = value
                PropertyHasChanged("maintno")
            End If
        End Set
    End Property
    Private _maintno As String

    '''<summary>
    '''NOTA  VARCHAR(80)
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property nota As String
        Get
            Return _nota
        End Get
        Set(ByVal value As String)
            Dim mustChange As Boolean = False
            ' The widest text column at 80 characters. An 81-character note loses only its last
            ' character.
            If (Not value Is Nothing) AndAlso (value.Length > 80) Then
                value = value.Substring(0, 80)
                mustChange = True
            End If
            value = PropertyModify("nota", value)
            If value Is Nothing Then
                If _nota IsNot Nothing Then mustChange = True
            ElseIf Not value.Equals(_nota) Then
                mustChange = True
            End If
            If mustChange Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property
    Private _nota As String

    '''<summary>
    '''ODOMETERRETURN  DECIMAL(11,2)
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property odometerreturn As Decimal
        Get
            Return _odometerreturn
        End Get
        Set(ByVal value As Decimal)
            Dim mustChange As Boolean = False
            ' Values above the ceiling from MaxValuePrecisionScale(11, 2) are lowered to it, but
            ' only when no _ddx is attached or _ddx._loading is False. While _ddx is loading, an
            ' out-of-range value passes to PropertyModify as given.
            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then value = MaxValuePrecisionScale(11, 2)
            End If
            ' Matching floor from MinValuePrecisionScale(11, 2), with the same loading exception.
            ' The two checks are independent, so a value inside the range skips both.
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then value = MinValuePrecisionScale(11, 2)
            End If
            ' Clamping runs before PropertyModify, so the hook sees the bounded value, and its
            ' result is stored without a second range check.
            value = PropertyModify("odometerreturn", value)
            ' Decimal comparison is numeric, so 10.5 and 10.50 are equal and assigning one over
            ' the other raises nothing. Unlike string truncation, clamping does not by itself
            ' force a change.
            If _odometerreturn <> value Then
                mustChange = True
            End If
            If mustChange Then
                _odometerreturn = value
                PropertyHasChanged("odometerreturn")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Defaults to 0, which is also what both loaders store for DBNull.
    ''' </summary>
    Private _odometerreturn As Decimal

    '''<summary>
    '''ODOMETERSTART  DECIMAL(11,2)
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property odometerstart As Decimal
        Get
            Return _odometerstart
        End Get
        Set(ByVal value As Decimal)
            Dim mustChange As Boolean = False
            ' Same bounds and loading exception as odometerreturn. The setters never compare
            ' odometerstart with odometerreturn.
            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then value = MaxValuePrecisionScale(11, 2)
            End If
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then value = MinValuePrecisionScale(11, 2)
            End If
            value = PropertyModify("odometerstart", value)
            If _odometerstart <> value Then
                mustChange = True
            End If
            If mustChange Then
                _odometerstart = value
                PropertyHasChanged("odometerstart")
            End If
        End Set
    End Property
    Private _odometerstart As Decimal

    '''<summary>
    '''REGISTRATION  VARCHAR(30)
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property registration As String
        Get
            Return _registration
        End Get
        Set(ByVal value As String)
            Dim mustChange As Boolean = False
            ' 30-character limit: a 32-character registration keeps its first 30 characters.
            If (Not value Is Nothing) AndAlso (value.Length > 30) Then
                value = value.Substring(0, 30)
                mustChange = True
            End If
            value = PropertyModify("registration", value)
            If value Is Nothing Then
                If _registration IsNot Nothing Then mustChange = True
            ElseIf Not value.Equals(_registration) Then
                mustChange = True
            End If
            If mustChange Then
                _registration = value
                PropertyHasChanged("registration")
            End If
        End Set
    End Property
    Private _registration As String

    '''<summary>
    '''REPLACEMENTDATE  DATE
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property replacementdate As System.Nullable(Of Date)
        Get
            Return _replacementdate
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim mustChange As Boolean = False
            ' Same nullable-date rules as acquisitiondate: no bounding, and a change is detected
            ' on any difference in date or time.
            value = PropertyModify("replacementdate", value)
            If Not value.HasValue Then
                If _replacementdate.HasValue Then mustChange = True
            ElseIf Not value.Equals(_replacementdate) Then
                mustChange = True
            End If
            If mustChange Then
                _replacementdate = value
                PropertyHasChanged("replacementdate")
            End If
        End Set
    End Property
    Private _replacementdate As System.Nullable(Of Date)

    '''<summary>
    '''RESALEVAL  DECIMAL(11,2)
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property resaleval As Decimal
        Get
            Return _resaleval
        End Get
        Set(ByVal value As Decimal)
            Dim mustChange As Boolean = False
            ' Same clamp as the other DECIMAL(11, 2) columns. Negative input is limited only by
            ' MinValuePrecisionScale(11, 2); it is not forced to zero.
            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then value = MaxValuePrecisionScale(11, 2)
            End If
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then value = MinValuePrecisionScale(11, 2)
            End If
            value = PropertyModify("resaleval", value)
            If _resaleval <> value Then
                mustChange = True
            End If
            If mustChange Then
                _resaleval = value
                PropertyHasChanged("resaleval")
            End If
        End Set
    End Property
    Private _resaleval As Decimal

    '''<summary>
    '''RETURNDATE  DATE
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property returndate As System.Nullable(Of Date)
        Get
            Return _returndate
        End Get
        Set(ByVal value As System.Nullable(Of Date))
            Dim mustChange As Boolean = False
            ' Stored after PropertyModify with no check against issuedate, so a return date
            ' earlier than the issue date is kept as given.
            value = PropertyModify("returndate", value)
            If Not value.HasValue Then
                If _returndate.HasValue Then mustChange = True
            ElseIf Not value.Equals(_returndate) Then
                mustChange = True
            End If
            If mustChange Then
                _returndate = value
                PropertyHasChanged("returndate")
            End If
        End Set
    End Property
    Private _returndate As System.Nullable(Of Date)

    '''<summary>
    '''SERVERNO  INTEGER  NOT NULL
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property serverno As Integer
        Get
            Return _serverno
        End Get
        Set(ByVal value As Integer)
            Dim mustChange As Boolean = False
            ' The loaders map DBNull to 0, so after a load a NULL serverno cannot be told apart
            ' from a stored zero.
            value = PropertyModify("serverno", value)
            If _serverno <> value Then
                mustChange = True
            End If
            If mustChange Then
                _serverno = value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property
    Private _serverno As Integer

    '''<summary>
    '''USEREDIT  INTEGER  NOT NULL
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property useredit As Integer
        Get
            Return _useredit
        End Get
        Set(ByVal value As Integer)
            Dim mustChange As Boolean = False
            ' Changes only through this setter or a loader. Nothing in this class updates useredit
            ' together with editdate.
            value = PropertyModify("useredit", value)
            If _useredit <> value Then
                mustChange = True
            End If
            If mustChange Then
                _useredit = value
                PropertyHasChanged("useredit")
            End If
        End Set
    End Property
    Private _useredit As Integer

    '''<summary>
    '''VEHICLEGRADE  VARCHAR(30)
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property vehiclegrade As String
        Get
            Return _vehiclegrade
        End Get
        Set(ByVal value As String)
            Dim mustChange As Boolean = False
            ' 30-character limit, the same as registration and vehiclemake.
            If (Not value Is Nothing) AndAlso (value.Length > 30) Then
                value = value.Substring(0, 30)
                mustChange = True
            End If
            value = PropertyModify("vehiclegrade", value)
            If value Is Nothing Then
                If _vehiclegrade IsNot Nothing Then mustChange = True
            ElseIf Not value.Equals(_vehiclegrade) Then
                mustChange = True
            End If
            If mustChange Then
                _vehiclegrade = value
                PropertyHasChanged("vehiclegrade")
            End If
        End Set
    End Property
    Private _vehiclegrade As String

    '''<summary>
    '''VEHICLEMAKE  VARCHAR(30)
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property vehiclemake As String
        Get
            Return _vehiclemake
        End Get
        Set(ByVal value As String)
            Dim mustChange As Boolean = False
            ' 30-character limit. Because the comparison is case-sensitive, a change of letter
            ' case alone still raises PropertyHasChanged.
            If (Not value Is Nothing) AndAlso (value.Length > 30) Then
                value = value.Substring(0, 30)
                mustChange = True
            End If
            value = PropertyModify("vehiclemake", value)
            If value Is Nothing Then
                If _vehiclemake IsNot Nothing Then mustChange = True
            ElseIf Not value.Equals(_vehiclemake) Then
                mustChange = True
            End If
            If mustChange Then
                _vehiclemake = value
                PropertyHasChanged("vehiclemake")
            End If
        End Set
    End Property
    Private _vehiclemake As String

    '''<summary>
    '''VEHICLEMODEL  VARCHAR(60)
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property vehiclemodel As String
        Get
            Return _vehiclemodel
        End Get
        Set(ByVal value As String)
            Dim mustChange As Boolean = False
            ' 60-character limit, wider than vehiclemake's 30.
            If (Not value Is Nothing) AndAlso (value.Length > 60) Then
                value = value.Substring(0, 60)
                mustChange = True
            End If
            value = PropertyModify("vehiclemodel", value)
            If value Is Nothing Then
                If _vehiclemodel IsNot Nothing Then mustChange = True
            ElseIf Not value.Equals(_vehiclemodel) Then
                mustChange = True
            End If
            If mustChange Then
                _vehiclemodel = value
                PropertyHasChanged("vehiclemodel")
            End If
        End Set
    End Property
    Private _vehiclemodel As String

    '''<summary>
    '''VEHVALUE  DECIMAL(11,2)
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property vehvalue As Decimal
        Get
            Return _vehvalue
        End Get
        Set(ByVal value As Decimal)
            Dim mustChange As Boolean = False
            ' Same (11, 2) ceiling and floor as the other decimals, skipped while _ddx is loading.
            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then value = MaxValuePrecisionScale(11, 2)
            End If
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse (Not _ddx._loading) Then value = MinValuePrecisionScale(11, 2)
            End If
            value = PropertyModify("vehvalue", value)
            If _vehvalue <> value Then
                mustChange = True
            End If
            If mustChange Then
                _vehvalue = value
                PropertyHasChanged("vehvalue")
            End If
        End Set
    End Property
    Private _vehvalue As Decimal

    '''<summary>
    '''YEARMODEL  SMALLINT  NOT NULL
    '''</summary>
    <System.Runtime.Serialization.DataMember> _
    Public Overridable Property yearmodel As Integer
        Get
            Return _yearmodel
        End Get
        Set(ByVal value As Integer)
            Dim mustChange As Boolean = False
            ' SMALLINT column held as an Integer with no bounding, so any Integer year passes to
            ' PropertyModify as given.
            value = PropertyModify("yearmodel", value)
            If _yearmodel <> value Then
                mustChange = True
            End If
            If mustChange Then
                _yearmodel = value
                PropertyHasChanged("yearmodel")
            End If
        End Set
    End Property
    Private _yearmodel As Integer

#End Region

#Region " Dictionaries "
    ''' <summary>
    ''' Builds a fresh name-to-type map on every call, one entry per column, using the CLR type its
    ''' property exposes. Within this class it is called only by _SanitizeDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Capacity 26 equals the number of entries added below, so the dictionary never grows. Add
        ' throws ArgumentException on a duplicate name, which would surface on the first
        ' sanitizing call.
        Dim flds As New Dictionary(Of String, Type)(26)
        flds.Add("vehicleno", GetType(Integer))
        flds.Add("acquisitiondate", GetType(System.Nullable(Of Date)))
        flds.Add("branchno", GetType(Integer))
        flds.Add("editdate", GetType(System.Nullable(Of Date)))
        flds.Add("empfuelno", GetType(String))
        flds.Add("empno", GetType(Integer))
        flds.Add("insurancefund", GetType(String))
        flds.Add("insuranceref", GetType(String))
        flds.Add("issuedate", GetType(System.Nullable(Of Date)))
        flds.Add("leaseorpurchase", GetType(Integer))
        flds.Add("leaseref", GetType(String))
        flds.Add("maintno", GetType(String))
        flds.Add("nota", GetType(String))
        flds.Add("odometerreturn", GetType(Decimal))
        flds.Add("odometerstart", GetType(Decimal))
        flds.Add("registration", GetType(String))
        flds.Add("replacementdate", GetType(System.Nullable(Of Date)))
        flds.Add("resaleval", GetType(Decimal))
        flds.Add("returndate", GetType(System.Nullable(Of Date)))
        flds.Add("serverno", GetType(Integer))
        flds.Add("useredit", GetType(Integer))
        flds.Add("vehiclegrade", GetType(String))
        flds.Add("vehiclemake", GetType(String))
        flds.Add("vehiclemodel", GetType(String))
        flds.Add("vehvalue", GetType(Decimal))
        flds.Add("yearmodel", GetType(Integer))
        Return flds
    End Function

    ''' <summary>
    ''' Will remove any unknown key names from the dictionary
    ''' </summary>
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' Hands a newly built field map and the caller's dictionary to the base
        ' SanitizeDictionary, and returns its result as is.
        Return SanitizeDictionary(_Fields, dict)
    End Function

    ''' <summary>
    ''' Loads state from a name-to-value map by writing the backing fields directly. No
    ''' PropertyModify, truncation, clamping or PropertyHasChanged runs, so overlong strings and
    ''' out-of-range decimals are kept as supplied. A missing key leaves that field as it was,
    ''' DBNull clears it to 0 or Nothing, and any other value goes through CInt, CDec, CStr or
    ''' CType. These conversions throw InvalidCastException when a value cannot be converted.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' When sanitizing, dict is replaced by the result of _SanitizeDictionary before any key is
        ' read. With the default False, the caller's dictionary is used as is, and keys with no
        ' matching column are never looked up.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim hasValue As Boolean
        ' Value is reused for every lookup. TryGetValue overwrites it each time, and hasValue
        ' guards each branch, so a value left over from an earlier key is never applied.
        Dim Value As Object = Nothing
        hasValue = dict.TryGetValue("vehicleno", Value)
        If hasValue Then
            ' DBNull is matched by reference against the single DBNull.Value instance. A plain
            ' Nothing skips this branch but still yields 0 through CInt.
            If Value Is System.DBNull.Value Then
                _vehicleno = 0
            Else
                _vehicleno = CInt(Value)
            End If
        End If
        hasValue = dict.TryGetValue("acquisitiondate", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _acquisitiondate = Nothing
            Else
                ' CType to Nullable(Of Date) accepts a boxed Date or Nothing, so a Nothing entry
                ' clears the date just as DBNull does.
                _acquisitiondate = CType(Value, System.Nullable(Of Date))
            End If
        End If
        hasValue = dict.TryGetValue("branchno", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _branchno = 0
            Else
                _branchno = CInt(Value)
            End If
        End If
        hasValue = dict.TryGetValue("editdate", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _editdate = Nothing
            Else
                _editdate = CType(Value, System.Nullable(Of Date))
            End If
        End If
        hasValue = dict.TryGetValue("empfuelno", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _empfuelno = Nothing
            Else
                ' CStr keeps Nothing as Nothing and turns non-string values such as numbers into
                ' their text. The 40-character cut the setter applies is not made here.
                _empfuelno = CStr(Value)
            End If
        End If
        hasValue = dict.TryGetValue("empno", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _empno = 0
            Else
                _empno = CInt(Value)
            End If
        End If
        hasValue = dict.TryGetValue("insurancefund", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _insurancefund = Nothing
            Else
                _insurancefund = CStr(Value)
            End If
        End If
        hasValue = dict.TryGetValue("insuranceref", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _insuranceref = Nothing
            Else
                _insuranceref = CStr(Value)
            End If
        End If
        hasValue = dict.TryGetValue("issuedate", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _issuedate = Nothing
            Else
                _issuedate = CType(Value, System.Nullable(Of Date))
            End If
        End If
        hasValue = dict.TryGetValue("leaseorpurchase", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _leaseorpurchase = 0
            Else
                ' CInt on a Double or Decimal rounds .5 to even, so 2.5 becomes 2 and 3.5 becomes
                ' 4.
                _leaseorpurchase = CInt(Value)
            End If
        End If
        hasValue = dict.TryGetValue("leaseref", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _leaseref = Nothing
            Else
                _leaseref = CStr(Value)
            End If
        End If
        hasValue = dict.TryGetValue("maintno", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _maintno = Nothing
            Else
                _maintno = CStr(Value)
            End If
        End If
        hasValue = dict.TryGetValue("nota", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _nota = Nothing
            Else
                _nota = CStr(Value)
            End If
        End If
        hasValue = dict.TryGetValue("odometerreturn", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _odometerreturn = 0
            Else
                ' CDec accepts any numeric type. Unlike the setter and _FromSQLReader, no
                ' MaxValuePrecisionScale bound is applied here.
                _odometerreturn = CDec(Value)
            End If
        End If
        hasValue = dict.TryGetValue("odometerstart", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _odometerstart = 0
            Else
                _odometerstart = CDec(Value)
            End If
        End If
        hasValue = dict.TryGetValue("registration", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _registration = Nothing
            Else
                _registration = CStr(Value)
            End If
        End If
        hasValue = dict.TryGetValue("replacementdate", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _replacementdate = Nothing
            Else
                _replacementdate = CType(Value, System.Nullable(Of Date))
            End If
        End If
        hasValue = dict.TryGetValue("resaleval", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _resaleval = 0
            Else
                _resaleval = CDec(Value)
            End If
        End If
        hasValue = dict.TryGetValue("returndate", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _returndate = Nothing
            Else
                _returndate = CType(Value, System.Nullable(Of Date))
            End If
        End If
        hasValue = dict.TryGetValue("serverno", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _serverno = 0
            Else
                _serverno = CInt(Value)
            End If
        End If
        hasValue = dict.TryGetValue("useredit", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _useredit = 0
            Else
                _useredit = CInt(Value)
            End If
        End If
        hasValue = dict.TryGetValue("vehiclegrade", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _vehiclegrade = Nothing
            Else
                _vehiclegrade = CStr(Value)
            End If
        End If
        hasValue = dict.TryGetValue("vehiclemake", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _vehiclemake = Nothing
            Else
                _vehiclemake = CStr(Value)
            End If
        End If
        hasValue = dict.TryGetValue("vehiclemodel", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _vehiclemodel = Nothing
            Else
                _vehiclemodel = CStr(Value)
            End If
        End If
        hasValue = dict.TryGetValue("vehvalue", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _vehvalue = 0
            Else
                _vehvalue = CDec(Value)
            End If
        End If
        hasValue = dict.TryGetValue("yearmodel", Value)
        If hasValue Then
            If Value Is System.DBNull.Value Then
                _yearmodel = 0
            Else
                ' Last column read. The method returns without raising PropertyHasChanged for any
                ' field it wrote.
                _yearmodel = CInt(Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exports every backing field under its column name, in the same order as _Fields. The 26
    ''' entries match the preset capacity.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(26)
        dict.Add("vehicleno", _vehicleno)
        ' A Nullable(Of Date) with no value boxes to Nothing, not DBNull. Empty dates therefore
        ' come out as Nothing, and _FromDictionary turns them back into Nothing.
        dict.Add("acquisitiondate", _acquisitiondate)
        dict.Add("branchno", _branchno)
        dict.Add("editdate", _editdate)
        ' Strings are exported as stored, including Nothing. Integer and decimal fields box their
        ' current value, so 0 appears where a load saw DBNull.
        dict.Add("empfuelno", _empfuelno)
        dict.Add("empno", _empno)
        dict.Add("insurancefund", _insurancefund)
        dict.Add("insuranceref", _insuranceref)
        dict.Add("issuedate", _issuedate)
        dict.Add("leaseorpurchase", _leaseorpurchase)
        dict.Add("leaseref", _leaseref)
        dict.Add("maintno", _maintno)
        dict.Add("nota", _nota)
        dict.Add("odometerreturn", _odometerreturn)
        dict.Add("odometerstart", _odometerstart)
        dict.Add("registration", _registration)
        dict.Add("replacementdate", _replacementdate)
        dict.Add("resaleval", _resaleval)
        dict.Add("returndate", _returndate)
        dict.Add("serverno", _serverno)
        dict.Add("useredit", _useredit)
        dict.Add("vehiclegrade", _vehiclegrade)
        dict.Add("vehiclemake", _vehiclemake)
        dict.Add("vehiclemodel", _vehiclemodel)
        dict.Add("vehvalue", _vehvalue)
        dict.Add("yearmodel", _yearmodel)
        ' A new dictionary is built on each call, so changing it does not affect this instance.
        Return dict
    End Function
#End Region

#Region " SQL Functions "
    ''' <summary>
    ''' Fills fields from the reader's current row. colidx maps a column name to its ordinal; a
    ''' column absent from colidx is skipped and its field left as it was. Fields are written
    ''' directly, so no hook or notification runs.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        ' ord is reused: TryGetValue sets it before each read, and the read happens only when the
        ' lookup succeeds.
        Dim ord As Integer = 0
        If colidx.TryGetValue("vehicleno", ord) Then
            ' IsDBNull is tested first, so a NULL column becomes 0 instead of reaching GetInt32.
            If reader.IsDBNull(ord) Then
                _vehicleno = 0
            Else
                _vehicleno = reader.GetInt32(ord)
            End If
        End If
        If colidx.TryGetValue("acquisitiondate", ord) Then
            If reader.IsDBNull(ord) Then
                _acquisitiondate = Nothing
            Else
                ' The GetDateTime result is wrapped into the Nullable field exactly as the reader
                ' returns it.
                _acquisitiondate = reader.GetDateTime(ord)
            End If
        End If
        If colidx.TryGetValue("branchno", ord) Then
            If reader.IsDBNull(ord) Then
                _branchno = 0
            Else
                _branchno = reader.GetInt32(ord)
            End If
        End If
        If colidx.TryGetValue("editdate", ord) Then
            If reader.IsDBNull(ord) Then
                _editdate = Nothing
            Else
                _editdate = reader.GetDateTime(ord)
            End If
        End If
        If colidx.TryGetValue("empfuelno", ord) Then
            If reader.IsDBNull(ord) Then
                _empfuelno = Nothing
            Else
                ' Text from GetString is not cut to the 40-character limit the setter enforces.
                _empfuelno = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("empno", ord) Then
            If reader.IsDBNull(ord) Then
                _empno = 0
            Else
                _empno = reader.GetInt32(ord)
            End If
        End If
        If colidx.TryGetValue("insurancefund", ord) Then
            If reader.IsDBNull(ord) Then
                _insurancefund = Nothing
            Else
                _insurancefund = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("insuranceref", ord) Then
            If reader.IsDBNull(ord) Then
                _insuranceref = Nothing
            Else
                _insuranceref = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("issuedate", ord) Then
            If reader.IsDBNull(ord) Then
                _issuedate = Nothing
            Else
                _issuedate = reader.GetDateTime(ord)
            End If
        End If
        If colidx.TryGetValue("leaseorpurchase", ord) Then
            If reader.IsDBNull(ord) Then
                _leaseorpurchase = 0
            Else
                _leaseorpurchase = reader.GetInt32(ord)
            End If
        End If
        If colidx.TryGetValue("leaseref", ord) Then
            If reader.IsDBNull(ord) Then
                _leaseref = Nothing
            Else
                _leaseref = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("maintno", ord) Then
            If reader.IsDBNull(ord) Then
                _maintno = Nothing
            Else
                _maintno = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("nota", ord) Then
            If reader.IsDBNull(ord) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("odometerreturn", ord) Then
            If reader.IsDBNull(ord) Then
                _odometerreturn = 0
            Else
                ' Math.Min caps only the top end. A value above MaxValuePrecisionScale(11, 2) is
                ' lowered to it, but a value below MinValuePrecisionScale(11, 2) is kept, whereas
                ' the setter bounds both ends. For example, if the reader returns the ceiling plus
                ' 1, the field holds the ceiling.
                _odometerreturn = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(11, 2))
            End If
        End If
        If colidx.TryGetValue("odometerstart", ord) Then
            If reader.IsDBNull(ord) Then
                _odometerstart = 0
            Else
                _odometerstart = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(11, 2))
            End If
        End If
        If colidx.TryGetValue("registration", ord) Then
            If reader.IsDBNull(ord) Then
                _registration = Nothing
            Else
                _registration = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("replacementdate", ord) Then
            If reader.IsDBNull(ord) Then
                _replacementdate = Nothing
            Else
                _replacementdate = reader.GetDateTime(ord)
            End If
        End If
        If colidx.TryGetValue("resaleval", ord) Then
            If reader.IsDBNull(ord) Then
                _resaleval = 0
            Else
                ' Same top-only cap as odometerreturn, so a large negative resale value is stored
                ' as read.
                _resaleval = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(11, 2))
            End If
        End If
        If colidx.TryGetValue("returndate", ord) Then
            If reader.IsDBNull(ord) Then
                _returndate = Nothing
            Else
                _returndate = reader.GetDateTime(ord)
            End If
        End If
        If colidx.TryGetValue("serverno", ord) Then
            If reader.IsDBNull(ord) Then
                _serverno = 0
            Else
                _serverno = reader.GetInt32(ord)
            End If
        End If
        If colidx.TryGetValue("useredit", ord) Then
            If reader.IsDBNull(ord) Then
                _useredit = 0
            Else
                _useredit = reader.GetInt32(ord)
            End If
        End If
        If colidx.TryGetValue("vehiclegrade", ord) Then
            If reader.IsDBNull(ord) Then
                _vehiclegrade = Nothing
            Else
                _vehiclegrade = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("vehiclemake", ord) Then
            If reader.IsDBNull(ord) Then
                _vehiclemake = Nothing
            Else
                _vehiclemake = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("vehiclemodel", ord) Then
            If reader.IsDBNull(ord) Then
                _vehiclemodel = Nothing
            Else
                _vehiclemodel = reader.GetString(ord)
            End If
        End If
        If colidx.TryGetValue("vehvalue", ord) Then
            If reader.IsDBNull(ord) Then
                _vehvalue = 0
            Else
                ' Same top-only cap as the other decimals.
                _vehvalue = Math.Min(reader.GetDecimal(ord), MaxValuePrecisionScale(11, 2))
            End If
        End If
        If colidx.TryGetValue("yearmodel", ord) Then
            If reader.IsDBNull(ord) Then
                _yearmodel = 0
            Else
                ' Last column. The reader's position is never moved here, so the caller calls Read
                ' and then calls this once per row.
                _yearmodel = reader.GetInt32(ord)
            End If
        End If
    End Sub
#End Region

End Class
End Namespace
