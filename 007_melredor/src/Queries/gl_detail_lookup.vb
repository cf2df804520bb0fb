' Holds one row of a general ledger detail query and moves it between three forms: a database
' reader row, a name-to-value dictionary, and a typed object whose properties report changes.
' _FromSQLReader reads a reader positioned on a row through the property setters, so each value
' that differs raises a notification, while _FromDictionary writes the backing fields directly.
' _ToDictionary produces the dictionary form under the same keys, and _Fields gives the matching
' list of names and types. __SQL_Select_All supplies the joined select whose aliases feed the
' reader path, and __SQL_Count_All counts the underlying GLDETAIL rows. Before each _FromSQLReader
' call, the caller must position the reader on a row and supply colidx mapping the property keys
' to column ordinals.
Imports System.Runtime.Serialization
Imports melredor.Components
Imports melredor.Extensions


Namespace Queries
    ''' <summary>
    ''' One row of the general ledger detail lookup. Each property mirrors a column alias of
    ''' __SQL_Select_All. A new column needs an alias there, a property, and entries in _Fields,
    ''' _FromDictionary, _ToDictionary and _FromSQLReader; otherwise it is silently not loaded or
    ''' not copied.
    ''' </summary>
    Public Class gl_detail_lookup
        Inherits DDBaseGeneric(Of gl_detail_lookup)

        ''' <summary>
        ''' Only the base constructor runs, so a new row starts with its defaults: strings are
        ''' Nothing, nullable numbers and dates have no value, Decimals are 0, and reconciled and
        ''' Selected are False. No change notification is raised for any of these defaults.
        ''' </summary>
        Public Sub New()
            MyBase.New()

        End Sub

        ''' <summary>
        ''' Unlike the other properties, this setter raises the notification on every assignment,
        ''' even when the value is unchanged. Selected has no DataMember. It is not listed in
        ''' _Fields or either dictionary, and no loader sets it, so it exists only on this object in
        ''' memory.
        ''' </summary>
        Private _selected As Boolean = False
        Public Property Selected As Boolean
            Get
                Return _selected
            End Get
            Set(value As Boolean)
                _selected = value
                ' _selected is written before PropertyHasChanged is called, so code reached from
                ' that call reads the new value. Every property setter in this class keeps that
                ' same order of store first, then notify.
                PropertyHasChanged("Selected")
            End Set
        End Property




        ''' <summary>
        ''' Returns the same constant on every call. IgnoreDataMember keeps it, like the other
        ''' double-underscore members, out of serialised output.
        ''' </summary>
        <IgnoreDataMember()>
        Public ReadOnly Property __qhash As String
            Get
                ' The value is fixed text rather than something computed from __SQL_Select_All, so
                ' editing the select leaves it exactly as it is.
                Return "30f2ad13ce31fb3b6ea0919c5c3cd1b8a2cb1817"
            End Get
        End Property

        ''' <summary>
        ''' This record names no table; its rows come only from the joined select below.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __table As String
            Get
                ' Here an absent value is Nothing, while __pkcolname signals its absent value with
                ' an empty string. Code that tests both has to use Is Nothing for this one and a
                ' string comparison for the other.
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' The setter discards whatever is assigned, so the getter always returns Nothing.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)

            End Set
        End Property

        ''' <summary>
        ''' Returns a fixed value with no column name, matching the absent primary key above.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return ""
            End Get
        End Property


        ' ===============================================================================================================
        ' Properties
        ' ===============================================================================================================

        Private _accountdescr As String
        ''' <summary>
        ''' Loaded from the AccountDescr alias, which replaces a missing GLACCOUNT.C_PATH with
        ''' '[NotSet]'. A row with no matching GLACCOUNT row, or with a null path, therefore shows
        ''' '[NotSet]' here rather than Nothing.
        ''' </summary>
        <DataMember()>
        Public Overridable Property accountdescr As String
            Get
                Return _accountdescr
            End Get
            Set(value As String)
                ' A notification is raised only when the value actually changes, and Nothing to
                ' Nothing is silent. String.Equals compares ordinally and with case, so 'abc' to
                ' 'ABC' counts as a change, while an equal string of another instance does not.
                ' The other string properties follow the same rule.
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _accountdescr IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_accountdescr) Then
                    changed = True
                End If
                If changed Then
                    _accountdescr = value
                    PropertyHasChanged("accountdescr")
                End If
            End Set
        End Property

        Private _detailno As Integer?
        ''' <summary>
        ''' Comes from GLDETAIL.DETAILNO. The select also matches this value against
        ''' GL_IMAGE.GLDETAILNO when it counts images for imagecount.
        ''' </summary>
        <DataMember()>
        Public Overridable Property detailno As Integer?
            Get
                Return _detailno
            End Get
            Set(value As Integer?)
                ' Nullable Equals compares the underlying values, so 5 to 5 is silent, while
                ' Nothing to 5 and 5 to Nothing both count as a change. The other Integer?
                ' properties follow the same rule.
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _detailno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_detailno) Then
                    changed = True
                End If
                If changed Then
                    _detailno = value
                    PropertyHasChanged("detailno")
                End If
            End Set
        End Property

        Private _gldate As DateTime?
        ''' <summary>
        ''' In _FromSQLReader this is read with GetDateTime, so the GLDATE column must reach the
        ''' reader as a date or timestamp type. The Kind of the loaded value is whatever the
        ''' provider sets.
        ''' </summary>
        <DataMember()>
        Public Overridable Property gldate As DateTime?
            Get
                Return _gldate
            End Get
            Set(value As DateTime?)
                Dim changed As Boolean = False
                ' DateTime equality compares ticks only, so changing just the Kind of an otherwise
                ' equal date raises no notification and keeps the stored value. createdate and
                ' editdate behave the same.
                If Not value.HasValue Then
                    If _gldate.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_gldate) Then
                    changed = True
                End If
                If changed Then
                    _gldate = value
                    PropertyHasChanged("gldate")
                End If
            End Set
        End Property

        Private _auditno As Integer?
        ''' <summary>
        ''' GLDETAIL.AUDITNO is the join key for ST_GOODS_RECEIVING, ST_RETURN_TO_SUPPLIER and
        ''' inv_invoice, and it is one of the image-count conditions. When one of those tables has
        ''' several rows with the same AUDITNO, the select yields one lookup row per match, each
        ''' with the same detailno.
        ''' </summary>
        <DataMember()>
        Public Overridable Property auditno As Integer?
            Get
                Return _auditno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _auditno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_auditno) Then
                    changed = True
                End If
                If changed Then
                    _auditno = value
                    PropertyHasChanged("auditno")
                End If
            End Set
        End Property

        Private _module_ As String
        ''' <summary>
        ''' Filled from GLDETAIL.MODULE under the alias module_. The same column forms the start of
        ''' moddocrefseq, and when it equals 'AJ' it also lets GL_IMAGE rows match on ajno for
        ''' imagecount.
        ''' </summary>
        <DataMember()>
        Public Overridable Property module_ As String
            Get
                Return _module_
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _module_ IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_module_) Then
                    changed = True
                End If
                If changed Then
                    _module_ = value
                    PropertyHasChanged("module_")
                End If
            End Set
        End Property

        Private _debit As Decimal
        ''' <summary>
        ''' Feeds dtmincr as debit minus credit, and feeds the non-levy VATcalced as credit minus
        ''' debit. The two derived values therefore carry opposite signs for the same row.
        ''' </summary>
        <DataMember()>
        Public Overridable Property debit As Decimal
            Get
                Return _debit
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                ' Decimal comparison ignores scale, so setting 1.00 over a stored 1.0 counts as no
                ' change and the field keeps 1.0. The other Decimal properties follow the same
                ' rule.
                If _debit <> value Then
                    changed = True
                End If
                If changed Then
                    _debit = value
                    PropertyHasChanged("debit")
                End If
            End Set
        End Property

        Private _credit As Decimal
        ''' <summary>
        ''' A row with credit 200 and debit 0 gives a dtmincr of -200. With RATE 0.15 on a non-levy
        ''' VAT code, the same row gives a VATcalced of 30.00, since (200 - 0) * 0.15 = 30.
        ''' </summary>
        <DataMember()>
        Public Overridable Property credit As Decimal
            Get
                Return _credit
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _credit <> value Then
                    changed = True
                End If
                If changed Then
                    _credit = value
                    PropertyHasChanged("credit")
                End If
            End Set
        End Property

        Private _description As String
        ''' <summary>
        ''' The select casts DESCRIPTION to varchar(150) and replaces null with '-', so a row read
        ''' from it holds '-' rather than Nothing. A setter call with Nothing still clears the value
        ''' in memory.
        ''' </summary>
        <DataMember()>
        Public Overridable Property description As String
            Get
                Return _description
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _description IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_description) Then
                    changed = True
                End If
                If changed Then
                    _description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property

        Private _reference As String
        ''' <summary>
        ''' A straight copy of GLDETAIL.REFERENCE, with no join or coalesce in the select. It loads
        ''' as Nothing when the column is null.
        ''' </summary>
        <DataMember()>
        Public Overridable Property reference As String
            Get
                Return _reference
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _reference IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_reference) Then
                    changed = True
                End If
                If changed Then
                    _reference = value
                    PropertyHasChanged("reference")
                End If
            End Set
        End Property

        Private _createdate As DateTime?
        ''' <summary>
        ''' From GLDETAIL.CREATEDATE. It follows the same nullable DateTime rules as gldate in both
        ''' _FromDictionary and _FromSQLReader.
        ''' </summary>
        <DataMember()>
        Public Overridable Property createdate As DateTime?
            Get
                Return _createdate
            End Get
            Set(value As DateTime?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _createdate.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_createdate) Then
                    changed = True
                End If
                If changed Then
                    _createdate = value
                    PropertyHasChanged("createdate")
                End If
            End Set
        End Property

        Private _accountno As Integer?
        ''' <summary>
        ''' The join key to GLACCOUNT. When no account matches, accountdescr shows '[NotSet]' and
        ''' acctype loads as Nothing, while accountno itself keeps the value stored on GLDETAIL.
        ''' </summary>
        <DataMember()>
        Public Overridable Property accountno As Integer?
            Get
                Return _accountno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _accountno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_accountno) Then
                    changed = True
                End If
                If changed Then
                    _accountno = value
                    PropertyHasChanged("accountno")
                End If
            End Set
        End Property

        Private _vatno As Integer?
        ''' <summary>
        ''' The join key to C_VATTABLE. When vatno is null or matches no VAT row, identification and
        ''' vatdesc load as Nothing, and the rate-based columns end up as 0 in the way the select's
        ''' comment describes.
        ''' </summary>
        <DataMember()>
        Public Overridable Property vatno As Integer?
            Get
                Return _vatno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _vatno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_vatno) Then
                    changed = True
                End If
                If changed Then
                    _vatno = value
                    PropertyHasChanged("vatno")
                End If
            End Set
        End Property

        Private _dbcrno As Integer?
        ''' <summary>
        ''' Copied from GLDETAIL.DBCRNO. The select uses it in no join and no calculation.
        ''' </summary>
        <DataMember()>
        Public Overridable Property dbcrno As Integer?
            Get
                Return _dbcrno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _dbcrno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_dbcrno) Then
                    changed = True
                End If
                If changed Then
                    _dbcrno = value
                    PropertyHasChanged("dbcrno")
                End If
            End Set
        End Property

        Private _docrefno As Integer?
        ''' <summary>
        ''' Appears in moddocrefseq. For rows whose module is 'AJ', it is also matched against
        ''' GL_IMAGE.ajno; for other modules it plays no part in imagecount.
        ''' </summary>
        <DataMember()>
        Public Overridable Property docrefno As Integer?
            Get
                Return _docrefno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _docrefno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_docrefno) Then
                    changed = True
                End If
                If changed Then
                    _docrefno = value
                    PropertyHasChanged("docrefno")
                End If
            End Set
        End Property

        Private _seqno As Integer?
        ''' <summary>
        ''' Only the optional '/seq' tail of moddocrefseq depends on this value. A null SEQNO drops
        ''' that tail rather than making the whole of moddocrefseq null.
        ''' </summary>
        <DataMember()>
        Public Overridable Property seqno As Integer?
            Get
                Return _seqno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _seqno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_seqno) Then
                    changed = True
                End If
                If changed Then
                    _seqno = value
                    PropertyHasChanged("seqno")
                End If
            End Set
        End Property

        Private _moddocrefseq As String
        ''' <summary>
        ''' Built as MODULE || DOCREFNO || '/' || SEQNO. MODULE 'AJ', DOCREFNO 12 and SEQNO 3 give
        ''' 'AJ12/3', while a null SEQNO gives 'AJ12' because the coalesce turns the null '/'-part
        ''' into ''. A null MODULE or DOCREFNO leaves the concatenation null, which loads as
        ''' Nothing.
        ''' </summary>
        <DataMember()>
        Public Overridable Property moddocrefseq As String
            Get
                Return _moddocrefseq
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _moddocrefseq IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_moddocrefseq) Then
                    changed = True
                End If
                If changed Then
                    _moddocrefseq = value
                    PropertyHasChanged("moddocrefseq")
                End If
            End Set
        End Property

        Private _branchname As String
        ''' <summary>
        ''' The select names this column BRANCHNAME and coalesces a missing C_BRANCHES row, or a
        ''' null BRANCH_NAME, to '[NotSet]'. The branch join uses the same GLDETAIL.BRANCHNO that
        ''' fills gld_branchno.
        ''' </summary>
        <DataMember()>
        Public Overridable Property branchname As String
            Get
                Return _branchname
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _branchname IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_branchname) Then
                    changed = True
                End If
                If changed Then
                    _branchname = value
                    PropertyHasChanged("branchname")
                End If
            End Set
        End Property

        Private _vatrekonno As Integer?
        ''' <summary>
        ''' Copied straight from GLDETAIL.VATREKONNO. The select uses it in no join and no
        ''' calculation.
        ''' </summary>
        <DataMember()>
        Public Overridable Property vatrekonno As Integer?
            Get
                Return _vatrekonno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _vatrekonno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_vatrekonno) Then
                    changed = True
                End If
                If changed Then
                    _vatrekonno = value
                    PropertyHasChanged("vatrekonno")
                End If
            End Set
        End Property

        Private _vatamount As Decimal
        ''' <summary>
        ''' The VAT stored on the row. VATdiff subtracts this value, rounded to two places, from
        ''' VATcalced, and for levy codes VATcalced is this same stored value.
        ''' </summary>
        <DataMember()>
        Public Overridable Property vatamount As Decimal
            Get
                Return _vatamount
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _vatamount <> value Then
                    changed = True
                End If
                If changed Then
                    _vatamount = value
                    PropertyHasChanged("vatamount")
                End If
            End Set
        End Property

        Private _identification As String
        ''' <summary>
        ''' Taken from C_VATTABLE, so it is Nothing when vatno is null or matches no VAT row. That
        ''' holds even when vatamount on the same row is non-zero.
        ''' </summary>
        <DataMember()>
        Public Overridable Property identification As String
            Get
                Return _identification
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _identification IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_identification) Then
                    changed = True
                End If
                If changed Then
                    _identification = value
                    PropertyHasChanged("identification")
                End If
            End Set
        End Property

        Private _vatdesc As String
        ''' <summary>
        ''' Comes from C_VATTABLE.DESCRIPTION under the alias VatDesc, a different column from
        ''' description, which holds GLDETAIL.DESCRIPTION. Unlike description it is not coalesced,
        ''' so it can load as Nothing.
        ''' </summary>
        <DataMember()>
        Public Overridable Property vatdesc As String
            Get
                Return _vatdesc
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _vatdesc IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_vatdesc) Then
                    changed = True
                End If
                If changed Then
                    _vatdesc = value
                    PropertyHasChanged("vatdesc")
                End If
            End Set
        End Property

        Private _acctype As String
        ''' <summary>
        ''' From GLACCOUNT.ACCTYPE with no coalesce. Unlike accountdescr, it therefore stays Nothing
        ''' when the account row is missing.
        ''' </summary>
        <DataMember()>
        Public Overridable Property acctype As String
            Get
                Return _acctype
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _acctype IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_acctype) Then
                    changed = True
                End If
                If changed Then
                    _acctype = value
                    PropertyHasChanged("acctype")
                End If
            End Set
        End Property

        Private _nota As String
        ''' <summary>
        ''' Copied from GLDETAIL.NOTA and read with GetString in _FromSQLReader.
        ''' </summary>
        <DataMember()>
        Public Overridable Property nota As String
            Get
                Return _nota
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _nota IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_nota) Then
                    changed = True
                End If
                If changed Then
                    _nota = value
                    PropertyHasChanged("nota")
                End If
            End Set
        End Property

        Private _imagecount As Integer?
        ''' <summary>
        ''' Counts GL_IMAGE rows that share this AUDITNO, that carry this DETAILNO, or, for module
        ''' 'AJ', whose ajno equals DOCREFNO. Each GL_IMAGE row counts once even if it meets several
        ''' conditions: two images on the audit plus one on the detail give 3, or 2 if one image
        ''' matches both.
        ''' </summary>
        <DataMember()>
        Public Overridable Property imagecount As Integer?
            Get
                Return _imagecount
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _imagecount.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_imagecount) Then
                    changed = True
                End If
                If changed Then
                    _imagecount = value
                    PropertyHasChanged("imagecount")
                End If
            End Set
        End Property

        Private _dtmincr As Decimal
        ''' <summary>
        ''' Computed by the select as debit minus credit, so debit 0 and credit 250 give -250. If
        ''' either column is null the result is null, which both loaders store as 0.
        ''' </summary>
        <DataMember()>
        Public Overridable Property dtmincr As Decimal
            Get
                Return _dtmincr
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _dtmincr <> value Then
                    changed = True
                End If
                If changed Then
                    _dtmincr = value
                    PropertyHasChanged("dtmincr")
                End If
            End Set
        End Property

        Private _editdate As DateTime?
        ''' <summary>
        ''' Copied from GLDETAIL.EDITDATE. edituser and emp_edit_empcode describe the same edit.
        ''' </summary>
        <DataMember()>
        Public Overridable Property editdate As DateTime?
            Get
                Return _editdate
            End Get
            Set(value As DateTime?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _editdate.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_editdate) Then
                    changed = True
                End If
                If changed Then
                    _editdate = value
                    PropertyHasChanged("editdate")
                End If
            End Set
        End Property

        Private _edituser As Integer?
        ''' <summary>
        ''' GLDETAIL.USEREDIT, used as the EMPNO join into EMPLOYEES. emp_edit_empcode is Nothing
        ''' when no employee matches, while this number still loads.
        ''' </summary>
        <DataMember()>
        Public Overridable Property edituser As Integer?
            Get
                Return _edituser
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _edituser.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_edituser) Then
                    changed = True
                End If
                If changed Then
                    _edituser = value
                    PropertyHasChanged("edituser")
                End If
            End Set
        End Property

        Private _vatrate As Decimal
        ''' <summary>
        ''' C_VATTABLE.RATE under the alias VATrate. The non-levy VATcalced multiplies credit minus
        ''' debit by this rate directly, so 0.15 on a credit of 100 gives 15.00.
        ''' </summary>
        <DataMember()>
        Public Overridable Property vatrate As Decimal
            Get
                Return _vatrate
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _vatrate <> value Then
                    changed = True
                End If
                If changed Then
                    _vatrate = value
                    PropertyHasChanged("vatrate")
                End If
            End Set
        End Property

        Private _vatcalced As Decimal
        ''' <summary>
        ''' Stored as the select computed it. Setting this property does not recompute vatdiff, and
        ''' setting debit, credit or vatrate does not recompute this one.
        ''' </summary>
        <DataMember()>
        Public Overridable Property vatcalced As Decimal
            Get
                Return _vatcalced
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _vatcalced <> value Then
                    changed = True
                End If
                If changed Then
                    _vatcalced = value
                    PropertyHasChanged("vatcalced")
                End If
            End Set
        End Property

        Private _vatdiff As Decimal
        ''' <summary>
        ''' Zero means the stored VAT agrees with the recomputed VAT to the cent. A non-zero value
        ''' is VATcalced minus the rounded vatamount, for example 30.00 - 29.97 = 0.03.
        ''' </summary>
        <DataMember()>
        Public Overridable Property vatdiff As Decimal
            Get
                Return _vatdiff
            End Get
            Set(value As Decimal)
                Dim changed As Boolean = False
                If _vatdiff <> value Then
                    changed = True
                End If
                If changed Then
                    _vatdiff = value
                    PropertyHasChanged("vatdiff")
                End If
            End Set
        End Property

        Private _reconciled As Boolean
        ''' <summary>
        ''' Read with GetBoolean from the Reconciled alias, so the column must come back as a
        ''' boolean type. _FromDictionary instead converts the value with CType, which also accepts
        ''' numbers.
        ''' </summary>
        <DataMember()>
        Public Overridable Property reconciled As Boolean
            Get
                Return _reconciled
            End Get
            Set(value As Boolean)
                Dim changed As Boolean = False
                ' Only a real True/False flip raises the notification.
                If _reconciled <> value Then
                    changed = True
                End If
                If changed Then
                    _reconciled = value
                    PropertyHasChanged("reconciled")
                End If
            End Set
        End Property

        Private _gld_branchno As Integer?
        ''' <summary>
        ''' GLDETAIL.BRANCHNO under a prefixed alias. The same value joins C_BRANCHES to fill
        ''' branchname.
        ''' </summary>
        <DataMember()>
        Public Overridable Property gld_branchno As Integer?
            Get
                Return _gld_branchno
            End Get
            Set(value As Integer?)
                Dim changed As Boolean = False
                If Not value.HasValue Then
                    If _gld_branchno.HasValue Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_gld_branchno) Then
                    changed = True
                End If
                If changed Then
                    _gld_branchno = value
                    PropertyHasChanged("gld_branchno")
                End If
            End Set
        End Property

        Private _project_name As String
        ''' <summary>
        ''' Comes from C_PROJECTS through GLDETAIL.PROJECTNO, which is not loaded itself. It is
        ''' Nothing when no project matches.
        ''' </summary>
        <DataMember()>
        Public Overridable Property project_name As String
            Get
                Return _project_name
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _project_name IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_project_name) Then
                    changed = True
                End If
                If changed Then
                    _project_name = value
                    PropertyHasChanged("project_name")
                End If
            End Set
        End Property

        Private _emp_edit_empcode As String
        ''' <summary>
        ''' The employee code of the user in edituser, taken from EMPLOYEES joined under the name
        ''' emp_edit. It is Nothing when USEREDIT is null or matches no employee.
        ''' </summary>
        <DataMember()>
        Public Overridable Property emp_edit_empcode As String
            Get
                Return _emp_edit_empcode
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _emp_edit_empcode IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_emp_edit_empcode) Then
                    changed = True
                End If
                If changed Then
                    _emp_edit_empcode = value
                    PropertyHasChanged("emp_edit_empcode")
                End If
            End Set
        End Property

        Private _supplier_nametrading As String
        ''' <summary>
        ''' Takes the trading name of the goods-receiving supplier first and falls back to that of
        ''' the return-to-supplier record; both are found through the row's AUDITNO. It is Nothing
        ''' when neither record, or neither supplier, exists.
        ''' </summary>
        <DataMember()>
        Public Overridable Property supplier_nametrading As String
            Get
                Return _supplier_nametrading
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _supplier_nametrading IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_supplier_nametrading) Then
                    changed = True
                End If
                If changed Then
                    _supplier_nametrading = value
                    PropertyHasChanged("supplier_nametrading")
                End If
            End Set
        End Property

        Private _grn_supplier_docno As String
        ''' <summary>
        ''' Comes only from ST_GOODS_RECEIVING. A row linked only to a supplier return therefore has
        ''' a supplier_nametrading but holds Nothing here.
        ''' </summary>
        <DataMember()>
        Public Overridable Property grn_supplier_docno As String
            Get
                Return _grn_supplier_docno
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _grn_supplier_docno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_grn_supplier_docno) Then
                    changed = True
                End If
                If changed Then
                    _grn_supplier_docno = value
                    PropertyHasChanged("grn_supplier_docno")
                End If
            End Set
        End Property

        Private _customer_name As String
        ''' <summary>
        ''' Reached in two steps, first inv_invoice by AUDITNO and then dbmaster by custno. It is
        ''' Nothing when either link is missing.
        ''' </summary>
        <DataMember()>
        Public Overridable Property customer_name As String
            Get
                Return _customer_name
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _customer_name IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_customer_name) Then
                    changed = True
                End If
                If changed Then
                    _customer_name = value
                    PropertyHasChanged("customer_name")
                End If
            End Set
        End Property

        Private _customer_orderno As String
        ''' <summary>
        ''' The ORDERNO of the same inv_invoice row that supplies customer_name. It can be set while
        ''' customer_name is Nothing, when the invoice's custno matches no dbmaster row.
        ''' </summary>
        <DataMember()>
        Public Overridable Property customer_orderno As String
            Get
                Return _customer_orderno
            End Get
            Set(value As String)
                Dim changed As Boolean = False
                If value Is Nothing Then
                    If _customer_orderno IsNot Nothing Then
                        changed = True
                    End If
                ElseIf Not value.Equals(_customer_orderno) Then
                    changed = True
                End If
                If changed Then
                    _customer_orderno = value
                    PropertyHasChanged("customer_orderno")
                End If
            End Set
        End Property


        ' ===============================================================================================================
        ' Field List
        ' ===============================================================================================================
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' Each call builds a new dictionary, so a caller may change the one it gets without
            ' affecting later calls. Names and types must match the properties and the keys used
            ' by the loaders; Selected is not listed.
            Dim fields As New Dictionary(Of String, Type) From {
                {"accountdescr", GetType(String)} _
                , {"detailno", GetType(Integer?)} _
                , {"gldate", GetType(DateTime?)} _
                , {"auditno", GetType(Integer?)} _
                , {"module_", GetType(String)} _
                , {"debit", GetType(Decimal)} _
                , {"credit", GetType(Decimal)} _
                , {"description", GetType(String)} _
                , {"reference", GetType(String)} _
                , {"createdate", GetType(DateTime?)} _
                , {"accountno", GetType(Integer?)} _
                , {"vatno", GetType(Integer?)} _
                , {"dbcrno", GetType(Integer?)} _
                , {"docrefno", GetType(Integer?)} _
                , {"seqno", GetType(Integer?)} _
                , {"moddocrefseq", GetType(String)} _
                , {"branchname", GetType(String)} _
                , {"vatrekonno", GetType(Integer?)} _
                , {"vatamount", GetType(Decimal)} _
                , {"identification", GetType(String)} _
                , {"vatdesc", GetType(String)} _
                , {"acctype", GetType(String)} _
                , {"nota", GetType(String)} _
                , {"imagecount", GetType(Integer?)} _
                , {"dtmincr", GetType(Decimal)} _
                , {"editdate", GetType(DateTime?)} _
                , {"edituser", GetType(Integer?)} _
                , {"vatrate", GetType(Decimal)} _
                , {"vatcalced", GetType(Decimal)} _
                , {"vatdiff", GetType(Decimal)} _
                , {"reconciled", GetType(Boolean)} _
                , {"gld_branchno", GetType(Integer?)} _
                , {"project_name", GetType(String)} _
                , {"emp_edit_empcode", GetType(String)} _
                , {"supplier_nametrading", GetType(String)} _
                , {"grn_supplier_docno", GetType(String)} _
                , {"customer_name", GetType(String)} _
                , {"customer_orderno", GetType(String)}
            }
            ' The 38 entries cover each loaded property. Decimal and Boolean appear as plain types
            ' because those fields cannot hold an empty value, while the numbers and dates that
            ' can are listed as nullable.
            Return fields
        End Function



        ''' <summary>
        ''' This writes the backing fields directly, so no change notification is raised for any
        ''' value it loads. A key missing from dict leaves its field unchanged. Both DBNull and
        ''' Nothing clear a string, nullable number or date. A value CType cannot convert to the
        ''' field's type throws InvalidCastException; fields assigned before that key keep their new
        ''' values and later keys are not read.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' sval is reused for every key. Each TryGetValue call overwrites it, so a value from
            ' one key never carries into the next.
            Dim sval As Object = Nothing
            ' Keys are matched with whatever comparer dict was built with. With the default
            ' ordinal comparer, a key such as 'AccountDescr' would not match and the field would
            ' stay unchanged.
            If dict.TryGetValue("accountdescr", sval) Then
                If sval Is DBNull.Value Then
                    _accountdescr = Nothing
                Else
                    ' CType from Object to String also converts values that are not strings, so a
                    ' boxed 42 is stored as the text '42' rather than being rejected.
                    _accountdescr = CType(sval, String)
                End If
            End If
            If dict.TryGetValue("detailno", sval) Then
                If sval Is DBNull.Value Then
                    ' Storing Nothing in an Integer? field leaves it without a value, unlike the
                    ' Decimal fields further down. detailno therefore keeps the difference between
                    ' null and 0.
                    _detailno = Nothing
                Else
                    _detailno = CType(sval, Integer?)
                End If
            End If
            If dict.TryGetValue("gldate", sval) Then
                If sval Is DBNull.Value Then
                    _gldate = Nothing
                Else
                    _gldate = CType(sval, DateTime?)
                End If
            End If
            If dict.TryGetValue("auditno", sval) Then
                If sval Is DBNull.Value Then
                    _auditno = Nothing
                Else
                    _auditno = CType(sval, Integer?)
                End If
            End If
            If dict.TryGetValue("module_", sval) Then
                If sval Is DBNull.Value Then
                    _module_ = Nothing
                Else
                    _module_ = CType(sval, String)
                End If
            End If
            If dict.TryGetValue("debit", sval) Then
                ' Nothing stored in a Decimal field is 0, so DBNull for debit, credit, vatamount,
                ' dtmincr, vatrate, vatcalced or vatdiff leaves 0 rather than an empty value.
                If sval Is DBNull.Value Then
                    _debit = Nothing
                Else
                    ' CType from Object to Decimal converts other numeric boxes too, so a boxed
                    ' Integer 5 is stored as 5D.
                    _debit = CType(sval, Decimal)
                End If
            End If
            If dict.TryGetValue("credit", sval) Then
                If sval Is DBNull.Value Then
                    _credit = Nothing
                Else
                    _credit = CType(sval, Decimal)
                End If
            End If
            If dict.TryGetValue("description", sval) Then
                If sval Is DBNull.Value Then
                    _description = Nothing
                Else
                    _description = CType(sval, String)
                End If
            End If
            If dict.TryGetValue("reference", sval) Then
                If sval Is DBNull.Value Then
                    _reference = Nothing
                Else
                    _reference = CType(sval, String)
                End If
            End If
            If dict.TryGetValue("createdate", sval) Then
                If sval Is DBNull.Value Then
                    _createdate = Nothing
                Else
                    _createdate = CType(sval, DateTime?)
                End If
            End If
            If dict.TryGetValue("accountno", sval) Then
                If sval Is DBNull.Value Then
                    _accountno = Nothing
                Else
                    _accountno = CType(sval, Integer?)
                End If
            End If
            If dict.TryGetValue("vatno", sval) Then
                If sval Is DBNull.Value Then
                    _vatno = Nothing
                Else
                    _vatno = CType(sval, Integer?)
                End If
            End If
            If dict.TryGetValue("dbcrno", sval) Then
                If sval Is DBNull.Value Then
                    _dbcrno = Nothing
                Else
                    _dbcrno = CType(sval, Integer?)
                End If
            End If
            If dict.TryGetValue("docrefno", sval) Then
                If sval Is DBNull.Value Then
                    _docrefno = Nothing
                Else
                    _docrefno = CType(sval, Integer?)
                End If
            End If
            If dict.TryGetValue("seqno", sval) Then
                If sval Is DBNull.Value Then
                    _seqno = Nothing
                Else
                    _seqno = CType(sval, Integer?)
                End If
            End If
            If dict.TryGetValue("moddocrefseq", sval) Then
                If sval Is DBNull.Value Then
                    _moddocrefseq = Nothing
                Else
                    _moddocrefseq = CType(sval, String)
                End If
            End If
            If dict.TryGetValue("branchname", sval) Then
                If sval Is DBNull.Value Then
                    _branchname = Nothing
                Else
                    _branchname = CType(sval, String)
                End If
            End If
            If dict.TryGetValue("vatrekonno", sval) Then
                If sval Is DBNull.Value Then
                    _vatrekonno = Nothing
                Else
                    _vatrekonno = CType(sval, Integer?)
                End If
            End If
            If dict.TryGetValue("vatamount", sval) Then
                If sval Is DBNull.Value Then
                    _vatamount = Nothing
                Else
                    _vatamount = CType(sval, Decimal)
                End If
            End If
            If dict.TryGetValue("identification", sval) Then
                If sval Is DBNull.Value Then
                    _identification = Nothing
                Else
                    _identification = CType(sval, String)
                End If
            End If
            If dict.TryGetValue("vatdesc", sval) Then
                If sval Is DBNull.Value Then
                    _vatdesc = Nothing
                Else
                    _vatdesc = CType(sval, String)
                End If
            End If
            If dict.TryGetValue("acctype", sval) Then
                If sval Is DBNull.Value Then
                    _acctype = Nothing
                Else
                    _acctype = CType(sval, String)
                End If
            End If
            If dict.TryGetValue("nota", sval) Then
                If sval Is DBNull.Value Then
                    _nota = Nothing
                Else
                    _nota = CType(sval, String)
                End If
            End If
            If dict.TryGetValue("imagecount", sval) Then
                If sval Is DBNull.Value Then
                    _imagecount = Nothing
                Else
                    _imagecount = CType(sval, Integer?)
                End If
            End If
            If dict.TryGetValue("dtmincr", sval) Then
                If sval Is DBNull.Value Then
                    _dtmincr = Nothing
                Else
                    _dtmincr = CType(sval, Decimal)
                End If
            End If
            If dict.TryGetValue("editdate", sval) Then
                If sval Is DBNull.Value Then
                    _editdate = Nothing
                Else
                    _editdate = CType(sval, DateTime?)
                End If
            End If
            If dict.TryGetValue("edituser", sval) Then
                If sval Is DBNull.Value Then
                    _edituser = Nothing
                Else
                    _edituser = CType(sval, Integer?)
                End If
            End If
            If dict.TryGetValue("vatrate", sval) Then
                If sval Is DBNull.Value Then
                    _vatrate = Nothing
                Else
                    _vatrate = CType(sval, Decimal)
                End If
            End If
            If dict.TryGetValue("vatcalced", sval) Then
                If sval Is DBNull.Value Then
                    _vatcalced = Nothing
                Else
                    _vatcalced = CType(sval, Decimal)
                End If
            End If
            If dict.TryGetValue("vatdiff", sval) Then
                If sval Is DBNull.Value Then
                    _vatdiff = Nothing
                Else
                    _vatdiff = CType(sval, Decimal)
                End If
            End If
            If dict.TryGetValue("reconciled", sval) Then
                ' Nothing stored in a Boolean field is False.
                If sval Is DBNull.Value Then
                    _reconciled = Nothing
                Else
                    ' CType from Object to Boolean also accepts numbers: a boxed 1 stores True and
                    ' a boxed 0 stores False.
                    _reconciled = CType(sval, Boolean)
                End If
            End If
            If dict.TryGetValue("gld_branchno", sval) Then
                If sval Is DBNull.Value Then
                    _gld_branchno = Nothing
                Else
                    _gld_branchno = CType(sval, Integer?)
                End If
            End If
            If dict.TryGetValue("project_name", sval) Then
                If sval Is DBNull.Value Then
                    _project_name = Nothing
                Else
                    _project_name = CType(sval, String)
                End If
            End If
            If dict.TryGetValue("emp_edit_empcode", sval) Then
                If sval Is DBNull.Value Then
                    _emp_edit_empcode = Nothing
                Else
                    _emp_edit_empcode = CType(sval, String)
                End If
            End If
            If dict.TryGetValue("supplier_nametrading", sval) Then
                If sval Is DBNull.Value Then
                    _supplier_nametrading = Nothing
                Else
                    _supplier_nametrading = CType(sval, String)
                End If
            End If
            If dict.TryGetValue("grn_supplier_docno", sval) Then
                If sval Is DBNull.Value Then
                    _grn_supplier_docno = Nothing
                Else
                    _grn_supplier_docno = CType(sval, String)
                End If
            End If
            If dict.TryGetValue("customer_name", sval) Then
                If sval Is DBNull.Value Then
                    _customer_name = Nothing
                Else
                    _customer_name = CType(sval, String)
                End If
            End If
            If dict.TryGetValue("customer_orderno", sval) Then
                If sval Is DBNull.Value Then
                    _customer_orderno = Nothing
                Else
                    _customer_orderno = CType(sval, String)
                End If
            End If


        End Sub


        ''' <summary>
        ''' Boxing a Nullable that has no value yields Nothing, so null numbers and dates appear
        ''' here as Nothing rather than DBNull. The Decimal fields and reconciled always appear as
        ''' values. Passing the result back to _FromDictionary restores the same field values,
        ''' because CType turns Nothing into Nothing, 0 or False by field type. The keys must stay
        ''' identical to those in _FromDictionary and _Fields.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' Each call builds a new dictionary. Value-type fields go in as boxed copies, so
            ' replacing or changing an entry alters neither this object nor a dictionary returned
            ' by an earlier call.
            Dim d As New Dictionary(Of String, Object) From {
                {"accountdescr", Me._accountdescr} _
                , {"detailno", Me._detailno} _
                , {"gldate", Me._gldate} _
                , {"auditno", Me._auditno} _
                , {"module_", Me._module_} _
                , {"debit", Me._debit} _
                , {"credit", Me._credit} _
                , {"description", Me._description} _
                , {"reference", Me._reference} _
                , {"createdate", Me._createdate} _
                , {"accountno", Me._accountno} _
                , {"vatno", Me._vatno} _
                , {"dbcrno", Me._dbcrno} _
                , {"docrefno", Me._docrefno} _
                , {"seqno", Me._seqno} _
                , {"moddocrefseq", Me._moddocrefseq} _
                , {"branchname", Me._branchname} _
                , {"vatrekonno", Me._vatrekonno} _
                , {"vatamount", Me._vatamount} _
                , {"identification", Me._identification} _
                , {"vatdesc", Me._vatdesc} _
                , {"acctype", Me._acctype} _
                , {"nota", Me._nota} _
                , {"imagecount", Me._imagecount} _
                , {"dtmincr", Me._dtmincr} _
                , {"editdate", Me._editdate} _
                , {"edituser", Me._edituser} _
                , {"vatrate", Me._vatrate} _
                , {"vatcalced", Me._vatcalced} _
                , {"vatdiff", Me._vatdiff} _
                , {"reconciled", Me._reconciled} _
                , {"gld_branchno", Me._gld_branchno} _
                , {"project_name", Me._project_name} _
                , {"emp_edit_empcode", Me._emp_edit_empcode} _
                , {"supplier_nametrading", Me._supplier_nametrading} _
                , {"grn_supplier_docno", Me._grn_supplier_docno} _
                , {"customer_name", Me._customer_name} _
                , {"customer_orderno", Me._customer_orderno}
            }
            Return d
        End Function



        ''' <summary>
        ''' This assigns through the public properties, unlike _FromDictionary. Each value that
        ''' differs from the current one therefore raises a change notification, and reloading a row
        ''' with equal values raises none. A name absent from colidx leaves its property as it was.
        ''' The keys here are lower case, while the select aliases are mixed case (AccountDescr,
        ''' BRANCHNAME, VatDesc), so colidx must hold these exact keys or compare without case. Each
        ''' typed getter (GetInt32, GetDecimal, GetDateTime, GetBoolean, GetString) expects the
        ''' column's provider type to match the property.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, colidx As Dictionary(Of String, Integer))
            ' ordinal is reused for every column. TryGetValue resets it on each call, so a missing
            ' name cannot pick up the previous column's position.
            Dim ordinal As Integer = 0
            ' Properties are set in the listed order. If a typed getter throws for a column of
            ' another type, the properties before it keep their new values and the ones after it
            ' keep their old values.
            If colidx.TryGetValue("accountdescr", ordinal) Then
                ' IsDBNull is checked first, so the typed getter is only called for columns that
                ' hold a value.
                If reader.IsDBNull(ordinal) Then
                    ' Through the setter, Nothing raises a notification only when accountdescr
                    ' held a string before. On a fresh object the assignment is silent.
                    accountdescr = Nothing
                Else
                    accountdescr = reader.GetString(ordinal)
                End If
            End If

            If colidx.TryGetValue("detailno", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    detailno = Nothing
                Else
                    ' GetInt32 returns a plain Integer that widens to Integer? in the setter, so
                    ' the stored value has a value whenever this branch runs.
                    detailno = reader.GetInt32(ordinal)
                End If
            End If

            If colidx.TryGetValue("gldate", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    gldate = Nothing
                Else
                    ' GetDateTime yields a DateTime. When it equals the stored gldate in ticks, no
                    ' notification is raised and the stored value, with its Kind, stays as it was.
                    gldate = reader.GetDateTime(ordinal)
                End If
            End If

            If colidx.TryGetValue("auditno", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    auditno = Nothing
                Else
                    auditno = reader.GetInt32(ordinal)
                End If
            End If

            If colidx.TryGetValue("module_", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    module_ = Nothing
                Else
                    module_ = reader.GetString(ordinal)
                End If
            End If

            If colidx.TryGetValue("debit", ordinal) Then
                ' Assigning Nothing to a Decimal property stores 0, so a null column cannot be
                ' told apart from a stored zero. The same holds for credit, vatamount, dtmincr,
                ' vatrate, vatcalced and vatdiff.
                If reader.IsDBNull(ordinal) Then
                    ' Nothing becomes 0 before the setter compares. A null debit over a stored 0
                    ' is therefore silent, while over a stored 12.5 it raises a notification and
                    ' stores 0.
                    debit = Nothing
                Else
                    debit = reader.GetDecimal(ordinal)
                End If
            End If

            If colidx.TryGetValue("credit", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    credit = Nothing
                Else
                    credit = reader.GetDecimal(ordinal)
                End If
            End If

            If colidx.TryGetValue("description", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    description = Nothing
                Else
                    description = reader.GetString(ordinal)
                End If
            End If

            If colidx.TryGetValue("reference", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    reference = Nothing
                Else
                    reference = reader.GetString(ordinal)
                End If
            End If

            If colidx.TryGetValue("createdate", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    createdate = Nothing
                Else
                    createdate = reader.GetDateTime(ordinal)
                End If
            End If

            If colidx.TryGetValue("accountno", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    accountno = Nothing
                Else
                    accountno = reader.GetInt32(ordinal)
                End If
            End If

            If colidx.TryGetValue("vatno", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    vatno = Nothing
                Else
                    vatno = reader.GetInt32(ordinal)
                End If
            End If

            If colidx.TryGetValue("dbcrno", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    dbcrno = Nothing
                Else
                    dbcrno = reader.GetInt32(ordinal)
                End If
            End If

            If colidx.TryGetValue("docrefno", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    docrefno = Nothing
                Else
                    docrefno = reader.GetInt32(ordinal)
                End If
            End If

            If colidx.TryGetValue("seqno", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    seqno = Nothing
                Else
                    seqno = reader.GetInt32(ordinal)
                End If
            End If

            If colidx.TryGetValue("moddocrefseq", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    moddocrefseq = Nothing
                Else
                    moddocrefseq = reader.GetString(ordinal)
                End If
            End If

            If colidx.TryGetValue("branchname", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    branchname = Nothing
                Else
                    branchname = reader.GetString(ordinal)
                End If
            End If

            If colidx.TryGetValue("vatrekonno", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    vatrekonno = Nothing
                Else
                    vatrekonno = reader.GetInt32(ordinal)
                End If
            End If

            If colidx.TryGetValue("vatamount", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    vatamount = Nothing
                Else
                    vatamount = reader.GetDecimal(ordinal)
                End If
            End If

            If colidx.TryGetValue("identification", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    identification = Nothing
                Else
                    identification = reader.GetString(ordinal)
                End If
            End If

            If colidx.TryGetValue("vatdesc", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    vatdesc = Nothing
                Else
                    vatdesc = reader.GetString(ordinal)
                End If
            End If

            If colidx.TryGetValue("acctype", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    acctype = Nothing
                Else
                    acctype = reader.GetString(ordinal)
                End If
            End If

            If colidx.TryGetValue("nota", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    nota = Nothing
                Else
                    nota = reader.GetString(ordinal)
                End If
            End If

            If colidx.TryGetValue("imagecount", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    imagecount = Nothing
                Else
                    ' count(*) is never null, so for rows of __SQL_Select_All only the GetInt32
                    ' branch runs here.
                    imagecount = reader.GetInt32(ordinal)
                End If
            End If

            If colidx.TryGetValue("dtmincr", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    dtmincr = Nothing
                Else
                    ' Debit 50 and credit 50 give 0 here, which is the same value that a null
                    ' debit or credit produces.
                    dtmincr = reader.GetDecimal(ordinal)
                End If
            End If

            If colidx.TryGetValue("editdate", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    editdate = Nothing
                Else
                    editdate = reader.GetDateTime(ordinal)
                End If
            End If

            If colidx.TryGetValue("edituser", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    edituser = Nothing
                Else
                    edituser = reader.GetInt32(ordinal)
                End If
            End If

            If colidx.TryGetValue("vatrate", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    vatrate = Nothing
                Else
                    vatrate = reader.GetDecimal(ordinal)
                End If
            End If

            If colidx.TryGetValue("vatcalced", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    vatcalced = Nothing
                Else
                    vatcalced = reader.GetDecimal(ordinal)
                End If
            End If

            If colidx.TryGetValue("vatdiff", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    vatdiff = Nothing
                Else
                    vatdiff = reader.GetDecimal(ordinal)
                End If
            End If

            If colidx.TryGetValue("reconciled", ordinal) Then
                ' Nothing assigned to a Boolean stores False, so a null RECONCILED reads as not
                ' reconciled.
                If reader.IsDBNull(ordinal) Then
                    ' A null over a stored True stores False and raises a notification. Over a
                    ' stored False it is silent.
                    reconciled = Nothing
                Else
                    reconciled = reader.GetBoolean(ordinal)
                End If
            End If

            If colidx.TryGetValue("gld_branchno", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    gld_branchno = Nothing
                Else
                    gld_branchno = reader.GetInt32(ordinal)
                End If
            End If

            If colidx.TryGetValue("project_name", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    project_name = Nothing
                Else
                    project_name = reader.GetString(ordinal)
                End If
            End If

            If colidx.TryGetValue("emp_edit_empcode", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    emp_edit_empcode = Nothing
                Else
                    emp_edit_empcode = reader.GetString(ordinal)
                End If
            End If

            If colidx.TryGetValue("supplier_nametrading", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    supplier_nametrading = Nothing
                Else
                    supplier_nametrading = reader.GetString(ordinal)
                End If
            End If

            If colidx.TryGetValue("grn_supplier_docno", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    grn_supplier_docno = Nothing
                Else
                    grn_supplier_docno = reader.GetString(ordinal)
                End If
            End If

            If colidx.TryGetValue("customer_name", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    customer_name = Nothing
                Else
                    customer_name = reader.GetString(ordinal)
                End If
            End If

            If colidx.TryGetValue("customer_orderno", ordinal) Then
                If reader.IsDBNull(ordinal) Then
                    customer_orderno = Nothing
                Else
                    customer_orderno = reader.GetString(ordinal)
                End If
            End If

        End Sub




        ''' <summary>
        ''' The select has no WHERE or ORDER BY, so any filtering or ordering must be added by the
        ''' code that runs it.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                ' VATcalced uses the stored VATAMOUNT when the VAT code has is_levy = 1. Otherwise
                ' it is (CREDIT - DEBIT) * RATE, rounded to two places: debit 100, credit 0 and
                ' RATE 0.15 give -15.00. VATdiff is VATcalced minus VATAMOUNT rounded to two
                ' places, so a stored -15.00 gives 0 and a stored -14.98 gives -0.02. For levy
                ' codes it only shows the rounding of VATAMOUNT itself (-15.004 gives 0.00). With
                ' no matching C_VATTABLE row, RATE and is_levy are null. The iif condition is then
                ' not true, the else branch multiplies by null, and VATrate, VATcalced and VATdiff
                ' all come back null, which the reader turns into 0.
                Return <sql><![CDATA[SELECT
  coalesce(GLACCOUNT.C_PATH,'[NotSet]') AS AccountDescr,
  GLDETAIL.DETAILNO as detailno,
  GLDETAIL.GLDATE as gldate,
  GLDETAIL.AUDITNO as auditno,
  GLDETAIL.MODULE AS module_,
  GLDETAIL.DEBIT as debit,
  GLDETAIL.CREDIT as credit,   
  coalesce(cast(GLDETAIL.DESCRIPTION as varchar(150)),cast('-' as varchar(150))) as description,
  GLDETAIL.REFERENCE as reference,
  GLDETAIL.CREATEDATE as createdate,
  GLDETAIL.ACCOUNTNO as accountno,
  GLDETAIL.VATNO as vatno,
  GLDETAIL.DBCRNO as dbcrno,
  GLDETAIL.DOCREFNO as docrefno,        
  GLDETAIL.SEQNO as seqno,
  GLDETAIL.MODULE || GLDETAIL.DOCREFNO || coalesce('/' || GLDETAIL.SEQNO,'') as moddocrefseq,
  coalesce(C_BRANCHES.BRANCH_NAME, '[NotSet]') AS BRANCHNAME,
  GLDETAIL.VATREKONNO as VATREKONNO,
  GLDETAIL.VATAMOUNT as VATAMOUNT,
  C_VATTABLE.IDENTIFICATION as IDENTIFICATION,
  C_VATTABLE.DESCRIPTION AS VatDesc,
  GLACCOUNT.ACCTYPE as ACCTYPE,
  GLDETAIL.NOTA as NOTA,
  (select count(*) from GL_IMAGE where GL_IMAGE.AUDITNO = GLDETAIL.AUDITNO OR GL_IMAGE.GLDETAILNO = GLDETAIL.DETAILNO OR (gldetail.module = 'AJ' AND GL_IMAGE.ajno = GLDETAIL.DOCREFNO ) ) as ImageCount,
  gldetail.debit - gldetail.credit as dtmincr,
  GLDETAIL.EDITDATE as editdate,
  gldetail.USEREDIT as edituser,
  C_VATTABLE.RATE as VATrate,                    
  
iif(C_VATTABLE.is_levy = 1,GLDETAIL.vatamount,round( (GLDETAIL.CREDIT-GLDETAIL.DEBIT)*C_VATTABLE.RATE,2))
   as VATcalced,
  round(
   
iif(C_VATTABLE.is_levy = 1,GLDETAIL.vatamount,round( (GLDETAIL.CREDIT-GLDETAIL.DEBIT)*C_VATTABLE.RATE,2))       
  
  -round(GLDETAIL.VATAMOUNT,2), 2) as VATdiff,
  GLDETAIL.RECONCILED as Reconciled,
  gldetail.branchno as gld_branchno,
  C_PROJECTS.PROJECT_NAME as project_name,
  emp_edit.empcode as emp_edit_empcode,
  coalesce(grn_supplier.NAMETRADING,rts_supplier.NAMETRADING) as supplier_nametrading,
  ST_GOODS_RECEIVING.SUPPLIER_DOCNO as grn_supplier_docno,
  inv_customer.NAME as customer_name,
  inv_invoice.ORDERNO as customer_orderno    
FROM
  GLDETAIL
  left outer JOIN GLACCOUNT ON GLDETAIL.ACCOUNTNO = GLACCOUNT.ACCOUNTNO
  LEFT OUTER JOIN C_BRANCHES ON GLDETAIL.BRANCHNO = C_BRANCHES.BRANCHNO
  LEFT OUTER JOIN C_VATTABLE ON GLDETAIL.VATNO = C_VATTABLE.VATNO
  LEFT OUTER JOIN C_PROJECTS ON gldetail.PROJECTNO = C_PROJECTS.PROJECTNO
  left outer join EMPLOYEES emp_edit on GLDETAIL.USEREDIT = emp_edit.EMPNO  
  left outer join ST_GOODS_RECEIVING on ST_GOODS_RECEIVING.AUDITNO = GLDETAIL.AUDITNO                
  left outer join ST_RETURN_TO_SUPPLIER on ST_RETURN_TO_SUPPLIER.AUDITNO = GLDETAIL.AUDITNO
  left outer join CRMASTER as grn_supplier on grn_supplier.CREDITORNO = ST_GOODS_RECEIVING.SUPPLIERNO
  left outer join CRMASTER as rts_supplier on rts_supplier.CREDITORNO = ST_RETURN_TO_SUPPLIER.SUPPLIERNO
  left outer join inv_invoice on inv_invoice.auditno = gldetail.auditno
  left outer join dbmaster as inv_customer on inv_customer.custno = inv_invoice.custno]]></sql>.Value
            End Get
        End Property

        ''' <summary>
        ''' This counts every GLDETAIL row with no joins or filter, so it does not depend on any of
        ''' the lookup tables the select joins.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                ' count(*) counts rows even when all their columns are null, and it gives 0 rather
                ' than null for an empty table.
                Return <sql><![CDATA[select count(*) from gldetail]]></sql>.Value
            End Get
        End Property



    End Class
End Namespace
