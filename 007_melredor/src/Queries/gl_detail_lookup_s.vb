' Holds one row of a general-ledger detail lookup. Each gldetail row is joined to its account,
' branch, VAT entry and editing employee, and several columns are computed in SQL. A row is loaded
' in one of two ways: _FromSQLReader reads the columns of __SQL_Select_All by their lowercase
' alias names, and _FromDictionary reads a name-to-value map. _ToDictionary writes the same 33
' keys back out. Both loaders write the private backing fields directly, while the public setters
' compare old and new values and call PropertyHasChanged only on a real change. For each field,
' the lowercase name used as dictionary key, column key, _Fields entry and PropertyHasChanged
' argument is the same string and must stay identical.
Namespace Queries
''' <summary>
''' The generic base is given this class itself as its type argument. The Overrides members below
''' supply the table, key, SQL and conversion hooks that the base class declares as overridable.
''' </summary>
Public Class gl_detail_lookup_s
Inherits DDBaseGeneric(Of gl_detail_lookup_s)

#Region "Code"

#End Region

#Region "Properties"

    ''' <summary>
    ''' Housekeeping properties carry IgnoreDataMember, so data-contract serialization leaves them
    ''' out, while each column property below carries DataMember and is serialized.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public ReadOnly Property __qhash() As String
        Get
            ' Returns a fixed string; nothing in this class computes or reads it.
            Return "3036f4cf9c38e4656471d49a7832dd3dd14a74bf"
        End Get
    End Property
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __table() As String
        Get
            ' Returns Nothing; the rows come from the joined query in __SQL_Select_All, not from
            ' one named table.
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' The key is routed through the detailno property in both directions, so __primarykey and
    ''' detailno always hold the same value.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides Property __primarykey() As Object
        Get
            ' The Nullable is boxed on return, so an empty detailno reaches callers of the key as
            ' Nothing rather than as an empty Nullable.
            Return detailno
        End Get
        Set(ByVal value As Object)
            ' Assigning through the detailno setter instead of the _detailno field means that a
            ' changed key also raises PropertyHasChanged("detailno"), and re-assigning the same
            ' key raises nothing.
            detailno = value
        End Set
    End Property
    ''' <summary>
    ''' Access Primary Key: 
    ''' </summary>
    ''' <remarks></remarks>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property

