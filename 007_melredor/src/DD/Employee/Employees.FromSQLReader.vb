' Fills the backing fields of one Employees object from the reader's current row, overriding the
' base class's _FromSQLReader. The caller positions the reader on a row and passes colidx, which
' maps the column names used here to ordinals. Every column takes the same path: look up its
' ordinal, test it for DB null, then call the typed getter. Nulls become Nothing, 0 or False, and
' decimals are capped by Main.MaxValuePrecisionScale. The method reads only the current row and
' writes only this object's fields, and it never advances or closes the reader, so the caller
' keeps control of both.
Namespace DD.Employee

    Partial Public Class Employees

        Inherits DDbase

        ''' <summary>
        ''' Copies one row into the backing fields. Only columns listed in colidx are read. A field
        ''' whose column is missing from colidx keeps its previous value, so a partial SELECT
        ''' updates part of the object and leaves the rest as it was. Each block sets only its own
        ''' field and reads no other, so the blocks can be reordered or removed one at a time.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            ' Reused as the out argument of every TryGetValue call. Its starting value is never
            ' read, because each block uses i only after a successful lookup.
            Dim i As Integer = 0

        ' IsDBNull is checked before every typed getter because typed getters cannot return a null
        ' column. A null empno becomes 0, so 0 also stands for "no employee number read".
        If colidx.TryGetValue("empno", i) Then
            ' Getting here means "empno" matched a key under colidx's own comparer. With the
            ' default ordinal comparer, a key stored as "EmpNo" would not match, and the block
            ' would be skipped as if the column were absent.
            If Not reader.IsDBNull(i) Then
                ' Whether GetInt32 converts other stored types is up to the provider. With
                ' SqlClient, for example, a bigint or decimal column throws InvalidCastException
                ' instead of narrowing.
                _empno = reader.GetInt32(i)
            Else
                _empno = 0
            End If
        End If

        ' A null string column is stored as Nothing, not as an empty string. Callers must handle
        ' Nothing for every string field set here.
        If colidx.TryGetValue("username", i) Then
            ' Worked case: if colidx has no "username", _username is left unchanged. If the column
            ' is present and null, it becomes Nothing. If the column holds "", it becomes an empty
            ' string. Only the last case gives an empty string.
            If Not reader.IsDBNull(i) Then
                _username = reader.GetString(i)
            Else
                _username = Nothing
            End If
        End If

        ' add1 and add2 are looked up and tested separately, so one row can leave one address line
        ' set to text and the other set to Nothing.
        If colidx.TryGetValue("add1", i) Then
            If Not reader.IsDBNull(i) Then
                _add1 = reader.GetString(i)
            Else
                _add1 = Nothing
            End If
        End If

        If colidx.TryGetValue("add2", i) Then
            If Not reader.IsDBNull(i) Then
                _add2 = reader.GetString(i)
            Else
                _add2 = Nothing
            End If
        End If

        ' A null boolean column reads as False. After loading, the flag cannot tell "not set"
        ' apart from "set to false".
        If colidx.TryGetValue("aktief", i) Then
            ' GetBoolean expects a boolean or bit column. Whether a provider accepts another type,
            ' such as a small integer, depends on that provider.
            If Not reader.IsDBNull(i) Then
                _aktief = reader.GetBoolean(i)
            Else
                _aktief = False
            End If
        End If

        ' bankaccno is read as text, so a stored value such as "0012345" keeps its leading zeros,
        ' unlike the bank numbers read with GetInt32 below.
        If colidx.TryGetValue("bankaccno", i) Then
            If Not reader.IsDBNull(i) Then
                _bankaccno = reader.GetString(i)
            Else
                _bankaccno = Nothing
            End If
        End If

        ' Assigning Nothing gives the field's type default. For a plain Integer that is 0, the
        ' same as the other integer blocks that assign 0 directly. For a nullable field it stays
        ' empty. Which of the two happens depends on how the field is declared, not on this line.
        If colidx.TryGetValue("bankbranchno", i) Then
            If Not reader.IsDBNull(i) Then
                _bankbranchno = reader.GetInt32(i)
            Else
                _bankbranchno = Nothing
            End If
        End If

        ' bankno and banktypeno follow the same Nothing-on-null pattern as bankbranchno, so what a
        ' null leaves in them also depends on how each field is declared.
        If colidx.TryGetValue("bankno", i) Then
            If Not reader.IsDBNull(i) Then
                _bankno = reader.GetInt32(i)
            Else
                _bankno = Nothing
            End If
        End If

        If colidx.TryGetValue("banktypeno", i) Then
            If Not reader.IsDBNull(i) Then
                _banktypeno = reader.GetInt32(i)
            Else
                _banktypeno = Nothing
            End If
        End If

        ' For a Date field, Nothing means DateTime.MinValue. For a nullable date it means no
        ' value. Code that tests these dates for "unset" must match the declared type.
        If colidx.TryGetValue("birthdate", i) Then
            If Not reader.IsDBNull(i) Then
                ' GetDateTime returns whatever time-of-day part the column holds. Nothing here
                ' strips it down to a date, so comparisons against plain dates must allow for it.
                _birthdate = reader.GetDateTime(i)
            Else
                _birthdate = Nothing
            End If
        End If

        If colidx.TryGetValue("branchno", i) Then
            ' branchno is a separate block from bankbranchno. One can load while the other keeps
            ' its old value, depending on which columns the SELECT returned.
            If Not reader.IsDBNull(i) Then
                _branchno = reader.GetInt32(i)
            Else
                _branchno = Nothing
            End If
        End If

        ' The lookup key and the field name differ here: "city" fills _cityno. The same holds for
        ' "country", "department", "province", "suburb", "title" and "useredit". Renaming either
        ' side without the other silently stops the field from loading, because a missing key is
        ' simply skipped.
        If colidx.TryGetValue("city", i) Then
            If Not reader.IsDBNull(i) Then
                _cityno = reader.GetInt32(i)
            Else
                _cityno = Nothing
            End If
        End If

        ' Math.Min only limits from above. A value over the bound is replaced by the bound, not
        ' rejected. A value under it, including any negative, passes through unchanged. For
        ' example, with a bound of 999.99, a stored 1250.00 loads as 999.99 and -1250.00 loads as
        ' -1250.00.
        If colidx.TryGetValue("comm_per", i) Then
            If Not reader.IsDBNull(i) Then
                ' Math.Min returns one of its two arguments unchanged. A value equal to the bound
                ' loads as is, only a strictly larger one is replaced, and extra decimal places in
                ' a value under the bound are not rounded away.
                _comm_per = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(8, 2))
            Else
                ' Null decimal columns load as 0. A later calculation cannot tell a missing rate
                ' from a zero rate.
                _comm_per = 0
            End If
        End If

        If colidx.TryGetValue("commissionl2", i) Then
            If Not reader.IsDBNull(i) Then
                ' Most money and rate columns in this method use the (11, 2) bound. The pair
                ' passed must match each column's own definition, or values get capped at the
                ' wrong limit.
                _commissionl2 = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                ' Here the literal 0 is assigned, not Nothing. A null commissionl2 therefore gives
                ' 0 whatever the field's declared type.
                _commissionl2 = 0
            End If
        End If

        If colidx.TryGetValue("commissionl3", i) Then
            If Not reader.IsDBNull(i) Then
                ' The bound is computed by a fresh MaxValuePrecisionScale call for every capped
                ' column on every row. Nothing here caches it between blocks or rows.
                _commissionl3 = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _commissionl3 = 0
            End If
        End If

        If colidx.TryGetValue("contractworker", i) Then
            If Not reader.IsDBNull(i) Then
                ' contractworker loads False both for a null and for a stored false, like the
                ' other boolean blocks.
                _contractworker = reader.GetBoolean(i)
            Else
                _contractworker = False
            End If
        End If

        If colidx.TryGetValue("country", i) Then
            If Not reader.IsDBNull(i) Then
                _countryno = reader.GetInt32(i)
            Else
                _countryno = Nothing
            End If
        End If

        If colidx.TryGetValue("datedischarge", i) Then
            If Not reader.IsDBNull(i) Then
                ' A null datedischarge gets the same default as any other null date field.
                _datedischarge = reader.GetDateTime(i)
            Else
                _datedischarge = Nothing
            End If
        End If

        ' If both datehire and datedischarge load as null, they hold equal values. Code that
        ' orders or subtracts these two dates must check for that default before comparing.
        If colidx.TryGetValue("datehire", i) Then
            If Not reader.IsDBNull(i) Then
                _datehire = reader.GetDateTime(i)
            Else
                _datehire = Nothing
            End If
        End If

        If colidx.TryGetValue("datelastincrease", i) Then
            If Not reader.IsDBNull(i) Then
                ' datelastincrease is copied as stored. Nothing here relates it to datehire or
                ' checks that it comes after it.
                _datelastincrease = reader.GetDateTime(i)
            Else
                _datelastincrease = Nothing
            End If
        End If

        ' dayspermonth and hrsperday share the smaller (5, 2) bound. Widening either column
        ' without changing its bound here keeps clamping values that now fit.
        If colidx.TryGetValue("dayspermonth", i) Then
            If Not reader.IsDBNull(i) Then
                ' Worked case: if the bound for (5, 2) were 999.99, a stored 22.50 loads as 22.50.
                ' A stored 1000.00 loads as 999.99, and -3.00 loads as -3.00.
                _dayspermonth = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(5, 2))
            Else
                _dayspermonth = 0
            End If
        End If

        If colidx.TryGetValue("deductiontype", i) Then
            If Not reader.IsDBNull(i) Then
                ' deductiontype is kept as the raw string. No check against a list of allowed
                ' values happens here.
                _deductiontype = reader.GetString(i)
            Else
                _deductiontype = Nothing
            End If
        End If

        If colidx.TryGetValue("department", i) Then
            If Not reader.IsDBNull(i) Then
                _departmentno = reader.GetInt32(i)
            Else
                _departmentno = Nothing
            End If
        End If

        If colidx.TryGetValue("diary", i) Then
            If Not reader.IsDBNull(i) Then
                ' diary is an integer where a null and a stored 0 both end up as 0 after loading.
                _diary = reader.GetInt32(i)
            Else
                _diary = 0
            End If
        End If

        If colidx.TryGetValue("directiveno", i) Then
            If Not reader.IsDBNull(i) Then
                _directiveno = reader.GetString(i)
            Else
                _directiveno = Nothing
            End If
        End If

        If colidx.TryGetValue("editdate", i) Then
            If Not reader.IsDBNull(i) Then
                ' editdate is only copied from the row. This method does not stamp it with the
                ' current time.
                _editdate = reader.GetDateTime(i)
            Else
                _editdate = Nothing
            End If
        End If

        If colidx.TryGetValue("empcode", i) Then
            If Not reader.IsDBNull(i) Then
                ' empcode is text and empno is an integer. Each loads on its own, so a SELECT that
                ' returns only one of them leaves the other unchanged.
                _empcode = reader.GetString(i)
            Else
                _empcode = Nothing
            End If
        End If

        If colidx.TryGetValue("firstname", i) Then
            If Not reader.IsDBNull(i) Then
                ' firstname, initials and lastname are copied without trimming. If a column is
                ' fixed-width, the padding the provider returns stays in the field.
                _firstname = reader.GetString(i)
            Else
                _firstname = Nothing
            End If
        End If

        If colidx.TryGetValue("gender", i) Then
            If Not reader.IsDBNull(i) Then
                _gender = reader.GetString(i)
            Else
                _gender = Nothing
            End If
        End If

        If colidx.TryGetValue("homephone", i) Then
            If Not reader.IsDBNull(i) Then
                _homephone = reader.GetString(i)
            Else
                _homephone = Nothing
            End If
        End If

        ' hourlyrate is the only column capped with (9, 2). comm_per and leavedays use (8, 2).
        If colidx.TryGetValue("hourlyrate", i) Then
            If Not reader.IsDBNull(i) Then
                ' Each capped block passes its own pair, so changing the (9, 2) here affects only
                ' hourlyrate and no other column.
                _hourlyrate = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(9, 2))
            Else
                _hourlyrate = 0
            End If
        End If

        If colidx.TryGetValue("hrsperday", i) Then
            If Not reader.IsDBNull(i) Then
                _hrsperday = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(5, 2))
            Else
                _hrsperday = 0
            End If
        End If

        If colidx.TryGetValue("idno", i) Then
            If Not reader.IsDBNull(i) Then
                ' idno, like the other identifier strings, keeps its stored text exactly,
                ' including leading zeros and spaces.
                _idno = reader.GetString(i)
            Else
                _idno = Nothing
            End If
        End If

        If colidx.TryGetValue("initials", i) Then
            If Not reader.IsDBNull(i) Then
                _initials = reader.GetString(i)
            Else
                _initials = Nothing
            End If
        End If

        ' Like the other integer columns that assign 0 directly, a null irp5certno becomes 0
        ' whatever the field's declared type.
        If colidx.TryGetValue("irp5certno", i) Then
            If Not reader.IsDBNull(i) Then
                _irp5certno = reader.GetInt32(i)
            Else
                _irp5certno = 0
            End If
        End If

        If colidx.TryGetValue("lastname", i) Then
            If Not reader.IsDBNull(i) Then
                _lastname = reader.GetString(i)
            Else
                _lastname = Nothing
            End If
        End If

        If colidx.TryGetValue("leavedays", i) Then
            If Not reader.IsDBNull(i) Then
                ' leavedays can load as a negative number, because Math.Min applies only the upper
                ' bound.
                _leavedays = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(8, 2))
            Else
                _leavedays = 0
            End If
        End If

        If colidx.TryGetValue("maritalno", i) Then
            If Not reader.IsDBNull(i) Then
                ' maritalno assigns 0 on null, not Nothing. For a nullable field this gives a
                ' value, whereas fields such as paymethodno or supervisorno would be left empty.
                _maritalno = reader.GetInt32(i)
            Else
                _maritalno = 0
            End If
        End If

        If colidx.TryGetValue("medical", i) Then
            If Not reader.IsDBNull(i) Then
                ' medical shares the (11, 2) bound with pension and the other money columns. Each
                ' is capped on its own.
                _medical = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _medical = 0
            End If
        End If

        If colidx.TryGetValue("medicalfundno", i) Then
            If Not reader.IsDBNull(i) Then
                ' A null medicalfundno and a stored fund number of 0 cannot be told apart after
                ' loading.
                _medicalfundno = reader.GetInt32(i)
            Else
                _medicalfundno = 0
            End If
        End If

        If colidx.TryGetValue("mobile", i) Then
            If Not reader.IsDBNull(i) Then
                _mobile = reader.GetString(i)
            Else
                _mobile = Nothing
            End If
        End If

        If colidx.TryGetValue("myteam", i) Then
            If Not reader.IsDBNull(i) Then
                _myteam = reader.GetInt32(i)
            Else
                _myteam = 0
            End If
        End If

        If colidx.TryGetValue("natureno", i) Then
            If Not reader.IsDBNull(i) Then
                _natureno = reader.GetInt32(i)
            Else
                _natureno = 0
            End If
        End If

        If colidx.TryGetValue("nochildren", i) Then
            If Not reader.IsDBNull(i) Then
                ' A null nochildren loads as 0, the same as a recorded count of zero.
                _nochildren = reader.GetInt32(i)
            Else
                _nochildren = 0
            End If
        End If

        If colidx.TryGetValue("nota", i) Then
            If Not reader.IsDBNull(i) Then
                ' nota is copied whole as a string. Its length is limited only by the column and
                ' the provider.
                _nota = reader.GetString(i)
            Else
                _nota = Nothing
            End If
        End If

        If colidx.TryGetValue("overholiday", i) Then
            If Not reader.IsDBNull(i) Then
                ' overholiday, overnormal, oversaturday and oversunday are capped and loaded
                ' independently. Nothing here enforces any relation among the four.
                _overholiday = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _overholiday = 0
            End If
        End If

        If colidx.TryGetValue("overnormal", i) Then
            If Not reader.IsDBNull(i) Then
                _overnormal = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _overnormal = 0
            End If
        End If

        If colidx.TryGetValue("oversaturday", i) Then
            If Not reader.IsDBNull(i) Then
                _oversaturday = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _oversaturday = 0
            End If
        End If

        If colidx.TryGetValue("oversunday", i) Then
            If Not reader.IsDBNull(i) Then
                _oversunday = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _oversunday = 0
            End If
        End If

        If colidx.TryGetValue("passportno", i) Then
            If Not reader.IsDBNull(i) Then
                _passportno = reader.GetString(i)
            Else
                _passportno = Nothing
            End If
        End If

        If colidx.TryGetValue("passw", i) Then
            If Not reader.IsDBNull(i) Then
                ' passw is copied with GetString exactly as stored, the same way as every other
                ' text column in this method.
                _passw = reader.GetString(i)
            Else
                _passw = Nothing
            End If
        End If

        If colidx.TryGetValue("payfrequencono", i) Then
            If Not reader.IsDBNull(i) Then
                ' payfrequencono and paymethodno get Nothing on null, while paytaxno below gets 0.
                ' Callers that test these fields for "missing" must use the matching test for
                ' each.
                _payfrequencono = reader.GetInt32(i)
            Else
                _payfrequencono = Nothing
            End If
        End If

        If colidx.TryGetValue("paymethodno", i) Then
            If Not reader.IsDBNull(i) Then
                _paymethodno = reader.GetInt32(i)
            Else
                _paymethodno = Nothing
            End If
        End If

        If colidx.TryGetValue("paytaxno", i) Then
            If Not reader.IsDBNull(i) Then
                _paytaxno = reader.GetInt32(i)
            Else
                _paytaxno = 0
            End If
        End If

        If colidx.TryGetValue("pension", i) Then
            If Not reader.IsDBNull(i) Then
                _pension = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _pension = 0
            End If
        End If

        ' GetValue returns the provider's own object for this column, with no conversion. Whatever
        ' type that is ends up in _photo.
        If colidx.TryGetValue("photo", i) Then
            If Not reader.IsDBNull(i) Then
                ' The IsDBNull test matters here as well. Without it, GetValue would return
                ' DBNull.Value rather than Nothing, and _photo would hold that object.
                _photo = reader.GetValue(i)
            Else
                _photo = Nothing
            End If
        End If

        If colidx.TryGetValue("postalcode", i) Then
            If Not reader.IsDBNull(i) Then
                ' postalcode is kept as text, so codes with leading zeros or letters load exactly
                ' as stored.
                _postalcode = reader.GetString(i)
            Else
                _postalcode = Nothing
            End If
        End If

        If colidx.TryGetValue("previousemployer", i) Then
            If Not reader.IsDBNull(i) Then
                _previousemployer = reader.GetString(i)
            Else
                _previousemployer = Nothing
            End If
        End If

        If colidx.TryGetValue("province", i) Then
            If Not reader.IsDBNull(i) Then
                ' The "province" key fills _provinceno. It is one of the key-to-field renames
                ' listed at the city block.
                _provinceno = reader.GetInt32(i)
            Else
                _provinceno = Nothing
            End If
        End If

        If colidx.TryGetValue("provpensfund", i) Then
            If Not reader.IsDBNull(i) Then
                _provpensfund = reader.GetInt32(i)
            Else
                _provpensfund = 0
            End If
        End If

        If colidx.TryGetValue("race", i) Then
            If Not reader.IsDBNull(i) Then
                ' race is read as an integer code and loads as 0 on null.
                _race = reader.GetInt32(i)
            Else
                _race = 0
            End If
        End If

        If colidx.TryGetValue("revenueoffice", i) Then
            If Not reader.IsDBNull(i) Then
                _revenueoffice = reader.GetInt32(i)
            Else
                _revenueoffice = 0
            End If
        End If

        If colidx.TryGetValue("salestarget", i) Then
            If Not reader.IsDBNull(i) Then
                ' salestarget is capped like the other money columns. A value over the (11, 2)
                ' bound silently becomes the bound.
                _salestarget = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _salestarget = 0
            End If
        End If

        If colidx.TryGetValue("sdl", i) Then
            If Not reader.IsDBNull(i) Then
                _sdl = reader.GetInt32(i)
            Else
                _sdl = 0
            End If
        End If

        If colidx.TryGetValue("securitygroupno", i) Then
            If Not reader.IsDBNull(i) Then
                ' securitygroupno gets Nothing on null. For a nullable field this leaves it empty
                ' rather than 0, unlike serverno below.
                _securitygroupno = reader.GetInt32(i)
            Else
                _securitygroupno = Nothing
            End If
        End If

        If colidx.TryGetValue("serverno", i) Then
            If Not reader.IsDBNull(i) Then
                _serverno = reader.GetInt32(i)
            Else
                _serverno = 0
            End If
        End If

        If colidx.TryGetValue("suburb", i) Then
            If Not reader.IsDBNull(i) Then
                _suburbno = reader.GetInt32(i)
            Else
                _suburbno = Nothing
            End If
        End If

        If colidx.TryGetValue("supervisorno", i) Then
            If Not reader.IsDBNull(i) Then
                ' supervisorno gets Nothing on null, while supervisorl2 and supervisorl3 below get
                ' 0. The three supervisor fields therefore show a missing value in different ways.
                _supervisorno = reader.GetInt32(i)
            Else
                _supervisorno = Nothing
            End If
        End If

        ' supervisorl2 and supervisorl3 are read as decimals and capped, unlike supervisorno
        ' above, which is read with GetInt32.
        If colidx.TryGetValue("supervisorl2", i) Then
            If Not reader.IsDBNull(i) Then
                ' Math.Min caps only the size of supervisorl2, not its scale. A value with more
                ' than two decimal places passes through unchanged if it lies under the bound.
                _supervisorl2 = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _supervisorl2 = 0
            End If
        End If

        If colidx.TryGetValue("supervisorl3", i) Then
            If Not reader.IsDBNull(i) Then
                _supervisorl3 = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _supervisorl3 = 0
            End If
        End If

        If colidx.TryGetValue("taxno", i) Then
            If Not reader.IsDBNull(i) Then
                _taxno = reader.GetString(i)
            Else
                _taxno = Nothing
            End If
        End If

        If colidx.TryGetValue("title", i) Then
            If Not reader.IsDBNull(i) Then
                ' The "title" key fills _titleno, so a rename on either side needs the matching
                ' change on the other.
                _titleno = reader.GetInt32(i)
            Else
                _titleno = Nothing
            End If
        End If

        If colidx.TryGetValue("uifno", i) Then
            If Not reader.IsDBNull(i) Then
                _uifno = reader.GetString(i)
            Else
                _uifno = Nothing
            End If
        End If

        If colidx.TryGetValue("unionmember", i) Then
            If Not reader.IsDBNull(i) Then
                ' unionmember, unionname and unionno are loaded separately. One row can give False
                ' for unionmember and still provide a unionname number and a unionno string.
                _unionmember = reader.GetBoolean(i)
            Else
                _unionmember = False
            End If
        End If

        ' unionname is read with GetInt32. The column must hold a value the provider can convert
        ' to a 32-bit integer, or the read fails.
        If colidx.TryGetValue("unionname", i) Then
            If Not reader.IsDBNull(i) Then
                _unionname = reader.GetInt32(i)
            Else
                _unionname = 0
            End If
        End If

        If colidx.TryGetValue("unionno", i) Then
            If Not reader.IsDBNull(i) Then
                _unionno = reader.GetString(i)
            Else
                _unionno = Nothing
            End If
        End If

        If colidx.TryGetValue("useredit", i) Then
            If Not reader.IsDBNull(i) Then
                ' The "useredit" key fills _usereditno. A null leaves the field's type default,
                ' like the other Nothing-assigning integer blocks.
                _usereditno = reader.GetInt32(i)
            Else
                _usereditno = Nothing
            End If
        End If

        If colidx.TryGetValue("workholiday", i) Then
            If Not reader.IsDBNull(i) Then
                ' workholiday, worknormal, worksaturday and worksunday share the (11, 2) cap and
                ' load as 0 when null.
                _workholiday = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _workholiday = 0
            End If
        End If

        If colidx.TryGetValue("worknormal", i) Then
            If Not reader.IsDBNull(i) Then
                _worknormal = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _worknormal = 0
            End If
        End If

        If colidx.TryGetValue("worksaturday", i) Then
            If Not reader.IsDBNull(i) Then
                _worksaturday = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _worksaturday = 0
            End If
        End If

        If colidx.TryGetValue("worksunday", i) Then
            If Not reader.IsDBNull(i) Then
                _worksunday = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _worksunday = 0
            End If
        End If

        ' Each "_only" flag below is read on its own. Nothing here keeps it consistent with its
        ' matching non-"_only" flag.
        If colidx.TryGetValue("is_open_atlogin_invoice", i) Then
            If Not reader.IsDBNull(i) Then
                ' Each is_open_atlogin flag loads False when null, so a row with these columns
                ' null turns every such flag off.
                _is_open_atlogin_invoice = reader.GetBoolean(i)
            Else
                _is_open_atlogin_invoice = False
            End If
        End If

        If colidx.TryGetValue("is_open_atlogin_invoice_only", i) Then
            If Not reader.IsDBNull(i) Then
                _is_open_atlogin_invoice_only = reader.GetBoolean(i)
            Else
                _is_open_atlogin_invoice_only = False
            End If
        End If

        If colidx.TryGetValue("customer_conv_aboutno", i) Then
            If Not reader.IsDBNull(i) Then
                ' customer_conv_aboutno gets Nothing on null, unlike custom_int1 to custom_int3,
                ' which get 0.
                _customer_conv_aboutno = reader.GetInt32(i)
            Else
                _customer_conv_aboutno = Nothing
            End If
        End If

        If colidx.TryGetValue("is_open_atlogin_dashboard", i) Then
            If Not reader.IsDBNull(i) Then
                _is_open_atlogin_dashboard = reader.GetBoolean(i)
            Else
                _is_open_atlogin_dashboard = False
            End If
        End If

        If colidx.TryGetValue("is_open_atlogin_touchinv", i) Then
            If Not reader.IsDBNull(i) Then
                _is_open_atlogin_touchinv = reader.GetBoolean(i)
            Else
                _is_open_atlogin_touchinv = False
            End If
        End If

        If colidx.TryGetValue("is_open_atlogin_touchinv_only", i) Then
            If Not reader.IsDBNull(i) Then
                _is_open_atlogin_touchinv_only = reader.GetBoolean(i)
            Else
                _is_open_atlogin_touchinv_only = False
            End If
        End If

        If colidx.TryGetValue("email", i) Then
            If Not reader.IsDBNull(i) Then
                ' email is copied as stored. No format or empty-string check happens here.
                _email = reader.GetString(i)
            Else
                _email = Nothing
            End If
        End If

        If colidx.TryGetValue("designationno", i) Then
            If Not reader.IsDBNull(i) Then
                ' designationno gets Nothing on null, the same pattern as warehouseno further
                ' down.
                _designationno = reader.GetInt32(i)
            Else
                _designationno = Nothing
            End If
        End If

        If colidx.TryGetValue("custom_bool1", i) Then
            If Not reader.IsDBNull(i) Then
                ' custom_bool1 to custom_bool3 are loaded separately. Each falls back to False on
                ' null.
                _custom_bool1 = reader.GetBoolean(i)
            Else
                _custom_bool1 = False
            End If
        End If

        If colidx.TryGetValue("custom_bool2", i) Then
            If Not reader.IsDBNull(i) Then
                _custom_bool2 = reader.GetBoolean(i)
            Else
                _custom_bool2 = False
            End If
        End If

        If colidx.TryGetValue("custom_bool3", i) Then
            If Not reader.IsDBNull(i) Then
                _custom_bool3 = reader.GetBoolean(i)
            Else
                _custom_bool3 = False
            End If
        End If

        If colidx.TryGetValue("custom_date1", i) Then
            If Not reader.IsDBNull(i) Then
                ' A null custom_date1 to custom_date3 loads as the field's type default, the same
                ' as the other date columns.
                _custom_date1 = reader.GetDateTime(i)
            Else
                _custom_date1 = Nothing
            End If
        End If

        If colidx.TryGetValue("custom_date2", i) Then
            If Not reader.IsDBNull(i) Then
                _custom_date2 = reader.GetDateTime(i)
            Else
                _custom_date2 = Nothing
            End If
        End If

        If colidx.TryGetValue("custom_date3", i) Then
            If Not reader.IsDBNull(i) Then
                _custom_date3 = reader.GetDateTime(i)
            Else
                _custom_date3 = Nothing
            End If
        End If

        If colidx.TryGetValue("custom_int1", i) Then
            If Not reader.IsDBNull(i) Then
                ' custom_int1 to custom_int3 load as 0 on null, whatever their declared type.
                _custom_int1 = reader.GetInt32(i)
            Else
                _custom_int1 = 0
            End If
        End If

        If colidx.TryGetValue("custom_int2", i) Then
            If Not reader.IsDBNull(i) Then
                _custom_int2 = reader.GetInt32(i)
            Else
                _custom_int2 = 0
            End If
        End If

        If colidx.TryGetValue("custom_int3", i) Then
            If Not reader.IsDBNull(i) Then
                _custom_int3 = reader.GetInt32(i)
            Else
                _custom_int3 = 0
            End If
        End If

        If colidx.TryGetValue("custom_str1", i) Then
            If Not reader.IsDBNull(i) Then
                ' custom_str1 to custom_str3 load as Nothing on null, not as an empty string.
                _custom_str1 = reader.GetString(i)
            Else
                _custom_str1 = Nothing
            End If
        End If

        If colidx.TryGetValue("custom_str2", i) Then
            If Not reader.IsDBNull(i) Then
                _custom_str2 = reader.GetString(i)
            Else
                _custom_str2 = Nothing
            End If
        End If

        If colidx.TryGetValue("custom_str3", i) Then
            If Not reader.IsDBNull(i) Then
                _custom_str3 = reader.GetString(i)
            Else
                _custom_str3 = Nothing
            End If
        End If

        If colidx.TryGetValue("warehouseno", i) Then
            If Not reader.IsDBNull(i) Then
                ' warehouseno gets Nothing on null but minimumpricelevel gets 0. For nullable
                ' fields the two show a missing value differently.
                _warehouseno = reader.GetInt32(i)
            Else
                _warehouseno = Nothing
            End If
        End If

        ' A null minimumpricelevel loads as 0, so 0 is also what a row without a level produces.
        If colidx.TryGetValue("minimumpricelevel", i) Then
            If Not reader.IsDBNull(i) Then
                _minimumpricelevel = reader.GetInt32(i)
            Else
                _minimumpricelevel = 0
            End If
        End If

        If colidx.TryGetValue("is_timeclock", i) Then
            If Not reader.IsDBNull(i) Then
                ' is_timeclock and is_fingerprintregistered are read independently. Neither flag
                ' is checked against the other here.
                _is_timeclock = reader.GetBoolean(i)
            Else
                _is_timeclock = False
            End If
        End If

        If colidx.TryGetValue("is_fingerprintregistered", i) Then
            If Not reader.IsDBNull(i) Then
                _is_fingerprintregistered = reader.GetBoolean(i)
            Else
                _is_fingerprintregistered = False
            End If
        End If

        If colidx.TryGetValue("pay_night_holiday", i) Then
            If Not reader.IsDBNull(i) Then
                ' pay_night_holiday, pay_night_normal, pay_night_saturday and pay_night_sunday use
                ' the same (11, 2) cap as the work and over columns.
                _pay_night_holiday = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _pay_night_holiday = 0
            End If
        End If

        If colidx.TryGetValue("pay_night_normal", i) Then
            If Not reader.IsDBNull(i) Then
                _pay_night_normal = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _pay_night_normal = 0
            End If
        End If

        If colidx.TryGetValue("pay_night_saturday", i) Then
            If Not reader.IsDBNull(i) Then
                _pay_night_saturday = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _pay_night_saturday = 0
            End If
        End If

        If colidx.TryGetValue("pay_night_sunday", i) Then
            If Not reader.IsDBNull(i) Then
                _pay_night_sunday = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            Else
                _pay_night_sunday = 0
            End If
        End If

        ' The web login values are copied exactly as stored, with no transformation. A null column
        ' becomes Nothing.
        If colidx.TryGetValue("web_passwordhash", i) Then
            If Not reader.IsDBNull(i) Then
                _web_passwordhash = reader.GetString(i)
            Else
                _web_passwordhash = Nothing
            End If
        End If

        If colidx.TryGetValue("web_authenticatorkey", i) Then
            ' web_authenticatorkey and web_recoverykeys are copied as raw strings. Nothing here
            ' splits or parses the stored recovery keys.
            If Not reader.IsDBNull(i) Then
                _web_authenticatorkey = reader.GetString(i)
            Else
                _web_authenticatorkey = Nothing
            End If
        End If

        If colidx.TryGetValue("web_recoverykeys", i) Then
            If Not reader.IsDBNull(i) Then
                _web_recoverykeys = reader.GetString(i)
            Else
                _web_recoverykeys = Nothing
            End If
        End If

        ' A null two-factor flag loads as False. This setting is not cross-checked against whether
        ' an authenticator key or recovery keys were read above.
        If colidx.TryGetValue("web_twofactorenabled", i) Then
            If Not reader.IsDBNull(i) Then
                _web_twofactorenabled = reader.GetBoolean(i)
            Else
                _web_twofactorenabled = False
            End If
        End If

        If colidx.TryGetValue("is_autologout", i) Then
            If Not reader.IsDBNull(i) Then
                ' The blocks run top to bottom. If any getter throws, fields in blocks already run
                ' hold the new row's values, while this one and every other later field keep their
                ' previous values.
                _is_autologout = reader.GetBoolean(i)
            Else
                _is_autologout = False
            End If
        End If

        End Sub

    End Class

End Namespace
