' Defines five serializable record classes over DDbase, one per table (DBPAYMENTTERMS,
' DBPAYMETHOD, DBQUALIFY, DBRACE, DBROUTE), each with one integer key column and a few typed
' columns. Values reach the private backing fields by three paths. The public setters truncate
' strings or clamp decimals, pass the value through PropertyModify, and call PropertyHasChanged
' only on a real change. _FromDictionary and _FromSQLReader write the fields directly with no
' notification. _ToDictionary reads the fields back out under the column names that _Fields lists,
' and the classes share no state with each other.
Imports System.Runtime.Serialization

Namespace DD.Customer
''' <summary>
''' Record for DBPAYMENTTERMS keyed by paymenttermsno. Under DataContract only the DataMember
''' properties are serialized, so the IgnoreDataMember overrides and paymenttermsno_NiceID stay out
''' of the contract.
''' </summary>
<Serializable>
<DataContract()>
Public Class Dbpaymentterms
    Inherits DDbase
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            ' Fixed table name handed to DDbase through the overridden __table; the column names
            ' used throughout the class are lower case.
            Return "DBPAYMENTTERMS"
        End Get
    End Property
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            ' Generic key access maps onto paymenttermsno, so reading __primarykey boxes the
            ' current Integer.
            Return paymenttermsno
        End Get
        Set(value As Object)
            ' Goes through the typed property, so the Object is converted to Integer (throwing if
            ' it cannot be), and PropertyModify and PropertyHasChanged run as for any other
            ' assignment.
            paymenttermsno = value
        End Set
    End Property
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' Names the column behind __primarykey; this string and the property that __primarykey
            ' reads change together.
            Return "paymenttermsno"
        End Get
    End Property
    ' //DD declaration template

    Public ReadOnly Property paymenttermsno_NiceID() As String
        Get
            ' Key rendered as text; an unset key gives "0" because an Integer defaults to zero.
            Return paymenttermsno.ToString()
        End Get
    End Property
    <DataMember()>
    Public Overridable Property paymenttermsno() As Integer
        Get
            Return _paymenttermsno
        End Get
        Set(value As Integer)
            Dim bStr As Boolean = False

            ' The base class may replace the incoming value; comparison and storage both use
            ' whatever PropertyModify returns.
            value = PropertyModify("paymenttermsno", value)
            ' Only a differing value is stored, so assigning the current key again raises no
            ' PropertyHasChanged.
            If _paymenttermsno <> value Then
                bStr = True
            End If
            If bStr Then
                _paymenttermsno = value
                PropertyHasChanged("paymenttermsno")
            End If
        End Set
    End Property
    Private _paymenttermsno As Integer 'type: 4 length: 4 Full datatype integer  - description:

    <DataMember()>
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim bStr As Boolean = False
            ' Strings longer than 255 characters are cut to the first 255; for example, a
            ' 300-character value keeps characters 0 to 254. Nothing passes through untouched.
            If value IsNot Nothing Then
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    ' Setting bStr here makes a truncated input always count as a change, even
                    ' when the stored text already equals the cut-down value.
                    bStr = True
                End If
            End If

            ' Runs after truncation, so PropertyModify sees at most 255 characters from the
            ' caller; what it returns is not checked against the limit again.
            value = PropertyModify("description", value)
            ' Null-aware comparison: Nothing against stored text is a change, and Nothing against
            ' Nothing is not. The Else branch uses String.Equals, which is ordinal and
            ' case-sensitive.
            If value Is Nothing Then
                If _description IsNot Nothing Then
                    bStr = True
                End If
            Else
                If Not value.Equals(_description) Then
                    bStr = True
                End If
            End If
            If bStr Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private _description As String 'type: 253 length: 1020 Full datatype string  - description:

    <DataMember()>
    Public Overridable Property earlypayment_discount_perc() As Decimal
        Get
            Return _earlypayment_discount_perc
        End Get
        Set(value As Decimal)
            Dim bStr As Boolean = False
            ' Values above the decimal(7,2) bound from MaxValuePrecisionScale are clamped to it.
            ' The exception is when an attached _ddx reports _loading; then the raw value passes
            ' on to PropertyModify.
            If value > MaxValuePrecisionScale(7, 2) Then
                If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
                    value = MaxValuePrecisionScale(7, 2)
                End If
            End If
            ' Same rule for the lower bound; with no _ddx attached, clamping always applies.
            If value < MinValuePrecisionScale(7, 2) Then
                If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
                    value = MinValuePrecisionScale(7, 2)
                End If
            End If

            ' Clamping happens before PropertyModify, whose result is stored without a second
            ' range check.
            value = PropertyModify("earlypayment_discount_perc", value)
            If _earlypayment_discount_perc <> value Then
                bStr = True
            End If
            If bStr Then
                _earlypayment_discount_perc = value
                PropertyHasChanged("earlypayment_discount_perc")
            End If
        End Set
    End Property
    Private _earlypayment_discount_perc As Decimal 'type: 246 length: 10 Full datatype decimal  - description:

    <DataMember()>
    Public Overridable Property name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            Dim bStr As Boolean = False
            If value IsNot Nothing Then
                If value.Length > 255 Then
                    ' Same 255-character cut and always-changed rule as description.
                    value = value.Substring(0, 255)
                    bStr = True
                End If
            End If

            value = PropertyModify("name", value)
            If value Is Nothing Then
                If _name IsNot Nothing Then
                    bStr = True
                End If
            Else
                If Not value.Equals(_name) Then
                    bStr = True
                End If
            End If
            If bStr Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property
    Private _name As String 'type: 253 length: 1020 Full datatype string  - description:

    <DataMember()>
    Public Overridable Property paidwithindays() As Decimal
        Get
            Return _paidwithindays
        End Get
        Set(value As Decimal)
            Dim bStr As Boolean = False
            ' Clamped to the same decimal(7,2) range as earlypayment_discount_perc, with the same
            ' _loading exception.
            If value > MaxValuePrecisionScale(7, 2) Then
                If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
                    value = MaxValuePrecisionScale(7, 2)
                End If
            End If
            If value < MinValuePrecisionScale(7, 2) Then
                If Me._ddx Is Nothing OrElse Not Me._ddx._loading Then
                    value = MinValuePrecisionScale(7, 2)
                End If
            End If

            value = PropertyModify("paidwithindays", value)
            If _paidwithindays <> value Then
                bStr = True
            End If
            If bStr Then
                _paidwithindays = value
                PropertyHasChanged("paidwithindays")
            End If
        End Set
    End Property
    Private _paidwithindays As Decimal 'type: 246 length: 10 Full datatype decimal  - description:

    <DataMember()>
    Public Overridable Property terms() As Integer
        Get
            Return _terms
        End Get
        Set(value As Integer)
            Dim bStr As Boolean = False

            ' No range check is applied before PropertyModify, so any Integer is accepted here.
            value = PropertyModify("terms", value)
            If _terms <> value Then
                bStr = True
            End If
            If bStr Then
                _terms = value
                PropertyHasChanged("terms")
            End If
        End Set
    End Property
    Private _terms As Integer 'type: 3 length: 1 Full datatype tinyint  - description:

    ''' <summary>
    ''' Builds a fresh column-name-to-type map on each call, listing the six columns in the same
    ''' order and under the same keys as _ToDictionary. Adding a column means updating this map,
    ''' both load methods and _ToDictionary together.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim lDict As New Dictionary(Of String, Type)(6)
        lDict.Add("paymenttermsno", GetType(Integer))
        lDict.Add("description", GetType(String))
        lDict.Add("earlypayment_discount_perc", GetType(Decimal))
        lDict.Add("name", GetType(String))
        lDict.Add("paidwithindays", GetType(Decimal))
        lDict.Add("terms", GetType(Integer))
        Return lDict
    End Function

    ''' <summary>
    ''' Shared and Shadows, so it hides the base member of the same name and is reached through this
    ''' class. It hands this class's _Fields map and the input to DDbase.SanitizeDictionary and
    ''' returns that result.
    ''' </summary>
    Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Loads state straight into the backing fields and bypasses the setters, so no truncation,
    ''' clamping, PropertyModify or PropertyHasChanged runs. A key missing from dict leaves that
    ''' field as it was, and DBNull clears it.
    ''' </summary>
    Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If (sanitize = True) Then
            ' With sanitize True, dict is replaced by what _SanitizeDictionary returns before any
            ' field is read.
            dict = _SanitizeDictionary(dict)
        End If
        Dim obj As Object = Nothing

        If dict.TryGetValue("paymenttermsno", obj) Then
            If obj Is DBNull.Value Then
                ' DBNull becomes Nothing, which is 0 for this Integer field, so afterwards a null
                ' key cannot be told apart from key 0.
                _paymenttermsno = Nothing
            Else
                ' Implicit conversion from Object. A value that cannot convert to Integer throws,
                ' and any fields already assigned earlier in this method keep their new values.
                _paymenttermsno = obj
            End If
        End If

        If dict.TryGetValue("description", obj) Then
            If obj Is DBNull.Value Then
                _description = Nothing
            Else
                ' A non-String value is converted with String conversion rules; no 255-character
                ' cut is applied on this path.
                _description = obj
            End If
        End If

        If dict.TryGetValue("earlypayment_discount_perc", obj) Then
            If obj Is DBNull.Value Then
                _earlypayment_discount_perc = Nothing
            Else
                ' Stored as-is, so an out-of-range decimal is not clamped on this path.
                _earlypayment_discount_perc = obj
            End If
        End If

        If dict.TryGetValue("name", obj) Then
            If obj Is DBNull.Value Then
                _name = Nothing
            Else
                _name = obj
            End If
        End If

        If dict.TryGetValue("paidwithindays", obj) Then
            If obj Is DBNull.Value Then
                _paidwithindays = Nothing
            Else
                _paidwithindays = obj
            End If
        End If

        If dict.TryGetValue("terms", obj) Then
            If obj Is DBNull.Value Then
                ' Nothing assigned to an Integer field stores 0.
                _terms = Nothing
            Else
                _terms = obj
            End If
        End If

    End Sub
    ''' <summary>
    ''' Snapshot of the current backing fields keyed by column name. Unset strings are added as
    ''' Nothing rather than DBNull.Value, and passing the result back into _FromDictionary restores
    ''' the same values.
    ''' </summary>
    Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict = New Dictionary(Of String, Object)(6)
        dict.Add("paymenttermsno", _paymenttermsno) ' type: int(11) length:4
        dict.Add("description", _description) ' type: varchar(255) length:255
        dict.Add("earlypayment_discount_perc", _earlypayment_discount_perc) ' type: decimal(7,2) length:7.2
        dict.Add("name", _name) ' type: varchar(255) length:255
        dict.Add("paidwithindays", _paidwithindays) ' type: decimal(7,2) length:7.2
        dict.Add("terms", _terms) ' type: tinyint(3) length:1
        Return dict
    End Function
    ''' <summary>
    ''' Reads one row from an open reader. colidx maps column names to ordinals, so a column absent
    ''' from the query leaves its field unchanged. Every write bypasses the setters.
    ''' </summary>
    Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim ci As Integer = 0
        If colidx.TryGetValue("paymenttermsno", ci) Then ' type: int(11) length:4
            ' A NULL key column is stored as 0.
            If reader.IsDBNull(ci) Then
                _paymenttermsno = Nothing
            Else
                _paymenttermsno = reader.GetInt32(ci) 'default is "0"
            End If
        End If
        If colidx.TryGetValue("description", ci) Then ' type: varchar(255) length:255
            If reader.IsDBNull(ci) Then
                _description = Nothing
            Else
                _description = reader.GetString(ci)
            End If
        End If
        If colidx.TryGetValue("earlypayment_discount_perc", ci) Then ' type: decimal(7,2) length:7.2
            If reader.IsDBNull(ci) Then
                _earlypayment_discount_perc = Nothing
            Else
                ' Only the upper bound is applied here, via Math.Min. A value below
                ' MinValuePrecisionScale(7, 2) is kept, and the _loading flag is not consulted.
                _earlypayment_discount_perc = Math.Min(reader.GetDecimal(ci), MaxValuePrecisionScale(7, 2)) 'default is "0.0"
            End If
        End If
        If colidx.TryGetValue("name", ci) Then ' type: varchar(255) length:255
            If reader.IsDBNull(ci) Then
                _name = Nothing
            Else
                _name = reader.GetString(ci)
            End If
        End If
        If colidx.TryGetValue("paidwithindays", ci) Then ' type: decimal(7,2) length:7.2
            If reader.IsDBNull(ci) Then
                _paidwithindays = Nothing
            Else
                ' Same one-sided cap as earlypayment_discount_perc.
                _paidwithindays = Math.Min(reader.GetDecimal(ci), MaxValuePrecisionScale(7, 2)) 'default is "0.0"
            End If
        End If
        If colidx.TryGetValue("terms", ci) Then ' type: tinyint(3) length:1
            If reader.IsDBNull(ci) Then
                _terms = Nothing
            Else
                _terms = reader.GetInt32(ci) 'default is "0"
            End If
        End If


    End Sub

    ' //DD declaration template