#Region "---------------------- [AccountDescr] As System.String ----------------------"

    ''' <summary>
    ''' Filled from GLACCOUNT.C_PATH wrapped in coalesce with '[NotSet]', so a load through
    ''' _FromSQLReader never leaves it Nothing: a missing account or a NULL path both give
    ''' '[NotSet]'.
    ''' </summary>
    Private _accountdescr As System.String
    ''' <summary>
    ''' 
    ''' ALIAS: AccountDescr
    ''' SIZE: 100
    ''' TYPE: VARCHAR
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property accountdescr() As System.String
        Get
            Return _accountdescr
        End Get
        Set(ByVal Value As System.String)
            ' String change rule: Nothing over Nothing is no change, and Nothing over a value is a
            ' change. Otherwise String.Equals compares ordinally and case-sensitively, so "Cash"
            ' over "cash" counts as a change while assigning the same text again raises nothing.
            Dim isChanged As Boolean = False
            If Value Is Nothing Then
                If Not _accountdescr Is Nothing Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_accountdescr) Then
                isChanged = True
            End If
            If isChanged Then
                _accountdescr = Value
                ' Called only after the field already holds the new value, so anything it triggers
                ' reads the updated text through the getter.
                PropertyHasChanged("accountdescr")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [detailno] As System.Int32 ----------------------"

    ''' <summary>
    ''' Backs both detailno and __primarykey, and is the value the ImageCount subquery matches
    ''' against GL_IMAGE.GLDETAILNO.
    ''' </summary>
    Private _detailno As System.Nullable(Of System.Int32)
    ''' <summary>
    ''' the unique detailed G/L entries number
    ''' ALIAS: detailno
    ''' SIZE: 4
    ''' TYPE: INTEGER
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property detailno() As System.Nullable(Of System.Int32)
        Get
            Return _detailno
        End Get
        Set(ByVal Value As System.Nullable(Of System.Int32))
            Dim isChanged As Boolean = False
            ' Nullable change rule: clearing an already empty value is no change. Otherwise
            ' Nullable.Equals treats a filled value against an empty field as different, so 5
            ' after empty, empty after 5 and 5 after 7 each raise a change, while 5 after 5 does
            ' not.
            If Value.HasValue = False Then
                If _detailno.HasValue Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_detailno) Then
                isChanged = True
            End If
            If isChanged Then
                _detailno = Value
                ' Also reached when __primarykey is set, because that setter assigns this
                ' property.
                PropertyHasChanged("detailno")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [gldate] As System.DateTime ----------------------"

    ''' <summary>
    ''' Copied unchanged from GLDETAIL.GLDATE; a NULL date stays an empty Nullable instead of
    ''' becoming DateTime.MinValue.
    ''' </summary>
    Private _gldate As System.Nullable(Of System.DateTime)
    ''' <summary>
    ''' the g/l  entry date
    ''' ALIAS: gldate
    ''' TYPE: DATE
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property gldate() As System.Nullable(Of System.DateTime)
        Get
            Return _gldate
        End Get
        Set(ByVal Value As System.Nullable(Of System.DateTime))
            Dim isChanged As Boolean = False
            If Value.HasValue = False Then
                If _gldate.HasValue Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_gldate) Then
                isChanged = True
            End If
            If isChanged Then
                _gldate = Value
                PropertyHasChanged("gldate")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [auditno] As System.Int32 ----------------------"

    ''' <summary>
    ''' Also read by the ImageCount subquery, which counts GL_IMAGE rows whose AUDITNO equals this
    ''' value.
    ''' </summary>
    Private _auditno As System.Nullable(Of System.Int32)
    ''' <summary>
    ''' 
    ''' ALIAS: auditno
    ''' SIZE: 4
    ''' TYPE: INTEGER
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property auditno() As System.Nullable(Of System.Int32)
        Get
            Return _auditno
        End Get
        Set(ByVal Value As System.Nullable(Of System.Int32))
            Dim isChanged As Boolean = False
            If Value.HasValue = False Then
                If _auditno.HasValue Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_auditno) Then
                isChanged = True
            End If
            If isChanged Then
                _auditno = Value
                ' Raised only when the audit number really differs, so reloading an unchanged
                ' value through the property is silent.
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [module_] As System.String ----------------------"

    ''' <summary>
    ''' Holds GLDETAIL.MODULE, which the query aliases as module_ so the reader key matches this
    ''' name. The same value starts moddocrefseq, and when it is 'AJ', ImageCount also matches
    ''' GL_IMAGE.ajno.
    ''' </summary>
    Private _module_ As System.String
    ''' <summary>
    ''' 
    ''' ALIAS: module_
    ''' SIZE: 2
    ''' TYPE: CHAR
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property module_() As System.String
        Get
            Return _module_
        End Get
        Set(ByVal Value As System.String)
            Dim isChanged As Boolean = False
            If Value Is Nothing Then
                If Not _module_ Is Nothing Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_module_) Then
                isChanged = True
            End If
            If isChanged Then
                _module_ = Value
                PropertyHasChanged("module_")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [debit] As System.Decimal ----------------------"

    ''' <summary>
    ''' Plain Decimal, not Nullable: a NULL DEBIT loads as 0 in both loaders, because Nothing
    ''' assigned to a Decimal field stores its default.
    ''' </summary>
    Private _debit As System.Decimal
    ''' <summary>
    ''' 
    ''' ALIAS: debit
    ''' SIZE: 16
    ''' TYPE: NUMERIC
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property debit() As System.Decimal
        Get
            Return _debit
        End Get
        Set(ByVal Value As System.Decimal)
            Dim isChanged As Boolean = False
            ' Decimal = compares numeric value and ignores scale, so setting 10.00 over 10.0
            ' raises no change.
            If Not _debit = Value Then
                isChanged = True
            End If
            If isChanged Then
                _debit = Value
                PropertyHasChanged("debit")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [credit] As System.Decimal ----------------------"

    ''' <summary>
    ''' dtmincr (debit minus credit) and VATcalced (credit minus debit) are computed in SQL, not
    ''' from these fields, so setting credit here does not update them.
    ''' </summary>
    Private _credit As System.Decimal
    ''' <summary>
    ''' 
    ''' ALIAS: credit
    ''' SIZE: 16
    ''' TYPE: NUMERIC
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property credit() As System.Decimal
        Get
            Return _credit
        End Get
        Set(ByVal Value As System.Decimal)
            Dim isChanged As Boolean = False
            ' Same value-based Decimal comparison as debit: 0 over a field loaded from a NULL
            ' CREDIT is no change, because that field already holds 0.
            If Not _credit = Value Then
                isChanged = True
            End If
            If isChanged Then
                _credit = Value
                PropertyHasChanged("credit")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [description] As System.String ----------------------"

    ''' <summary>
    ''' Holds GLDETAIL.DESCRIPTION; the VAT entry's own DESCRIPTION column arrives as vatdesc, so
    ''' the two are separate values.
    ''' </summary>
    Private _description As System.String
    ''' <summary>
    ''' 
    ''' ALIAS: description
    ''' SIZE: 100
    ''' TYPE: VARCHAR
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property description() As System.String
        Get
            Return _description
        End Get
        Set(ByVal Value As System.String)
            Dim isChanged As Boolean = False
            If Value Is Nothing Then
                If Not _description Is Nothing Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_description) Then
                isChanged = True
            End If
            If isChanged Then
                _description = Value
                PropertyHasChanged("description")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [reference] As System.String ----------------------"

    ''' <summary>
    ''' Copied from GLDETAIL.REFERENCE with no coalesce, so it is Nothing when the column is NULL.
    ''' </summary>
    Private _reference As System.String
    ''' <summary>
    ''' 
    ''' ALIAS: reference
    ''' SIZE: 30
    ''' TYPE: VARCHAR
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property reference() As System.String
        Get
            Return _reference
        End Get
        Set(ByVal Value As System.String)
            Dim isChanged As Boolean = False
            If Value Is Nothing Then
                If Not _reference Is Nothing Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_reference) Then
                isChanged = True
            End If
            ' Only a real change reaches the field, so the field is never rewritten with an
            ' identical string.
            If isChanged Then
                _reference = Value
                PropertyHasChanged("reference")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [createdate] As System.DateTime ----------------------"

    ''' <summary>
    ''' Copied from GLDETAIL.CREATEDATE; editdate is a separate column and is not derived from it.
    ''' </summary>
    Private _createdate As System.Nullable(Of System.DateTime)
    ''' <summary>
    ''' 
    ''' ALIAS: createdate
    ''' TYPE: DATE
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property createdate() As System.Nullable(Of System.DateTime)
        Get
            Return _createdate
        End Get
        Set(ByVal Value As System.Nullable(Of System.DateTime))
            Dim isChanged As Boolean = False
            If Value.HasValue = False Then
                If _createdate.HasValue Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_createdate) Then
                isChanged = True
            End If
            If isChanged Then
                _createdate = Value
                PropertyHasChanged("createdate")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [accountno] As System.Int32 ----------------------"

    ''' <summary>
    ''' Join key to GLACCOUNT. When no account matches, accountdescr becomes '[NotSet]' and acctype
    ''' comes back NULL.
    ''' </summary>
    Private _accountno As System.Nullable(Of System.Int32)
    ''' <summary>
    ''' the affecting account number, foreign key to the G/L accounts
    ''' ALIAS: accountno
    ''' SIZE: 4
    ''' TYPE: INTEGER
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property accountno() As System.Nullable(Of System.Int32)
        Get
            Return _accountno
        End Get
        Set(ByVal Value As System.Nullable(Of System.Int32))
            Dim isChanged As Boolean = False
            If Value.HasValue = False Then
                If _accountno.HasValue Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_accountno) Then
                isChanged = True
            End If
            If isChanged Then
                _accountno = Value
                PropertyHasChanged("accountno")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [vatno] As System.Int32 ----------------------"

    ''' <summary>
    ''' Join key to C_VATTABLE. When no VAT entry matches, identification, vatdesc and rate are
    ''' NULL; VATcalced and VATdiff then evaluate to NULL as well, so the Decimal fields vatrate,
    ''' vatcalced and vatdiff load as 0.
    ''' </summary>
    Private _vatno As System.Nullable(Of System.Int32)
    ''' <summary>
    '''  the applied type of vat, the foreign primarykey to cl_general_vat
    ''' ALIAS: vatno
    ''' SIZE: 4
    ''' TYPE: INTEGER
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property vatno() As System.Nullable(Of System.Int32)
        Get
            Return _vatno
        End Get
        Set(ByVal Value As System.Nullable(Of System.Int32))
            Dim isChanged As Boolean = False
            If Value.HasValue = False Then
                If _vatno.HasValue Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_vatno) Then
                isChanged = True
            End If
            If isChanged Then
                _vatno = Value
                PropertyHasChanged("vatno")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [dbcrno] As System.Int32 ----------------------"

    ''' <summary>
    ''' Copied from GLDETAIL.DBCRNO; the query joins nothing on it.
    ''' </summary>
    Private _dbcrno As System.Nullable(Of System.Int32)
    ''' <summary>
    '''  the foreign key to the debit credit accounts
    ''' ALIAS: dbcrno
    ''' SIZE: 4
    ''' TYPE: INTEGER
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property dbcrno() As System.Nullable(Of System.Int32)
        Get
            Return _dbcrno
        End Get
        Set(ByVal Value As System.Nullable(Of System.Int32))
            Dim isChanged As Boolean = False
            If Value.HasValue = False Then
                If _dbcrno.HasValue Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_dbcrno) Then
                isChanged = True
            End If
            If isChanged Then
                _dbcrno = Value
                PropertyHasChanged("dbcrno")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [docrefno] As System.Int32 ----------------------"

    ''' <summary>
    ''' Feeds moddocrefseq and, for rows whose module is 'AJ', is matched against GL_IMAGE.ajno by
    ''' ImageCount.
    ''' </summary>
    Private _docrefno As System.Nullable(Of System.Int32)
    ''' <summary>
    ''' the document reference number
    ''' ALIAS: docrefno
    ''' SIZE: 4
    ''' TYPE: INTEGER
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property docrefno() As System.Nullable(Of System.Int32)
        Get
            Return _docrefno
        End Get
        Set(ByVal Value As System.Nullable(Of System.Int32))
            Dim isChanged As Boolean = False
            If Value.HasValue = False Then
                If _docrefno.HasValue Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_docrefno) Then
                isChanged = True
            End If
            If isChanged Then
                _docrefno = Value
                PropertyHasChanged("docrefno")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [seqno] As System.Int32 ----------------------"

    ''' <summary>
    ''' Optional tail of moddocrefseq: '/' and this number are appended only when it is set.
    ''' </summary>
    Private _seqno As System.Nullable(Of System.Int32)
    ''' <summary>
    '''  the primarykey of the document components
    ''' ALIAS: seqno
    ''' SIZE: 4
    ''' TYPE: INTEGER
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property seqno() As System.Nullable(Of System.Int32)
        Get
            Return _seqno
        End Get
        Set(ByVal Value As System.Nullable(Of System.Int32))
            Dim isChanged As Boolean = False
            If Value.HasValue = False Then
                If _seqno.HasValue Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_seqno) Then
                isChanged = True
            End If
            If isChanged Then
                _seqno = Value
                PropertyHasChanged("seqno")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [moddocrefseq] As System.String ----------------------"

    ''' <summary>
    ''' Built in SQL as MODULE || DOCREFNO || coalesce('/' || SEQNO, ''). For example, MODULE 'AJ',
    ''' DOCREFNO 15 and SEQNO 3 give 'AJ15/3'; with SEQNO NULL the '/' part is NULL, coalesce turns
    ''' it into '', and the result is 'AJ15'. Setting module_, docrefno or seqno on the object does
    ''' not rebuild this value.
    ''' </summary>
    Private _moddocrefseq As System.String
    ''' <summary>
    ''' 
    ''' ALIAS: moddocrefseq
    ''' SIZE: 2
    ''' TYPE: CHAR
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property moddocrefseq() As System.String
        Get
            Return _moddocrefseq
        End Get
        Set(ByVal Value As System.String)
            Dim isChanged As Boolean = False
            If Value Is Nothing Then
                If Not _moddocrefseq Is Nothing Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_moddocrefseq) Then
                isChanged = True
            End If
            If isChanged Then
                _moddocrefseq = Value
                PropertyHasChanged("moddocrefseq")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [branchname] As System.String ----------------------"

    ''' <summary>
    ''' From C_BRANCHES.BRANCH_NAME through GLDETAIL.BRANCHNO, with '[NotSet]' when NULL, so a
    ''' reader load never leaves it Nothing; the raw branch number is in gld_branchno.
    ''' </summary>
    Private _branchname As System.String
    ''' <summary>
    ''' 
    ''' ALIAS: branchname
    ''' SIZE: 50
    ''' TYPE: VARCHAR
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property branchname() As System.String
        Get
            Return _branchname
        End Get
        Set(ByVal Value As System.String)
            Dim isChanged As Boolean = False
            If Value Is Nothing Then
                If Not _branchname Is Nothing Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_branchname) Then
                isChanged = True
            End If
            If isChanged Then
                _branchname = Value
                PropertyHasChanged("branchname")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [vatrekonno] As System.Int32 ----------------------"

    ''' <summary>
    ''' Copied from GLDETAIL.VATREKONNO with no join, so it stays empty when the column is NULL.
    ''' </summary>
    Private _vatrekonno As System.Nullable(Of System.Int32)
    ''' <summary>
    ''' 
    ''' ALIAS: vatrekonno
    ''' SIZE: 4
    ''' TYPE: INTEGER
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property vatrekonno() As System.Nullable(Of System.Int32)
        Get
            Return _vatrekonno
        End Get
        Set(ByVal Value As System.Nullable(Of System.Int32))
            Dim isChanged As Boolean = False
            If Value.HasValue = False Then
                If _vatrekonno.HasValue Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_vatrekonno) Then
                isChanged = True
            End If
            If isChanged Then
                _vatrekonno = Value
                PropertyHasChanged("vatrekonno")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [vatamount] As System.Decimal ----------------------"

    ''' <summary>
    ''' Stored VAT amount. For levy VAT entries VATcalced is simply this value; otherwise VATdiff
    ''' compares this value, rounded to 2 places, with the amount computed from the rate.
    ''' </summary>
    Private _vatamount As System.Decimal
    ''' <summary>
    ''' 
    ''' ALIAS: vatamount
    ''' SIZE: 16
    ''' TYPE: NUMERIC
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property vatamount() As System.Decimal
        Get
            Return _vatamount
        End Get
        Set(ByVal Value As System.Decimal)
            Dim isChanged As Boolean = False
            ' Value-based comparison, so a VAT amount of 5.00 written over 5 raises nothing.
            If Not _vatamount = Value Then
                isChanged = True
            End If
            If isChanged Then
                _vatamount = Value
                PropertyHasChanged("vatamount")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [identification] As System.String ----------------------"

    ''' <summary>
    ''' From C_VATTABLE.IDENTIFICATION with no coalesce, so it is Nothing when the row has no VAT
    ''' entry.
    ''' </summary>
    Private _identification As System.String
    ''' <summary>
    ''' 
    ''' ALIAS: identification
    ''' SIZE: 20
    ''' TYPE: VARCHAR
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property identification() As System.String
        Get
            Return _identification
        End Get
        Set(ByVal Value As System.String)
            Dim isChanged As Boolean = False
            If Value Is Nothing Then
                If Not _identification Is Nothing Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_identification) Then
                isChanged = True
            End If
            If isChanged Then
                _identification = Value
                PropertyHasChanged("identification")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [vatdesc] As System.String ----------------------"

    ''' <summary>
    ''' From C_VATTABLE.DESCRIPTION, aliased VatDesc in the query; it is loaded under the lowercase
    ''' key vatdesc.
    ''' </summary>
    Private _vatdesc As System.String
    ''' <summary>
    ''' 
    ''' ALIAS: VatDesc
    ''' SIZE: 25
    ''' TYPE: VARCHAR
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property vatdesc() As System.String
        Get
            Return _vatdesc
        End Get
        Set(ByVal Value As System.String)
            Dim isChanged As Boolean = False
            If Value Is Nothing Then
                If Not _vatdesc Is Nothing Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_vatdesc) Then
                isChanged = True
            End If
            If isChanged Then
                _vatdesc = Value
                PropertyHasChanged("vatdesc")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [acctype] As System.String ----------------------"

    ''' <summary>
    ''' From GLACCOUNT.ACCTYPE; it is Nothing when the account is missing, even though accountdescr
    ''' then shows '[NotSet]'.
    ''' </summary>
    Private _acctype As System.String
    ''' <summary>
    ''' 
    ''' ALIAS: ACCTYPE
    ''' SIZE: 1
    ''' TYPE: CHAR
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property acctype() As System.String
        Get
            Return _acctype
        End Get
        Set(ByVal Value As System.String)
            Dim isChanged As Boolean = False
            If Value Is Nothing Then
                If Not _acctype Is Nothing Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_acctype) Then
                isChanged = True
            End If
            If isChanged Then
                _acctype = Value
                PropertyHasChanged("acctype")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [nota] As System.String ----------------------"

    ''' <summary>
    ''' Copied from GLDETAIL.NOTA as free text with no coalesce.
    ''' </summary>
    Private _nota As System.String
    ''' <summary>
    ''' potential node values
    ''' ALIAS: nota
    ''' SIZE: 100
    ''' TYPE: VARCHAR
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property nota() As System.String
        Get
            Return _nota
        End Get
        Set(ByVal Value As System.String)
            Dim isChanged As Boolean = False
            If Value Is Nothing Then
                If Not _nota Is Nothing Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_nota) Then
                isChanged = True
            End If
            If isChanged Then
                _nota = Value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [imagecount] As System.Int32 ----------------------"

    ''' <summary>
    ''' Result of a correlated count(*), so it is 0 rather than NULL for rows without images. A
    ''' GL_IMAGE row counts once even if it matches several of the OR conditions (same auditno, same
    ''' detailno, or an 'AJ' row whose ajno equals docrefno).
    ''' </summary>
    Private _imagecount As System.Nullable(Of System.Int32)
    ''' <summary>
    ''' 
    ''' ALIAS: ImageCount
    ''' TYPE: INTEGER
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property imagecount() As System.Nullable(Of System.Int32)
        Get
            Return _imagecount
        End Get
        Set(ByVal Value As System.Nullable(Of System.Int32))
            Dim isChanged As Boolean = False
            If Value.HasValue = False Then
                If _imagecount.HasValue Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_imagecount) Then
                isChanged = True
            End If
            If isChanged Then
                _imagecount = Value
                PropertyHasChanged("imagecount")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [dtmincr] As System.Decimal ----------------------"

    ''' <summary>
    ''' Computed in SQL as debit minus credit: debit 100 and credit 40 give 60, and debit 0 and
    ''' credit 250 give -250. A NULL in either column gives NULL, which loads as 0.
    ''' </summary>
    Private _dtmincr As System.Decimal
    ''' <summary>
    ''' 
    ''' ALIAS: dtmincr
    ''' TYPE: DOUBLE_PRECISION
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property dtmincr() As System.Decimal
        Get
            Return _dtmincr
        End Get
        Set(ByVal Value As System.Decimal)
            Dim isChanged As Boolean = False
            ' Only set when a load or caller supplies it; the object never recomputes it from
            ' debit and credit.
            If Not _dtmincr = Value Then
                isChanged = True
            End If
            If isChanged Then
                _dtmincr = Value
                PropertyHasChanged("dtmincr")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [editdate] As System.DateTime ----------------------"

    ''' <summary>
    ''' Copied from GLDETAIL.EDITDATE; a NULL date stays an empty Nullable.
    ''' </summary>
    Private _editdate As System.Nullable(Of System.DateTime)
    ''' <summary>
    ''' 
    ''' ALIAS: EditDate
    ''' TYPE: DATE
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property editdate() As System.Nullable(Of System.DateTime)
        Get
            Return _editdate
        End Get
        Set(ByVal Value As System.Nullable(Of System.DateTime))
            Dim isChanged As Boolean = False
            If Value.HasValue = False Then
                If _editdate.HasValue Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_editdate) Then
                isChanged = True
            End If
            If isChanged Then
                _editdate = Value
                PropertyHasChanged("editdate")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [edituser] As System.Int32 ----------------------"

    ''' <summary>
    ''' Holds GLDETAIL.USEREDIT, which is also the join key to EMPLOYEES that yields
    ''' emp_edit_empcode.
    ''' </summary>
    Private _edituser As System.Nullable(Of System.Int32)
    ''' <summary>
    ''' 
    ''' ALIAS: EditUser
    ''' TYPE: INTEGER
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property edituser() As System.Nullable(Of System.Int32)
        Get
            Return _edituser
        End Get
        Set(ByVal Value As System.Nullable(Of System.Int32))
            Dim isChanged As Boolean = False
            If Value.HasValue = False Then
                If _edituser.HasValue Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_edituser) Then
                isChanged = True
            End If
            If isChanged Then
                _edituser = Value
                PropertyHasChanged("edituser")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [vatrate] As System.Decimal ----------------------"

    ''' <summary>
    ''' C_VATTABLE.RATE, used as a plain multiplier in VATcalced, so a rate of 0.15 yields 15% of
    ''' credit minus debit.
    ''' </summary>
    Private _vatrate As System.Decimal
    ''' <summary>
    ''' 
    ''' ALIAS: VATrate
    ''' TYPE: DOUBLE_PRECISION
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property vatrate() As System.Decimal
        Get
            Return _vatrate
        End Get
        Set(ByVal Value As System.Decimal)
            Dim isChanged As Boolean = False
            If Not _vatrate = Value Then
                isChanged = True
            End If
            If isChanged Then
                _vatrate = Value
                PropertyHasChanged("vatrate")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [vatcalced] As System.Decimal ----------------------"

    ''' <summary>
    ''' For levy entries (is_levy = 1) this equals vatamount. Otherwise it is round((credit - debit)
    ''' * rate, 2): credit 200, debit 0 and rate 0.15 give 30.00, while debit 200, credit 0 give
    ''' -30.00.
    ''' </summary>
    Private _vatcalced As System.Decimal
    ''' <summary>
    ''' VATcalced type:Numeric(38,2)
    ''' ALIAS: VATcalced
    ''' TYPE: DOUBLE_PRECISION
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property vatcalced() As System.Decimal
        Get
            Return _vatcalced
        End Get
        Set(ByVal Value As System.Decimal)
            Dim isChanged As Boolean = False
            If Not _vatcalced = Value Then
                isChanged = True
            End If
            If isChanged Then
                _vatcalced = Value
                PropertyHasChanged("vatcalced")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [vatdiff] As System.Decimal ----------------------"

    ''' <summary>
    ''' Absolute difference abs(round(VATcalced - round(vatamount, 2), 2)): a VATcalced of 30.00
    ''' against a stored 29.99 gives 0.01, and a stored -30.00 against 30.00 gives 60.00.
    ''' </summary>
    Private _vatdiff As System.Decimal
    ''' <summary>
    ''' 
    ''' ALIAS: VATdiff
    ''' TYPE: DOUBLE_PRECISION
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property vatdiff() As System.Decimal
        Get
            Return _vatdiff
        End Get
        Set(ByVal Value As System.Decimal)
            Dim isChanged As Boolean = False
            ' Decimal comparison by value, so 0 over a VATdiff that loaded as 0 from NULL is no
            ' change.
            If Not _vatdiff = Value Then
                isChanged = True
            End If
            If isChanged Then
                _vatdiff = Value
                PropertyHasChanged("vatdiff")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [reconciled] As System.Boolean ----------------------"

    ''' <summary>
    ''' Plain Boolean, so a NULL RECONCILED loads as False and reads the same as a stored false.
    ''' </summary>
    Private _reconciled As System.Boolean
    ''' <summary>
    ''' 
    ''' ALIAS: Reconciled
    ''' TYPE: BOOLEAN
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property reconciled() As System.Boolean
        Get
            Return _reconciled
        End Get
        Set(ByVal Value As System.Boolean)
            Dim isChanged As Boolean = False
            ' For a Boolean, = is a straight True/False comparison, so only an actual flip raises
            ' the change.
            If Not _reconciled = Value Then
                isChanged = True
            End If
            If isChanged Then
                _reconciled = Value
                PropertyHasChanged("reconciled")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [gld_branchno] As System.Int32 ----------------------"

    ''' <summary>
    ''' Raw GLDETAIL.BRANCHNO, kept beside branchname; it is empty when the column is NULL, while
    ''' branchname then shows '[NotSet]'.
    ''' </summary>
    Private _gld_branchno As System.Nullable(Of System.Int32)
    ''' <summary>
    ''' 
    ''' ALIAS: gld_branchno
    ''' TYPE: INTEGER
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property gld_branchno() As System.Nullable(Of System.Int32)
        Get
            Return _gld_branchno
        End Get
        Set(ByVal Value As System.Nullable(Of System.Int32))
            Dim isChanged As Boolean = False
            If Value.HasValue = False Then
                If _gld_branchno.HasValue Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_gld_branchno) Then
                isChanged = True
            End If
            If isChanged Then
                _gld_branchno = Value
                PropertyHasChanged("gld_branchno")
            End If
        End Set
    End Property

