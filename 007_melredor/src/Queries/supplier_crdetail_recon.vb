' Holds one row of a read-only query that joins each CRDETAIL ledger line to the reconciliation
' description for its own CRREKONNO, to any captured CR_RECON_DETAIL rows, and through a second
' join to the description of each captured row. Values come in through _FromSQLReader, which reads
' a data reader through a map from column names to ordinals, or through _FromDictionary, and they
' go out through _ToDictionary. Both import methods write the private fields directly, while the
' property setters raise PropertyHasChanged only when a value really changes. _Fields, the two
' dictionary methods and the reader method all use the same 31 lower-case keys, which the SQL
' produces as column names or aliases. The select and count texts share one body, so the count
' matches the rows the select yields.
Option Strict On
Option Explicit On
Option Infer Off

Imports melredor.Utility
Imports melredor.DataCore
Imports melredor.DataCache
Imports System.Reflection

Namespace Queries

''' <summary>
''' One row of a joined read-only query rather than a table record. __table and __primarykey return
''' Nothing and __pkcolname is empty, so there is no table or key to write back to.
''' </summary>
Public Class supplier_crdetail_recon
Inherits DDBaseGeneric(Of supplier_crdetail_recon)

    ''' <summary>
    ''' A fixed value, kept out of the serialized form like the other query members.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public ReadOnly Property __qhash() As String
        Get
            Return "8f650ac0c0f056d16d59f9607ddcfa98ee30326c"
        End Get
    End Property

    ''' <summary>
    ''' Only the 31 properties marked DataMember take part in data-contract serialization. __table,
    ''' like the other members carrying IgnoreDataMember, is left out of it.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' The getter always returns Nothing and the setter discards its value. Joined rows may repeat
    ''' a DETAILNO, so no column here would be unique anyway.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)
        End Set
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            ' This is an empty string, not Nothing as in __table and __primarykey. A check written
            ' as Is Nothing would treat this name as present, so its absence has to be tested with
            ' String.IsNullOrEmpty or a comparison with String.Empty.
            Return String.Empty
        End Get
    End Property
    ''' <summary>
    ''' recondesc and is_plus come from CRRECONDESCRIPTIONS matched on the line's own CRREKONNO.
    ''' With no match they read as Nothing and False.
    ''' </summary>
    Private _recondesc As String
    ''' <summary>
    ''' DataMember puts recondesc into data-contract serialization under the property name, and
    ''' every property below carries the same attribute. Because the member is a property, a
    ''' deserializer that sets it goes through the setter, including its change test.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property recondesc() As String
        Get
            Return _recondesc
        End Get
        Set(value As String)
            ' Only a real change updates the field and raises PropertyHasChanged. Setting the same
            ' value, or Nothing over Nothing, raises nothing. String.Equals compares ordinally and
            ' with case, so "ABC" replaced by "abc" counts as a change.
            Dim changed As Boolean = False
            ' Nothing is tested first because value.Equals would throw NullReferenceException when
            ' value is Nothing. In that branch the only possible change is from a non-null field
            ' to Nothing.
            If value Is Nothing Then
                If Me._recondesc IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._recondesc) Then
                ' A non-null value over a Nothing field lands here. value.Equals(Nothing) returns
                ' False, so the field takes the value and the event fires. For example, "" over
                ' Nothing counts as a change.
                changed = True
            End If
            If changed Then
                ' The field is written before PropertyHasChanged, so a handler that reads
                ' recondesc during the notification sees the new value.
                Me._recondesc = value
                ' The name passed is a literal string. Renaming the property without changing this
                ' string would send the notification under the old name.
                PropertyHasChanged("recondesc")
            End If
        End Set
    End Property


    ''' <summary>
    ''' A Boolean has no empty state. A row whose CRREKONNO matched no description row therefore
    ''' looks the same as one whose IS_PLUS is false.
    ''' </summary>
    Private _is_plus As Boolean
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property is_plus() As Boolean
        Get
            Return _is_plus
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' The Boolean is compared directly with <>. There is no null branch, because both the
            ' field and value hold True or False.
            If (Me._is_plus <> value) Then
                changed = True
            End If
            If changed Then
                Me._is_plus = value
                PropertyHasChanged("is_plus")
            End If
        End Set
    End Property


    ''' <summary>
    ''' This is nullable, so a row with a null DETAILNO holds no value rather than 0. DETAILNO is
    ''' also the column the select matches against CR_RECON_DETAIL.CRDETAILNO.
    ''' </summary>
    Private _detailno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property detailno() As System.Nullable(Of Integer)
        Get
            Return _detailno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            ' Nothing over a value is a change. A value over Nothing is also a change, because
            ' Equals against an empty Nullable returns False.
            If Not value.HasValue Then
                If Me._detailno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._detailno) Then
                changed = True
            End If
            If changed Then
                ' Only this field is updated. Rows produced by the same query are separate
                ' objects, so changing detailno here leaves other rows for the same line
                ' untouched.
                Me._detailno = value
                PropertyHasChanged("detailno")
            End If
        End Set
    End Property


    Private _allocationnote As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property allocationnote() As String
        Get
            Return _allocationnote
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Me._allocationnote IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._allocationnote) Then
                changed = True
            End If
            If changed Then
                Me._allocationnote = value
                PropertyHasChanged("allocationnote")
            End If
        End Set
    End Property


    Private _auditno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property auditno() As System.Nullable(Of Integer)
        Get
            Return _auditno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            ' The rule is the same as for detailno. Setting 0 over an empty field is a change,
            ' because 0.Equals(empty) is False. Setting 0 stores 0; it does not clear the field.
            If Not value.HasValue Then
                If Me._auditno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._auditno) Then
                changed = True
            End If
            If changed Then
                Me._auditno = value
                PropertyHasChanged("auditno")
            End If
        End Set
    End Property


    Private _bdreftype As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property bdreftype() As String
        Get
            Return _bdreftype
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Me._bdreftype IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._bdreftype) Then
                changed = True
            End If
            If changed Then
                Me._bdreftype = value
                PropertyHasChanged("bdreftype")
            End If
        End Set
    End Property


    Private _clerkno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property clerkno() As System.Nullable(Of Integer)
        Get
            Return _clerkno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            ' Setting clerkno to Nothing while it is already empty raises nothing. A caller can
            ' clear it repeatedly without extra notifications.
            If Not value.HasValue Then
                If Me._clerkno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._clerkno) Then
                changed = True
            End If
            If changed Then
                Me._clerkno = value
                PropertyHasChanged("clerkno")
            End If
        End Set
    End Property


    Private _branchno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property branchno() As System.Nullable(Of Integer)
        Get
            Return _branchno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If Me._branchno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._branchno) Then
                changed = True
            End If
            If changed Then
                ' Each real change makes one PropertyHasChanged call. Setting several properties
                ' raises one notification per property, in the order they are set.
                Me._branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property


    Private _credit As Decimal
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property credit() As Decimal
        Get
            Return _credit
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Decimal equality compares numeric value and ignores scale. Setting 1.00 over 1.0
            ' raises no change and keeps the old scale.
            If (Me._credit <> value) Then
                changed = True
            End If
            If changed Then
                Me._credit = value
                PropertyHasChanged("credit")
            End If
        End Set
    End Property


    Private _debit As Decimal
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property debit() As Decimal
        Get
            Return _debit
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If (Me._debit <> value) Then
                changed = True
            End If
            If changed Then
                ' Changing debit here does not update debit_min_credit or credit_min_debit, which
                ' hold what the query computed. After a set, the three may disagree.
                Me._debit = value
                PropertyHasChanged("debit")
            End If
        End Set
    End Property


    Private _creditorno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property creditorno() As System.Nullable(Of Integer)
        Get
            Return _creditorno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            ' creditorno is copied from CRDETAIL. All rows for one ledger line, including
            ' duplicates from the join, carry the same value.
            If Not value.HasValue Then
                If Me._creditorno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._creditorno) Then
                changed = True
            End If
            If changed Then
                Me._creditorno = value
                PropertyHasChanged("creditorno")
            End If
        End Set
    End Property


    Private _crrekonno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property crrekonno() As System.Nullable(Of Integer)
        Get
            Return _crrekonno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If Me._crrekonno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._crrekonno) Then
                changed = True
            End If
            If changed Then
                ' Only this field changes. recondesc and is_plus were joined on the old CRREKONNO
                ' and keep their values until they are set themselves.
                Me._crrekonno = value
                PropertyHasChanged("crrekonno")
            End If
        End Set
    End Property


    Private _description As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Me._description IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._description) Then
                changed = True
            End If
            If changed Then
                Me._description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property


    Private _docrefno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property docrefno() As System.Nullable(Of Integer)
        Get
            Return _docrefno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If Me._docrefno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._docrefno) Then
                changed = True
            End If
            If changed Then
                Me._docrefno = value
                PropertyHasChanged("docrefno")
            End If
        End Set
    End Property


    Private _editdate As System.Nullable(Of Date)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property editdate() As System.Nullable(Of Date)
        Get
            Return _editdate
        End Get
        Set(value As System.Nullable(Of Date))
            ' Date equality compares ticks only. A value that differs only in Kind counts as
            ' unchanged and does not replace the stored one.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If Me._editdate.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._editdate) Then
                changed = True
            End If
            If changed Then
                Me._editdate = value
                PropertyHasChanged("editdate")
            End If
        End Set
    End Property


    Private _empno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property empno() As System.Nullable(Of Integer)
        Get
            Return _empno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If Me._empno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._empno) Then
                changed = True
            End If
            If changed Then
                Me._empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The select aliases CRDETAIL.MODULE as modu so the column name matches this key. Renaming the
    ''' property means changing the alias too.
    ''' </summary>
    Private _modu As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property modu() As String
        Get
            Return _modu
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Me._modu IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._modu) Then
                changed = True
            End If
            If changed Then
                Me._modu = value
                PropertyHasChanged("modu")
            End If
        End Set
    End Property


    Private _nota As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property nota() As String
        Get
            Return _nota
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Me._nota IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._nota) Then
                changed = True
            End If
            If changed Then
                Me._nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property


    Private _orderno As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property orderno() As String
        Get
            Return _orderno
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Me._orderno IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._orderno) Then
                ' orderno is held as a String, while docrefno is a nullable Integer. An order
                ' number such as "0042" therefore keeps its leading zeros.
                changed = True
            End If
            If changed Then
                Me._orderno = value
                PropertyHasChanged("orderno")
            End If
        End Set
    End Property


    Private _purdate As System.Nullable(Of Date)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property purdate() As System.Nullable(Of Date)
        Get
            Return _purdate
        End Get
        Set(value As System.Nullable(Of Date))
            Dim changed As Boolean = False
            ' purdate and editdate are independent. No ordering between the two dates is checked
            ' anywhere in this class.
            If Not value.HasValue Then
                If Me._purdate.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._purdate) Then
                changed = True
            End If
            If changed Then
                Me._purdate = value
                PropertyHasChanged("purdate")
            End If
        End Set
    End Property


    Private _reference As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property reference() As String
        Get
            Return _reference
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Me._reference IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._reference) Then
                changed = True
            End If
            If changed Then
                Me._reference = value
                PropertyHasChanged("reference")
            End If
        End Set
    End Property


    Private _serverno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property serverno() As System.Nullable(Of Integer)
        Get
            Return _serverno
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If Me._serverno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._serverno) Then
                changed = True
            End If
            If changed Then
                Me._serverno = value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property


    Private _useredit As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property useredit() As System.Nullable(Of Integer)
        Get
            Return _useredit
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If Me._useredit.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._useredit) Then
                changed = True
            End If
            If changed Then
                Me._useredit = value
                PropertyHasChanged("useredit")
            End If
        End Set
    End Property


    Private _allocation As Decimal
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property allocation() As Decimal
        Get
            Return _allocation
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' Decimal comparison is by value. A new object already reads 0 here, so setting 0 on
            ' it raises nothing.
            If (Me._allocation <> value) Then
                changed = True
            End If
            If changed Then
                Me._allocation = value
                PropertyHasChanged("allocation")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Computed by the query as DEBIT - CREDIT, not stored on the ledger row. For example, DEBIT
    ''' 100.00 and CREDIT 30.00 give 70.00 here and -70.00 in credit_min_debit. When both amounts
    ''' are present, the two are always each other's negative.
    ''' </summary>
    Private _debit_min_credit As Decimal
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property debit_min_credit() As Decimal
        Get
            Return _debit_min_credit
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            If (Me._debit_min_credit <> value) Then
                changed = True
            End If
            If changed Then
                ' Setting this value does not touch credit_min_debit. After such a set, the two
                ' may no longer be each other's negative.
                Me._debit_min_credit = value
                PropertyHasChanged("debit_min_credit")
            End If
        End Set
    End Property


    Private _credit_min_debit As Decimal
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property credit_min_debit() As Decimal
        Get
            Return _credit_min_debit
        End Get
        Set(value As Decimal)
            Dim changed As Boolean = False
            ' For example, a row read with DEBIT 0 and CREDIT 45.50 holds -45.50 in
            ' debit_min_credit and 45.50 here.
            If (Me._credit_min_debit <> value) Then
                changed = True
            End If
            If changed Then
                Me._credit_min_debit = value
                PropertyHasChanged("credit_min_debit")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Comes from CR_RECON_DETAIL.CR_RECONNO. It is empty when no reconciliation row has been
    ''' captured against this ledger line.
    ''' </summary>
    Private _recon_captured_no As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property recon_captured_no() As System.Nullable(Of Integer)
        Get
            Return _recon_captured_no
        End Get
        Set(value As System.Nullable(Of Integer))
            Dim changed As Boolean = False
            ' A ledger line with two captured rows arrives as two objects. They have the same
            ' detailno and different recon_captured_no values.
            If Not value.HasValue Then
                If Me._recon_captured_no.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._recon_captured_no) Then
                changed = True
            End If
            If changed Then
                Me._recon_captured_no = value
                PropertyHasChanged("recon_captured_no")
            End If
        End Set
    End Property


    Private _recon_captured_descr As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property recon_captured_descr() As String
        Get
            Return _recon_captured_descr
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' Nothing here has two causes. Either there is no captured row at all, and
            ' recon_captured_no is also empty, or the captured row's CRREKONNO has no description
            ' row, and recon_captured_no is set.
            If value Is Nothing Then
                If Me._recon_captured_descr IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._recon_captured_descr) Then
                changed = True
            End If
            If changed Then
                Me._recon_captured_descr = value
                PropertyHasChanged("recon_captured_descr")
            End If
        End Set
    End Property


    ''' <summary>
    ''' This is the CRREKONNO stored on the captured CR_RECON_DETAIL row, separate from crrekonno,
    ''' which is the ledger line's own. recon_captured_descr is looked up from this value through
    ''' the second, aliased join to CRRECONDESCRIPTIONS.
    ''' </summary>
    Private _recon_captured_crrekonno As System.Nullable(Of Integer)
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property recon_captured_crrekonno() As System.Nullable(Of Integer)
        Get
            Return _recon_captured_crrekonno
        End Get
        Set(value As System.Nullable(Of Integer))
            ' For example, a ledger line with CRREKONNO 5 and a captured row with CRREKONNO 7 gets
            ' description 5's text in recondesc and description 7's text in recon_captured_descr.
            ' This class never compares the two numbers.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If Me._recon_captured_crrekonno.HasValue Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._recon_captured_crrekonno) Then
                changed = True
            End If
            If changed Then
                Me._recon_captured_crrekonno = value
                PropertyHasChanged("recon_captured_crrekonno")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Read from CRDETAIL.SUPPINVNO through the supplier_docno alias. The alias and this name must
    ''' stay equal.
    ''' </summary>
    Private _supplier_docno As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property supplier_docno() As String
        Get
            Return _supplier_docno
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Me._supplier_docno IsNot Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(Me._supplier_docno) Then
                changed = True
            End If
            If changed Then
                Me._supplier_docno = value
                PropertyHasChanged("supplier_docno")
            End If
        End Set
    End Property


    Private _recon_complete As Boolean
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property recon_complete() As Boolean
        Get
            Return _recon_complete
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            ' This value is read from CRDETAIL.RECON_COMPLETE and is not derived from
            ' recon_captured_no. A line can be complete with no captured row, or have captured
            ' rows while this is false; nothing here ties the two together.
            If (Me._recon_complete <> value) Then
                changed = True
            End If
            If changed Then
                Me._recon_complete = value
                PropertyHasChanged("recon_complete")
            End If
        End Set
    End Property


    ''' <summary>
    ''' The function is Shared and builds a new dictionary on each call, so a caller can change the
    ''' result without affecting later calls. The types list Nullable(Of Integer) and Nullable(Of
    ''' Date) wherever the field is nullable.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Lists the same 31 names with their declared types. Adding a column means adding it here,
        ' in both dictionary methods, in _FromSQLReader and in both SQL texts, and raising the
        ' capacities.
        Dim ret As New Dictionary(Of String, Type)(31)
        ' The String and nullable entries are the fields that can be empty. The Boolean and
        ' Decimal entries cannot, which is why both import methods turn nulls for them into False
        ' and 0.
        ret("recondesc") = GetType(String)
        ret("is_plus") = GetType(Boolean)
        ret("detailno") = GetType(System.Nullable(Of Integer))
        ret("allocationnote") = GetType(String)
        ret("auditno") = GetType(System.Nullable(Of Integer))
        ret("bdreftype") = GetType(String)
        ret("clerkno") = GetType(System.Nullable(Of Integer))
        ret("branchno") = GetType(System.Nullable(Of Integer))
        ret("credit") = GetType(Decimal)
        ret("debit") = GetType(Decimal)
        ret("creditorno") = GetType(System.Nullable(Of Integer))
        ret("crrekonno") = GetType(System.Nullable(Of Integer))
        ret("description") = GetType(String)
        ret("docrefno") = GetType(System.Nullable(Of Integer))
        ret("editdate") = GetType(System.Nullable(Of Date))
        ret("empno") = GetType(System.Nullable(Of Integer))
        ret("modu") = GetType(String)
        ret("nota") = GetType(String)
        ret("orderno") = GetType(String)
        ret("purdate") = GetType(System.Nullable(Of Date))
        ret("reference") = GetType(String)
        ret("serverno") = GetType(System.Nullable(Of Integer))
        ret("useredit") = GetType(System.Nullable(Of Integer))
        ret("allocation") = GetType(Decimal)
        ret("debit_min_credit") = GetType(Decimal)
        ret("credit_min_debit") = GetType(Decimal)
        ret("recon_captured_no") = GetType(System.Nullable(Of Integer))
        ret("recon_captured_descr") = GetType(String)
        ret("recon_captured_crrekonno") = GetType(System.Nullable(Of Integer))
        ret("supplier_docno") = GetType(String)
        ' recon_complete is the last key in every list in this file. The order has no meaning in
        ' itself, because every lookup goes by name.
        ret("recon_complete") = GetType(Boolean)
        Return ret
    End Function

    ''' <summary>
    ''' Imports the values of a serialized dictionary into the current instance of the class
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' Fields are written directly, not through the setters, so no PropertyHasChanged is raised
        ' during an import. A key absent from dict leaves its field as it was. DBNull clears
        ' strings and nullables, and sets Booleans to False and Decimals to 0. A plain Nothing
        ' takes the Else branch, and CType turns it into the same results.
        Dim val As Object = Nothing
        ' val is reused for every key. If a later CType throws InvalidCastException, the fields
        ' before it are already overwritten and those after it are unchanged, so the instance is
        ' left partly imported.
        If dict.TryGetValue("recondesc", val) Then
            If val Is DBNull.Value Then
                Me._recondesc = Nothing
            Else
                ' CType from Object converts at run time. A non-string value such as a boxed 42
                ' becomes "42" rather than failing.
                Me._recondesc = CType(val, String)
            End If
        End If
        ' DBNull becomes False here, the same as an explicit false.
        If dict.TryGetValue("is_plus", val) Then
            If val Is DBNull.Value Then
                Me._is_plus = False
            Else
                ' A string such as "True", or a nonzero number, converts to True. A string that is
                ' neither a Boolean word nor a number throws InvalidCastException.
                Me._is_plus = CType(val, Boolean)
            End If
        End If
        If dict.TryGetValue("detailno", val) Then
            If val Is DBNull.Value Then
                Me._detailno = Nothing
            Else
                ' A boxed Integer converts directly. That is the form _ToDictionary writes for a
                ' detailno that has a value, so a round trip restores it.
                Me._detailno = CType(val, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("allocationnote", val) Then
            If val Is DBNull.Value Then
                Me._allocationnote = Nothing
            Else
                Me._allocationnote = CType(val, String)
            End If
        End If
        If dict.TryGetValue("auditno", val) Then
            If val Is DBNull.Value Then
                Me._auditno = Nothing
            Else
                Me._auditno = CType(val, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("bdreftype", val) Then
            If val Is DBNull.Value Then
                Me._bdreftype = Nothing
            Else
                Me._bdreftype = CType(val, String)
            End If
        End If
        If dict.TryGetValue("clerkno", val) Then
            If val Is DBNull.Value Then
                Me._clerkno = Nothing
            Else
                Me._clerkno = CType(val, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("branchno", val) Then
            If val Is DBNull.Value Then
                Me._branchno = Nothing
            Else
                Me._branchno = CType(val, System.Nullable(Of Integer))
            End If
        End If
        ' DBNull becomes 0 here, the same as a real zero credit.
        If dict.TryGetValue("credit", val) Then
            If val Is DBNull.Value Then
                Me._credit = Nothing
            Else
                ' A boxed Decimal, as _ToDictionary writes it, converts back with its value and
                ' scale unchanged.
                Me._credit = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("debit", val) Then
            If val Is DBNull.Value Then
                Me._debit = Nothing
            Else
                Me._debit = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("creditorno", val) Then
            If val Is DBNull.Value Then
                Me._creditorno = Nothing
            Else
                Me._creditorno = CType(val, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("crrekonno", val) Then
            If val Is DBNull.Value Then
                Me._crrekonno = Nothing
            Else
                Me._crrekonno = CType(val, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("description", val) Then
            If val Is DBNull.Value Then
                Me._description = Nothing
            Else
                ' This reads the line's own description text. It is kept apart from the two
                ' reconciliation description keys.
                Me._description = CType(val, String)
            End If
        End If
        If dict.TryGetValue("docrefno", val) Then
            If val Is DBNull.Value Then
                Me._docrefno = Nothing
            Else
                Me._docrefno = CType(val, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("editdate", val) Then
            If val Is DBNull.Value Then
                Me._editdate = Nothing
            Else
                ' A boxed Date, which is how _ToDictionary writes a set editdate, converts
                ' straight back. A missing date arrives as Nothing and stays empty.
                Me._editdate = CType(val, System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("empno", val) Then
            If val Is DBNull.Value Then
                Me._empno = Nothing
            Else
                Me._empno = CType(val, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("modu", val) Then
            If val Is DBNull.Value Then
                Me._modu = Nothing
            Else
                Me._modu = CType(val, String)
            End If
        End If
        If dict.TryGetValue("nota", val) Then
            If val Is DBNull.Value Then
                Me._nota = Nothing
            Else
                Me._nota = CType(val, String)
            End If
        End If
        If dict.TryGetValue("orderno", val) Then
            If val Is DBNull.Value Then
                Me._orderno = Nothing
            Else
                Me._orderno = CType(val, String)
            End If
        End If
        If dict.TryGetValue("purdate", val) Then
            If val Is DBNull.Value Then
                Me._purdate = Nothing
            Else
                Me._purdate = CType(val, System.Nullable(Of Date))
            End If
        End If
        If dict.TryGetValue("reference", val) Then
            If val Is DBNull.Value Then
                Me._reference = Nothing
            Else
                Me._reference = CType(val, String)
            End If
        End If
        If dict.TryGetValue("serverno", val) Then
            If val Is DBNull.Value Then
                Me._serverno = Nothing
            Else
                Me._serverno = CType(val, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("useredit", val) Then
            If val Is DBNull.Value Then
                Me._useredit = Nothing
            Else
                Me._useredit = CType(val, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("allocation", val) Then
            If val Is DBNull.Value Then
                Me._allocation = Nothing
            Else
                Me._allocation = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("debit_min_credit", val) Then
            If val Is DBNull.Value Then
                Me._debit_min_credit = Nothing
            Else
                Me._debit_min_credit = CType(val, Decimal)
            End If
        End If
        If dict.TryGetValue("credit_min_debit", val) Then
            If val Is DBNull.Value Then
                Me._credit_min_debit = Nothing
            Else
                Me._credit_min_debit = CType(val, Decimal)
            End If
        End If
        ' This key holds the captured reconciliation number, not crrekonno. Swapping the two would
        ' attach the wrong number to the line.
        If dict.TryGetValue("recon_captured_no", val) Then
            If val Is DBNull.Value Then
                Me._recon_captured_no = Nothing
            Else
                Me._recon_captured_no = CType(val, System.Nullable(Of Integer))
            End If
        End If
        ' This reads the aliased captured description, not recondesc. Mixing up the two keys would
        ' show the line's own reconciliation text as the captured one.
        If dict.TryGetValue("recon_captured_descr", val) Then
            If val Is DBNull.Value Then
                Me._recon_captured_descr = Nothing
            Else
                Me._recon_captured_descr = CType(val, String)
            End If
        End If
        If dict.TryGetValue("recon_captured_crrekonno", val) Then
            If val Is DBNull.Value Then
                Me._recon_captured_crrekonno = Nothing
            Else
                Me._recon_captured_crrekonno = CType(val, System.Nullable(Of Integer))
            End If
        End If
        If dict.TryGetValue("supplier_docno", val) Then
            If val Is DBNull.Value Then
                Me._supplier_docno = Nothing
            Else
                Me._supplier_docno = CType(val, String)
            End If
        End If
        If dict.TryGetValue("recon_complete", val) Then
            If val Is DBNull.Value Then
                Me._recon_complete = Nothing
            Else
                Me._recon_complete = CType(val, Boolean)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exports the current class instance as a dictionary for serializing purposes
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        ' The capacity of 31 equals the number of keys written. The keys must stay the same names
        ' used by _FromDictionary so a round trip restores every field. An empty nullable is
        ' stored as Nothing, not DBNull. An amount that was null in the database goes out as 0.
        Dim ret As New Dictionary(Of String, Object)(31)
        ' Each value is placed in the dictionary as the field holds it. Reading the result back
        ' through _FromDictionary with the same keys rebuilds every field.
        ret("recondesc") = Me._recondesc
        ret("is_plus") = Me._is_plus
        ' A detailno with a value is boxed as a plain Integer, not as a Nullable. A consumer
        ' therefore sees either an Integer or Nothing.
        ret("detailno") = Me._detailno
        ret("allocationnote") = Me._allocationnote
        ret("auditno") = Me._auditno
        ret("bdreftype") = Me._bdreftype
        ret("clerkno") = Me._clerkno
        ret("branchno") = Me._branchno
        ' Decimals keep their scale when boxed, so a credit read as 30.00 goes out as 30.00.
        ret("credit") = Me._credit
        ret("debit") = Me._debit
        ret("creditorno") = Me._creditorno
        ret("crrekonno") = Me._crrekonno
        ret("description") = Me._description
        ret("docrefno") = Me._docrefno
        ret("editdate") = Me._editdate
        ret("empno") = Me._empno
        ret("modu") = Me._modu
        ret("nota") = Me._nota
        ret("orderno") = Me._orderno
        ret("purdate") = Me._purdate
        ret("reference") = Me._reference
        ret("serverno") = Me._serverno
        ret("useredit") = Me._useredit
        ret("allocation") = Me._allocation
        ret("debit_min_credit") = Me._debit_min_credit
        ret("credit_min_debit") = Me._credit_min_debit
        ret("recon_captured_no") = Me._recon_captured_no
        ret("recon_captured_descr") = Me._recon_captured_descr
        ret("recon_captured_crrekonno") = Me._recon_captured_crrekonno
        ret("supplier_docno") = Me._supplier_docno
        ret("recon_complete") = Me._recon_complete
        ' A new dictionary is built on every call. Adding or removing keys in the result changes
        ' nothing in the object.
        Return ret
    End Function

    ''' <summary>
    ''' Imports the values from SQL Reader into the current instance of the class
    ''' </summary>
    ''' <remarks>This is typically used to import information from the database client into this class instance</remarks>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of String, Integer))
        ' Each successful TryGetValue overwrites i, and i is only used right after a lookup that
        ' set it. The starting 0 is never read as an ordinal.
        Dim i As Integer = 0
        ' colidx maps column names to reader ordinals. A name missing from it leaves that field as
        ' it was rather than clearing it. The keys looked up here are lower-case names and
        ' aliases, while most selected columns are unaliased upper-case names. These lookups only
        ' match if colidx ignores case or was built from lower-cased names.
        If colidx.TryGetValue("recondesc", i) Then
            If reader.IsDBNull(i) Then
                Me._recondesc = Nothing
            Else
                ' GetString expects a text column, and this code attempts no conversion before
                ' storing the result.
                Me._recondesc = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("is_plus", i) Then
            If reader.IsDBNull(i) Then
                ' A null IS_PLUS becomes False. The left join gives null when the line's CRREKONNO
                ' has no description row.
                Me._is_plus = Nothing
            Else
                ' IS_PLUS comes from the first CRRECONDESCRIPTIONS join, the one on the line's own
                ' CRREKONNO, not from the captured row's description.
                Me._is_plus = reader.GetBoolean(i)
            End If
        End If
        If colidx.TryGetValue("detailno", i) Then
            If reader.IsDBNull(i) Then
                Me._detailno = Nothing
            Else
                ' GetInt32 needs the column to arrive as a 32-bit integer. If the provider returns
                ' another type, the read throws rather than converting.
                Me._detailno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("allocationnote", i) Then
            If reader.IsDBNull(i) Then
                Me._allocationnote = Nothing
            Else
                Me._allocationnote = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("auditno", i) Then
            If reader.IsDBNull(i) Then
                Me._auditno = Nothing
            Else
                Me._auditno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("bdreftype", i) Then
            If reader.IsDBNull(i) Then
                Me._bdreftype = Nothing
            Else
                Me._bdreftype = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("clerkno", i) Then
            If reader.IsDBNull(i) Then
                Me._clerkno = Nothing
            Else
                Me._clerkno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("branchno", i) Then
            If reader.IsDBNull(i) Then
                Me._branchno = Nothing
            Else
                Me._branchno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("credit", i) Then
            If reader.IsDBNull(i) Then
                ' A Decimal field cannot hold Nothing, so a null CREDIT becomes 0 and cannot be
                ' told apart from a real zero amount. The same holds for debit, allocation and
                ' both difference columns.
                Me._credit = Nothing
            Else
                ' GetDecimal returns the value with the scale the provider supplies. The field is
                ' written directly, so the setter's scale rule does not apply.
                Me._credit = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("debit", i) Then
            If reader.IsDBNull(i) Then
                Me._debit = Nothing
            Else
                Me._debit = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("creditorno", i) Then
            If reader.IsDBNull(i) Then
                Me._creditorno = Nothing
            Else
                Me._creditorno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("crrekonno", i) Then
            If reader.IsDBNull(i) Then
                Me._crrekonno = Nothing
            Else
                ' crrekonno and recondesc come from the same result row. After an import,
                ' recondesc belongs to this CRREKONNO unless either field is later set alone.
                Me._crrekonno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("description", i) Then
            If reader.IsDBNull(i) Then
                Me._description = Nothing
            Else
                Me._description = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("docrefno", i) Then
            If reader.IsDBNull(i) Then
                Me._docrefno = Nothing
            Else
                Me._docrefno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("editdate", i) Then
            If reader.IsDBNull(i) Then
                Me._editdate = Nothing
            Else
                ' GetDateTime fills the Nullable(Of Date) directly. The setter is bypassed, so its
                ' comparison plays no part here.
                Me._editdate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("empno", i) Then
            If reader.IsDBNull(i) Then
                Me._empno = Nothing
            Else
                Me._empno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("modu", i) Then
            If reader.IsDBNull(i) Then
                Me._modu = Nothing
            Else
                ' If the select lost the modu alias, the column would be named MODULE and this
                ' branch would not run. _modu would then keep its previous value.
                Me._modu = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("nota", i) Then
            If reader.IsDBNull(i) Then
                Me._nota = Nothing
            Else
                Me._nota = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("orderno", i) Then
            If reader.IsDBNull(i) Then
                Me._orderno = Nothing
            Else
                Me._orderno = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("purdate", i) Then
            If reader.IsDBNull(i) Then
                Me._purdate = Nothing
            Else
                Me._purdate = reader.GetDateTime(i)
            End If
        End If
        If colidx.TryGetValue("reference", i) Then
            If reader.IsDBNull(i) Then
                Me._reference = Nothing
            Else
                Me._reference = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("serverno", i) Then
            If reader.IsDBNull(i) Then
                Me._serverno = Nothing
            Else
                Me._serverno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("useredit", i) Then
            If reader.IsDBNull(i) Then
                Me._useredit = Nothing
            Else
                Me._useredit = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("allocation", i) Then
            If reader.IsDBNull(i) Then
                Me._allocation = Nothing
            Else
                Me._allocation = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("debit_min_credit", i) Then
            ' In SQL the difference is null when either DEBIT or CREDIT is null, and it is then
            ' read here as 0.
            If reader.IsDBNull(i) Then
                Me._debit_min_credit = Nothing
            Else
                ' The value is whatever the database computed for DEBIT - CREDIT, with whatever
                ' scale it produced. Nothing here recomputes it from _debit and _credit.
                Me._debit_min_credit = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("credit_min_debit", i) Then
            If reader.IsDBNull(i) Then
                Me._credit_min_debit = Nothing
            Else
                Me._credit_min_debit = reader.GetDecimal(i)
            End If
        End If
        If colidx.TryGetValue("recon_captured_no", i) Then
            If reader.IsDBNull(i) Then
                Me._recon_captured_no = Nothing
            Else
                ' A null here means the row has no captured reconciliation. recon_captured_descr
                ' and recon_captured_crrekonno are then null too, because both reach the row only
                ' through CR_RECON_DETAIL.
                Me._recon_captured_no = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("recon_captured_descr", i) Then
            If reader.IsDBNull(i) Then
                Me._recon_captured_descr = Nothing
            Else
                Me._recon_captured_descr = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("recon_captured_crrekonno", i) Then
            If reader.IsDBNull(i) Then
                Me._recon_captured_crrekonno = Nothing
            Else
                Me._recon_captured_crrekonno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("supplier_docno", i) Then
            If reader.IsDBNull(i) Then
                Me._supplier_docno = Nothing
            Else
                Me._supplier_docno = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("recon_complete", i) Then
            If reader.IsDBNull(i) Then
                ' A null RECON_COMPLETE becomes False, the same as an explicit false.
                Me._recon_complete = Nothing
            Else
                ' This reads CRDETAIL.RECON_COMPLETE, the ledger line's own flag. The value is the
                ' same for every duplicate row produced for that line.
                Me._recon_complete = reader.GetBoolean(i)
            End If
        End If
    End Sub

    ''' <summary>
    ''' IgnoreDataMember keeps the query text out of the serialized form, so only the row values
    ''' travel.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get

            ' There is no WHERE or ORDER BY, so every ledger line is returned, in no set order.
            ' CR_RECON_DETAIL is joined on CRDETAILNO, so a ledger line with two captured
            ' reconciliation rows comes back twice. A line with none comes back once, with the
            ' three captured columns null. The CDATA block lets the SQL hold characters such as <
            ' and & without escaping, and .Value returns the text with its line breaks.
            Return <sql><![CDATA[SELECT
  CRRECONDESCRIPTIONS.RECONDESC,
  CRRECONDESCRIPTIONS.IS_PLUS,
  CRDETAIL.DETAILNO,
  CRDETAIL.ALLOCATIONNOTE,
  CRDETAIL.AUDITNO,
  CRDETAIL.BDREFTYPE,
  CRDETAIL.CLERKNO,
  CRDETAIL.BRANCHNO,
  CRDETAIL.CREDIT,
  CRDETAIL.DEBIT,
  CRDETAIL.CREDITORNO,
  CRDETAIL.CRREKONNO,
  CRDETAIL.DESCRIPTION,
  CRDETAIL.DOCREFNO,
  CRDETAIL.EDITDATE,
  CRDETAIL.EMPNO,
  CRDETAIL.MODULE AS modu,
  CRDETAIL.NOTA,
  CRDETAIL.ORDERNO,
  CRDETAIL.PURDATE,
  CRDETAIL.REFERENCE,
  CRDETAIL.SERVERNO,
  CRDETAIL.USEREDIT,
  CRDETAIL.ALLOCATION,
  CRDETAIL.DEBIT - CRDETAIL.CREDIT AS debit_min_credit,
  CRDETAIL.CREDIT - CRDETAIL.DEBIT AS credit_min_debit,
  CR_RECON_DETAIL.CR_RECONNO AS recon_captured_no,
  recondescr_captured.RECONDESC AS recon_captured_descr,
  CR_RECON_DETAIL.CRREKONNO AS recon_captured_crrekonno,
  CRDETAIL.SUPPINVNO as supplier_docno,
  CRDETAIL.RECON_COMPLETE
FROM
  CRDETAIL
  LEFT JOIN CRRECONDESCRIPTIONS ON CRDETAIL.CRREKONNO = CRRECONDESCRIPTIONS.CRREKONNO
  LEFT JOIN CR_RECON_DETAIL ON CR_RECON_DETAIL.CRDETAILNO = CRDETAIL.DETAILNO
  LEFT JOIN CRRECONDESCRIPTIONS recondescr_captured ON CR_RECON_DETAIL.CRREKONNO = recondescr_captured.CRREKONNO]]></sql>.Value

        End Get
    End Property

    ''' <summary>
    ''' For example, three ledger lines, one of which has two captured reconciliation rows, give a
    ''' count of 4, matching the four rows the select returns. A CRREKONNO with two description rows
    ''' would multiply rows in the same way. The second CRRECONDESCRIPTIONS join is aliased
    ''' recondescr_captured so that the table can appear twice. Its RECONDESC is then renamed
    ''' recon_captured_descr so that it does not collide with the first join's RECONDESC.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get

            ' This counts the rows of the full select wrapped as a subquery, so join duplicates
            ' are counted exactly as the select returns them. The inner text must stay identical
            ' to __SQL_Select_All, or the count and the rows will disagree.
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  CRRECONDESCRIPTIONS.RECONDESC,
  CRRECONDESCRIPTIONS.IS_PLUS,
  CRDETAIL.DETAILNO,
  CRDETAIL.ALLOCATIONNOTE,
  CRDETAIL.AUDITNO,
  CRDETAIL.BDREFTYPE,
  CRDETAIL.CLERKNO,
  CRDETAIL.BRANCHNO,
  CRDETAIL.CREDIT,
  CRDETAIL.DEBIT,
  CRDETAIL.CREDITORNO,
  CRDETAIL.CRREKONNO,
  CRDETAIL.DESCRIPTION,
  CRDETAIL.DOCREFNO,
  CRDETAIL.EDITDATE,
  CRDETAIL.EMPNO,
  CRDETAIL.MODULE AS modu,
  CRDETAIL.NOTA,
  CRDETAIL.ORDERNO,
  CRDETAIL.PURDATE,
  CRDETAIL.REFERENCE,
  CRDETAIL.SERVERNO,
  CRDETAIL.USEREDIT,
  CRDETAIL.ALLOCATION,
  CRDETAIL.DEBIT - CRDETAIL.CREDIT AS debit_min_credit,
  CRDETAIL.CREDIT - CRDETAIL.DEBIT AS credit_min_debit,
  CR_RECON_DETAIL.CR_RECONNO AS recon_captured_no,
  recondescr_captured.RECONDESC AS recon_captured_descr,
  CR_RECON_DETAIL.CRREKONNO AS recon_captured_crrekonno,
  CRDETAIL.SUPPINVNO as supplier_docno,
  CRDETAIL.RECON_COMPLETE
FROM
  CRDETAIL
  LEFT JOIN CRRECONDESCRIPTIONS ON CRDETAIL.CRREKONNO = CRRECONDESCRIPTIONS.CRREKONNO
  LEFT JOIN CR_RECON_DETAIL ON CR_RECON_DETAIL.CRDETAILNO = CRDETAIL.DETAILNO
  LEFT JOIN CRRECONDESCRIPTIONS recondescr_captured ON CR_RECON_DETAIL.CRREKONNO = recondescr_captured.CRREKONNO)]]></sql>.Value

        End Get
    End Property

End Class

End Namespace