End Class
''' <summary>
''' Record for DBPAYMETHOD keyed by paymethodno, with two text columns; its setters and load methods
''' follow the same pattern as Dbpaymentterms.
''' </summary>
<Serializable>
<DataContract()>
Public Class Dbpaymethod
    Inherits DDbase
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "DBPAYMETHOD"
        End Get
    End Property
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return paymethodno
        End Get
        Set(value As Object)
            ' Assigning __primarykey converts the Object to Integer through paymethodno and raises
            ' change notification, just like a direct assignment.
            paymethodno = value
        End Set
    End Property
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "paymethodno"
        End Get
    End Property
    ' //DD declaration template

    Public ReadOnly Property paymethodno_NiceID() As String
        Get
            Return paymethodno.ToString()
        End Get
    End Property
    <DataMember()>
    Public Overridable Property paymethodno() As Integer
        Get
            Return _paymethodno
        End Get
        Set(value As Integer)
            Dim bStr As Boolean = False

            ' PropertyModify's result, not the caller's value, is what gets compared and stored.
            value = PropertyModify("paymethodno", value)
            If _paymethodno <> value Then
                bStr = True
            End If
            If bStr Then
                _paymethodno = value
                PropertyHasChanged("paymethodno")
            End If
        End Set
    End Property
    Private _paymethodno As Integer 'type: 4 length: 4 Full datatype integer  - indicator that this field is a (part of the) primary key for this record

    <DataMember()>
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim bStr As Boolean = False
            If value IsNot Nothing Then
                ' 255-character limit; for example, a 260-character description keeps the first
                ' 255 and is always reported as changed.
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    bStr = True
                End If
            End If

            value = PropertyModify("description", value)
            If value Is Nothing Then
                If _description IsNot Nothing Then
                    bStr = True
                End If
            Else
                If Not value.Equals(_description) Then
                    bStr = True
                End If
            End If
            If bStr Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private _description As String 'type: 253 length: 1020 Full datatype string

    <DataMember()>
    Public Overridable Property pay_method() As String
        Get
            Return _pay_method
        End Get
        Set(value As String)
            Dim bStr As Boolean = False
            If value IsNot Nothing Then
                ' pay_method has a shorter limit of 100 characters; a 120-character value keeps
                ' the first 100.
                If value.Length > 100 Then
                    value = value.Substring(0, 100)
                    bStr = True
                End If
            End If

            ' Runs after the cut, so PropertyModify never sees more than 100 characters from the
            ' caller.
            value = PropertyModify("pay_method", value)
            If value Is Nothing Then
                If _pay_method IsNot Nothing Then
                    bStr = True
                End If
            Else
                If Not value.Equals(_pay_method) Then
                    bStr = True
                End If
            End If
            If bStr Then
                _pay_method = value
                PropertyHasChanged("pay_method")
            End If
        End Set
    End Property
    Private _pay_method As String 'type: 253 length: 400 Full datatype string

    ''' <summary>
    ''' Three entries, matching the three keys that _FromDictionary reads and _ToDictionary writes.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim lDict As New Dictionary(Of String, Type)(3)
        lDict.Add("paymethodno", GetType(Integer))
        lDict.Add("description", GetType(String))
        lDict.Add("pay_method", GetType(String))
        Return lDict
    End Function

    Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Direct field load as in Dbpaymentterms: absent keys keep their old values, DBNull clears a
    ''' field, and no setter logic or change notification runs.
    ''' </summary>
    Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If (sanitize = True) Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim obj As Object = Nothing

        If dict.TryGetValue("paymethodno", obj) Then
            If obj Is DBNull.Value Then
                _paymethodno = Nothing
            Else
                ' DBNull gives 0 here. A value that cannot convert throws before description or
                ' pay_method is read.
                _paymethodno = obj
            End If
        End If

        If dict.TryGetValue("description", obj) Then
            If obj Is DBNull.Value Then
                _description = Nothing
            Else
                _description = obj
            End If
        End If

        If dict.TryGetValue("pay_method", obj) Then
            If obj Is DBNull.Value Then
                _pay_method = Nothing
            Else
                ' Not cut to 100 characters on this path.
                _pay_method = obj
            End If
        End If

    End Sub
    ''' <summary>
    ''' Emits the three fields under their column names, with strings as Nothing when unset.
    ''' </summary>
    Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict = New Dictionary(Of String, Object)(3)
        dict.Add("paymethodno", _paymethodno) ' type: int(11) length:4
        dict.Add("description", _description) ' type: varchar(255) length:255
        dict.Add("pay_method", _pay_method) ' type: varchar(100) length:100
        Return dict
    End Function
    ''' <summary>
    ''' Columns missing from colidx are skipped; text columns that are present but NULL become
    ''' Nothing.
    ''' </summary>
    Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim ci As Integer = 0
        If colidx.TryGetValue("paymethodno", ci) Then ' type: int(11) length:4
            If reader.IsDBNull(ci) Then
                _paymethodno = Nothing
            Else
                _paymethodno = reader.GetInt32(ci) 'default is "0"
            End If
        End If
        If colidx.TryGetValue("description", ci) Then ' type: varchar(255) length:255
            If reader.IsDBNull(ci) Then
                _description = Nothing
            Else
                _description = reader.GetString(ci)
            End If
        End If
        If colidx.TryGetValue("pay_method", ci) Then ' type: varchar(100) length:100
            If reader.IsDBNull(ci) Then
                _pay_method = Nothing
            Else
                _pay_method = reader.GetString(ci)
            End If
        End If


    End Sub

    ' //DD declaration template
End Class
''' <summary>
''' Record for DBQUALIFY keyed by qualifyno, with a 200-character description and two integer
''' columns, getal and points, that have no range check.
''' </summary>
<Serializable>
<DataContract()>
Public Class Dbqualify
    Inherits DDbase
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "DBQUALIFY"
        End Get
    End Property
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return qualifyno
        End Get
        Set(value As Object)
            ' The generic key routes through qualifyno and its setter, including PropertyModify.
            qualifyno = value
        End Set
    End Property
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "qualifyno"
        End Get
    End Property
    ' //DD declaration template

    Public ReadOnly Property qualifyno_NiceID() As String
        Get
            Return qualifyno.ToString()
        End Get
    End Property
    <DataMember()>
    Public Overridable Property qualifyno() As Integer
        Get
            Return _qualifyno
        End Get
        Set(value As Integer)
            Dim bStr As Boolean = False

            value = PropertyModify("qualifyno", value)
            ' Equal values are dropped silently; only a differing result from PropertyModify is
            ' stored and announced.
            If _qualifyno <> value Then
                bStr = True
            End If
            If bStr Then
                _qualifyno = value
                PropertyHasChanged("qualifyno")
            End If
        End Set
    End Property
    Private _qualifyno As Integer 'type: 4 length: 4 Full datatype integer  - this is a 1 to 1 match off? with swiss qualifydetails, do not forget to change the index there when using

    <DataMember()>
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim bStr As Boolean = False
            If value IsNot Nothing Then
                ' The limit here is 200 characters, not 255; a 250-character value keeps the first
                ' 200 and counts as changed.
                If value.Length > 200 Then
                    value = value.Substring(0, 200)
                    bStr = True
                End If
            End If

            value = PropertyModify("description", value)
            If value Is Nothing Then
                If _description IsNot Nothing Then
                    bStr = True
                End If
            Else
                ' Ordinal, case-sensitive comparison, so changing only the letter case is still a
                ' change.
                If Not value.Equals(_description) Then
                    bStr = True
                End If
            End If
            If bStr Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private _description As String 'type: 253 length: 800 Full datatype string

    <DataMember()>
    Public Overridable Property getal() As Integer
        Get
            Return _getal
        End Get
        Set(value As Integer)
            Dim bStr As Boolean = False

            ' Any Integer is passed to PropertyModify; no bound is applied for getal.
            value = PropertyModify("getal", value)
            If _getal <> value Then
                bStr = True
            End If
            If bStr Then
                _getal = value
                PropertyHasChanged("getal")
            End If
        End Set
    End Property
    Private _getal As Integer 'type: 3 length: 2 Full datatype int

    <DataMember()>
    Public Overridable Property points() As Integer
        Get
            Return _points
        End Get
        Set(value As Integer)
            Dim bStr As Boolean = False

            ' Same as getal: no range check, and the value is stored and announced only on a real
            ' change.
            value = PropertyModify("points", value)
            If _points <> value Then
                bStr = True
            End If
            If bStr Then
                _points = value
                PropertyHasChanged("points")
            End If
        End Set
    End Property
    Private _points As Integer 'type: 3 length: 2 Full datatype int

    ''' <summary>
    ''' Four entries, in the same order as the other field-handling methods use.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim lDict As New Dictionary(Of String, Type)(4)
        lDict.Add("qualifyno", GetType(Integer))
        lDict.Add("description", GetType(String))
        lDict.Add("getal", GetType(Integer))
        lDict.Add("points", GetType(Integer))
        Return lDict
    End Function

    Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Direct load into the fields. Because the setters are bypassed, a description longer than 200
    ''' characters is kept whole.
    ''' </summary>
    Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If (sanitize = True) Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim obj As Object = Nothing

        If dict.TryGetValue("qualifyno", obj) Then
            If obj Is DBNull.Value Then
                _qualifyno = Nothing
            Else
                _qualifyno = obj
            End If
        End If

        If dict.TryGetValue("description", obj) Then
            If obj Is DBNull.Value Then
                _description = Nothing
            Else
                _description = obj
            End If
        End If

        If dict.TryGetValue("getal", obj) Then
            If obj Is DBNull.Value Then
                _getal = Nothing
            Else
                ' Implicit Object-to-Integer conversion: a string such as "12" converts to 12,
                ' while a non-numeric string throws.
                _getal = obj
            End If
        End If

        If dict.TryGetValue("points", obj) Then
            If obj Is DBNull.Value Then
                _points = Nothing
            Else
                _points = obj
            End If
        End If

    End Sub
    ''' <summary>
    ''' Keys match _Fields; the values are the raw backing fields.
    ''' </summary>
    Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict = New Dictionary(Of String, Object)(4)
        dict.Add("qualifyno", _qualifyno) ' type: int(11) length:4
        dict.Add("description", _description) ' type: varchar(200) length:200
        dict.Add("getal", _getal) ' type: int(2) length:2
        dict.Add("points", _points) ' type: int(2) length:2
        Return dict
    End Function
    ''' <summary>
    ''' Reads by ordinal through colidx; a NULL in getal or points becomes 0, the same as a stored
    ''' zero.
    ''' </summary>
    Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim ci As Integer = 0
        If colidx.TryGetValue("qualifyno", ci) Then ' type: int(11) length:4
            If reader.IsDBNull(ci) Then
                _qualifyno = Nothing
            Else
                _qualifyno = reader.GetInt32(ci) 'default is "0"
            End If
        End If
        If colidx.TryGetValue("description", ci) Then ' type: varchar(200) length:200
            If reader.IsDBNull(ci) Then
                _description = Nothing
            Else
                _description = reader.GetString(ci)
            End If
        End If
        If colidx.TryGetValue("getal", ci) Then ' type: int(2) length:2
            If reader.IsDBNull(ci) Then
                _getal = Nothing
            Else
                _getal = reader.GetInt32(ci) 'default is "0"
            End If
        End If
        If colidx.TryGetValue("points", ci) Then ' type: int(2) length:2
            If reader.IsDBNull(ci) Then
                _points = Nothing
            Else
                _points = reader.GetInt32(ci) 'default is "0"
            End If
        End If


    End Sub

    ' //DD declaration template