#End Region
#Region "---------------------- [emp_edit_empcode] As System.String ----------------------"

    ''' <summary>
    ''' Empcode of the employee whose EMPNO equals USEREDIT; it is Nothing when no employee matches
    ''' or when edituser is empty.
    ''' </summary>
    Private _emp_edit_empcode As System.String
    ''' <summary>
    ''' 
    ''' ALIAS: emp_edit_empcode
    ''' TYPE: VARCHAR
    ''' </summary>
    <System.Runtime.Serialization.DataMember>
    Public Overridable Property emp_edit_empcode() As System.String
        Get
            Return _emp_edit_empcode
        End Get
        Set(ByVal Value As System.String)
            Dim isChanged As Boolean = False
            If Value Is Nothing Then
                If Not _emp_edit_empcode Is Nothing Then
                    isChanged = True
                End If
            ElseIf Not Value.Equals(_emp_edit_empcode) Then
                isChanged = True
            End If
            If isChanged Then
                _emp_edit_empcode = Value
                ' This is the last change notice among the column properties; each one uses the
                ' property's own lowercase name.
                PropertyHasChanged("emp_edit_empcode")
            End If
        End Set
    End Property

#End Region

#End Region

#Region "Method: Fields"

    ''' <summary>
    ''' Builds a new name-to-type map on each call, with one entry per column property. The types
    ''' match the property types: Nullable for integer and date columns, plain Decimal, Boolean and
    ''' String otherwise. The capacity of 33 equals the number of entries, so the map never grows
    ''' while it is filled.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim m_Fields As New Dictionary(Of String, Type)(33)
        m_Fields("accountdescr") = GetType(System.String)
        m_Fields("detailno") = GetType(System.Nullable(Of System.Int32))
        m_Fields("gldate") = GetType(System.Nullable(Of System.DateTime))
        m_Fields("auditno") = GetType(System.Nullable(Of System.Int32))
        m_Fields("module_") = GetType(System.String)
        m_Fields("debit") = GetType(System.Decimal)
        m_Fields("credit") = GetType(System.Decimal)
        m_Fields("description") = GetType(System.String)
        m_Fields("reference") = GetType(System.String)
        m_Fields("createdate") = GetType(System.Nullable(Of System.DateTime))
        m_Fields("accountno") = GetType(System.Nullable(Of System.Int32))
        m_Fields("vatno") = GetType(System.Nullable(Of System.Int32))
        m_Fields("dbcrno") = GetType(System.Nullable(Of System.Int32))
        m_Fields("docrefno") = GetType(System.Nullable(Of System.Int32))
        m_Fields("seqno") = GetType(System.Nullable(Of System.Int32))
        m_Fields("moddocrefseq") = GetType(System.String)
        m_Fields("branchname") = GetType(System.String)
        m_Fields("vatrekonno") = GetType(System.Nullable(Of System.Int32))
        m_Fields("vatamount") = GetType(System.Decimal)
        m_Fields("identification") = GetType(System.String)
        m_Fields("vatdesc") = GetType(System.String)
        m_Fields("acctype") = GetType(System.String)
        m_Fields("nota") = GetType(System.String)
        m_Fields("imagecount") = GetType(System.Nullable(Of System.Int32))
        m_Fields("dtmincr") = GetType(System.Decimal)
        m_Fields("editdate") = GetType(System.Nullable(Of System.DateTime))
        m_Fields("edituser") = GetType(System.Nullable(Of System.Int32))
        m_Fields("vatrate") = GetType(System.Decimal)
        m_Fields("vatcalced") = GetType(System.Decimal)
        m_Fields("vatdiff") = GetType(System.Decimal)
        m_Fields("reconciled") = GetType(System.Boolean)
        m_Fields("gld_branchno") = GetType(System.Nullable(Of System.Int32))
        m_Fields("emp_edit_empcode") = GetType(System.String)
        Return m_Fields
    End Function
