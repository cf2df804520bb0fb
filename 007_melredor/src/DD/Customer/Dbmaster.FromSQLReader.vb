' Copies one data-reader row into the private fields of a Dbmaster object, column by column, using
' a caller-supplied map from column name to ordinal. The single method overrides a DDbase member
' and looks up each known column name in that map. It skips any column the map lacks, so the
' matching field keeps whatever it already held. For a column that is present, it stores a fixed
' default on DBNull, or else reads the value with the typed getter matching the field and, for
' decimal amounts, caps it with Math.Min against Main.MaxValuePrecisionScale. The reader must
' already be positioned on a row, and the method never advances it.
Namespace DD.Customer
    Partial Public Class Dbmaster
        Inherits DDbase

        ''' <summary>
        ''' colidx decides which fields change, because only names found in it are read. A query
        ''' selecting, say, just custno and name updates those two fields and leaves every other
        ''' field exactly as it was before the call. The keys are column names, not field names.
        ''' Lookups use whatever comparer the caller built the dictionary with, so case sensitivity
        ''' is decided there. An ordinal that lies beyond the reader's column count makes the reader
        ''' throw.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            ' One scratch ordinal is shared by every lookup. Each successful TryGetValue
            ' overwrites it before the reader sees it, so a value left over from an earlier column
            ' is never used. The starting 0 is never passed to the reader either.
            Dim _tempOrdinal As Integer = 0
            ' custno on DBNull becomes 0, the same value a stored 0 would give, so after the read
            ' this field alone cannot show whether the key column was null.
            If colidx.TryGetValue("custno", _tempOrdinal) Then
                ' IsDBNull is checked before every typed getter because the getters do not map a
                ' database null to a default. Calling GetInt32 on a null column raises instead of
                ' returning 0, and each block's Else branch relies on this guard.
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custno = 0
                Else
                    ' GetInt32 expects a 32-bit integer column, and the typed getters of
                    ' IDataReader do not convert types. A bigint or decimal column here would
                    ' therefore raise rather than be narrowed.
                    Me._custno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' All boolean columns follow one rule: DBNull reads as False. A null flag and an
            ' explicit false are identical once stored in the field.
            If colidx.TryGetValue("aktief", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._aktief = False
                Else
                    ' GetBoolean needs the column to arrive as a boolean type. An integer column
                    ' holding 0 or 1 is not converted by the typed getter.
                    Me._aktief = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("is_suspended", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._is_suspended = False
                Else
                    Me._is_suspended = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("has_account", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._has_account = False
                Else
                    Me._has_account = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            ' Unlike custno, areano and most integer fields take Nothing on DBNull. What that
            ' leaves depends on how the field is declared. A nullable Integer ends up with no
            ' value, while a plain Integer would hold 0, just as custno does.
            If colidx.TryGetValue("areano", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._areano = Nothing
                Else
                    Me._areano = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("branchno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._branchno = Nothing
                Else
                    Me._branchno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' Decimal amounts are capped, not validated. Math.Min keeps the read value when it is
            ' at or below the bound Main.MaxValuePrecisionScale returns for precision 9 and scale
            ' 2, and otherwise stores that bound. Only the upper side is limited, so a negative
            ' budget passes through unchanged. DBNull gives 0.
            If colidx.TryGetValue("budget", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._budget = 0
                Else
                    ' Trace: call the bound returned for (9, 2) B. A stored value greater than B
                    ' is read as exactly B with no error raised, and any value up to and including
                    ' B is kept as stored.
                    Me._budget = Math.Min(reader.GetDecimal(_tempOrdinal), Main.MaxValuePrecisionScale(9, 2))
                End If
            End If

            ' cashclient is a plain boolean flag read under the same DBNull-to-False rule as
            ' aktief, is_suspended and has_account above.
            If colidx.TryGetValue("cashclient", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._cashclient = False
                Else
                    Me._cashclient = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            ' clerkno_empno is kept only as a number. Nothing in this method loads or checks the
            ' row it may refer to.
            If colidx.TryGetValue("clerkno_empno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._clerkno_empno = Nothing
                Else
                    Me._clerkno_empno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' The key is clientofcompany, but the field written is _clientofcompanyno. The string
            ' literal is what must match the query's column name, so renaming the field alone
            ' changes nothing here.
            If colidx.TryGetValue("clientofcompany", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._clientofcompanyno = Nothing
                Else
                    Me._clientofcompanyno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' companyno is read with GetString, so despite its suffix it must arrive as a text
            ' column. An integer column here would make GetString raise.
            If colidx.TryGetValue("companyno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._companyno = Nothing
                Else
                    Me._companyno = reader.GetString(_tempOrdinal)
                End If
            End If

            ' creditlimit passes precision 11 and scale 2, a wider pair than budget's (9, 2). Each
            ' decimal column therefore gets its own cap, and two amounts may be clipped at
            ' different bounds.
            If colidx.TryGetValue("creditlimit", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._creditlimit = 0
                Else
                    Me._creditlimit = Math.Min(reader.GetDecimal(_tempOrdinal), Main.MaxValuePrecisionScale(11, 2))
                End If
            End If

            ' currencyno takes Nothing on DBNull like areano, so its null handling also depends on
            ' the field's declared type.
            If colidx.TryGetValue("currencyno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._currencyno = Nothing
                Else
                    Me._currencyno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' Date columns take Nothing on DBNull. For a nullable Date that means no value. For a
            ' plain Date, Nothing becomes Date.MinValue, midnight on 1 January of year 1, which
            ' later code would see as an ordinary date.
            If colidx.TryGetValue("dateaccopen", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._dateaccopen = Nothing
                Else
                    ' GetDateTime returns the value as the provider supplies it. This method
                    ' applies no time-zone or DateTimeKind adjustment.
                    Me._dateaccopen = reader.GetDateTime(_tempOrdinal)
                End If
            End If

            ' datelastbuy, datelastpayment and datelastvisit are three independent columns. A
            ' query may select any subset, and only the selected ones overwrite their fields.
            If colidx.TryGetValue("datelastbuy", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._datelastbuy = Nothing
                Else
                    Me._datelastbuy = reader.GetDateTime(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("datelastpayment", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._datelastpayment = Nothing
                Else
                    Me._datelastpayment = reader.GetDateTime(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("datelastvisit", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._datelastvisit = Nothing
                Else
                    Me._datelastvisit = reader.GetDateTime(_tempOrdinal)
                End If
            End If

            ' String columns take Nothing on DBNull. Code reading _dbcode, or any text field
            ' filled below, meets Nothing whenever the column was null.
            If colidx.TryGetValue("dbcode", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._dbcode = Nothing
                Else
                    ' GetString copies the text exactly as returned, with no trimming, padding
                    ' removal or length check, so fixed-width column padding survives.
                    Me._dbcode = reader.GetString(_tempOrdinal)
                End If
            End If

            ' discountno gets an explicit 0 on DBNull instead of Nothing, as forecastno,
            ' pricelevel, serverno and the custom_int fields also do.
            If colidx.TryGetValue("discountno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._discountno = 0
                Else
                    Me._discountno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' discountrate uses precision 5 and scale 2, the narrowest pair here, shared only with
            ' pricing_markup. A rate above the returned bound is clipped to it without any signal
            ' to the caller.
            If colidx.TryGetValue("discountrate", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._discountrate = 0
                Else
                    Me._discountrate = Math.Min(reader.GetDecimal(_tempOrdinal), Main.MaxValuePrecisionScale(5, 2))
                End If
            End If

            If colidx.TryGetValue("fax", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._fax = Nothing
                Else
                    ' fax is read as text and never parsed or normalised here.
                    Me._fax = reader.GetString(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("firstname", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._firstname = Nothing
                Else
                    Me._firstname = reader.GetString(_tempOrdinal)
                End If
            End If

            ' Because forecastno maps null to 0, a code that treats 0 as a real forecast number
            ' cannot separate it from a null column.
            If colidx.TryGetValue("forecastno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._forecastno = 0
                Else
                    Me._forecastno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("freightmethodsno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._freightmethodsno = Nothing
                Else
                    Me._freightmethodsno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' groupdifno, groupno and groupsizeno each have their own column and field. Every
            ' block stands alone, so reordering or removing one block changes no other field.
            If colidx.TryGetValue("groupdifno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._groupdifno = Nothing
                Else
                    Me._groupdifno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("groupno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._groupno = Nothing
                Else
                    Me._groupno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("groupsizeno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._groupsizeno = Nothing
                Else
                    Me._groupsizeno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' initial is stored as a full string. No length is enforced here, so a column holding
            ' several characters keeps them all.
            If colidx.TryGetValue("initial", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._initial = Nothing
                Else
                    Me._initial = reader.GetString(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("interactionno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._interactionno = Nothing
                Else
                    Me._interactionno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' interest shares budget's (9, 2) cap. Math.Min on two Decimal arguments returns a
            ' Decimal, so no rounding or floating-point conversion takes place.
            If colidx.TryGetValue("interest", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._interest = 0
                Else
                    Me._interest = Math.Min(reader.GetDecimal(_tempOrdinal), Main.MaxValuePrecisionScale(9, 2))
                End If
            End If

            ' isautoreconcile follows the DBNull-to-False boolean rule like every other flag here.
            If colidx.TryGetValue("isautoreconcile", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._isautoreconcile = False
                Else
                    Me._isautoreconcile = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("jobfunctionno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._jobfunctionno = Nothing
                Else
                    Me._jobfunctionno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' The key language fills _languageno. The column name lacks the suffix the field
            ' carries, so a search for the field name will not turn up the query column.
            If colidx.TryGetValue("language", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._languageno = Nothing
                Else
                    Me._languageno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' leader is a boolean read by GetBoolean, with False on DBNull.
            If colidx.TryGetValue("leader", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._leader = False
                Else
                    Me._leader = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            ' leadratingno, leadsourceno and leadstatusno are separate integer columns, and each
            ' one takes Nothing on DBNull.
            If colidx.TryGetValue("leadratingno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._leadratingno = Nothing
                Else
                    Me._leadratingno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("leadsourceno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._leadsourceno = Nothing
                Else
                    Me._leadsourceno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("leadstatusno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._leadstatusno = Nothing
                Else
                    Me._leadstatusno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' memo, name and nameregistered are plain text columns, each with its own independent
            ' lookup.
            If colidx.TryGetValue("memo", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._memo = Nothing
                Else
                    Me._memo = reader.GetString(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("name", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._name = Nothing
                Else
                    Me._name = reader.GetString(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("nameregistered", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._nameregistered = Nothing
                Else
                    Me._nameregistered = reader.GetString(_tempOrdinal)
                End If
            End If

            ' openitem takes False on DBNull.
            If colidx.TryGetValue("openitem", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._openitem = False
                Else
                    Me._openitem = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("paidbyno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._paidbyno = Nothing
                Else
                    Me._paidbyno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' The key password_ keeps its trailing underscore in both the column name and the
            ' field. The value is copied as text exactly as the reader returns it, and this method
            ' transforms nothing.
            If colidx.TryGetValue("password_", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._password_ = Nothing
                Else
                    Me._password_ = reader.GetString(_tempOrdinal)
                End If
            End If

            ' passwordemailstatement is another text column copied unchanged, with Nothing on
            ' DBNull.
            If colidx.TryGetValue("passwordemailstatement", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._passwordemailstatement = Nothing
                Else
                    Me._passwordemailstatement = reader.GetString(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("paymenttermsno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._paymenttermsno = Nothing
                Else
                    Me._paymenttermsno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("pipelineno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._pipelineno = Nothing
                Else
                    Me._pipelineno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' pricelevel gets an explicit 0 on DBNull, so a null column and price level 0 read the
            ' same.
            If colidx.TryGetValue("pricelevel", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._pricelevel = 0
                Else
                    Me._pricelevel = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' rdcheque takes False on DBNull.
            If colidx.TryGetValue("rdcheque", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._rdcheque = False
                Else
                    Me._rdcheque = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            ' rep_empno, like clerkno_empno, is kept only as a number, with Nothing on DBNull.
            If colidx.TryGetValue("rep_empno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._rep_empno = Nothing
                Else
                    Me._rep_empno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' The key routno_id is used as spelled. The dictionary match is exact, so it must
            ' agree with the query's column name or this block is silently skipped.
            If colidx.TryGetValue("routno_id", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._routno_id = Nothing
                Else
                    Me._routno_id = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("satisfactionno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._satisfactionno = Nothing
                Else
                    Me._satisfactionno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' The eight scan flags from scancreditapp through scansurety are independent booleans.
            ' Each takes False on DBNull, and each is read only when its own column is present.
            If colidx.TryGetValue("scancreditapp", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._scancreditapp = False
                Else
                    Me._scancreditapp = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("scanguarantee", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._scanguarantee = False
                Else
                    Me._scanguarantee = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("scaniddocument", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._scaniddocument = False
                Else
                    Me._scaniddocument = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("scanlease", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._scanlease = False
                Else
                    Me._scanlease = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            ' scanproofaddres is spelled identically in the key and the field. Changing the
            ' spelling on one side only would make this block skip without any error.
            If colidx.TryGetValue("scanproofaddres", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._scanproofaddres = False
                Else
                    Me._scanproofaddres = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("scanrental", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._scanrental = False
                Else
                    Me._scanrental = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("scansundries", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._scansundries = False
                Else
                    Me._scansundries = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("scansurety", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._scansurety = False
                Else
                    Me._scansurety = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            ' serverno uses 0 rather than Nothing on DBNull.
            If colidx.TryGetValue("serverno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._serverno = 0
                Else
                    Me._serverno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' servicecontractno takes Nothing on DBNull.
            If colidx.TryGetValue("servicecontractno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._servicecontractno = Nothing
                Else
                    Me._servicecontractno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' statusno1 and statusno2 are two distinct columns mapped to two distinct fields.
            ' Neither is derived from the other.
            If colidx.TryGetValue("statusno1", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._statusno1 = Nothing
                Else
                    Me._statusno1 = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("statusno2", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._statusno2 = Nothing
                Else
                    Me._statusno2 = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("tel", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._tel = Nothing
                Else
                    Me._tel = reader.GetString(_tempOrdinal)
                End If
            End If

            ' tillnotice is read with GetString, so the column must arrive as text even though
            ' other notice-like values might be numbers.
            If colidx.TryGetValue("tillnotice", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._tillnotice = Nothing
                Else
                    Me._tillnotice = reader.GetString(_tempOrdinal)
                End If
            End If

            ' The key title fills _titleno and must be an integer column, because GetInt32 does
            ' the read.
            If colidx.TryGetValue("title", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._titleno = Nothing
                Else
                    Me._titleno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("username", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._username = Nothing
                Else
                    Me._username = reader.GetString(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("vatregistration", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._vatregistration = Nothing
                Else
                    Me._vatregistration = reader.GetString(_tempOrdinal)
                End If
            End If

            ' workshopclient takes False on DBNull.
            If colidx.TryGetValue("workshopclient", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._workshopclient = False
                Else
                    Me._workshopclient = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            ' has_dtorder and scandtorder are separate flags. Each defaults to False on its own.
            If colidx.TryGetValue("has_dtorder", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._has_dtorder = False
                Else
                    Me._has_dtorder = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("scandtorder", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._scandtorder = False
                Else
                    Me._scandtorder = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            ' The key edit_user fills _edit_userno. The field's suffix does not appear in the
            ' column name, so query and code must keep the shorter name.
            If colidx.TryGetValue("edit_user", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._edit_userno = Nothing
                Else
                    Me._edit_userno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' edit_date follows the date rule: Nothing on DBNull, whose effect depends on the
            ' field's declared type.
            If colidx.TryGetValue("edit_date", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._edit_date = Nothing
                Else
                    Me._edit_date = reader.GetDateTime(_tempOrdinal)
                End If
            End If

            ' identitynumber is read as text, so leading zeros and separators survive exactly as
            ' stored.
            If colidx.TryGetValue("identitynumber", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._identitynumber = Nothing
                Else
                    Me._identitynumber = reader.GetString(_tempOrdinal)
                End If
            End If

            ' The custom_int fields differ from most integer fields here because they store 0, not
            ' Nothing, on DBNull. A null and a stored 0 therefore look the same afterwards.
            If colidx.TryGetValue("custom_int_1", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_int_1 = 0
                Else
                    Me._custom_int_1 = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("custom_int_2", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_int_2 = 0
                Else
                    Me._custom_int_2 = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("custom_int_3", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_int_3 = 0
                Else
                    Me._custom_int_3 = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("custom_int_4", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_int_4 = 0
                Else
                    Me._custom_int_4 = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' The custom_date fields follow the usual date rule of Nothing on DBNull, unlike the
            ' custom_int fields just above.
            If colidx.TryGetValue("custom_date_1", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_date_1 = Nothing
                Else
                    Me._custom_date_1 = reader.GetDateTime(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("custom_date_2", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_date_2 = Nothing
                Else
                    Me._custom_date_2 = reader.GetDateTime(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("custom_date_3", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_date_3 = Nothing
                Else
                    Me._custom_date_3 = reader.GetDateTime(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("custom_date_4", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_date_4 = Nothing
                Else
                    Me._custom_date_4 = reader.GetDateTime(_tempOrdinal)
                End If
            End If

            ' loyaltycard_number is read as text rather than a number, so any formatting the
            ' column holds is kept.
            If colidx.TryGetValue("loyaltycard_number", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._loyaltycard_number = Nothing
                Else
                    Me._loyaltycard_number = reader.GetString(_tempOrdinal)
                End If
            End If

            ' loyaltycard_typeno takes Nothing on DBNull.
            If colidx.TryGetValue("loyaltycard_typeno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._loyaltycard_typeno = Nothing
                Else
                    Me._loyaltycard_typeno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' loyaltycard_points uses the wide (12, 2) pair, as automatic_line_discount does
            ' further down. Values above that bound are clipped to it, and negative balances pass
            ' unchanged.
            If colidx.TryGetValue("loyaltycard_points", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._loyaltycard_points = 0
                Else
                    Me._loyaltycard_points = Math.Min(reader.GetDecimal(_tempOrdinal), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            If colidx.TryGetValue("has_image_loyaltycard_holder", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._has_image_loyaltycard_holder = False
                Else
                    Me._has_image_loyaltycard_holder = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            ' has_image_loyaltycard_signiture keeps this exact spelling in both the key and the
            ' field. The lookup needs an exact match with the column name.
            If colidx.TryGetValue("has_image_loyaltycard_signiture", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._has_image_loyaltycard_signiture = False
                Else
                    Me._has_image_loyaltycard_signiture = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            ' The four custom_str fields are text columns with Nothing on DBNull.
            If colidx.TryGetValue("custom_str_1", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_str_1 = Nothing
                Else
                    Me._custom_str_1 = reader.GetString(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("custom_str_2", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_str_2 = Nothing
                Else
                    Me._custom_str_2 = reader.GetString(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("custom_str_3", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_str_3 = Nothing
                Else
                    Me._custom_str_3 = reader.GetString(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("custom_str_4", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_str_4 = Nothing
                Else
                    Me._custom_str_4 = reader.GetString(_tempOrdinal)
                End If
            End If

            ' The four custom_bool fields take False on DBNull like every other boolean read here.
            If colidx.TryGetValue("custom_bool_1", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_bool_1 = False
                Else
                    Me._custom_bool_1 = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("custom_bool_2", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_bool_2 = False
                Else
                    Me._custom_bool_2 = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("custom_bool_3", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_bool_3 = False
                Else
                    Me._custom_bool_3 = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("custom_bool_4", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._custom_bool_4 = False
                Else
                    Me._custom_bool_4 = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            ' webaddress is copied as text, with no parsing or validation in this method.
            If colidx.TryGetValue("webaddress", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._webaddress = Nothing
                Else
                    Me._webaddress = reader.GetString(_tempOrdinal)
                End If
            End If

            ' loyaltycard_expiry follows the date rule. With a plain Date field, a null expiry
            ' would read as Date.MinValue.
            If colidx.TryGetValue("loyaltycard_expiry", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._loyaltycard_expiry = Nothing
                Else
                    Me._loyaltycard_expiry = reader.GetDateTime(_tempOrdinal)
                End If
            End If

            ' statement_sent_date takes Nothing on DBNull.
            If colidx.TryGetValue("statement_sent_date", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._statement_sent_date = Nothing
                Else
                    Me._statement_sent_date = reader.GetDateTime(_tempOrdinal)
                End If
            End If

            ' taxsystemno takes Nothing on DBNull.
            If colidx.TryGetValue("taxsystemno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._taxsystemno = Nothing
                Else
                    Me._taxsystemno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' webshop_customer_id is read as text, so an identifier made only of digits still
            ' needs a text column.
            If colidx.TryGetValue("webshop_customer_id", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._webshop_customer_id = Nothing
                Else
                    Me._webshop_customer_id = reader.GetString(_tempOrdinal)
                End If
            End If

            ' webshop_updated follows the date rule of Nothing on DBNull.
            If colidx.TryGetValue("webshop_updated", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._webshop_updated = Nothing
                Else
                    Me._webshop_updated = reader.GetDateTime(_tempOrdinal)
                End If
            End If

            ' automatic_line_discount is capped with the (12, 2) pair, a wider bound than
            ' discountrate's (5, 2).
            If colidx.TryGetValue("automatic_line_discount", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._automatic_line_discount = 0
                Else
                    Me._automatic_line_discount = Math.Min(reader.GetDecimal(_tempOrdinal), Main.MaxValuePrecisionScale(12, 2))
                End If
            End If

            ' dealerno takes Nothing on DBNull.
            If colidx.TryGetValue("dealerno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._dealerno = Nothing
                Else
                    Me._dealerno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' loyaltycard_welcome_sent and loyaltycard_welcome_sent_date are read independently.
            ' Nothing here requires the date to be set when the flag is True, or the reverse.
            If colidx.TryGetValue("loyaltycard_welcome_sent", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._loyaltycard_welcome_sent = False
                Else
                    Me._loyaltycard_welcome_sent = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("loyaltycard_welcome_sent_date", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._loyaltycard_welcome_sent_date = Nothing
                Else
                    Me._loyaltycard_welcome_sent_date = reader.GetDateTime(_tempOrdinal)
                End If
            End If

            ' brisavex_enable is a boolean with False on DBNull.
            If colidx.TryGetValue("brisavex_enable", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._brisavex_enable = False
                Else
                    Me._brisavex_enable = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            ' brisavex_apikey is copied as text exactly as returned, with Nothing on DBNull.
            If colidx.TryGetValue("brisavex_apikey", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._brisavex_apikey = Nothing
                Else
                    Me._brisavex_apikey = reader.GetString(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("brisavex_pricelist", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    ' A null brisavex_pricelist becomes 0, and the same applies to brisavex_pricelevel
                    ' below.
                    Me._brisavex_pricelist = 0
                Else
                    ' GetInt32 needs an integer column here too, even though the related
                    ' brisavex_apikey is text.
                    Me._brisavex_pricelist = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("brisavex_pricelevel", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._brisavex_pricelevel = 0
                Else
                    Me._brisavex_pricelevel = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' defaultwarehouseno takes Nothing on DBNull.
            If colidx.TryGetValue("defaultwarehouseno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._defaultwarehouseno = Nothing
                Else
                    Me._defaultwarehouseno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' The key salestaxoverride fills _salestaxoverrideno, another case where the column
            ' and field names differ.
            If colidx.TryGetValue("salestaxoverride", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._salestaxoverrideno = Nothing
                Else
                    Me._salestaxoverrideno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' order_required takes False on DBNull.
            If colidx.TryGetValue("order_required", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._order_required = False
                Else
                    Me._order_required = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            ' birthday_day and birthday_month come from separate columns, and each takes 0 on
            ' DBNull. No check here that they form a real date, so day 31 with month 2 is stored
            ' as is.
            If colidx.TryGetValue("birthday_day", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._birthday_day = 0
                Else
                    Me._birthday_day = reader.GetInt32(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("birthday_month", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._birthday_month = 0
                Else
                    Me._birthday_month = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' email_invoice_automatically and email_receipt_automatically are independent flags,
            ' each with False on DBNull.
            If colidx.TryGetValue("email_invoice_automatically", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._email_invoice_automatically = False
                Else
                    Me._email_invoice_automatically = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("email_receipt_automatically", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._email_receipt_automatically = False
                Else
                    Me._email_receipt_automatically = reader.GetBoolean(_tempOrdinal)
                End If
            End If

            ' allocation_type and pricing_type are read as text. This method does not compare them
            ' against any fixed set of values.
            If colidx.TryGetValue("allocation_type", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._allocation_type = Nothing
                Else
                    Me._allocation_type = reader.GetString(_tempOrdinal)
                End If
            End If

            If colidx.TryGetValue("pricing_type", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._pricing_type = Nothing
                Else
                    Me._pricing_type = reader.GetString(_tempOrdinal)
                End If
            End If

            ' pricing_markup shares discountrate's (5, 2) cap, so a markup above that bound is
            ' silently clipped.
            If colidx.TryGetValue("pricing_markup", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._pricing_markup = 0
                Else
                    Me._pricing_markup = Math.Min(reader.GetDecimal(_tempOrdinal), Main.MaxValuePrecisionScale(5, 2))
                End If
            End If

            ' pricecontractno takes Nothing on DBNull.
            If colidx.TryGetValue("pricecontractno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._pricecontractno = Nothing
                Else
                    Me._pricecontractno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' verification_password is copied as text exactly as returned, like password_, with
            ' Nothing on DBNull.
            If colidx.TryGetValue("verification_password", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._verification_password = Nothing
                Else
                    Me._verification_password = reader.GetString(_tempOrdinal)
                End If
            End If

            ' webgroupno takes Nothing on DBNull.
            If colidx.TryGetValue("webgroupno", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._webgroupno = Nothing
                Else
                    Me._webgroupno = reader.GetInt32(_tempOrdinal)
                End If
            End If

            ' note is the last column read. The method returns nothing and has no final step, so
            ' the object's state afterwards is whatever each present column assigned on top of the
            ' values it already had.
            If colidx.TryGetValue("note", _tempOrdinal) Then
                If reader.IsDBNull(_tempOrdinal) Then
                    Me._note = Nothing
                Else
                    Me._note = reader.GetString(_tempOrdinal)
                End If
            End If

        End Sub
    End Class

End Namespace