End Class
''' <summary>
''' Record for DBRACE keyed by raceno, with one short text column.
''' </summary>
<Serializable>
<DataContract()>
Public Class Dbrace
    Inherits DDbase
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "DBRACE"
        End Get
    End Property
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return raceno
        End Get
        Set(value As Object)
            ' The Object is converted to Integer through raceno, so PropertyModify and change
            ' notification apply.
            raceno = value
        End Set
    End Property
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "raceno"
        End Get
    End Property
    ' //DD declaration template

    Public ReadOnly Property raceno_NiceID() As String
        Get
            Return raceno.ToString()
        End Get
    End Property
    <DataMember()>
    Public Overridable Property raceno() As Integer
        Get
            Return _raceno
        End Get
        Set(value As Integer)
            Dim bStr As Boolean = False

            ' Key changes go through PropertyModify and are announced only when the value differs.
            value = PropertyModify("raceno", value)
            If _raceno <> value Then
                bStr = True
            End If
            If bStr Then
                _raceno = value
                PropertyHasChanged("raceno")
            End If
        End Set
    End Property
    Private _raceno As Integer 'type: 3 length: 2 Full datatype int  - this is a 1 to 1 match off? with swiss racedetails

    <DataMember()>
    Public Overridable Property racedescription() As String
        Get
            Return _racedescription
        End Get
        Set(value As String)
            Dim bStr As Boolean = False
            If value IsNot Nothing Then
                ' Cut to 20 characters; for example, a 25-character description keeps the first
                ' 20.
                If value.Length > 20 Then
                    value = value.Substring(0, 20)
                    bStr = True
                End If
            End If

            ' Applied to the already-shortened text.
            value = PropertyModify("racedescription", value)
            If value Is Nothing Then
                If _racedescription IsNot Nothing Then
                    bStr = True
                End If
            Else
                If Not value.Equals(_racedescription) Then
                    bStr = True
                End If
            End If
            If bStr Then
                _racedescription = value
                PropertyHasChanged("racedescription")
            End If
        End Set
    End Property
    Private _racedescription As String 'type: 253 length: 60 Full datatype string  - to be placed in the racedescription

    ''' <summary>
    ''' Two entries, raceno and racedescription.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim lDict As New Dictionary(Of String, Type)(2)
        lDict.Add("raceno", GetType(Integer))
        lDict.Add("racedescription", GetType(String))
        Return lDict
    End Function

    Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Absent keys keep their current values; this path applies no 20-character cut and sends no
    ''' notification.
    ''' </summary>
    Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If (sanitize = True) Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim obj As Object = Nothing

        If dict.TryGetValue("raceno", obj) Then
            If obj Is DBNull.Value Then
                _raceno = Nothing
            Else
                _raceno = obj
            End If
        End If

        If dict.TryGetValue("racedescription", obj) Then
            If obj Is DBNull.Value Then
                _racedescription = Nothing
            Else
                _racedescription = obj
            End If
        End If

    End Sub
    Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict = New Dictionary(Of String, Object)(2)
        dict.Add("raceno", _raceno) ' type: int(11) length:4
        dict.Add("racedescription", _racedescription) ' type: varchar(20) length:20
        Return dict
    End Function
    ''' <summary>
    ''' DBNull in either column resets the field to its default: 0 for raceno, Nothing for
    ''' racedescription.
    ''' </summary>
    Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim ci As Integer = 0
        If colidx.TryGetValue("raceno", ci) Then ' type: int(11) length:4
            If reader.IsDBNull(ci) Then
                _raceno = Nothing
            Else
                _raceno = reader.GetInt32(ci) 'default is "0"
            End If
        End If
        If colidx.TryGetValue("racedescription", ci) Then ' type: varchar(20) length:20
            If reader.IsDBNull(ci) Then
                _racedescription = Nothing
            Else
                _racedescription = reader.GetString(ci)
            End If
        End If


    End Sub

    ' //DD declaration template
End Class
''' <summary>
''' Record for DBROUTE keyed by a column named id, with one free-text description.
''' </summary>
<Serializable>
<DataContract()>
Public Class Dbroute
    Inherits DDbase
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "DBROUTE"
        End Get
    End Property
    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return id
        End Get
        Set(value As Object)
            ' The Object setter converts through the Integer property id.
            id = value
        End Set
    End Property
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "id"
        End Get
    End Property
    ' //DD declaration template

    Public ReadOnly Property id_NiceID() As String
        Get
            ' Text form of id; "0" when unset.
            Return id.ToString()
        End Get
    End Property
    <DataMember()>
    Public Overridable Property id() As Integer
        Get
            Return _id
        End Get
        Set(value As Integer)
            Dim bStr As Boolean = False

            value = PropertyModify("id", value)
            If _id <> value Then
                bStr = True
            End If
            If bStr Then
                _id = value
                PropertyHasChanged("id")
            End If
        End Set
    End Property
    Private _id As Integer 'type: 4 length: 11 solid signed int32

    <DataMember()>
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim bStr As Boolean = False
            If value IsNot Nothing Then
                ' The setter cuts description to 255 characters, while _FromDictionary and
                ' _FromSQLReader store longer text unchanged, so only values assigned here are
                ' limited.
                If value.Length > 255 Then
                    value = value.Substring(0, 255)
                    bStr = True
                End If
            End If

            ' PropertyModify sees the cut text, and its result is stored as returned.
            value = PropertyModify("description", value)
            If value Is Nothing Then
                If _description IsNot Nothing Then
                    bStr = True
                End If
            Else
                ' Equals against a stored Nothing returns False, so the first non-null assignment
                ' is always a change.
                If Not value.Equals(_description) Then
                    bStr = True
                End If
            End If
            If bStr Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private _description As String 'type: 253 length: 1020 free text

    ''' <summary>
    ''' Two entries; the keys stay identical to those used in the load and export methods.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim lDict As New Dictionary(Of String, Type)(2)
        lDict.Add("id", GetType(Integer))
        lDict.Add("description", GetType(String))
        Return lDict
    End Function

    Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Same direct-load rules as the other classes: absent keys are untouched and DBNull clears a
    ''' field.
    ''' </summary>
    Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If (sanitize = True) Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim obj As Object = Nothing

        If dict.TryGetValue("id", obj) Then
            If obj Is DBNull.Value Then
                _id = Nothing
            Else
                _id = obj
            End If
        End If

        If dict.TryGetValue("description", obj) Then
            If obj Is DBNull.Value Then
                _description = Nothing
            Else
                ' Stored without the 255-character cut.
                _description = obj
            End If
        End If

    End Sub
    ''' <summary>
    ''' Both fields are emitted under their column names; a Nothing description stays Nothing.
    ''' </summary>
    Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict = New Dictionary(Of String, Object)(2)
        dict.Add("id", _id) ' type: int(11) length:11
        dict.Add("description", _description) ' type: text(65535) length:65535
        Return dict
    End Function
    ''' <summary>
    ''' Ordinal lookup through colidx; missing columns are skipped, and NULLs map to 0 or Nothing.
    ''' </summary>
    Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim ci As Integer = 0
        If colidx.TryGetValue("id", ci) Then ' type: int(11) length:11
            If reader.IsDBNull(ci) Then
                _id = Nothing
            Else
                _id = reader.GetInt32(ci) 'default is "0"
            End If
        End If
        If colidx.TryGetValue("description", ci) Then ' type: text(65535) length:65535
            If reader.IsDBNull(ci) Then
                _description = Nothing
            Else
                ' GetString reads the full text with no length limit.
                _description = reader.GetString(ci)
            End If
        End If


    End Sub

    ' //DD declaration template
End Class
End Namespace
