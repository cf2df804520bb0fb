' Holds one row of the account lookup query and moves its values between database readers,
' dictionaries and bindable properties. Rows are loaded by _FromSQLReader or _FromDictionary,
' which write the backing fields directly and so raise no change notifications. The public
' property setters report each real change through PropertyHasChanged. _ToDictionary copies the
' same fifteen fields back out under the same keys, and the two SQL properties supply the select
' and count text that joins GLACCOUNT to GLACCTYPE. Every mapping method keys on the same column
' names as the properties, so adding a column means updating each of them in step.
Imports System
Imports System.Collections.Generic
Imports System.Data.Common
Imports System.Runtime.Serialization
Imports System.Xml.Serialization
Imports AppCore
Imports AppCore.Extensions
Imports melredor.Extensions
Imports System.Text

Namespace Queries

    ''' <summary>
    ''' Each instance is one joined account row; __primarykey routes the key through accountno, and
    ''' DisplayText shows the account by its c_path.
    ''' </summary>
    Public Class gl_account_lookup
        Inherits DDBaseGeneric(Of gl_account_lookup)
        Implements IDisplayText


        ''' <summary>
        ''' Backing fields, one per selected column. Nullable integers keep a database NULL distinct
        ''' from zero, while the Boolean fields can only hold True or False, so a NULL column lands
        ''' as False.
        ''' </summary>
        Private _accountno As Nullable(Of Integer)
        Private _acctype As String
        Private _allowpost As Boolean
        Private _c_path As String
        Private _description As String
        Private _locked As Boolean
        Private _parentaccno As Nullable(Of Integer)
        Private _reconcilable As Boolean
        Private _sorter As Nullable(Of Integer)
        Private _vatdefault As Nullable(Of Integer)
        Private _accountcode As String
        Private _restrict_to_securitygroupno As Nullable(Of Integer)
        ''' <summary>
        ''' Filled from the joined GLACCTYPE columns; they stay Nothing for accounts whose ACCTYPE
        ''' has no match, because the join is a LEFT JOIN.
        ''' </summary>
        Private _acctype_description As String
        Private _accountingtype As String
        ''' <summary>
        ''' No stored column feeds this flag; the query emits the literal 0 for it on every row, so
        ''' it only records a choice made in memory.
        ''' </summary>
        Private _selected As Boolean

        ''' <summary>
        ''' Returns c_path unchanged, so an account whose path is NULL displays as Nothing.
        ''' </summary>
        Public ReadOnly Property DisplayText() As String Implements IDisplayText.DisplayText
            Get
                Return c_path
            End Get
        End Property


        <IgnoreDataMember()> _
        Public ReadOnly Property __qhash() As String
            Get
                Return "2e7735557de1c809610bda82021c9850fd0b6b9d"
            End Get
        End Property

        ''' <summary>
        ''' No table name is reported for this row type; the joined select text below is the only
        ''' SQL this class carries.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __table() As String
            Get
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Goes through the accountno property rather than the field, so setting the key raises the
        ''' same change notification. The Object value is converted implicitly to Nullable(Of
        ''' Integer), so a value that cannot convert to an integer fails at that assignment.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides Property __primarykey() As Object
            Get
                Return accountno
            End Get
            Set(value As Object)
                accountno = value
            End Set
        End Property

        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' The setter notifies only on a real change. Nothing to Nothing is no change, Nothing to a
        ''' value or a value to Nothing is, and two values are compared with Equals. For example,
        ''' writing 42 while 42 is held raises nothing, and writing Nothing while 42 is held raises
        ''' one notification.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property accountno() As Nullable(Of Integer)
            Get
                Return _accountno
            End Get
            Set(value As Nullable(Of Integer))
                Dim changing As Boolean = False
                If value Is Nothing Then
                    If _accountno IsNot Nothing Then changing = True
                Else
                    If _accountno Is Nothing Then
                        changing = True
                    Else
                        ' Both sides hold a value at this point, so Equals compares the two
                        ' integers.
                        If Not value.Equals(_accountno) Then changing = True
                    End If
                End If
                If changing Then
                    _accountno = value
                    Me.PropertyHasChanged("accountno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Same null-aware pattern as accountno. For strings Equals is ordinal and case-sensitive,
        ''' so replacing "ab" with "AB" counts as a change and notifies.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property acctype() As String
            Get
                Return _acctype
            End Get
            Set(value As String)
                Dim changing As Boolean = False
                If value Is Nothing Then
                    If _acctype IsNot Nothing Then changing = True
                Else
                    If _acctype Is Nothing Then
                        changing = True
                    Else
                        If Not value.Equals(_acctype) Then changing = True
                    End If
                End If
                If changing Then
                    _acctype = value
                    Me.PropertyHasChanged("acctype")
                End If
            End Set
        End Property
        ''' <summary>
        ''' A Boolean cannot be Nothing, so a single inequality test decides. Writing the same value
        ''' twice raises at most one notification.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property allowpost() As Boolean
            Get
                Return _allowpost
            End Get
            Set(value As Boolean)
                Dim changing As Boolean = False
                If Not (_allowpost = value) Then changing = True
                If changing Then
                    _allowpost = value
                    Me.PropertyHasChanged("allowpost")
                End If
            End Set
        End Property
        ''' <summary>
        ''' c_path also feeds DisplayText, but a change here notifies only under the name c_path,
        ''' not under DisplayText.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property c_path() As String
            Get
                Return _c_path
            End Get
            Set(value As String)
                Dim changing As Boolean = False
                If value Is Nothing Then
                    If _c_path IsNot Nothing Then changing = True
                Else
                    If _c_path Is Nothing Then
                        changing = True
                    Else
                        If Not value.Equals(_c_path) Then changing = True
                    End If
                End If
                If changing Then
                    _c_path = value
                    Me.PropertyHasChanged("c_path")
                End If
            End Set
        End Property
        <DataMember()> _
        Public Overridable Property description() As String
            Get
                Return _description
            End Get
            Set(value As String)
                Dim changing As Boolean = False
                If value Is Nothing Then
                    If _description IsNot Nothing Then changing = True
                Else
                    If _description Is Nothing Then
                        changing = True
                    Else
                        If Not value.Equals(_description) Then changing = True
                    End If
                End If
                If changing Then
                    _description = value
                    Me.PropertyHasChanged("description")
                End If
            End Set
        End Property
        <DataMember()> _
        Public Overridable Property locked() As Boolean
            Get
                Return _locked
            End Get
            Set(value As Boolean)
                Dim changing As Boolean = False
                If Not (_locked = value) Then changing = True
                If changing Then
                    _locked = value
                    Me.PropertyHasChanged("locked")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Nothing and 0 are different values here, so moving between them notifies just as a
        ''' change between two numbers does.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property parentaccno() As Nullable(Of Integer)
            Get
                Return _parentaccno
            End Get
            Set(value As Nullable(Of Integer))
                Dim changing As Boolean = False
                If value Is Nothing Then
                    If _parentaccno IsNot Nothing Then changing = True
                Else
                    If _parentaccno Is Nothing Then
                        changing = True
                    Else
                        If Not value.Equals(_parentaccno) Then changing = True
                    End If
                End If
                If changing Then
                    _parentaccno = value
                    Me.PropertyHasChanged("parentaccno")
                End If
            End Set
        End Property
        <DataMember()> _
        Public Overridable Property reconcilable() As Boolean
            Get
                Return _reconcilable
            End Get
            Set(value As Boolean)
                Dim changing As Boolean = False
                If Not (_reconcilable = value) Then changing = True
                If changing Then
                    _reconcilable = value
                    Me.PropertyHasChanged("reconcilable")
                End If
            End Set
        End Property
        <DataMember()> _
        Public Overridable Property sorter() As Nullable(Of Integer)
            Get
                Return _sorter
            End Get
            Set(value As Nullable(Of Integer))
                Dim changing As Boolean = False
                If value Is Nothing Then
                    If _sorter IsNot Nothing Then changing = True
                Else
                    If _sorter Is Nothing Then
                        changing = True
                    Else
                        If Not value.Equals(_sorter) Then changing = True
                    End If
                End If
                If changing Then
                    _sorter = value
                    Me.PropertyHasChanged("sorter")
                End If
            End Set
        End Property
        <DataMember()> _
        Public Overridable Property vatdefault() As Nullable(Of Integer)
            Get
                Return _vatdefault
            End Get
            Set(value As Nullable(Of Integer))
                Dim changing As Boolean = False
                If value Is Nothing Then
                    If _vatdefault IsNot Nothing Then changing = True
                Else
                    If _vatdefault Is Nothing Then
                        changing = True
                    Else
                        If Not value.Equals(_vatdefault) Then changing = True
                    End If
                End If
                If changing Then
                    _vatdefault = value
                    Me.PropertyHasChanged("vatdefault")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Compared case-sensitively, like the other string columns, so a change of letter case
        ''' alone still notifies.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property accountcode() As String
            Get
                Return _accountcode
            End Get
            Set(value As String)
                Dim changing As Boolean = False
                If value Is Nothing Then
                    If _accountcode IsNot Nothing Then changing = True
                Else
                    If _accountcode Is Nothing Then
                        changing = True
                    Else
                        If Not value.Equals(_accountcode) Then changing = True
                    End If
                End If
                If changing Then
                    _accountcode = value
                    Me.PropertyHasChanged("accountcode")
                End If
            End Set
        End Property
        <DataMember()> _
        Public Overridable Property restrict_to_securitygroupno() As Nullable(Of Integer)
            Get
                Return _restrict_to_securitygroupno
            End Get
            Set(value As Nullable(Of Integer))
                Dim changing As Boolean = False
                If value Is Nothing Then
                    If _restrict_to_securitygroupno IsNot Nothing Then changing = True
                Else
                    If _restrict_to_securitygroupno Is Nothing Then
                        changing = True
                    Else
                        If Not value.Equals(_restrict_to_securitygroupno) Then changing = True
                    End If
                End If
                If changing Then
                    _restrict_to_securitygroupno = value
                    Me.PropertyHasChanged("restrict_to_securitygroupno")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Normally set by loading from the joined type row; a setter call changes only this
        ''' in-memory copy.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property acctype_description() As String
            Get
                Return _acctype_description
            End Get
            Set(value As String)
                Dim changing As Boolean = False
                If value Is Nothing Then
                    If _acctype_description IsNot Nothing Then changing = True
                Else
                    If _acctype_description Is Nothing Then
                        changing = True
                    Else
                        If Not value.Equals(_acctype_description) Then changing = True
                    End If
                End If
                If changing Then
                    _acctype_description = value
                    Me.PropertyHasChanged("acctype_description")
                End If
            End Set
        End Property
        <DataMember()> _
        Public Overridable Property accountingtype() As String
            Get
                Return _accountingtype
            End Get
            Set(value As String)
                Dim changing As Boolean = False
                If value Is Nothing Then
                    If _accountingtype IsNot Nothing Then changing = True
                Else
                    If _accountingtype Is Nothing Then
                        changing = True
                    Else
                        If Not value.Equals(_accountingtype) Then changing = True
                    End If
                End If
                If changing Then
                    _accountingtype = value
                    Me.PropertyHasChanged("accountingtype")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Toggling the flag in memory notifies like any column, and _ToDictionary includes it
        ''' alongside the stored columns.
        ''' </summary>
        <DataMember()> _
        Public Overridable Property selected() As Boolean
            Get
                Return _selected
            End Get
            Set(value As Boolean)
                Dim changing As Boolean = False
                If Not (_selected = value) Then changing = True
                If changing Then
                    _selected = value
                    Me.PropertyHasChanged("selected")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Maps each column name to the CLR type of its backing field, using the same keys and
        ''' order as the other mapping methods. The capacity of 15 equals the number of entries, so
        ''' the dictionary never has to grow.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim fields As New Dictionary(Of String, Type)(15)
            fields.Add("accountno", GetType(Nullable(Of Integer)))
            fields.Add("acctype", GetType(String))
            fields.Add("allowpost", GetType(Boolean))
            fields.Add("c_path", GetType(String))
            fields.Add("description", GetType(String))
            fields.Add("locked", GetType(Boolean))
            fields.Add("parentaccno", GetType(Nullable(Of Integer)))
            fields.Add("reconcilable", GetType(Boolean))
            fields.Add("sorter", GetType(Nullable(Of Integer)))
            fields.Add("vatdefault", GetType(Nullable(Of Integer)))
            fields.Add("accountcode", GetType(String))
            fields.Add("restrict_to_securitygroupno", GetType(Nullable(Of Integer)))
            fields.Add("acctype_description", GetType(String))
            fields.Add("accountingtype", GetType(String))
            fields.Add("selected", GetType(Boolean))
            Return fields
        End Function
        ''' <summary>
        ''' Loads fields straight from a name-to-value dictionary and bypasses the property setters,
        ''' so no change notifications fire. Keys that are absent leave their field as it was, so a
        ''' partial dictionary updates only the columns it names. DBNull.Value clears a field to
        ''' Nothing, which for the Boolean fields means False.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' val is reused by every lookup. Each TryGetValue overwrites it, and every assignment
            ' sits inside its If, so a missing key never carries the previous column's value into
            ' a field.
            Dim val As Object = Nothing

            If dict.TryGetValue("accountno", val) Then
                If val Is DBNull.Value Then
                    Me._accountno = Nothing
                Else
                    ' Nullable integer fields take the value without an explicit cast, unlike the
                    ' CStr and CBool calls used for the string and flag columns.
                    Me._accountno = val
                End If
            End If

            If dict.TryGetValue("acctype", val) Then
                If val Is DBNull.Value Then
                    Me._acctype = Nothing
                Else
                    ' CStr turns a non-string value into its text, so a numeric value under this
                    ' key still loads as a string.
                    Me._acctype = CStr(val)
                End If
            End If

            If dict.TryGetValue("allowpost", val) Then
                If val Is DBNull.Value Then
                    Me._allowpost = Nothing
                Else
                    ' CBool accepts numbers as well as booleans: 0 gives False and any other
                    ' number, for example 1 or -1, gives True.
                    Me._allowpost = CBool(val)
                End If
            End If

            If dict.TryGetValue("c_path", val) Then
                If val Is DBNull.Value Then
                    Me._c_path = Nothing
                Else
                    Me._c_path = CStr(val)
                End If
            End If

            If dict.TryGetValue("description", val) Then
                If val Is DBNull.Value Then
                    Me._description = Nothing
                Else
                    Me._description = CStr(val)
                End If
            End If

            If dict.TryGetValue("locked", val) Then
                If val Is DBNull.Value Then
                    Me._locked = Nothing
                Else
                    Me._locked = CBool(val)
                End If
            End If

            If dict.TryGetValue("parentaccno", val) Then
                If val Is DBNull.Value Then
                    Me._parentaccno = Nothing
                Else
                    Me._parentaccno = val
                End If
            End If

            If dict.TryGetValue("reconcilable", val) Then
                If val Is DBNull.Value Then
                    Me._reconcilable = Nothing
                Else
                    Me._reconcilable = CBool(val)
                End If
            End If

            If dict.TryGetValue("sorter", val) Then
                If val Is DBNull.Value Then
                    Me._sorter = Nothing
                Else
                    Me._sorter = val
                End If
            End If

            If dict.TryGetValue("vatdefault", val) Then
                If val Is DBNull.Value Then
                    Me._vatdefault = Nothing
                Else
                    Me._vatdefault = val
                End If
            End If

            If dict.TryGetValue("accountcode", val) Then
                If val Is DBNull.Value Then
                    Me._accountcode = Nothing
                Else
                    Me._accountcode = CStr(val)
                End If
            End If

            If dict.TryGetValue("restrict_to_securitygroupno", val) Then
                If val Is DBNull.Value Then
                    Me._restrict_to_securitygroupno = Nothing
                Else
                    Me._restrict_to_securitygroupno = val
                End If
            End If

            If dict.TryGetValue("acctype_description", val) Then
                If val Is DBNull.Value Then
                    Me._acctype_description = Nothing
                Else
                    Me._acctype_description = CStr(val)
                End If
            End If

            If dict.TryGetValue("accountingtype", val) Then
                If val Is DBNull.Value Then
                    Me._accountingtype = Nothing
                Else
                    Me._accountingtype = CStr(val)
                End If
            End If

            If dict.TryGetValue("selected", val) Then
                If val Is DBNull.Value Then
                    Me._selected = Nothing
                Else
                    ' The query's literal 0 reaches this branch as a number when it passes through
                    ' a dictionary, and CBool turns it into False.
                    Me._selected = CBool(val)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Copies every field into a new dictionary keyed by column name, so the result always has
        ''' all fifteen keys. Empty nullable fields box as Nothing rather than DBNull.Value, and the
        ''' Boolean fields are always True or False.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' The capacity of 15 matches the fifteen Add calls. Add throws on a duplicate key, so
            ' each column name may appear only once.
            Dim dict As New Dictionary(Of String, Object)(15)

            dict.Add("accountno", Me._accountno)
            dict.Add("acctype", Me._acctype)
            dict.Add("allowpost", Me._allowpost)
            dict.Add("c_path", Me._c_path)
            dict.Add("description", Me._description)
            dict.Add("locked", Me._locked)
            dict.Add("parentaccno", Me._parentaccno)
            dict.Add("reconcilable", Me._reconcilable)
            dict.Add("sorter", Me._sorter)
            dict.Add("vatdefault", Me._vatdefault)
            dict.Add("accountcode", Me._accountcode)
            dict.Add("restrict_to_securitygroupno", Me._restrict_to_securitygroupno)
            dict.Add("acctype_description", Me._acctype_description)
            dict.Add("accountingtype", Me._accountingtype)
            dict.Add("selected", Me._selected)
            Return dict
        End Function

        ''' <summary>
        ''' Reads the reader's current row. colidx gives each column's ordinal by name, so every
        ''' field costs one dictionary lookup rather than a search by name on the reader. Columns
        ''' missing from colidx are skipped and keep their current value, and, as in
        ''' _FromDictionary, only backing fields are written, so no notifications fire.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            ' Overwritten by each TryGetValue and read only inside the matching If.
            Dim Ordinal As Integer = 0

            If colidx.TryGetValue("accountno", Ordinal) Then
                ' IsDBNull is checked first because the typed getters cannot return a null for a
                ' NULL column.
                If reader.IsDBNull(Ordinal) Then
                    _accountno = Nothing
                Else
                    ' GetInt32 expects the provider to hand back the column as a 32-bit integer;
                    ' the result is then wrapped into the nullable field.
                    _accountno = CType(reader.GetInt32(Ordinal), Nullable(Of Integer))
                End If
            End If

            If colidx.TryGetValue("acctype", Ordinal) Then
                If reader.IsDBNull(Ordinal) Then
                    _acctype = Nothing
                Else
                    ' GetString reads the text as stored; it is not trimmed or otherwise changed
                    ' here.
                    _acctype = reader.GetString(Ordinal)
                End If
            End If

            If colidx.TryGetValue("allowpost", Ordinal) Then
                If reader.IsDBNull(Ordinal) Then
                    _allowpost = Nothing
                Else
                    ' GetBoolean needs the provider to expose the column as a boolean value.
                    _allowpost = reader.GetBoolean(Ordinal)
                End If
            End If

            If colidx.TryGetValue("c_path", Ordinal) Then
                If reader.IsDBNull(Ordinal) Then
                    _c_path = Nothing
                Else
                    _c_path = reader.GetString(Ordinal)
                End If
            End If

            If colidx.TryGetValue("description", Ordinal) Then
                If reader.IsDBNull(Ordinal) Then
                    _description = Nothing
                Else
                    _description = reader.GetString(Ordinal)
                End If
            End If

            If colidx.TryGetValue("locked", Ordinal) Then
                If reader.IsDBNull(Ordinal) Then
                    _locked = Nothing
                Else
                    _locked = reader.GetBoolean(Ordinal)
                End If
            End If

            If colidx.TryGetValue("parentaccno", Ordinal) Then
                If reader.IsDBNull(Ordinal) Then
                    _parentaccno = Nothing
                Else
                    _parentaccno = CType(reader.GetInt32(Ordinal), Nullable(Of Integer))
                End If
            End If

            If colidx.TryGetValue("reconcilable", Ordinal) Then
                If reader.IsDBNull(Ordinal) Then
                    _reconcilable = Nothing
                Else
                    _reconcilable = reader.GetBoolean(Ordinal)
                End If
            End If

            If colidx.TryGetValue("sorter", Ordinal) Then
                If reader.IsDBNull(Ordinal) Then
                    _sorter = Nothing
                Else
                    _sorter = CType(reader.GetInt32(Ordinal), Nullable(Of Integer))
                End If
            End If

            If colidx.TryGetValue("vatdefault", Ordinal) Then
                If reader.IsDBNull(Ordinal) Then
                    _vatdefault = Nothing
                Else
                    _vatdefault = CType(reader.GetInt32(Ordinal), Nullable(Of Integer))
                End If
            End If

            If colidx.TryGetValue("accountcode", Ordinal) Then
                If reader.IsDBNull(Ordinal) Then
                    _accountcode = Nothing
                Else
                    _accountcode = reader.GetString(Ordinal)
                End If
            End If

            If colidx.TryGetValue("restrict_to_securitygroupno", Ordinal) Then
                If reader.IsDBNull(Ordinal) Then
                    _restrict_to_securitygroupno = Nothing
                Else
                    _restrict_to_securitygroupno = CType(reader.GetInt32(Ordinal), Nullable(Of Integer))
                End If
            End If

            ' NULL for accounts without a matching GLACCTYPE row, because of the LEFT JOIN, so the
            ' field becomes Nothing.
            If colidx.TryGetValue("acctype_description", Ordinal) Then
                If reader.IsDBNull(Ordinal) Then
                    _acctype_description = Nothing
                Else
                    _acctype_description = reader.GetString(Ordinal)
                End If
            End If

            If colidx.TryGetValue("accountingtype", Ordinal) Then
                If reader.IsDBNull(Ordinal) Then
                    _accountingtype = Nothing
                Else
                    _accountingtype = reader.GetString(Ordinal)
                End If
            End If

            ' The select produces the literal 0 in this column for every row.
            If colidx.TryGetValue("selected", Ordinal) Then
                If reader.IsDBNull(Ordinal) Then
                    _selected = Nothing
                Else
                    _selected = reader.GetBoolean(Ordinal)
                End If
            End If

        End Sub

        ''' <summary>
        ''' The XML literal with CDATA lets the SQL span several lines without escaping, and .Value
        ''' returns the raw text. GLACCOUNT.* supplies the stored columns, which reach fields only
        ''' where their names match keys in colidx. The LEFT JOIN keeps accounts whose type has no
        ''' GLACCTYPE row, and rows come back sorted by account description.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                Return <sql><![CDATA[SELECT
  GLACCOUNT.*,
  GLACCTYPE.DESCRIPTION AS acctype_description,
  GLACCTYPE.ACCOUNTINGTYPE,
  0 as selected
FROM
  GLACCOUNT
  LEFT JOIN GLACCTYPE ON GLACCOUNT.ACCTYPE = GLACCTYPE.ACCTYPE
ORDER BY GLACCOUNT.DESCRIPTION]]></sql>.Value
            End Get
        End Property

        ''' <summary>
        ''' Counts the rows of the same select by wrapping it as a subquery, so the count follows
        ''' whatever __SQL_Select_All returns. The two texts are kept separately, so any change to
        ''' one must be copied into the other or the count and the list will disagree.
        ''' </summary>
        <IgnoreDataMember()> _
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                ' The wrapped query keeps the same join and columns, including the literal
                ' selected column, so the rows counted are exactly those the select yields.
                Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  GLACCOUNT.*,
  GLACCTYPE.DESCRIPTION AS acctype_description,
  GLACCTYPE.ACCOUNTINGTYPE,
  0 as selected
FROM
  GLACCOUNT
  LEFT JOIN GLACCTYPE ON GLACCOUNT.ACCTYPE = GLACCTYPE.ACCTYPE
ORDER BY GLACCOUNT.DESCRIPTION)]]></sql>.Value
            End Get
        End Property

    End Class

End Namespace
