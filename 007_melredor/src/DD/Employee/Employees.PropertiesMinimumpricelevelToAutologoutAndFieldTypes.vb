' Defines part of the Employees data object: serializable properties with change tracking, plus a
' map from field name to type. Every setter replaces the incoming value with the result of
' PropertyModify, compares it with the backing field, and writes the field and calls
' PropertyHasChanged only when they differ. Decimal pay setters first clamp the value to the
' MinValuePrecisionScale/MaxValuePrecisionScale bounds for (11, 2) unless _ddx is loading. String
' setters first truncate to a fixed length, and a truncation alone counts as a change.
' _SanitizeDictionary pairs a freshly built _Fields map with the caller's dictionary and hands
' both to SanitizeDictionary.
Imports System.Runtime.Serialization
Imports melredor.Common
Imports melredor.Employee
Imports melredor.Main
Imports melredor.Customer

Namespace DD.Employee


Partial Public Class Employees
    Inherits DDbase

    ''' <summary>
    ''' DataMember makes this property part of the data contract, so a DataContractSerializer reads
    ''' it through the getter and writes it through the setter. The change-tracking logic below
    ''' therefore also runs during deserialization.
    ''' </summary>
    <DataMember()>
    Public Overridable Property minimumpricelevel() As Integer
        Get
            Return _minimumpricelevel
        End Get
        Set(ByVal value As Integer)
            Dim changed As Boolean = False
            ' The value returned by PropertyModify replaces the argument before the comparison, so
            ' both the equality check and the stored field use the modified value rather than the
            ' caller's original.
            value = PropertyModify("minimumpricelevel", value)
            ' Assigning the current value is a no-op. For example, if _minimumpricelevel is 3 and
            ' 3 is set, changed stays False, and neither the field write nor PropertyHasChanged
            ' happens.
            If _minimumpricelevel <> value Then changed = True
            If changed Then
                _minimumpricelevel = value
                PropertyHasChanged("minimumpricelevel")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property is_timeclock() As Boolean
        Get
            Return _is_timeclock
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            value = PropertyModify("is_timeclock", value)
            ' Boolean properties have no range or length step. The only way this setter ends up
            ' doing nothing is when PropertyModify's result equals the current flag.
            If _is_timeclock <> value Then changed = True
            If changed Then
                _is_timeclock = value
                PropertyHasChanged("is_timeclock")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property is_fingerprintregistered() As Boolean
        Get
            Return _is_fingerprintregistered
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            value = PropertyModify("is_fingerprintregistered", value)
            If _is_fingerprintregistered <> value Then changed = True
            If changed Then
                _is_fingerprintregistered = value
                PropertyHasChanged("is_fingerprintregistered")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property pay_night_holiday() As Decimal
        Get
            Return _pay_night_holiday
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' The upper bound is checked before the lower one. A value above the maximum is
            ' replaced by the maximum, and then it is tested against the minimum as well.
            If value > MaxValuePrecisionScale(11, 2) Then
                ' OrElse short-circuits, so _ddx._loading is read only when _ddx exists. With no
                ' _ddx the value is always clamped; while _ddx is loading, an out-of-range value
                ' is kept as given.
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(11, 2)
            End If
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(11, 2)
            End If
            ' PropertyModify runs after clamping, so it receives the clamped value. Its result is
            ' not clamped again before being stored.
            value = PropertyModify("pay_night_holiday", value)
            ' Decimal comparison is numeric, not by scale. If the field holds 1.50 and 1.5 is
            ' assigned, the values compare equal, so nothing is written or signalled and the
            ' stored scale stays as it was.
            If _pay_night_holiday <> value Then changed = True
            If changed Then
                _pay_night_holiday = value
                PropertyHasChanged("pay_night_holiday")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property pay_night_normal() As Decimal
        Get
            Return _pay_night_normal
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            If value > MaxValuePrecisionScale(11, 2) Then
                ' Same loading rule as pay_night_holiday: clamping is skipped only while an
                ' attached _ddx reports _loading.
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(11, 2)
            End If
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(11, 2)
            End If
            value = PropertyModify("pay_night_normal", value)
            If _pay_night_normal <> value Then changed = True
            If changed Then
                _pay_night_normal = value
                PropertyHasChanged("pay_night_normal")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property pay_night_saturday() As Decimal
        Get
            Return _pay_night_saturday
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' The (11, 2) bounds are shared by all four night-pay properties, so changing the
            ' precision here without changing it in the sibling setters would make them clamp
            ' differently.
            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(11, 2)
            End If
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(11, 2)
            End If
            value = PropertyModify("pay_night_saturday", value)
            If _pay_night_saturday <> value Then changed = True
            If changed Then
                _pay_night_saturday = value
                PropertyHasChanged("pay_night_saturday")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property pay_night_sunday() As Decimal
        Get
            Return _pay_night_sunday
        End Get
        Set(ByVal value As Decimal)
            Dim changed As Boolean = False
            ' As in the other night-pay setters, the maximum is applied first, then the minimum,
            ' and only then PropertyModify.
            If value > MaxValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MaxValuePrecisionScale(11, 2)
            End If
            If value < MinValuePrecisionScale(11, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then value = MinValuePrecisionScale(11, 2)
            End If
            value = PropertyModify("pay_night_sunday", value)
            If _pay_night_sunday <> value Then changed = True
            If changed Then
                _pay_night_sunday = value
                PropertyHasChanged("pay_night_sunday")
            End If
        End Set
    End Property

    ''' <summary>
    ''' String property truncated to 256 characters; Nothing is accepted and stored as Nothing.
    ''' </summary>
    <DataMember()>
    Public Overridable Property web_passwordhash() As String
        Get
            Return _web_passwordhash
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            ' A truncated value forces changed to True before any comparison. For example, setting
            ' a 300-character string keeps its first 256 characters and fires PropertyHasChanged
            ' even if the stored value already equals those 256 characters.
            If value IsNot Nothing AndAlso value.Length > 256 Then value = value.Substring(0, 256) : changed = True
            value = PropertyModify("web_passwordhash", value)
            ' Nothing assigned over Nothing is no change, and Nothing over a non-Nothing value is
            ' a change. The Nothing test must come first, because the else branch calls Equals on
            ' value.
            If value Is Nothing Then
                If _web_passwordhash IsNot Nothing Then changed = True
            Else
                ' String.Equals(String) is an ordinal, case-sensitive comparison, so a change in
                ' letter case alone counts as a change. Calling it on value rather than on the
                ' field also covers a field that is still Nothing.
                If Not value.Equals(_web_passwordhash) Then changed = True
            End If
            If changed Then
                _web_passwordhash = value
                PropertyHasChanged("web_passwordhash")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property web_authenticatorkey() As String
        Get
            Return _web_authenticatorkey
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            ' Limit for this key is 64 characters. The forced-change rule from truncation applies
            ' exactly as in web_passwordhash.
            If value IsNot Nothing AndAlso value.Length > 64 Then value = value.Substring(0, 64) : changed = True
            value = PropertyModify("web_authenticatorkey", value)
            If value Is Nothing Then
                If _web_authenticatorkey IsNot Nothing Then changed = True
            Else
                ' Case-sensitive ordinal comparison; only a difference in content, including case,
                ' marks the property changed.
                If Not value.Equals(_web_authenticatorkey) Then changed = True
            End If
            If changed Then
                _web_authenticatorkey = value
                PropertyHasChanged("web_authenticatorkey")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property web_recoverykeys() As String
        Get
            Return _web_recoverykeys
        End Get
        Set(ByVal value As String)
            Dim changed As Boolean = False
            ' web_recoverykeys allows up to 1024 characters. Longer input is cut to its first 1024
            ' characters and always treated as changed.
            If value IsNot Nothing AndAlso value.Length > 1024 Then value = value.Substring(0, 1024) : changed = True
            value = PropertyModify("web_recoverykeys", value)
            If value Is Nothing Then
                If _web_recoverykeys IsNot Nothing Then changed = True
            Else
                If Not value.Equals(_web_recoverykeys) Then changed = True
            End If
            If changed Then
                _web_recoverykeys = value
                PropertyHasChanged("web_recoverykeys")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property web_twofactorenabled() As Boolean
        Get
            Return _web_twofactorenabled
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            ' Boolean setter with no truncation or clamping; change detection depends only on
            ' PropertyModify's result versus _web_twofactorenabled.
            value = PropertyModify("web_twofactorenabled", value)
            If _web_twofactorenabled <> value Then changed = True
            If changed Then
                _web_twofactorenabled = value
                PropertyHasChanged("web_twofactorenabled")
            End If
        End Set
    End Property

    <DataMember()>
    Public Overridable Property is_autologout() As Boolean
        Get
            Return _is_autologout
        End Get
        Set(ByVal value As Boolean)
            Dim changed As Boolean = False
            ' Same pattern: only a result from PropertyModify that differs from _is_autologout
            ' triggers the write and PropertyHasChanged.
            value = PropertyModify("is_autologout", value)
            If _is_autologout <> value Then changed = True
            If changed Then
                _is_autologout = value
                PropertyHasChanged("is_autologout")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds a new name-to-type map on every call; nothing is cached between calls. The argument
    ''' 114 is only an initial capacity, not a limit, so the dictionary grows to hold all 132
    ''' entries below.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' The dictionary uses the default string comparer, which is case-sensitive. That is why
        ' pairs such as "city" and "City" below are two separate keys.
        Dim d As New Dictionary(Of String, Type)(114)
        ' The indexer assignment overwrites a repeated key instead of throwing, so a duplicated
        ' name would silently keep the last type written.
        d("empno") = GetType(Integer)
        d("username") = GetType(String)
        d("add1") = GetType(String)
        d("add2") = GetType(String)
        d("aktief") = GetType(Boolean)
        d("bankaccno") = GetType(String)
        ' Many lookup numbers appear twice: a lowercase "...no" key and a capitalised key, both
        ' Nullable(Of Integer), for example "bankbranchno" and "Bankbranch". Some pairs share the
        ' same spelling in different case, such as "province" and "Province".
        d("bankbranchno") = GetType(Nullable(Of Integer))
        d("Bankbranch") = GetType(Nullable(Of Integer))
        d("bankno") = GetType(Nullable(Of Integer))
        d("Bank") = GetType(Nullable(Of Integer))
        d("banktypeno") = GetType(Nullable(Of Integer))
        d("Banktype") = GetType(Nullable(Of Integer))
        d("birthdate") = GetType(Nullable(Of Date))
        d("branchno") = GetType(Nullable(Of Integer))
        d("Branch") = GetType(Nullable(Of Integer))
        d("city") = GetType(Nullable(Of Integer))
        d("City") = GetType(Nullable(Of Integer))
        d("comm_per") = GetType(Decimal)
        d("commissionl2") = GetType(Decimal)
        d("commissionl3") = GetType(Decimal)
        d("contractworker") = GetType(Boolean)
        d("country") = GetType(Nullable(Of Integer))
        d("Country") = GetType(Nullable(Of Integer))
        d("datedischarge") = GetType(Nullable(Of Date))
        d("datehire") = GetType(Nullable(Of Date))
        d("datelastincrease") = GetType(Nullable(Of Date))
        d("dayspermonth") = GetType(Decimal)
        d("deductiontype") = GetType(String)
        d("department") = GetType(Nullable(Of Integer))
        d("Department") = GetType(Nullable(Of Integer))
        d("diary") = GetType(Integer)
        d("directiveno") = GetType(String)
        d("editdate") = GetType(Nullable(Of Date))
        d("empcode") = GetType(String)
        d("firstname") = GetType(String)
        d("gender") = GetType(String)
        d("homephone") = GetType(String)
        d("hourlyrate") = GetType(Decimal)
        d("hrsperday") = GetType(Decimal)
        d("idno") = GetType(String)
        d("initials") = GetType(String)
        d("irp5certno") = GetType(Integer)
        d("lastname") = GetType(String)
        d("leavedays") = GetType(Decimal)
        d("maritalno") = GetType(Integer)
        d("medical") = GetType(Decimal)
        d("medicalfundno") = GetType(Integer)
        d("mobile") = GetType(String)
        d("myteam") = GetType(Integer)
        d("natureno") = GetType(Integer)
        d("nochildren") = GetType(Integer)
        d("nota") = GetType(String)
        d("overholiday") = GetType(Decimal)
        d("overnormal") = GetType(Decimal)
        d("oversaturday") = GetType(Decimal)
        d("oversunday") = GetType(Decimal)
        d("passportno") = GetType(String)
        d("passw") = GetType(String)
        d("payfrequencono") = GetType(Nullable(Of Integer))
        d("Payfrequenco") = GetType(Nullable(Of Integer))
        d("paymethodno") = GetType(Nullable(Of Integer))
        d("Paymethod") = GetType(Nullable(Of Integer))
        d("paytaxno") = GetType(Integer)
        d("pension") = GetType(Decimal)
        ' Only "photo" is registered with an array type, Byte().
        d("photo") = GetType(Byte())
        d("postalcode") = GetType(String)
        d("previousemployer") = GetType(String)
        d("province") = GetType(Nullable(Of Integer))
        d("Province") = GetType(Nullable(Of Integer))
        d("provpensfund") = GetType(Integer)
        d("race") = GetType(Integer)
        d("revenueoffice") = GetType(Integer)
        d("salestarget") = GetType(Decimal)
        d("sdl") = GetType(Integer)
        d("securitygroupno") = GetType(Nullable(Of Integer))
        d("Securitygroup") = GetType(Nullable(Of Integer))
        d("serverno") = GetType(Integer)
        d("suburb") = GetType(Nullable(Of Integer))
        d("Suburb") = GetType(Nullable(Of Integer))
        d("supervisorno") = GetType(Nullable(Of Integer))
        d("Supervisor") = GetType(Nullable(Of Integer))
        d("supervisorl2") = GetType(Decimal)
        d("supervisorl3") = GetType(Decimal)
        d("taxno") = GetType(String)
        d("title") = GetType(Nullable(Of Integer))
        d("Title") = GetType(Nullable(Of Integer))
        d("uifno") = GetType(String)
        d("unionmember") = GetType(Boolean)
        d("unionname") = GetType(Integer)
        d("unionno") = GetType(String)
        ' The "useredit"/"Useredit" pair follows the same lowercase/capitalised doubling, both
        ' Nullable(Of Integer).
        d("useredit") = GetType(Nullable(Of Integer))
        d("Useredit") = GetType(Nullable(Of Integer))
        d("workholiday") = GetType(Decimal)
        d("worknormal") = GetType(Decimal)
        d("worksaturday") = GetType(Decimal)
        d("worksunday") = GetType(Decimal)
        d("is_open_atlogin_invoice") = GetType(Boolean)
        d("is_open_atlogin_invoice_only") = GetType(Boolean)
        d("customer_conv_aboutno") = GetType(Nullable(Of Integer))
        d("Customer_Conv_About") = GetType(Nullable(Of Integer))
        d("is_open_atlogin_dashboard") = GetType(Boolean)
        d("is_open_atlogin_touchinv") = GetType(Boolean)
        d("is_open_atlogin_touchinv_only") = GetType(Boolean)
        d("email") = GetType(String)
        d("designationno") = GetType(Nullable(Of Integer))
        d("Designation") = GetType(Nullable(Of Integer))
        d("custom_bool1") = GetType(Boolean)
        d("custom_bool2") = GetType(Boolean)
        d("custom_bool3") = GetType(Boolean)
        d("custom_date1") = GetType(Nullable(Of Date))
        d("custom_date2") = GetType(Nullable(Of Date))
        d("custom_date3") = GetType(Nullable(Of Date))
        d("custom_int1") = GetType(Integer)
        d("custom_int2") = GetType(Integer)
        d("custom_int3") = GetType(Integer)
        d("custom_str1") = GetType(String)
        d("custom_str2") = GetType(String)
        d("custom_str3") = GetType(String)
        d("warehouseno") = GetType(Nullable(Of Integer))
        d("Warehouse") = GetType(Nullable(Of Integer))
        ' These last entries describe the properties declared above, with the same CLR types:
        ' Integer, Boolean, Decimal and String. A property added here needs a matching entry so
        ' the map stays in step with the class.
        d("minimumpricelevel") = GetType(Integer)
        d("is_timeclock") = GetType(Boolean)
        d("is_fingerprintregistered") = GetType(Boolean)
        d("pay_night_holiday") = GetType(Decimal)
        d("pay_night_normal") = GetType(Decimal)
        d("pay_night_saturday") = GetType(Decimal)
        d("pay_night_sunday") = GetType(Decimal)
        d("web_passwordhash") = GetType(String)
        d("web_authenticatorkey") = GetType(String)
        d("web_recoverykeys") = GetType(String)
        d("web_twofactorenabled") = GetType(Boolean)
        d("is_autologout") = GetType(Boolean)
        Return d
    End Function

    ''' <summary>
    ''' Public shared entry point that takes a caller's dictionary of field values and returns the
    ''' dictionary produced by SanitizeDictionary.
    ''' </summary>
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        ' _Fields() is evaluated on each call, so every sanitize call builds the 132-entry map
        ' afresh before passing it, together with dict, to SanitizeDictionary.
        Return SanitizeDictionary(_Fields(), dict)
    End Function

End Class
End Namespace
