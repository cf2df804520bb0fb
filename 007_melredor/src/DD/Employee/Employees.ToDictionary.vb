' Copies each backing field of an Employees instance into a string-keyed dictionary, one entry per
' field, 114 entries in all. The method overrides DDbase's _ToDictionary, so code holding the
' object as DDbase gets this employee-specific map. Most keys are the lowercase field name without
' its leading underscore, but a few lookup-number fields drop their "no" suffix in the key.
' Nothing is computed or checked: each value is the field's current content, boxed to Object for
' value types.
#Region "Imports"

Imports FirebirdSql.Data.FirebirdClient
Imports melredor.DD

#End Region

Namespace DD.Employee
Partial Public Class Employees
    Inherits DDbase

#Region "Member Variables"

#End Region

#Region " Overrides Functions "
    ''' <summary>
    ''' A new dictionary is built on each call, so adding or removing keys in the result leaves the
    ''' employee's fields as they were.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The initial capacity of 114 equals the number of entries added below, so the dictionary
        ' fills without growing. When a field is added or removed, keep this number in step to
        ' preserve that; a mismatch only costs a resize.
        Dim data As New Dictionary(Of String, Object)(114)

        ' Assignment through the indexer replaces any existing value. A key repeated further down
        ' would therefore silently keep only the later field and leave fewer than 114 entries, so
        ' every key must stay distinct.
        data("empno") = _empno
        data("username") = _username
        data("add1") = _add1
        data("add2") = _add2
        data("aktief") = _aktief
        data("bankaccno") = _bankaccno
        data("bankbranchno") = _bankbranchno
        data("bankno") = _bankno
        data("banktypeno") = _banktypeno
        data("birthdate") = _birthdate
        data("branchno") = _branchno
        ' The key here is "city" while the field is _cityno. Country, department, province,
        ' suburb, title and useredit follow the same pattern, so anything reading this map must
        ' use the short key, not the field name.
        data("city") = _cityno
        data("comm_per") = _comm_per
        data("commissionl2") = _commissionl2
        data("commissionl3") = _commissionl3
        data("contractworker") = _contractworker
        data("country") = _countryno
        data("datedischarge") = _datedischarge
        data("datehire") = _datehire
        data("datelastincrease") = _datelastincrease
        data("dayspermonth") = _dayspermonth
        data("deductiontype") = _deductiontype
        data("department") = _departmentno
        data("diary") = _diary
        data("directiveno") = _directiveno
        data("editdate") = _editdate
        data("empcode") = _empcode
        data("firstname") = _firstname
        data("gender") = _gender
        data("homephone") = _homephone
        data("hourlyrate") = _hourlyrate
        data("hrsperday") = _hrsperday
        data("idno") = _idno
        data("initials") = _initials
        data("irp5certno") = _irp5certno
        data("lastname") = _lastname
        data("leavedays") = _leavedays
        data("maritalno") = _maritalno
        data("medical") = _medical
        data("medicalfundno") = _medicalfundno
        data("mobile") = _mobile
        data("myteam") = _myteam
        data("natureno") = _natureno
        data("nochildren") = _nochildren
        data("nota") = _nota
        data("overholiday") = _overholiday
        data("overnormal") = _overnormal
        data("oversaturday") = _oversaturday
        data("oversunday") = _oversunday
        data("passportno") = _passportno
        data("passw") = _passw
        data("payfrequencono") = _payfrequencono
        data("paymethodno") = _paymethodno
        data("paytaxno") = _paytaxno
        data("pension") = _pension
        data("photo") = _photo
        data("postalcode") = _postalcode
        data("previousemployer") = _previousemployer
        data("province") = _provinceno
        data("provpensfund") = _provpensfund
        data("race") = _race
        data("revenueoffice") = _revenueoffice
        data("salestarget") = _salestarget
        data("sdl") = _sdl
        data("securitygroupno") = _securitygroupno
        data("serverno") = _serverno
        data("suburb") = _suburbno
        data("supervisorno") = _supervisorno
        data("supervisorl2") = _supervisorl2
        data("supervisorl3") = _supervisorl3
        data("taxno") = _taxno
        data("title") = _titleno
        data("uifno") = _uifno
        data("unionmember") = _unionmember
        data("unionname") = _unionname
        data("unionno") = _unionno
        data("useredit") = _usereditno
        data("workholiday") = _workholiday
        data("worknormal") = _worknormal
        data("worksaturday") = _worksaturday
        data("worksunday") = _worksunday
        ' From here to the end, each key is the field name minus its leading underscore, inner
        ' underscores kept. For example, _is_open_atlogin_invoice becomes
        ' "is_open_atlogin_invoice".
        data("is_open_atlogin_invoice") = _is_open_atlogin_invoice
        data("is_open_atlogin_invoice_only") = _is_open_atlogin_invoice_only
        data("customer_conv_aboutno") = _customer_conv_aboutno
        data("is_open_atlogin_dashboard") = _is_open_atlogin_dashboard
        data("is_open_atlogin_touchinv") = _is_open_atlogin_touchinv
        data("is_open_atlogin_touchinv_only") = _is_open_atlogin_touchinv_only
        data("email") = _email
        data("designationno") = _designationno
        ' The custom entries come in four kinds (bool, date, int, str) with three slots each,
        ' giving twelve keys numbered 1 to 3.
        data("custom_bool1") = _custom_bool1
        data("custom_bool2") = _custom_bool2
        data("custom_bool3") = _custom_bool3
        data("custom_date1") = _custom_date1
        data("custom_date2") = _custom_date2
        data("custom_date3") = _custom_date3
        data("custom_int1") = _custom_int1
        data("custom_int2") = _custom_int2
        data("custom_int3") = _custom_int3
        data("custom_str1") = _custom_str1
        data("custom_str2") = _custom_str2
        data("custom_str3") = _custom_str3
        data("warehouseno") = _warehouseno
        data("minimumpricelevel") = _minimumpricelevel
        data("is_timeclock") = _is_timeclock
        data("is_fingerprintregistered") = _is_fingerprintregistered
        data("pay_night_holiday") = _pay_night_holiday
        data("pay_night_normal") = _pay_night_normal
        data("pay_night_saturday") = _pay_night_saturday
        data("pay_night_sunday") = _pay_night_sunday
        data("web_passwordhash") = _web_passwordhash
        data("web_authenticatorkey") = _web_authenticatorkey
        data("web_recoverykeys") = _web_recoverykeys
        data("web_twofactorenabled") = _web_twofactorenabled
        data("is_autologout") = _is_autologout

        ' A field holding Nothing still produces its key, with a Nothing value. A caller can
        ' therefore rely on ContainsKey for every key above, whatever the employee's data, but
        ' must handle Nothing values itself.
        Return data
    End Function
#End Region

End Class
End Namespace
