' Keeps one record of a 42-column table in typed backing fields and moves it between three forms:
' single-property edits, a name-to-object dictionary, and a row of an IDataReader. Edits go
' through setters that bound decimals outside loading, cut long text, call the base class's
' PropertyModify, and raise PropertyHasChanged when the stored value changes or text was cut.
' _FromDictionary and _FromSQLReader write the same fields directly, so loading raises no
' notifications. _ToDictionary reads those fields back unchanged. Each column name is repeated as
' a string literal in its property, in _Fields and in all three bulk methods, so adding or
' renaming a column means editing each of these places.
Namespace DD.History
    ''' <summary>
    ''' One row of HS_DEL_INV_INVOICE_DETAIL. Every setter follows the same order: first a length or
    ''' range limit, then PropertyModify, then a comparison with the stored value. Only when the
    ''' value differs does it store it and call PropertyHasChanged. The bulk loaders below skip all
    ''' of this and write the backing fields directly. Decimal columns are bounded by
    ''' MaxValuePrecisionScale(12, 2) and MinValuePrecisionScale(12, 2). Most text columns are
    ''' capped at 255 characters.
    ''' </summary>
    <Serializable()> _
    <Runtime.Serialization.DataContract()> _
    Public Class Hs_Del_Inv_Invoice_Detail
        Inherits DDbase