#End Region

#Region "Functions: _FromDictionary, _ToDictionary , _FromSQLReader"

    ''' <summary>
    ''' Only keys present in dict change a field, so a partial dictionary updates just those fields
    ''' and leaves the rest as they were. Fields are written directly, so no PropertyHasChanged call
    ''' fires and the setters' comparisons are skipped. Key lookups use whatever comparer dict was
    ''' built with.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' value is reused for every key, and each successful TryGetValue overwrites it, so a value
        ' from one key never carries into the next.
        Dim value As Object = Nothing

        If dict.TryGetValue("accountdescr", value) Then
            ' DBNull has a single instance, so the reference test Is catches it. A plain Nothing
            ' skips this branch, and CType(Nothing, String) still gives Nothing.
            If value Is System.DBNull.Value Then
                _accountdescr = Nothing
            Else
                _accountdescr = CType(value, System.String)
            End If
        End If
        If dict.TryGetValue("detailno", value) Then
            If value Is System.DBNull.Value Then
                _detailno = Nothing
            Else
                ' A boxed Int32 becomes a filled Nullable, and a DBNull becomes an empty one
                ' through the branch above.
                _detailno = CType(value, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("gldate", value) Then
            If value Is System.DBNull.Value Then
                _gldate = Nothing
            Else
                _gldate = CType(value, System.Nullable(Of System.DateTime))
            End If
        End If
        If dict.TryGetValue("auditno", value) Then
            If value Is System.DBNull.Value Then
                _auditno = Nothing
            Else
                _auditno = CType(value, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("module_", value) Then
            If value Is System.DBNull.Value Then
                _module_ = Nothing
            Else
                _module_ = CType(value, System.String)
            End If
        End If
        If dict.TryGetValue("debit", value) Then
            If value Is System.DBNull.Value Then
                ' Nothing assigned to a Decimal stores 0, so a DBNull debit reads back as 0
                ' through the debit property.
                _debit = Nothing
            Else
                _debit = CType(value, System.Decimal)
            End If
        End If
        If dict.TryGetValue("credit", value) Then
            If value Is System.DBNull.Value Then
                _credit = Nothing
            Else
                _credit = CType(value, System.Decimal)
            End If
        End If
        If dict.TryGetValue("description", value) Then
            If value Is System.DBNull.Value Then
                _description = Nothing
            Else
                _description = CType(value, System.String)
            End If
        End If
        If dict.TryGetValue("reference", value) Then
            If value Is System.DBNull.Value Then
                _reference = Nothing
            Else
                _reference = CType(value, System.String)
            End If
        End If
        If dict.TryGetValue("createdate", value) Then
            If value Is System.DBNull.Value Then
                _createdate = Nothing
            Else
                _createdate = CType(value, System.Nullable(Of System.DateTime))
            End If
        End If
        If dict.TryGetValue("accountno", value) Then
            If value Is System.DBNull.Value Then
                _accountno = Nothing
            Else
                _accountno = CType(value, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("vatno", value) Then
            If value Is System.DBNull.Value Then
                _vatno = Nothing
            Else
                _vatno = CType(value, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("dbcrno", value) Then
            If value Is System.DBNull.Value Then
                _dbcrno = Nothing
            Else
                _dbcrno = CType(value, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("docrefno", value) Then
            If value Is System.DBNull.Value Then
                _docrefno = Nothing
            Else
                _docrefno = CType(value, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("seqno", value) Then
            If value Is System.DBNull.Value Then
                _seqno = Nothing
            Else
                _seqno = CType(value, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("moddocrefseq", value) Then
            If value Is System.DBNull.Value Then
                _moddocrefseq = Nothing
            Else
                _moddocrefseq = CType(value, System.String)
            End If
        End If
        If dict.TryGetValue("branchname", value) Then
            If value Is System.DBNull.Value Then
                _branchname = Nothing
            Else
                _branchname = CType(value, System.String)
            End If
        End If
        If dict.TryGetValue("vatrekonno", value) Then
            If value Is System.DBNull.Value Then
                _vatrekonno = Nothing
            Else
                _vatrekonno = CType(value, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("vatamount", value) Then
            If value Is System.DBNull.Value Then
                _vatamount = Nothing
            Else
                ' Same DBNull-to-0 rule as debit, which also holds for dtmincr, vatrate, vatcalced
                ' and vatdiff below.
                _vatamount = CType(value, System.Decimal)
            End If
        End If
        If dict.TryGetValue("identification", value) Then
            If value Is System.DBNull.Value Then
                _identification = Nothing
            Else
                _identification = CType(value, System.String)
            End If
        End If
        If dict.TryGetValue("vatdesc", value) Then
            If value Is System.DBNull.Value Then
                _vatdesc = Nothing
            Else
                _vatdesc = CType(value, System.String)
            End If
        End If
        If dict.TryGetValue("acctype", value) Then
            If value Is System.DBNull.Value Then
                _acctype = Nothing
            Else
                _acctype = CType(value, System.String)
            End If
        End If
        If dict.TryGetValue("nota", value) Then
            If value Is System.DBNull.Value Then
                _nota = Nothing
            Else
                _nota = CType(value, System.String)
            End If
        End If
        If dict.TryGetValue("imagecount", value) Then
            If value Is System.DBNull.Value Then
                _imagecount = Nothing
            Else
                _imagecount = CType(value, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("dtmincr", value) Then
            If value Is System.DBNull.Value Then
                _dtmincr = Nothing
            Else
                _dtmincr = CType(value, System.Decimal)
            End If
        End If
        If dict.TryGetValue("editdate", value) Then
            If value Is System.DBNull.Value Then
                _editdate = Nothing
            Else
                _editdate = CType(value, System.Nullable(Of System.DateTime))
            End If
        End If
        If dict.TryGetValue("edituser", value) Then
            If value Is System.DBNull.Value Then
                _edituser = Nothing
            Else
                _edituser = CType(value, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("vatrate", value) Then
            If value Is System.DBNull.Value Then
                _vatrate = Nothing
            Else
                _vatrate = CType(value, System.Decimal)
            End If
        End If
        If dict.TryGetValue("vatcalced", value) Then
            If value Is System.DBNull.Value Then
                _vatcalced = Nothing
            Else
                _vatcalced = CType(value, System.Decimal)
            End If
        End If
        If dict.TryGetValue("vatdiff", value) Then
            If value Is System.DBNull.Value Then
                _vatdiff = Nothing
            Else
                _vatdiff = CType(value, System.Decimal)
            End If
        End If
        If dict.TryGetValue("reconciled", value) Then
            If value Is System.DBNull.Value Then
                ' Nothing assigned to a Boolean stores False.
                _reconciled = Nothing
            Else
                _reconciled = CType(value, System.Boolean)
            End If
        End If
        If dict.TryGetValue("gld_branchno", value) Then
            If value Is System.DBNull.Value Then
                _gld_branchno = Nothing
            Else
                _gld_branchno = CType(value, System.Nullable(Of System.Int32))
            End If
        End If
        If dict.TryGetValue("emp_edit_empcode", value) Then
            If value Is System.DBNull.Value Then
                _emp_edit_empcode = Nothing
            Else
                ' Last key read; keys not listed in this method are ignored even if dict holds
                ' them.
                _emp_edit_empcode = CType(value, System.String)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes all 33 backing fields under the same keys that _FromDictionary reads, so feeding the
    ''' result back restores the object. Empty Nullables box to Nothing, not DBNull, and
    ''' _FromDictionary still maps them back to empty values.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' The capacity equals the number of keys written, so the dictionary does not resize.
        Dim m_dict As New Dictionary(Of String, Object)(33)
        m_dict("accountdescr") = _accountdescr
        m_dict("detailno") = _detailno
        m_dict("gldate") = _gldate
        m_dict("auditno") = _auditno
        m_dict("module_") = _module_
        m_dict("debit") = _debit
        m_dict("credit") = _credit
        m_dict("description") = _description
        m_dict("reference") = _reference
        m_dict("createdate") = _createdate
        m_dict("accountno") = _accountno
        m_dict("vatno") = _vatno
        m_dict("dbcrno") = _dbcrno
        m_dict("docrefno") = _docrefno
        m_dict("seqno") = _seqno
        m_dict("moddocrefseq") = _moddocrefseq
        m_dict("branchname") = _branchname
        m_dict("vatrekonno") = _vatrekonno
        m_dict("vatamount") = _vatamount
        m_dict("identification") = _identification
        m_dict("vatdesc") = _vatdesc
        m_dict("acctype") = _acctype
        m_dict("nota") = _nota
        m_dict("imagecount") = _imagecount
        m_dict("dtmincr") = _dtmincr
        m_dict("editdate") = _editdate
        m_dict("edituser") = _edituser
        m_dict("vatrate") = _vatrate
        m_dict("vatcalced") = _vatcalced
        m_dict("vatdiff") = _vatdiff
        m_dict("reconciled") = _reconciled
        m_dict("gld_branchno") = _gld_branchno
        m_dict("emp_edit_empcode") = _emp_edit_empcode
        Return m_dict
    End Function

    ''' <summary>
    ''' colidx, supplied by the caller, maps column names to reader ordinals, and columns missing
    ''' from it leave their fields untouched. Every lookup uses a lowercase name, while the query's
    ''' aliases include AccountDescr, BRANCHNAME and VatDesc, so colidx must hold lowercase keys or
    ''' compare case-insensitively for those fields to load. Fields are set directly, with no change
    ''' notices.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))

        ' i is overwritten by each successful TryGetValue and is used only inside that branch.
        Dim i As Integer = 0
        If colidx.TryGetValue("accountdescr", i) Then
            ' IsDBNull is checked first because typed getters such as GetString and GetInt32 are
            ' not meant to be called on a NULL column.
            If reader.IsDBNull(i) Then
                _accountdescr = Nothing
            Else
                _accountdescr = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("detailno", i) Then
            If reader.IsDBNull(i) Then
                _detailno = Nothing
            Else
                ' The Int32 from GetInt32 widens implicitly to Nullable(Of Int32), so a loaded
                ' number always gives a filled Nullable.
                _detailno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("gldate", i) Then
            If reader.IsDBNull(i) Then
                _gldate = Nothing
            Else
                ' The DateTime from GetDateTime is stored as a filled Nullable; NULL dates take
                ' the branch above instead.
                _gldate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("auditno", i) Then
            If reader.IsDBNull(i) Then
                _auditno = Nothing
            Else
                _auditno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("module_", i) Then
            If reader.IsDBNull(i) Then
                _module_ = Nothing
            Else
                _module_ = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("debit", i) Then
            If reader.IsDBNull(i) Then
                _debit = Nothing
            Else
                ' GetDecimal expects a numeric column. The derived columns dtmincr, vatrate,
                ' vatcalced and vatdiff are read with it too.
                _debit = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("credit", i) Then
            If reader.IsDBNull(i) Then
                _credit = Nothing
            Else
                _credit = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("description", i) Then
            If reader.IsDBNull(i) Then
                _description = Nothing
            Else
                _description = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("reference", i) Then
            If reader.IsDBNull(i) Then
                _reference = Nothing
            Else
                _reference = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("createdate", i) Then
            If reader.IsDBNull(i) Then
                _createdate = Nothing
            Else
                _createdate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("accountno", i) Then
            If reader.IsDBNull(i) Then
                _accountno = Nothing
            Else
                _accountno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("vatno", i) Then
            If reader.IsDBNull(i) Then
                _vatno = Nothing
            Else
                _vatno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("dbcrno", i) Then
            If reader.IsDBNull(i) Then
                _dbcrno = Nothing
            Else
                _dbcrno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("docrefno", i) Then
            If reader.IsDBNull(i) Then
                _docrefno = Nothing
            Else
                _docrefno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("seqno", i) Then
            If reader.IsDBNull(i) Then
                _seqno = Nothing
            Else
                _seqno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("moddocrefseq", i) Then
            If reader.IsDBNull(i) Then
                _moddocrefseq = Nothing
            Else
                _moddocrefseq = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("branchname", i) Then
            If reader.IsDBNull(i) Then
                _branchname = Nothing
            Else
                _branchname = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("vatrekonno", i) Then
            If reader.IsDBNull(i) Then
                _vatrekonno = Nothing
            Else
                _vatrekonno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("vatamount", i) Then
            If reader.IsDBNull(i) Then
                _vatamount = Nothing
            Else
                _vatamount = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("identification", i) Then
            If reader.IsDBNull(i) Then
                _identification = Nothing
            Else
                _identification = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("vatdesc", i) Then
            If reader.IsDBNull(i) Then
                _vatdesc = Nothing
            Else
                _vatdesc = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("acctype", i) Then
            If reader.IsDBNull(i) Then
                _acctype = Nothing
            Else
                _acctype = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("imagecount", i) Then
            If reader.IsDBNull(i) Then
                _imagecount = Nothing
            Else
                ' Reads the count(*) result of the ImageCount subquery with GetInt32.
                _imagecount = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("dtmincr", i) Then
            If reader.IsDBNull(i) Then
                _dtmincr = Nothing
            Else
                _dtmincr = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("editdate", i) Then
            If reader.IsDBNull(i) Then
                _editdate = Nothing
            Else
                _editdate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("edituser", i) Then
            If reader.IsDBNull(i) Then
                _edituser = Nothing
            Else
                _edituser = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("vatrate", i) Then
            If reader.IsDBNull(i) Then
                _vatrate = Nothing
            Else
                _vatrate = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("vatcalced", i) Then
            If reader.IsDBNull(i) Then
                _vatcalced = Nothing
            Else
                _vatcalced = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("vatdiff", i) Then
            If reader.IsDBNull(i) Then
                _vatdiff = Nothing
            Else
                _vatdiff = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("reconciled", i) Then
            If reader.IsDBNull(i) Then
                _reconciled = Nothing
            Else
                ' GetBoolean reads Reconciled; a NULL takes the branch above and leaves False.
                _reconciled = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("gld_branchno", i) Then
            If reader.IsDBNull(i) Then
                _gld_branchno = Nothing
            Else
                _gld_branchno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("emp_edit_empcode", i) Then
            If reader.IsDBNull(i) Then
                _emp_edit_empcode = Nothing
            Else
                ' Last column read, matching the last column in __SQL_Select_All.
                _emp_edit_empcode = reader.GetString(i)
            End If
        End If
    End Sub

#End Region

#Region "Static shared - SQL"
    ''' <summary>
    ''' Left outer joins keep every gldetail row even when it has no matching account, branch, VAT
    ''' entry or employee. Unmatched columns come back NULL unless wrapped in coalesce, as
    ''' AccountDescr and BRANCHNAME are. ImageCount is a correlated subquery evaluated for each row,
    ''' and moddocrefseq, dtmincr, VATcalced and VATdiff are computed here rather than in the class.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' The query sits in a VB XML literal with a CDATA section, so characters such as <
            ' need no escaping, and .Value returns the plain text. The inner iif expression for
            ' VATcalced appears twice, once alone and once inside VATdiff, so any change to how
            ' VATcalced is computed must be made in both places. When there is no VAT entry,
            ' is_levy is NULL, the iif takes its second branch, and the NULL rate makes both
            ' results NULL.
            Return <sql><![CDATA[SELECT
  coalesce(GLACCOUNT.C_PATH,'[NotSet]') AS AccountDescr,
  GLDETAIL.DETAILNO as detailno,
  GLDETAIL.GLDATE as gldate,
  GLDETAIL.AUDITNO as auditno,
  GLDETAIL.MODULE AS module_,
  GLDETAIL.DEBIT as debit,
  GLDETAIL.CREDIT as credit,
  GLDETAIL.DESCRIPTION as description,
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
  abs(round(
   
iif(C_VATTABLE.is_levy = 1,GLDETAIL.vatamount,round( (GLDETAIL.CREDIT-GLDETAIL.DEBIT)*C_VATTABLE.RATE,2))       
  
  -round(GLDETAIL.VATAMOUNT,2), 2)) as VATdiff,
  GLDETAIL.RECONCILED as Reconciled,
  gldetail.branchno as gld_branchno,
  emp_edit.empcode as emp_edit_empcode    
FROM
  gldetail
  left outer JOIN GLACCOUNT ON GLDETAIL.ACCOUNTNO = GLACCOUNT.ACCOUNTNO
  LEFT OUTER JOIN C_BRANCHES ON GLDETAIL.BRANCHNO = C_BRANCHES.BRANCHNO
  LEFT OUTER JOIN C_VATTABLE ON GLDETAIL.VATNO = C_VATTABLE.VATNO   
  left outer join EMPLOYEES emp_edit on GLDETAIL.USEREDIT = emp_edit.EMPNO]]></sql>.Value
        End Get
    End Property

    ''' <summary>
    ''' Counts gldetail alone, without the joins or the computed columns, giving the number of base
    ''' ledger rows.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' Uses the same XML literal form as the select query, and .Value returns the SQL text.
            Return <sql><![CDATA[select count(*) from gldetail]]></sql>.Value
        End Get
    End Property

#End Region

End Class
End Namespace