#Region "CRUD Code"
        ''' <summary>
        ''' The table name the base class works against. IgnoreDataMember keeps it out of serialized
        ''' data.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                ' Must match the database table name exactly, since it is returned as a plain
                ' string.
                Return "HS_DEL_INV_INVOICE_DETAIL"
            End Get
        End Property

        ''' <summary>
        ''' The key delegates to the invoicedetailno property, not its field, so setting it passes
        ''' through PropertyModify and change tracking. The Object value is converted to Integer at
        ''' run time, and Nothing becomes 0.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                ' This reads the invoicedetailno getter, not _invoicedetailno, so an override of
                ' that Overridable property also changes what the key reports. The Integer is
                ' boxed, so an unset key comes back as a boxed 0 and never as Nothing.
                Return invoicedetailno
            End Get
            Set(ByVal value As Object)
                ' The Object is converted to Integer before the setter runs. A String such as "42"
                ' parses to 42, while text that is not a number throws InvalidCastException and
                ' leaves the key as it was.
                invoicedetailno = value
            End Set
        End Property

        ''' <summary>
        ''' Names the same column as the invoicedetailno key in _Fields and in the loaders, so the
        ''' three must stay in step.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                ' The dictionaries built in this class use the default case-sensitive comparer, so
                ' this name must keep its exact lower-case spelling to match the keys in _Fields
                ' and _ToDictionary.
                Return "invoicedetailno"
            End Get
        End Property

        ''' <summary>
        ''' Plain integer text, so an unset key gives "0".
        ''' </summary>
        Public ReadOnly Property invoicedetailno_NiceID() As String
            Get
                ' No padding or formatting is added: a key of 1057 gives "1057", and a negative
                ' key keeps its minus sign.
                Return invoicedetailno.ToString()
            End Get
        End Property

#End Region

#Region "Field Properties"

        ''' <summary>
        ''' _FromDictionary and _FromSQLReader write this field directly and _ToDictionary reads it
        ''' directly, which is how loads and exports avoid the setter below.
        ''' </summary>
        Private _invoicedetailno As Integer
        ''' <summary>
        ''' The attribute sits on the property, so DataContractSerializer writes through the getter
        ''' and deserializes by calling the setter. That means PropertyModify and the change check
        ''' also run for each member during deserialization. With no Order given, members are
        ''' handled in alphabetical order of name.
        ''' </summary>
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property invoicedetailno() As Integer
            Get
                Return _invoicedetailno
            End Get
            Set(ByVal value As Integer)
                ' Integer setters have no range check. Only PropertyModify can alter the value
                ' before the comparison.
                Dim __changed As Boolean = False
                value = PropertyModify("invoicedetailno", value)
                ' Setting the stored value again, for example 5 over a stored 5, leaves __changed
                ' False, so neither the field write nor PropertyHasChanged happens.
                If _invoicedetailno <> value Then __changed = True
                If __changed Then
                    ' The field is written before PropertyHasChanged is called, so code that
                    ' reacts to the notification reads the new value through the getter.
                    _invoicedetailno = value
                    PropertyHasChanged("invoicedetailno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' An unassigned field holds 0, and a NULL column also loads as 0, so a missing cost and a
        ''' zero cost look the same.
        ''' </summary>
        Private _costprice As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property costprice() As Decimal
            Get
                Return _costprice
            End Get
            Set(ByVal value As Decimal)
                ' In a decimal setter only the comparison can set this flag. There is no
                ' truncation step that forces a change, as there is in the string setters.
                Dim __changed As Boolean = False
                ' Clamping is skipped while _ddx is loading, so values read back keep what was
                ' stored even if it lies out of range. Outside loading, or with no _ddx at all, a
                ' value past the column range is pulled to the nearest bound. The OrElse
                ' short-circuit stops _ddx._loading from being read through a Nothing reference.
                ' Only the magnitude is limited: a value with three or more decimal places is
                ' stored unrounded.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                ' This test sees the value after any upper clamp. A value already inside both
                ' bounds passes the two checks untouched.
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                ' PropertyModify runs after the clamp, so whatever it returns is stored without a
                ' second range check.
                value = PropertyModify("costprice", value)
                ' Decimal comparison ignores trailing zeros. With 1.5 stored, setting 1.50 counts
                ' as no change, raises no notification, and the stored value keeps its old scale.
                If _costprice <> value Then __changed = True
                ' The test uses what PropertyModify returned. If PropertyModify hands back the
                ' stored value, both the write and the notification are skipped.
                If __changed Then
                    _costprice = value
                    ' The name passed here must match the property name exactly, because it is a
                    ' plain string the compiler cannot check against the property.
                    PropertyHasChanged("costprice")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Nothing and an empty string are kept apart. Each is stored and exported as given, with
        ''' no conversion in either direction.
        ''' </summary>
        Private _description As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                ' Two paths can set this flag: truncation, and the comparison below. Either one
                ' alone is enough for the value to be stored and notified.
                Dim __changed As Boolean = False
                ' Truncating to 255 characters marks the value as changed outright. A too-long
                ' value therefore always raises PropertyHasChanged, even when its first 255
                ' characters equal the stored text.
                If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : __changed = True
                ' This runs after truncation, so a longer string returned by PropertyModify is
                ' stored as returned.
                value = PropertyModify("description", value)
                ' Example: with Nothing stored, setting Nothing is no change. With "" stored,
                ' setting Nothing is a change, because here only Nothing matches Nothing.
                If value Is Nothing Then
                    If Not _description Is Nothing Then __changed = True
                ElseIf Not value.Equals(_description) Then
                    ' String.Equals compares ordinally and is case-sensitive, so "Bolt" replacing
                    ' "bolt" counts as a change. A non-Nothing value also differs from a stored
                    ' Nothing, because Equals(Nothing) returns False.
                    __changed = True
                End If
                If __changed Then
                    _description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored exactly as given. Nothing here treats 15 and 0.15 as the same discount or
        ''' converts one form into the other.
        ''' </summary>
        Private _discount_perc As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property discount_perc() As Decimal
            Get
                Return _discount_perc
            End Get
            Set(ByVal value As Decimal)
                Dim __changed As Boolean = False
                ' Uses the shared 12,2 bound, not a percentage range, so nothing here limits the
                ' value to 0 through 100.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = PropertyModify("discount_perc", value)
                If _discount_perc <> value Then __changed = True
                If __changed Then
                    _discount_perc = value
                    PropertyHasChanged("discount_perc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A plain Integer link with no lookup behind it. 0 is both the value of an unassigned
        ''' field and what a NULL column loads as.
        ''' </summary>
        Private _invoiceno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property invoiceno() As Integer
            Get
                Return _invoiceno
            End Get
            Set(ByVal value As Integer)
                Dim __changed As Boolean = False
                ' Nothing ties this number to an existing invoice. Zero, negatives and any other
                ' Integer are stored once PropertyModify returns them.
                value = PropertyModify("invoiceno", value)
                If _invoiceno <> value Then __changed = True
                If __changed Then
                    _invoiceno = value
                    PropertyHasChanged("invoiceno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Example of this independence: setting quantity to 2 and unitprice_exc to 5 leaves
        ''' linetotal_exc at whatever it already held, not 10, until a caller assigns it.
        ''' </summary>
        Private _linetotal_exc As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property linetotal_exc() As Decimal
            Get
                Return _linetotal_exc
            End Get
            Set(ByVal value As Decimal)
                Dim __changed As Boolean = False
                ' Clamped on its own. No setter here keeps it consistent with quantity,
                ' unitprice_exc or linetotal_inc; each is stored as given.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = PropertyModify("linetotal_exc", value)
                If _linetotal_exc <> value Then __changed = True
                If __changed Then
                    _linetotal_exc = value
                    PropertyHasChanged("linetotal_exc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This field is clamped against the same bound as linetotal_exc, so an inc total can sit
        ''' at the bound while its exc total stays below it.
        ''' </summary>
        Private _linetotal_inc As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property linetotal_inc() As Decimal
            Get
                Return _linetotal_inc
            End Get
            Set(ByVal value As Decimal)
                Dim __changed As Boolean = False
                ' Clamped independently of linetotal_exc and vatamount. No setter here checks that
                ' they agree.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = PropertyModify("linetotal_inc", value)
                If _linetotal_inc <> value Then __changed = True
                If __changed Then
                    _linetotal_inc = value
                    PropertyHasChanged("linetotal_inc")
                End If
            End Set
        End Property

        Private _lookupcode As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property lookupcode() As String
            Get
                Return _lookupcode
            End Get
            Set(ByVal value As String)
                Dim __changed As Boolean = False
                ' Follows the same 255-character rule as description: over-long input always
                ' counts as a change.
                If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : __changed = True
                ' Example: a 300-character code is cut to its first 255 characters before
                ' PropertyModify sees it, so the last 45 are dropped.
                value = PropertyModify("lookupcode", value)
                If value Is Nothing Then
                    If Not _lookupcode Is Nothing Then __changed = True
                ElseIf Not value.Equals(_lookupcode) Then
                    ' Letter case matters here: a code that differs from the stored one only in
                    ' case is stored and notified.
                    __changed = True
                End If
                If __changed Then
                    _lookupcode = value
                    PropertyHasChanged("lookupcode")
                End If
            End Set
        End Property

        Private _note As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property note() As String
            Get
                Return _note
            End Get
            Set(ByVal value As String)
                ' Length counts UTF-16 code units. The 255 limit therefore counts each half of a
                ' surrogate pair, and the cut can fall between the two halves of one displayed
                ' character.
                Dim __changed As Boolean = False
                ' Follows the same 255-character truncation and ordinal comparison as description.
                If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : __changed = True
                value = PropertyModify("note", value)
                If value Is Nothing Then
                    ' Clearing a note by setting Nothing counts as a change only if some text was
                    ' stored, even "".
                    If Not _note Is Nothing Then __changed = True
                ElseIf Not value.Equals(_note) Then
                    __changed = True
                End If
                If __changed Then
                    _note = value
                    PropertyHasChanged("note")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored as given, with no range or uniqueness check, so two lines may share an orderer
        ''' value and negative values are kept.
        ''' </summary>
        Private _orderer As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property orderer() As Integer
            Get
                Return _orderer
            End Get
            Set(ByVal value As Integer)
                Dim __changed As Boolean = False
                value = PropertyModify("orderer", value)
                If _orderer <> value Then __changed = True
                If __changed Then
                    _orderer = value
                    PropertyHasChanged("orderer")
                End If
            End Set
        End Property

        Private _quantity As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property quantity() As Decimal
            Get
                Return _quantity
            End Get
            Set(ByVal value As Decimal)
                Dim __changed As Boolean = False
                ' Quantities share the money bound of 12,2. Negative quantities are allowed down
                ' to MinValuePrecisionScale(12, 2).
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = PropertyModify("quantity", value)
                ' The clamp runs before PropertyModify, so when a quantity is brought back into
                ' range, PropertyModify receives the clamped number rather than the caller's
                ' original one.
                If _quantity <> value Then __changed = True
                If __changed Then
                    _quantity = value
                    PropertyHasChanged("quantity")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Kept separate from quantity. Changing stock_unit does not convert quantity into the new
        ''' unit.
        ''' </summary>
        Private _stock_unit As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property stock_unit() As Integer
            Get
                Return _stock_unit
            End Get
            Set(ByVal value As Integer)
                Dim __changed As Boolean = False
                value = PropertyModify("stock_unit", value)
                If _stock_unit <> value Then __changed = True
                If __changed Then
                    _stock_unit = value
                    PropertyHasChanged("stock_unit")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Changing stockno does not refresh description, lookupcode or any price. Each of those
        ''' keeps its own stored value.
        ''' </summary>
        Private _stockno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property stockno() As Integer
            Get
                Return _stockno
            End Get
            Set(ByVal value As Integer)
                Dim __changed As Boolean = False
                value = PropertyModify("stockno", value)
                If _stockno <> value Then __changed = True
                If __changed Then
                    _stockno = value
                    PropertyHasChanged("stockno")
                End If
            End Set
        End Property

        Private _unitprice_exc As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property unitprice_exc() As Decimal
            Get
                Return _unitprice_exc
            End Get
            Set(ByVal value As Decimal)
                Dim __changed As Boolean = False
                ' Follows the same clamp-then-modify order as costprice. The inc and exc unit
                ' prices are never derived from each other here.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = PropertyModify("unitprice_exc", value)
                ' unitprice_exc is compared on its own. A caller that changes both unit prices
                ' gets two separate PropertyHasChanged calls, one for each property.
                If _unitprice_exc <> value Then __changed = True
                If __changed Then
                    _unitprice_exc = value
                    PropertyHasChanged("unitprice_exc")
                End If
            End Set
        End Property

        Private _unitprice_inc As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property unitprice_inc() As Decimal
            Get
                Return _unitprice_inc
            End Get
            Set(ByVal value As Decimal)
                Dim __changed As Boolean = False
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = PropertyModify("unitprice_inc", value)
                ' If a price is already clamped at the bound, setting any larger value clamps to
                ' the same number, so the comparison finds no change and nothing is notified.
                If _unitprice_inc <> value Then __changed = True
                If __changed Then
                    _unitprice_inc = value
                    PropertyHasChanged("unitprice_inc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Example: setting linetotal_exc to 100 and vattype to another code leaves vatamount
        ''' exactly as it was. Only a direct assignment or a load alters it.
        ''' </summary>
        Private _vatamount As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property vatamount() As Decimal
            Get
                Return _vatamount
            End Get
            Set(ByVal value As Decimal)
                Dim __changed As Boolean = False
                ' Stored as given. No setter here derives it from vattype or the line totals.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = PropertyModify("vatamount", value)
                If _vatamount <> value Then __changed = True
                If __changed Then
                    _vatamount = value
                    PropertyHasChanged("vatamount")
                End If
            End Set
        End Property

        ''' <summary>
        ''' An Integer code stored as given. Changing it leaves vatamount, linetotal_inc and
        ''' unitprice_inc untouched.
        ''' </summary>
        Private _vattype As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property vattype() As Integer
            Get
                Return _vattype
            End Get
            Set(ByVal value As Integer)
                Dim __changed As Boolean = False
                value = PropertyModify("vattype", value)
                If _vattype <> value Then __changed = True
                If __changed Then
                    _vattype = value
                    PropertyHasChanged("vattype")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Held as text rather than a number, so leading zeros are kept exactly, and the comparison
        ''' below treats "123" and "00123" as different values.
        ''' </summary>
        Private _giftvoucherno As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property giftvoucherno() As String
            Get
                Return _giftvoucherno
            End Get
            Set(ByVal value As String)
                Dim __changed As Boolean = False
                ' Follows the same 255-character truncation as description.
                If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : __changed = True
                value = PropertyModify("giftvoucherno", value)
                If value Is Nothing Then
                    If Not _giftvoucherno Is Nothing Then __changed = True
                ElseIf Not value.Equals(_giftvoucherno) Then
                    __changed = True
                End If
                If __changed Then
                    _giftvoucherno = value
                    PropertyHasChanged("giftvoucherno")
                End If
            End Set
        End Property

        Private _discount_on_total As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property discount_on_total() As Decimal
            Get
                Return _discount_on_total
            End Get
            Set(ByVal value As Decimal)
                Dim __changed As Boolean = False
                ' Follows the same 12,2 clamp as the other money fields, skipped while loading.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = PropertyModify("discount_on_total", value)
                ' This field has its own change check. Altering discount_on_total does not touch
                ' linetotal_exc_min_totaldisc or raise a notification for it.
                If _discount_on_total <> value Then __changed = True
                If __changed Then
                    _discount_on_total = value
                    PropertyHasChanged("discount_on_total")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Example: with linetotal_exc at 100 and discount_on_total at 10, this field keeps its
        ''' last stored value until a caller stores 90 itself.
        ''' </summary>
        Private _linetotal_exc_min_totaldisc As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property linetotal_exc_min_totaldisc() As Decimal
            Get
                Return _linetotal_exc_min_totaldisc
            End Get
            Set(ByVal value As Decimal)
                Dim __changed As Boolean = False
                ' Stored as given. No setter here computes it from linetotal_exc and
                ' discount_on_total.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = PropertyModify("linetotal_exc_min_totaldisc", value)
                If _linetotal_exc_min_totaldisc <> value Then __changed = True
                If __changed Then
                    _linetotal_exc_min_totaldisc = value
                    PropertyHasChanged("linetotal_exc_min_totaldisc")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The amount and discount_perc are separate. Setting discount_perc to 10 on a line worth
        ''' 200 does not make this 20; it stays as last assigned.
        ''' </summary>
        Private _line_discount_amt As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property line_discount_amt() As Decimal
            Get
                Return _line_discount_amt
            End Get
            Set(ByVal value As Decimal)
                Dim __changed As Boolean = False
                ' Follows the same 12,2 clamp, and is not recomputed from discount_perc.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = PropertyModify("line_discount_amt", value)
                If _line_discount_amt <> value Then __changed = True
                If __changed Then
                    _line_discount_amt = value
                    PropertyHasChanged("line_discount_amt")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This field and linetotal_exc are set independently. Nothing here rounds this value to
        ''' produce linetotal_exc or checks that the two agree.
        ''' </summary>
        Private _linetotal_exc_notrounded As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property linetotal_exc_notrounded() As Decimal
            Get
                Return _linetotal_exc_notrounded
            End Get
            Set(ByVal value As Decimal)
                Dim __changed As Boolean = False
                ' The same 12,2 bound applies even to this unrounded total. The clamp limits only
                ' its magnitude, not its decimal places.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = PropertyModify("linetotal_exc_notrounded", value)
                If _linetotal_exc_notrounded <> value Then __changed = True
                If __changed Then
                    _linetotal_exc_notrounded = value
                    PropertyHasChanged("linetotal_exc_notrounded")
                End If
            End Set
        End Property

        Private _jobcardno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property jobcardno() As Integer
            Get
                Return _jobcardno
            End Get
            Set(ByVal value As Integer)
                Dim __changed As Boolean = False
                ' For the link numbers from here down, a NULL column loads as 0. A missing link
                ' and a link to 0 look the same to this class.
                value = PropertyModify("jobcardno", value)
                If _jobcardno <> value Then __changed = True
                If __changed Then
                    _jobcardno = value
                    PropertyHasChanged("jobcardno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Set independently of jobcardno. Nothing here checks that the detail number belongs to
        ''' that job card, or clears one when the other changes.
        ''' </summary>
        Private _jobcarddetailno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property jobcarddetailno() As Integer
            Get
                Return _jobcarddetailno
            End Get
            Set(ByVal value As Integer)
                Dim __changed As Boolean = False
                value = PropertyModify("jobcarddetailno", value)
                If _jobcarddetailno <> value Then __changed = True
                If __changed Then
                    _jobcarddetailno = value
                    PropertyHasChanged("jobcarddetailno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Like the other link numbers, this one does not affect quoteno or jobcardno. A line can
        ''' carry several links at once, and each is stored as assigned.
        ''' </summary>
        Private _salesorderno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property salesorderno() As Integer
            Get
                Return _salesorderno
            End Get
            Set(ByVal value As Integer)
                Dim __changed As Boolean = False
                value = PropertyModify("salesorderno", value)
                If _salesorderno <> value Then __changed = True
                If __changed Then
                    _salesorderno = value
                    PropertyHasChanged("salesorderno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Clearing salesorderno to 0 leaves this detail number as it was. A caller that unlinks an
        ''' order must reset both itself.
        ''' </summary>
        Private _salesorderdetailno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property salesorderdetailno() As Integer
            Get
                Return _salesorderdetailno
            End Get
            Set(ByVal value As Integer)
                Dim __changed As Boolean = False
                value = PropertyModify("salesorderdetailno", value)
                If _salesorderdetailno <> value Then __changed = True
                If __changed Then
                    _salesorderdetailno = value
                    PropertyHasChanged("salesorderdetailno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' An Integer with no range check. The setter accepts a quote number of 0 or below exactly
        ''' like any other.
        ''' </summary>
        Private _quoteno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property quoteno() As Integer
            Get
                Return _quoteno
            End Get
            Set(ByVal value As Integer)
                Dim __changed As Boolean = False
                value = PropertyModify("quoteno", value)
                If _quoteno <> value Then __changed = True
                If __changed Then
                    _quoteno = value
                    PropertyHasChanged("quoteno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Paired by name with quoteno, but each has its own comparison and notification. Setting
        ''' both raises two PropertyHasChanged calls.
        ''' </summary>
        Private _quotedetailno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property quotedetailno() As Integer
            Get
                Return _quotedetailno
            End Get
            Set(ByVal value As Integer)
                Dim __changed As Boolean = False
                value = PropertyModify("quotedetailno", value)
                If _quotedetailno <> value Then __changed = True
                If __changed Then
                    _quotedetailno = value
                    PropertyHasChanged("quotedetailno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' A Boolean setter has no bound or truncation step, so PropertyModify and the comparison
        ''' are its only steps. True over True is no change.
        ''' </summary>
        Private _is_grouper As Boolean
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property is_grouper() As Boolean
            Get
                Return _is_grouper
            End Get
            Set(ByVal value As Boolean)
                Dim __changed As Boolean = False
                ' A NULL column loads as False, so an unset flag and an explicit False cannot be
                ' told apart.
                value = PropertyModify("is_grouper", value)
                If _is_grouper <> value Then __changed = True
                If __changed Then
                    _is_grouper = value
                    PropertyHasChanged("is_grouper")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Set independently of is_grouper. A heading can be stored on a line whose flag is False,
        ''' and it is kept when the flag is cleared.
        ''' </summary>
        Private _group_heading As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property group_heading() As String
            Get
                Return _group_heading
            End Get
            Set(ByVal value As String)
                Dim __changed As Boolean = False
                ' Follows the same 255-character truncation as description.
                If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : __changed = True
                value = PropertyModify("group_heading", value)
                If value Is Nothing Then
                    If Not _group_heading Is Nothing Then __changed = True
                ElseIf Not value.Equals(_group_heading) Then
                    __changed = True
                End If
                If __changed Then
                    _group_heading = value
                    PropertyHasChanged("group_heading")
                End If
            End Set
        End Property

        ''' <summary>
        ''' With no cap, PropertyModify receives the text at full length, and only the comparison
        ''' decides whether __changed is set. Setting a 1000-character text stores all 1000
        ''' characters.
        ''' </summary>
        Private _description_long As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property description_long() As String
            Get
                Return _description_long
            End Get
            Set(ByVal value As String)
                Dim __changed As Boolean = False
                ' Unlike the other text fields, description_long has no length cap in its setter.
                value = PropertyModify("description_long", value)
                If value Is Nothing Then
                    If Not _description_long Is Nothing Then __changed = True
                ElseIf Not value.Equals(_description_long) Then
                    __changed = True
                End If
                If __changed Then
                    _description_long = value
                    PropertyHasChanged("description_long")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored as given, and stockno is not checked against it. Moving a line to another
        ''' warehouse changes only this number.
        ''' </summary>
        Private _sending_warehouseno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property sending_warehouseno() As Integer
            Get
                Return _sending_warehouseno
            End Get
            Set(ByVal value As Integer)
                Dim __changed As Boolean = False
                value = PropertyModify("sending_warehouseno", value)
                If _sending_warehouseno <> value Then __changed = True
                If __changed Then
                    _sending_warehouseno = value
                    PropertyHasChanged("sending_warehouseno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Independent of the sign of quantity. Setting is_return to True does not make quantity
        ''' negative, and the two are never checked against each other.
        ''' </summary>
        Private _is_return As Boolean
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property is_return() As Boolean
            Get
                Return _is_return
            End Get
            Set(ByVal value As Boolean)
                Dim __changed As Boolean = False
                value = PropertyModify("is_return", value)
                ' Follows the same rule as is_grouper: NULL loads as False.
                If _is_return <> value Then __changed = True
                If __changed Then
                    _is_return = value
                    PropertyHasChanged("is_return")
                End If
            End Set
        End Property

        Private _lot_reference As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property lot_reference() As String
            Get
                Return _lot_reference
            End Get
            Set(ByVal value As String)
                Dim __changed As Boolean = False
                ' Follows the same 255-character truncation and change rule as description.
                If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : __changed = True
                value = PropertyModify("lot_reference", value)
                If value Is Nothing Then
                    If Not _lot_reference Is Nothing Then __changed = True
                ElseIf Not value.Equals(_lot_reference) Then
                    __changed = True
                End If
                If __changed Then
                    _lot_reference = value
                    PropertyHasChanged("lot_reference")
                End If
            End Set
        End Property

        ''' <summary>
        ''' lotno and lot_reference are separate fields. Setting one leaves the other untouched, and
        ''' nothing here requires them to agree.
        ''' </summary>
        Private _lotno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property lotno() As Integer
            Get
                Return _lotno
            End Get
            Set(ByVal value As Integer)
                Dim __changed As Boolean = False
                value = PropertyModify("lotno", value)
                If _lotno <> value Then __changed = True
                If __changed Then
                    _lotno = value
                    PropertyHasChanged("lotno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stored as given, with no link to external_id. Changing the entity number keeps the old
        ''' id text.
        ''' </summary>
        Private _external_entityno As Integer
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property external_entityno() As Integer
            Get
                Return _external_entityno
            End Get
            Set(ByVal value As Integer)
                Dim __changed As Boolean = False
                value = PropertyModify("external_entityno", value)
                If _external_entityno <> value Then __changed = True
                If __changed Then
                    _external_entityno = value
                    PropertyHasChanged("external_entityno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Compared ordinally, so "ABC" and "abc" are different ids and replacing one with the
        ''' other is stored and notified.
        ''' </summary>
        Private _external_id As String
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property external_id() As String
            Get
                Return _external_id
            End Get
            Set(ByVal value As String)
                Dim __changed As Boolean = False
                ' Follows the same 255-character truncation as description.
                If Not value Is Nothing AndAlso value.Length > 255 Then value = value.Substring(0, 255) : __changed = True
                value = PropertyModify("external_id", value)
                If value Is Nothing Then
                    If Not _external_id Is Nothing Then __changed = True
                ElseIf Not value.Equals(_external_id) Then
                    __changed = True
                End If
                If __changed Then
                    _external_id = value
                    PropertyHasChanged("external_id")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Example: with quantity 5, setting this to 7 is accepted as long as 7 is inside the 12,2
        ''' bound.
        ''' </summary>
        Private _quantity_collected As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property quantity_collected() As Decimal
            Get
                Return _quantity_collected
            End Get
            Set(ByVal value As Decimal)
                Dim __changed As Boolean = False
                ' Follows the same 12,2 clamp. No setter here checks this quantity against
                ' quantity.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = PropertyModify("quantity_collected", value)
                If _quantity_collected <> value Then __changed = True
                If __changed Then
                    _quantity_collected = value
                    PropertyHasChanged("quantity_collected")
                End If
            End Set
        End Property

        Private _quantity_creditnoted As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property quantity_creditnoted() As Decimal
            Get
                Return _quantity_creditnoted
            End Get
            Set(ByVal value As Decimal)
                Dim __changed As Boolean = False
                ' Follows the same 12,2 clamp. No setter here compares this quantity with quantity
                ' or quantity_collected.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = PropertyModify("quantity_creditnoted", value)
                If _quantity_creditnoted <> value Then __changed = True
                If __changed Then
                    _quantity_creditnoted = value
                    PropertyHasChanged("quantity_creditnoted")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Set on its own. Nothing here changes is_return or any price when this flag changes.
        ''' </summary>
        Private _is_tradein As Boolean
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property is_tradein() As Boolean
            Get
                Return _is_tradein
            End Get
            Set(ByVal value As Boolean)
                Dim __changed As Boolean = False
                value = PropertyModify("is_tradein", value)
                ' Follows the same rule as is_grouper: NULL loads as False.
                If _is_tradein <> value Then __changed = True
                If __changed Then
                    _is_tradein = value
                    PropertyHasChanged("is_tradein")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Kept apart from costprice. Setting one never updates the other.
        ''' </summary>
        Private _last_purchase_cost As Decimal
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property last_purchase_cost() As Decimal
            Get
                Return _last_purchase_cost
            End Get
            Set(ByVal value As Decimal)
                Dim __changed As Boolean = False
                ' Follows the same 12,2 clamp and loading exemption as costprice.
                If value > MaxValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(12, 2)
                End If
                If value < MinValuePrecisionScale(12, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(12, 2)
                End If
                value = PropertyModify("last_purchase_cost", value)
                If _last_purchase_cost <> value Then __changed = True
                If __changed Then
                    _last_purchase_cost = value
                    PropertyHasChanged("last_purchase_cost")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The only nullable column. An unassigned field has no value rather than a default date.
        ''' </summary>
        Private _c_modified As Nullable(Of Date)
        <Runtime.Serialization.DataMember()> _
        Public Overridable Property c_modified() As Nullable(Of Date)
            Get
                Return _c_modified
            End Get
            Set(ByVal value As Nullable(Of Date))
                Dim __changed As Boolean = False
                ' For a nullable date, going from no value to no value is not a change.
                value = PropertyModify("c_modified", value)
                ' Example: no value stored and no value set gives no change. A date stored and no
                ' value set gives a change, and the field is cleared.
                If Not value.HasValue Then
                    If _c_modified.HasValue Then __changed = True
                ElseIf Not value.Equals(_c_modified) Then
                    ' Nullable.Equals boxes the stored value, so a stored field with no value
                    ' compares unequal to any date. Two dates are equal when their ticks match, so
                    ' the same ticks with a different Kind count as no change.
                    __changed = True
                End If
                ' Nothing here sets c_modified when another property changes. It changes only when
                ' it is assigned here or written by a loader.
                If __changed Then
                    _c_modified = value
                    PropertyHasChanged("c_modified")
                End If
            End Set
        End Property

#End Region

#Region "Database Field Info"
        ''' <summary>
        ''' Maps each column name to its CLR type for this table. A fresh dictionary is built on
        ''' every call, so callers may change the result without affecting later calls. The keys
        ''' must match the names used by the properties, _FromDictionary, _ToDictionary and
        ''' _FromSQLReader. A column listed in one place but not the others is simply not handled by
        ''' the rest.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' The capacity of 42 equals the number of entries below.
            Dim _fieldlist As New Dictionary(Of String, Type)(42)
            ' Decimal is used for every money and quantity column, Integer for numbers and links,
            ' Boolean for the three flags, String for text, and Nullable(Of Date) only for
            ' c_modified.
            _fieldlist("invoicedetailno") = GetType(Integer)
            _fieldlist("costprice") = GetType(Decimal)
            _fieldlist("description") = GetType(String)
            _fieldlist("discount_perc") = GetType(Decimal)
            _fieldlist("invoiceno") = GetType(Integer)
            _fieldlist("linetotal_exc") = GetType(Decimal)
            _fieldlist("linetotal_inc") = GetType(Decimal)
            _fieldlist("lookupcode") = GetType(String)
            _fieldlist("note") = GetType(String)
            _fieldlist("orderer") = GetType(Integer)
            _fieldlist("quantity") = GetType(Decimal)
            _fieldlist("stock_unit") = GetType(Integer)
            _fieldlist("stockno") = GetType(Integer)
            _fieldlist("unitprice_exc") = GetType(Decimal)
            _fieldlist("unitprice_inc") = GetType(Decimal)
            _fieldlist("vatamount") = GetType(Decimal)
            _fieldlist("vattype") = GetType(Integer)
            _fieldlist("giftvoucherno") = GetType(String)
            _fieldlist("discount_on_total") = GetType(Decimal)
            _fieldlist("linetotal_exc_min_totaldisc") = GetType(Decimal)
            _fieldlist("line_discount_amt") = GetType(Decimal)
            _fieldlist("linetotal_exc_notrounded") = GetType(Decimal)
            _fieldlist("jobcardno") = GetType(Integer)
            _fieldlist("jobcarddetailno") = GetType(Integer)
            _fieldlist("salesorderno") = GetType(Integer)
            _fieldlist("salesorderdetailno") = GetType(Integer)
            _fieldlist("quoteno") = GetType(Integer)
            _fieldlist("quotedetailno") = GetType(Integer)
            _fieldlist("is_grouper") = GetType(Boolean)
            _fieldlist("group_heading") = GetType(String)
            _fieldlist("description_long") = GetType(String)
            _fieldlist("sending_warehouseno") = GetType(Integer)
            _fieldlist("is_return") = GetType(Boolean)
            _fieldlist("lot_reference") = GetType(String)
            _fieldlist("lotno") = GetType(Integer)
            _fieldlist("external_entityno") = GetType(Integer)
            _fieldlist("external_id") = GetType(String)
            _fieldlist("quantity_collected") = GetType(Decimal)
            _fieldlist("quantity_creditnoted") = GetType(Decimal)
            _fieldlist("is_tradein") = GetType(Boolean)
            _fieldlist("last_purchase_cost") = GetType(Decimal)
            _fieldlist("c_modified") = GetType(Nullable(Of Date))
            ' _SanitizeDictionary calls _Fields on every use, so each sanitized load builds all 42
            ' entries again.
            Return _fieldlist
        End Function

        ''' <summary>
        ''' Hands the base SanitizeDictionary this table's type map. It is Shared, so a dictionary
        ''' can be checked before any instance exists.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            ' The map is built fresh for this call, so SanitizeDictionary can read or change it
            ' without affecting later calls.
            Return SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Fills the backing fields directly and bypasses every setter, so there is no clamping, no
        ''' truncation, no PropertyModify and no change notification. A key missing from dict leaves
        ''' its field untouched, so a partial dictionary merges into the current state instead of
        ''' replacing it.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), _
        Optional ByVal sanitize As Boolean = False)
            ' Sanitizing uses the column type map from _Fields. Reassigning the ByVal parameter
            ' changes only which dictionary the rest of this call reads; the caller's reference is
            ' unaffected.
            If sanitize Then dict = _SanitizeDictionary(dict)
            ' Object, so one variable can hold each column's boxed value whatever its type.
            Dim tmp As Object = Nothing
            ' TryGetValue overwrites tmp on every call, so reusing one variable across keys
            ' carries nothing over from one key to the next.
            If dict.TryGetValue("invoicedetailno", tmp) Then
                ' DBNull becomes Nothing, which for the Integer, Decimal and Boolean fields means
                ' 0 or False. After loading, a NULL cannot be told apart from a stored zero. Any
                ' other value is converted from Object at run time. A value that cannot convert to
                ' the field type throws, and the fields assigned before it keep their new values.
                If tmp Is DBNull.Value Then _invoicedetailno = Nothing Else _invoicedetailno = tmp
            End If
            ' No clamp applies here, unlike the setter and _FromSQLReader. A Double such as 1.005
            ' converts to Decimal and keeps its third decimal place.
            If dict.TryGetValue("costprice", tmp) Then
                If tmp Is DBNull.Value Then _costprice = Nothing Else _costprice = tmp
            End If
            ' A value that is not a String becomes text through VB conversion, so a boxed Integer
            ' 7 becomes "7". No 255-character cut is applied.
            If dict.TryGetValue("description", tmp) Then
                If tmp Is DBNull.Value Then _description = Nothing Else _description = tmp
            End If
            ' Neither bound is applied on this path, so a percentage above the setter's maximum is
            ' stored as received.
            If dict.TryGetValue("discount_perc", tmp) Then
                If tmp Is DBNull.Value Then _discount_perc = Nothing Else _discount_perc = tmp
            End If
            ' Nothing also gives 0 here, not only DBNull, because converting Nothing to Integer
            ' yields the type's default.
            If dict.TryGetValue("invoiceno", tmp) Then
                If tmp Is DBNull.Value Then _invoiceno = Nothing Else _invoiceno = tmp
            End If
            ' linetotal_exc and linetotal_inc are read independently. A dictionary holding only
            ' one of them updates that field and leaves the other as it was.
            If dict.TryGetValue("linetotal_exc", tmp) Then
                If tmp Is DBNull.Value Then _linetotal_exc = Nothing Else _linetotal_exc = tmp
            End If
            If dict.TryGetValue("linetotal_inc", tmp) Then
                If tmp Is DBNull.Value Then _linetotal_inc = Nothing Else _linetotal_inc = tmp
            End If
            If dict.TryGetValue("lookupcode", tmp) Then
                If tmp Is DBNull.Value Then _lookupcode = Nothing Else _lookupcode = tmp
            End If
            If dict.TryGetValue("note", tmp) Then
                If tmp Is DBNull.Value Then _note = Nothing Else _note = tmp
            End If
            ' A Double is rounded to Integer by VB's banker's rounding: 2.5 becomes 2 and 3.5
            ' becomes 4.
            If dict.TryGetValue("orderer", tmp) Then
                If tmp Is DBNull.Value Then _orderer = Nothing Else _orderer = tmp
            End If
            If dict.TryGetValue("quantity", tmp) Then
                If tmp Is DBNull.Value Then _quantity = Nothing Else _quantity = tmp
            End If
            If dict.TryGetValue("stock_unit", tmp) Then
                If tmp Is DBNull.Value Then _stock_unit = Nothing Else _stock_unit = tmp
            End If
            If dict.TryGetValue("stockno", tmp) Then
                If tmp Is DBNull.Value Then _stockno = Nothing Else _stockno = tmp
            End If
            If dict.TryGetValue("unitprice_exc", tmp) Then
                If tmp Is DBNull.Value Then _unitprice_exc = Nothing Else _unitprice_exc = tmp
            End If
            If dict.TryGetValue("unitprice_inc", tmp) Then
                If tmp Is DBNull.Value Then _unitprice_inc = Nothing Else _unitprice_inc = tmp
            End If
            If dict.TryGetValue("vatamount", tmp) Then
                If tmp Is DBNull.Value Then _vatamount = Nothing Else _vatamount = tmp
            End If
            If dict.TryGetValue("vattype", tmp) Then
                If tmp Is DBNull.Value Then _vattype = Nothing Else _vattype = tmp
            End If
            If dict.TryGetValue("giftvoucherno", tmp) Then
                If tmp Is DBNull.Value Then _giftvoucherno = Nothing Else _giftvoucherno = tmp
            End If
            If dict.TryGetValue("discount_on_total", tmp) Then
                If tmp Is DBNull.Value Then _discount_on_total = Nothing Else _discount_on_total = tmp
            End If
            If dict.TryGetValue("linetotal_exc_min_totaldisc", tmp) Then
                If tmp Is DBNull.Value Then _linetotal_exc_min_totaldisc = Nothing Else _linetotal_exc_min_totaldisc = tmp
            End If
            If dict.TryGetValue("line_discount_amt", tmp) Then
                If tmp Is DBNull.Value Then _line_discount_amt = Nothing Else _line_discount_amt = tmp
            End If
            If dict.TryGetValue("linetotal_exc_notrounded", tmp) Then
                If tmp Is DBNull.Value Then _linetotal_exc_notrounded = Nothing Else _linetotal_exc_notrounded = tmp
            End If
            If dict.TryGetValue("jobcardno", tmp) Then
                If tmp Is DBNull.Value Then _jobcardno = Nothing Else _jobcardno = tmp
            End If
            If dict.TryGetValue("jobcarddetailno", tmp) Then
                If tmp Is DBNull.Value Then _jobcarddetailno = Nothing Else _jobcarddetailno = tmp
            End If
            If dict.TryGetValue("salesorderno", tmp) Then
                If tmp Is DBNull.Value Then _salesorderno = Nothing Else _salesorderno = tmp
            End If
            If dict.TryGetValue("salesorderdetailno", tmp) Then
                If tmp Is DBNull.Value Then _salesorderdetailno = Nothing Else _salesorderdetailno = tmp
            End If
            If dict.TryGetValue("quoteno", tmp) Then
                If tmp Is DBNull.Value Then _quoteno = Nothing Else _quoteno = tmp
            End If
            If dict.TryGetValue("quotedetailno", tmp) Then
                If tmp Is DBNull.Value Then _quotedetailno = Nothing Else _quotedetailno = tmp
            End If
            ' A number converts to Boolean as nonzero for True and zero for False, and the strings
            ' "True" and "False" also convert.
            If dict.TryGetValue("is_grouper", tmp) Then
                If tmp Is DBNull.Value Then _is_grouper = Nothing Else _is_grouper = tmp
            End If
            If dict.TryGetValue("group_heading", tmp) Then
                If tmp Is DBNull.Value Then _group_heading = Nothing Else _group_heading = tmp
            End If
            ' Loaded at full length, matching its setter, which has no cap either.
            If dict.TryGetValue("description_long", tmp) Then
                If tmp Is DBNull.Value Then _description_long = Nothing Else _description_long = tmp
            End If
            If dict.TryGetValue("sending_warehouseno", tmp) Then
                If tmp Is DBNull.Value Then _sending_warehouseno = Nothing Else _sending_warehouseno = tmp
            End If
            If dict.TryGetValue("is_return", tmp) Then
                If tmp Is DBNull.Value Then _is_return = Nothing Else _is_return = tmp
            End If
            If dict.TryGetValue("lot_reference", tmp) Then
                If tmp Is DBNull.Value Then _lot_reference = Nothing Else _lot_reference = tmp
            End If
            If dict.TryGetValue("lotno", tmp) Then
                If tmp Is DBNull.Value Then _lotno = Nothing Else _lotno = tmp
            End If
            If dict.TryGetValue("external_entityno", tmp) Then
                If tmp Is DBNull.Value Then _external_entityno = Nothing Else _external_entityno = tmp
            End If
            If dict.TryGetValue("external_id", tmp) Then
                If tmp Is DBNull.Value Then _external_id = Nothing Else _external_id = tmp
            End If
            If dict.TryGetValue("quantity_collected", tmp) Then
                If tmp Is DBNull.Value Then _quantity_collected = Nothing Else _quantity_collected = tmp
            End If
            If dict.TryGetValue("quantity_creditnoted", tmp) Then
                If tmp Is DBNull.Value Then _quantity_creditnoted = Nothing Else _quantity_creditnoted = tmp
            End If
            If dict.TryGetValue("is_tradein", tmp) Then
                If tmp Is DBNull.Value Then _is_tradein = Nothing Else _is_tradein = tmp
            End If
            If dict.TryGetValue("last_purchase_cost", tmp) Then
                If tmp Is DBNull.Value Then _last_purchase_cost = Nothing Else _last_purchase_cost = tmp
            End If
            ' Nothing and DBNull both leave the date with no value. A boxed Date fills it.
            If dict.TryGetValue("c_modified", tmp) Then
                If tmp Is DBNull.Value Then _c_modified = Nothing Else _c_modified = tmp
            End If
        End Sub

        ''' <summary>
        ''' Returns the raw backing fields, so values that were loaded without clamping or
        ''' truncation come out exactly as stored. Numbers and flags are never DBNull here: an unset
        ''' Integer, Decimal or Boolean appears as 0 or False. A c_modified with no value is boxed
        ''' as Nothing.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' The capacity of 42 matches the column count. It is only a sizing hint, so a new
            ' column needs just its own entry here.
            Dim dict As New Dictionary(Of String, Object)(42)
            ' Each entry boxes a copy of the field, so later changes to this record do not alter
            ' the numbers and flags in a dictionary already returned.
            dict("invoicedetailno") = _invoicedetailno
            dict("costprice") = _costprice
            ' Strings are exported as stored, including Nothing. A consumer sees Nothing, never
            ' DBNull, for missing text.
            dict("description") = _description
            dict("discount_perc") = _discount_perc
            dict("invoiceno") = _invoiceno
            dict("linetotal_exc") = _linetotal_exc
            dict("linetotal_inc") = _linetotal_inc
            dict("lookupcode") = _lookupcode
            dict("note") = _note
            dict("orderer") = _orderer
            dict("quantity") = _quantity
            dict("stock_unit") = _stock_unit
            dict("stockno") = _stockno
            dict("unitprice_exc") = _unitprice_exc
            dict("unitprice_inc") = _unitprice_inc
            dict("vatamount") = _vatamount
            dict("vattype") = _vattype
            dict("giftvoucherno") = _giftvoucherno
            dict("discount_on_total") = _discount_on_total
            dict("linetotal_exc_min_totaldisc") = _linetotal_exc_min_totaldisc
            dict("line_discount_amt") = _line_discount_amt
            dict("linetotal_exc_notrounded") = _linetotal_exc_notrounded
            dict("jobcardno") = _jobcardno
            dict("jobcarddetailno") = _jobcarddetailno
            dict("salesorderno") = _salesorderno
            dict("salesorderdetailno") = _salesorderdetailno
            dict("quoteno") = _quoteno
            dict("quotedetailno") = _quotedetailno
            ' A flag that loaded from NULL is exported as False, the same as an explicit False.
            dict("is_grouper") = _is_grouper
            dict("group_heading") = _group_heading
            dict("description_long") = _description_long
            dict("sending_warehouseno") = _sending_warehouseno
            dict("is_return") = _is_return
            dict("lot_reference") = _lot_reference
            dict("lotno") = _lotno
            dict("external_entityno") = _external_entityno
            dict("external_id") = _external_id
            dict("quantity_collected") = _quantity_collected
            dict("quantity_creditnoted") = _quantity_creditnoted
            dict("is_tradein") = _is_tradein
            dict("last_purchase_cost") = _last_purchase_cost
            dict("c_modified") = _c_modified
            ' Feeding this dictionary back into _FromDictionary restores every field, because
            ' boxed values and Nothing convert back to the same field values.
            Return dict
        End Function

        ''' <summary>
        ''' Loads straight into the backing fields, so none of the setter rules apply here. There is
        ''' no PropertyModify call, no PropertyHasChanged call and no 255-character truncation.
        ''' Decimals are capped only from above with Math.Min and are never raised to
        ''' MinValuePrecisionScale. A column missing from colidx leaves its field as it was. A NULL
        ''' column becomes 0, False, Nothing or a c_modified with no value.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            ' Holds the ordinal found by each TryGetValue. A failed lookup resets it to 0, but
            ' that 0 is never used, because the If then skips the column.
            Dim idx As Integer = 0
            ' colidx maps a column name to its reader ordinal. Only columns present in the result
            ' set are read.
            If colidx.TryGetValue("invoicedetailno", idx) Then
                ' GetInt32 reads the column as a 32-bit integer. A column stored as another
                ' numeric type may make the reader throw instead of converting.
                If reader.IsDBNull(idx) Then _invoicedetailno = Nothing Else _invoicedetailno = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("costprice", idx) Then
                ' Only the upper bound applies on load. A value below MinValuePrecisionScale(12,
                ' 2) is kept as read.
                If reader.IsDBNull(idx) Then _costprice = Nothing Else _costprice = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
            If colidx.TryGetValue("description", idx) Then
                ' Text is taken whole from the reader; the setter's 255-character limit does not
                ' apply on load.
                If reader.IsDBNull(idx) Then _description = Nothing Else _description = reader.GetString(idx)
            End If
            If colidx.TryGetValue("discount_perc", idx) Then
                ' Example: a stored value above the bound comes back as MaxValuePrecisionScale(12,
                ' 2). A stored -5 stays -5, because Math.Min only picks the smaller of the two.
                If reader.IsDBNull(idx) Then _discount_perc = Nothing Else _discount_perc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
            If colidx.TryGetValue("invoiceno", idx) Then
                If reader.IsDBNull(idx) Then _invoiceno = Nothing Else _invoiceno = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("linetotal_exc", idx) Then
                If reader.IsDBNull(idx) Then _linetotal_exc = Nothing Else _linetotal_exc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
            If colidx.TryGetValue("linetotal_inc", idx) Then
                If reader.IsDBNull(idx) Then _linetotal_inc = Nothing Else _linetotal_inc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
            If colidx.TryGetValue("lookupcode", idx) Then
                If reader.IsDBNull(idx) Then _lookupcode = Nothing Else _lookupcode = reader.GetString(idx)
            End If
            If colidx.TryGetValue("note", idx) Then
                If reader.IsDBNull(idx) Then _note = Nothing Else _note = reader.GetString(idx)
            End If
            If colidx.TryGetValue("orderer", idx) Then
                If reader.IsDBNull(idx) Then _orderer = Nothing Else _orderer = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("quantity", idx) Then
                ' Math.Min returns one of its two arguments unchanged, so an in-range quantity
                ' keeps the exact decimal places the reader returned.
                If reader.IsDBNull(idx) Then _quantity = Nothing Else _quantity = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
            If colidx.TryGetValue("stock_unit", idx) Then
                If reader.IsDBNull(idx) Then _stock_unit = Nothing Else _stock_unit = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("stockno", idx) Then
                If reader.IsDBNull(idx) Then _stockno = Nothing Else _stockno = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("unitprice_exc", idx) Then
                If reader.IsDBNull(idx) Then _unitprice_exc = Nothing Else _unitprice_exc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
            If colidx.TryGetValue("unitprice_inc", idx) Then
                If reader.IsDBNull(idx) Then _unitprice_inc = Nothing Else _unitprice_inc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
            If colidx.TryGetValue("vatamount", idx) Then
                If reader.IsDBNull(idx) Then _vatamount = Nothing Else _vatamount = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
            If colidx.TryGetValue("vattype", idx) Then
                If reader.IsDBNull(idx) Then _vattype = Nothing Else _vattype = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("giftvoucherno", idx) Then
                ' Read whole with GetString, so a stored voucher number keeps any leading zeros
                ' and its full length.
                If reader.IsDBNull(idx) Then _giftvoucherno = Nothing Else _giftvoucherno = reader.GetString(idx)
            End If
            If colidx.TryGetValue("discount_on_total", idx) Then
                If reader.IsDBNull(idx) Then _discount_on_total = Nothing Else _discount_on_total = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
            If colidx.TryGetValue("linetotal_exc_min_totaldisc", idx) Then
                If reader.IsDBNull(idx) Then _linetotal_exc_min_totaldisc = Nothing Else _linetotal_exc_min_totaldisc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
            If colidx.TryGetValue("line_discount_amt", idx) Then
                If reader.IsDBNull(idx) Then _line_discount_amt = Nothing Else _line_discount_amt = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
            If colidx.TryGetValue("linetotal_exc_notrounded", idx) Then
                If reader.IsDBNull(idx) Then _linetotal_exc_notrounded = Nothing Else _linetotal_exc_notrounded = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
            If colidx.TryGetValue("jobcardno", idx) Then
                If reader.IsDBNull(idx) Then _jobcardno = Nothing Else _jobcardno = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("jobcarddetailno", idx) Then
                If reader.IsDBNull(idx) Then _jobcarddetailno = Nothing Else _jobcarddetailno = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("salesorderno", idx) Then
                If reader.IsDBNull(idx) Then _salesorderno = Nothing Else _salesorderno = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("salesorderdetailno", idx) Then
                If reader.IsDBNull(idx) Then _salesorderdetailno = Nothing Else _salesorderdetailno = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("quoteno", idx) Then
                If reader.IsDBNull(idx) Then _quoteno = Nothing Else _quoteno = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("quotedetailno", idx) Then
                If reader.IsDBNull(idx) Then _quotedetailno = Nothing Else _quotedetailno = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("is_grouper", idx) Then
                ' GetBoolean expects a column the reader treats as Boolean. A column stored as
                ' some other type may make the reader throw.
                If reader.IsDBNull(idx) Then _is_grouper = Nothing Else _is_grouper = reader.GetBoolean(idx)
            End If
            If colidx.TryGetValue("group_heading", idx) Then
                If reader.IsDBNull(idx) Then _group_heading = Nothing Else _group_heading = reader.GetString(idx)
            End If
            If colidx.TryGetValue("description_long", idx) Then
                ' Read whole, and its setter has no cap either, so this column is never shortened
                ' on any path.
                If reader.IsDBNull(idx) Then _description_long = Nothing Else _description_long = reader.GetString(idx)
            End If
            If colidx.TryGetValue("sending_warehouseno", idx) Then
                If reader.IsDBNull(idx) Then _sending_warehouseno = Nothing Else _sending_warehouseno = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("is_return", idx) Then
                If reader.IsDBNull(idx) Then _is_return = Nothing Else _is_return = reader.GetBoolean(idx)
            End If
            If colidx.TryGetValue("lot_reference", idx) Then
                If reader.IsDBNull(idx) Then _lot_reference = Nothing Else _lot_reference = reader.GetString(idx)
            End If
            If colidx.TryGetValue("lotno", idx) Then
                If reader.IsDBNull(idx) Then _lotno = Nothing Else _lotno = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("external_entityno", idx) Then
                If reader.IsDBNull(idx) Then _external_entityno = Nothing Else _external_entityno = reader.GetInt32(idx)
            End If
            If colidx.TryGetValue("external_id", idx) Then
                If reader.IsDBNull(idx) Then _external_id = Nothing Else _external_id = reader.GetString(idx)
            End If
            If colidx.TryGetValue("quantity_collected", idx) Then
                If reader.IsDBNull(idx) Then _quantity_collected = Nothing Else _quantity_collected = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
            If colidx.TryGetValue("quantity_creditnoted", idx) Then
                If reader.IsDBNull(idx) Then _quantity_creditnoted = Nothing Else _quantity_creditnoted = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
            If colidx.TryGetValue("is_tradein", idx) Then
                If reader.IsDBNull(idx) Then _is_tradein = Nothing Else _is_tradein = reader.GetBoolean(idx)
            End If
            If colidx.TryGetValue("last_purchase_cost", idx) Then
                If reader.IsDBNull(idx) Then _last_purchase_cost = Nothing Else _last_purchase_cost = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
            End If
            ' GetDateTime's result widens to Nullable(Of Date) on assignment, keeping whatever
            ' Kind the reader gives it.
            If colidx.TryGetValue("c_modified", idx) Then
                ' A NULL c_modified gives a Nullable with no value. This is the only column where
                ' NULL stays distinct from a default.
                If reader.IsDBNull(idx) Then _c_modified = Nothing Else _c_modified = reader.GetDateTime(idx)
            End If
        End Sub

#End Region
    End Class
End Namespace
