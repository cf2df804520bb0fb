' Maps the rows of three fixed SQL queries to typed, read-only row objects, and wraps them in
' query classes that run against a MelreDorContext. Each row class fills its fields from an
' IDataReader or a name-keyed dictionary, exports them back to a dictionary, and supplies both the
' select SQL and a count SQL that wraps the same select. Two of the queries group GLDETAIL by
' auditno to flag transactions whose dates span several months or years, or whose debits and
' credits do not balance. The query classes switch on _readonly_fast_mode in their constructors,
' and the shared All helpers call Run before reading List.
Imports System.Runtime.Serialization

Namespace Queries

''' <summary>
''' Row for a plain select of reportno, description and preset_hash from C_REPORTSTOPRINT; it names
''' no table and no primary key.
''' </summary>
Public Class gridreport_lookup
	Inherits DDBaseGeneric(Of gridreport_lookup)


	Public Sub New()

	End Sub

	''' <summary>
	''' Returns a fixed string unchanged; IgnoreDataMember keeps it, and the other __ properties
	''' below, out of data contract serialization.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember>
	Public ReadOnly Property __qhash As String
		Get
			Return "e5bfea0ada1e874800b4fb056c95fc1c88db10a7"
		End Get
	End Property
	''' <summary>
	''' Nothing here means the row has no table name of its own; its data comes only from the SQL in
	''' __SQL_Select_All.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return Nothing
		End Get
	End Property
	''' <summary>
	''' The getter always returns Nothing and the setter discards its value, so assigning a key to
	''' this row has no effect; __pkcolname likewise names no column.
	''' </summary>
	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			Return Nothing
		End Get
		Set(Value As Object)
		End Set
	End Property
	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return ""
		End Get
	End Property

#Region "Properties"

			''' <summary>
			''' The setter raises PropertyHasChanged only on a real change. Examples: Nothing to
			''' Nothing raises nothing; Nothing to 5 raises; 5 to 5 raises nothing, because Nullable
			''' Equals compares the values; 5 to Nothing raises.
			''' </summary>
			<DataMember()> _
			Public Overridable Property reportno As Integer?
				Get
					Return _reportno 
				End Get
				Set (value As Integer?)
					Dim haschanged As Boolean=False
					' A Nothing value cannot be asked to compare itself, so the null case is
					' tested separately, and a change is counted only when the old value was set.
					If IsNothing(value) Then
						If Not IsNothing(_reportno) Then
							haschanged=true
						End If
					ElseIf Not value.Equals(_reportno) Then
						haschanged=True
					End If
                    If haschanged Then
                        ' The field is assigned before the notification, so any handler that reads
                        ' the property sees the new value.
                        _reportno = value
                        PropertyHasChanged("reportno")
                    End If
				End Set
			End Property
			''' <summary>
			''' _FromDictionary and _FromSQLReader write this field directly, not through the
			''' setter, so loading a row raises no change notifications.
			''' </summary>
			Private _reportno As Integer?

			<DataMember()> _
			Public Overridable Property description As String
				Get
					Return _description 
				End Get
				Set (value As String)
					Dim haschanged As Boolean=False
					If IsNothing(value) Then
						If Not IsNothing(_description) Then
							haschanged=true
						End If
					ElseIf Not value.Equals(_description) Then
						haschanged=True
					End If
                    If haschanged Then
                        _description = value
                        PropertyHasChanged("description")
                    End If
				End Set
			End Property
			Private _description As String

			<DataMember()> _
			Public Overridable Property preset_hash As String
				Get
					Return _preset_hash 
				End Get
				Set (value As String)
					Dim haschanged As Boolean=False
					If IsNothing(value) Then
						If Not IsNothing(_preset_hash) Then
							haschanged=true
						End If
					ElseIf Not value.Equals(_preset_hash) Then
						haschanged=True
					End If
                    If haschanged Then
                        _preset_hash = value
                        PropertyHasChanged("preset_hash")
                    End If
				End Set
			End Property
			Private _preset_hash As String
#End Region

    ''' <summary>
    ''' Lists each column name with its CLR type, using the same keys as _FromDictionary and
    ''' _ToDictionary; the capacity 3 matches the entry count.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim output As Dictionary(Of String, Type)
        output = New Dictionary(Of String, Type)(3)
        output("reportno") = GetType(Integer?)
        output("description") = GetType(String)
        output("preset_hash") = GetType(String)
        Return output
    End Function

    ''' <summary>
    ''' Only keys present in dict are applied; a missing key leaves its field as it was.
    ''' DBNull.Value becomes Nothing, and any other value is converted with CType.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        Dim o As Object = Nothing
        If dict.TryGetValue("reportno", o) Then
            If o Is DBNull.Value Then _reportno = Nothing Else _reportno = CType(o, Integer?)
        End If
        If dict.TryGetValue("description", o) Then
            If o Is DBNull.Value Then _description = Nothing Else _description = CType(o, String)
        End If
        If dict.TryGetValue("preset_hash", o) Then
            If o Is DBNull.Value Then _preset_hash = Nothing Else _preset_hash = CType(o, String)
        End If
    End Sub

    ''' <summary>
    ''' Fields that are Nothing are stored as Nothing, not DBNull. Feeding this output back into
    ''' _FromDictionary still restores Nothing, since CType(Nothing, Integer?) yields Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim output As Dictionary(Of String, Object)
        output = New Dictionary(Of String, Object)(3)
        output("reportno") = _reportno
        output("description") = _description
        output("preset_hash") = _preset_hash

        Return output
    End Function

    ''' <summary>
    ''' colidx maps a column name to its ordinal in the reader; a column missing from colidx leaves
    ''' its field untouched, and a null column yields Nothing.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))

        Dim idx As Integer = 0

        If colidx.TryGetValue("reportno", idx) Then
            If reader.IsDBNull(idx) Then
                _reportno = Nothing
            Else
                ' GetInt32 expects the column to come back as a 32-bit integer.
                _reportno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                _description = Nothing
            Else
                _description = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("preset_hash", idx) Then
            If reader.IsDBNull(idx) Then
                _preset_hash = Nothing
            Else
                _preset_hash = reader.GetString(idx)
            End If
        End If

    End Sub

#Region "Standard Methods"

	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __SQL_Select_All As String
		Get
			Dim x As XElement
			' The SQL sits in a CDATA section of an XML literal, so characters such as < need no
			' escaping; x.Value returns the bare text.
			x = <sql><![CDATA[select reportno,DESCRIPTION,PRESET_HASH from C_REPORTSTOPRINT]]></sql>
			Return x.Value
		End Get
	End Property
	<System.Runtime.Serialization.IgnoreDataMember>	
	Public Overrides ReadOnly Property __SQL_Count_All As String
		Get
			Dim x As XElement
            ' Counts the rows of the select above by wrapping it unchanged as a derived table, so
            ' the two queries must be edited together.
            x = <sql><![CDATA[SELECT count(*) FROM (select reportno,DESCRIPTION,PRESET_HASH from C_REPORTSTOPRINT)]]></sql>
            Return x.Value
		End Get
	End Property
#End Region

End Class

''' <summary>
''' Query to find GLDETAIL rows where the gldate is not in the same month for a transaction
''' </summary>
Public Class health_gl_auditno_notsamemonth_qry
    Inherits MelreDorQuery(Of health_gl_auditno_notsamemonth)

    ''' <summary>
    ''' MyBase.New must run first; the fast-mode flag is then set on the new query.
    ''' </summary>
    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Builds a query on ddx, runs it, and returns its List; Run has to come before List is read.
    ''' </summary>
    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of health_gl_auditno_notsamemonth)
        Dim qry As New health_gl_auditno_notsamemonth_qry(ddx)
        qry.Run()
        Return qry.List
    End Function

End Class

''' <summary>
''' One row per auditno whose GLDETAIL dates do not all fall in a single month, with the smallest
''' and largest month and year found in that group.
''' </summary>
Public Class health_gl_auditno_notsamemonth
	Inherits DDBaseGeneric(Of health_gl_auditno_notsamemonth)


	Public Sub New()

	End Sub

	<System.Runtime.Serialization.IgnoreDataMember>
	Public ReadOnly Property __qhash As String
		Get
			Return "5bdd174f74e687994016893c01bb230b241d9f53"
		End Get
	End Property
	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return Nothing
		End Get
	End Property
	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			Return Nothing
		End Get
		Set(Value As Object)
		End Set
	End Property
	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return ""
		End Get
	End Property

#Region "Properties"

			''' <summary>
			''' Same change-detection pattern as reportno above: PropertyHasChanged fires only when
			''' the nullable value actually changes.
			''' </summary>
			<DataMember()> _
			Public Overridable Property auditno As Integer?
				Get
					Return _auditno 
				End Get
				Set (value As Integer?)
					Dim haschanged As Boolean=False
					If IsNothing(value) Then
						If Not IsNothing(_auditno) Then
							haschanged=true
						End If
					ElseIf Not value.Equals(_auditno) Then
						haschanged=True
					End If
                    If haschanged Then
                        _auditno = value
                        PropertyHasChanged("auditno")
                    End If
				End Set
			End Property
			Private _auditno As Integer?

			''' <summary>
			''' The brackets escape the identifier; the value is the smallest month number over the
			''' group's gldate values.
			''' </summary>
			<DataMember()> _
			Public Overridable Property [min_month_] As Int16?
				Get
					Return _min_month_ 
				End Get
				Set (value As Int16?)
					Dim haschanged As Boolean=False
					If IsNothing(value) Then
						If Not IsNothing(_min_month_) Then
							haschanged=true
						End If
					ElseIf Not value.Equals(_min_month_) Then
						haschanged=True
					End If
                    If haschanged Then
                        _min_month_ = value
                        PropertyHasChanged("min_month_")
                    End If
				End Set
			End Property
			Private _min_month_ As Int16?

			<DataMember()> _
			Public Overridable Property [min_year_] As Int16?
				Get
					Return _min_year_ 
				End Get
				Set (value As Int16?)
					Dim haschanged As Boolean=False
					If IsNothing(value) Then
						If Not IsNothing(_min_year_) Then
							haschanged=true
						End If
					ElseIf Not value.Equals(_min_year_) Then
						haschanged=True
					End If
                    If haschanged Then
                        _min_year_ = value
                        PropertyHasChanged("min_year_")
                    End If
				End Set
			End Property
			Private _min_year_ As Int16?

			<DataMember()> _
			Public Overridable Property [max_month_] As Int16?
				Get
					Return _max_month_ 
				End Get
				Set (value As Int16?)
					Dim haschanged As Boolean=False
					If IsNothing(value) Then
						If Not IsNothing(_max_month_) Then
							haschanged=true
						End If
					ElseIf Not value.Equals(_max_month_) Then
						haschanged=True
					End If
                    If haschanged Then
                        _max_month_ = value
                        PropertyHasChanged("max_month_")
                    End If
				End Set
			End Property
			Private _max_month_ As Int16?

			<DataMember()> _
			Public Overridable Property [max_year_] As Int16?
				Get
					Return _max_year_ 
				End Get
				Set (value As Int16?)
					Dim haschanged As Boolean=False
					If IsNothing(value) Then
						If Not IsNothing(_max_year_) Then
							haschanged=true
						End If
					ElseIf Not value.Equals(_max_year_) Then
						haschanged=True
					End If
                    If haschanged Then
                        _max_year_ = value
                        PropertyHasChanged("max_year_")
                    End If
				End Set
			End Property
			Private _max_year_ As Int16?
#End Region

    ''' <summary>
    ''' Five entries, matching the capacity passed to the constructor and the keys used in
    ''' _FromDictionary and _ToDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim output As Dictionary(Of String, Type)
        output = New Dictionary(Of String, Type)(5)
        output("auditno") = GetType(Integer?)
        output("min_month_") = GetType(Int16?)
        output("min_year_") = GetType(Int16?)
        output("max_month_") = GetType(Int16?)
        output("max_year_") = GetType(Int16?)
        Return output
    End Function

    ''' <summary>
    ''' Same rules as the other rows: absent keys are skipped and DBNull becomes Nothing.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        Dim o As Object = Nothing
        If dict.TryGetValue("auditno", o) Then
            If o Is DBNull.Value Then
                _auditno = Nothing
            Else
                _auditno = CType(o, Integer?)
            End If
        End If
        If dict.TryGetValue("min_month_", o) Then
            If o Is DBNull.Value Then _min_month_ = Nothing Else _min_month_ = CType(o, Int16?)
        End If
        If dict.TryGetValue("min_year_", o) Then
            If o Is DBNull.Value Then _min_year_ = Nothing Else _min_year_ = CType(o, Int16?)
        End If
        If dict.TryGetValue("max_month_", o) Then
            If o Is DBNull.Value Then _max_month_ = Nothing Else _max_month_ = CType(o, Int16?)
        End If
        If dict.TryGetValue("max_year_", o) Then
            If o Is DBNull.Value Then _max_year_ = Nothing Else _max_year_ = CType(o, Int16?)
        End If
    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim output As Dictionary(Of String, Object)
        output = New Dictionary(Of String, Object)(5)
        output("auditno") = _auditno
        output("min_month_") = _min_month_
        output("min_year_") = _min_year_
        output("max_month_") = _max_month_
        output("max_year_") = _max_year_

        Return output
    End Function

    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))

        Dim idx As Integer = 0

        If colidx.TryGetValue("auditno", idx) Then
            If reader.IsDBNull(idx) Then
                _auditno = Nothing
            Else
                ' auditno is read as Int32, so the column must come back as a 32-bit integer.
                _auditno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("min_month_", idx) Then
            ' The month and year columns are read untyped with GetValue and converted with CType,
            ' rather than demanding an exact Int16 column type from the reader.
            If reader.IsDBNull(idx) Then _min_month_ = Nothing Else _min_month_ = CType(reader.GetValue(idx), Int16?)
        End If

        If colidx.TryGetValue("min_year_", idx) Then
            If reader.IsDBNull(idx) Then _min_year_ = Nothing Else _min_year_ = CType(reader.GetValue(idx), Int16?)
        End If

        If colidx.TryGetValue("max_month_", idx) Then
            If reader.IsDBNull(idx) Then _max_month_ = Nothing Else _max_month_ = CType(reader.GetValue(idx), Int16?)
        End If

        If colidx.TryGetValue("max_year_", idx) Then
            If reader.IsDBNull(idx) Then _max_year_ = Nothing Else _max_year_ = CType(reader.GetValue(idx), Int16?)
        End If

    End Sub

#Region "Shared Methods"


#End Region

#Region "Standard Methods"

	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __SQL_Select_All As String
		Get
			Dim x As XElement
			' Month and year minimums and maximums are taken separately per auditno. Rows in month
			' 3 of year y and month 3 of year y+1 share a month, so only the year test flags them.
			' Rows in months 1 and 2 of one year fail the month test. Aggregates skip null gldate
			' values, and if every gldate in a group is null, all four are null; "is distinct
			' from" then finds null equal to null, so the group is not reported.
			x = <sql><![CDATA[select 
auditno,
min(extract(month from gldate)) as min_month_,
min(extract(year from gldate)) as min_year_,
max(extract(month from gldate)) as max_month_,
max(extract(year from gldate)) as max_year_
from GLDETAIL
group by auditno
having 
min(extract(month from gldate)) is distinct from max(extract(month from gldate))
or
min(extract(year from gldate)) is distinct from max(extract(year from gldate))]]></sql>
			Return x.Value
		End Get
	End Property
	<System.Runtime.Serialization.IgnoreDataMember>	
	Public Overrides ReadOnly Property __SQL_Count_All As String
		Get
			Dim x As XElement
            ' Must repeat the select in __SQL_Select_All exactly, or the count will not match the
            ' rows returned.
            x = <sql><![CDATA[SELECT count(*) FROM (select 
auditno,
min(extract(month from gldate)) as min_month_,
min(extract(year from gldate)) as min_year_,
max(extract(month from gldate)) as max_month_,
max(extract(year from gldate)) as max_year_
from GLDETAIL
group by auditno
having 
min(extract(month from gldate)) is distinct from max(extract(month from gldate))
or
min(extract(year from gldate)) is distinct from max(extract(year from gldate)))]]></sql>
            Return x.Value
		End Get
	End Property
#End Region

End Class

''' <summary>
''' Query to find GLDETAIL rows where the transaction is out of balance (sum of debits differs from sum of credits)
''' </summary>
Public Class health_gl_auditno_outofbalance_qry
    Inherits MelreDorQuery(Of health_gl_auditno_outofbalance)

    ''' <summary>
    ''' Same construction as the month query: base constructor first, then fast mode.
    ''' </summary>
    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Runs the out-of-balance query on ddx and returns the resulting list.
    ''' </summary>
    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of health_gl_auditno_outofbalance)
        Dim qry As New health_gl_auditno_outofbalance_qry(ddx)
        qry.Run()
        Return qry.List
    End Function

End Class

''' <summary>
''' One row per auditno whose summed debits differ from its summed credits, with the totals, row
''' count, difference and some per-group maximums.
''' </summary>
Public Class health_gl_auditno_outofbalance
	Inherits DDBaseGeneric(Of health_gl_auditno_outofbalance)


	Public Sub New()

	End Sub

	<System.Runtime.Serialization.IgnoreDataMember>
	Public ReadOnly Property __qhash As String
		Get
			Return "68338760d979eed8231a5ce77d487739e4194f6a"
		End Get
	End Property
	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __table As String
		Get
			Return Nothing
		End Get
	End Property
	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides Property __primarykey As Object
		Get
			Return Nothing
		End Get
		Set(Value As Object)
		End Set
	End Property
	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __pkcolname As String
		Get
			Return ""
		End Get
	End Property

#Region "Properties"

			''' <summary>
			''' Decimal is not nullable, so a plain &lt;&gt; comparison is enough to detect a change
			''' here.
			''' </summary>
			<DataMember()> _
			Public Overridable Property debits As Decimal
				Get
					Return _debits 
				End Get
				Set (value As Decimal)
					Dim haschanged As Boolean=False
					If _debits<>value Then
						haschanged=True
					End If
                    If haschanged Then
                        _debits = value
                        PropertyHasChanged("debits")
                    End If
				End Set
			End Property
			Private _debits As Decimal

			<DataMember()> _
			Public Overridable Property credits As Decimal
				Get
					Return _credits 
				End Get
				Set (value As Decimal)
					Dim haschanged As Boolean=False
					If _credits<>value Then
						haschanged=True
					End If
                    If haschanged Then
                        _credits = value
                        PropertyHasChanged("credits")
                    End If
				End Set
			End Property
			Private _credits As Decimal

			<DataMember()> _
			Public Overridable Property auditno As Integer?
				Get
					Return _auditno 
				End Get
				Set (value As Integer?)
					Dim haschanged As Boolean=False
					If IsNothing(value) Then
						If Not IsNothing(_auditno) Then
							haschanged=true
						End If
					ElseIf Not value.Equals(_auditno) Then
						haschanged=True
					End If
                    If haschanged Then
                        _auditno = value
                        PropertyHasChanged("auditno")
                    End If
				End Set
			End Property
			Private _auditno As Integer?

			''' <summary>
			''' Number of GLDETAIL rows in the auditno group, taken from Count(*).
			''' </summary>
			<DataMember()> _
			Public Overridable Property rc As Integer?
				Get
					Return _rc 
				End Get
				Set (value As Integer?)
					Dim haschanged As Boolean=False
					If IsNothing(value) Then
						If Not IsNothing(_rc) Then
							haschanged=true
						End If
					ElseIf Not value.Equals(_rc) Then
						haschanged=True
					End If
                    If haschanged Then
                        _rc = value
                        PropertyHasChanged("rc")
                    End If
				End Set
			End Property
			Private _rc As Integer?

			''' <summary>
			''' Debits minus credits; absdiff holds the same amount without its sign.
			''' </summary>
			<DataMember()> _
			Public Overridable Property diff As Decimal
				Get
					Return _diff 
				End Get
				Set (value As Decimal)
					Dim haschanged As Boolean=False
					If _diff<>value Then
						haschanged=True
					End If
                    If haschanged Then
                        _diff = value
                        PropertyHasChanged("diff")
                    End If
				End Set
			End Property
			Private _diff As Decimal

			<DataMember()> _
			Public Overridable Property absdiff As Decimal
				Get
					Return _absdiff 
				End Get
				Set (value As Decimal)
					Dim haschanged As Boolean=False
					If _absdiff<>value Then
						haschanged=True
					End If
                    If haschanged Then
                        _absdiff = value
                        PropertyHasChanged("absdiff")
                    End If
				End Set
			End Property
			Private _absdiff As Decimal

			''' <summary>
			''' Highest module value in the group, not necessarily from the same row as gldate or
			''' docrefno.
			''' </summary>
			<DataMember()> _
			Public Overridable Property module_ As String
				Get
					Return _module_ 
				End Get
				Set (value As String)
					Dim haschanged As Boolean=False
					If IsNothing(value) Then
						If Not IsNothing(_module_) Then
							haschanged=true
						End If
					ElseIf Not value.Equals(_module_) Then
						haschanged=True
					End If
                    If haschanged Then
                        _module_ = value
                        PropertyHasChanged("module_")
                    End If
				End Set
			End Property
			Private _module_ As String

			<DataMember()> _
			Public Overridable Property gldate As Date?
				Get
					Return _gldate 
				End Get
				Set (value As Date?)
					Dim haschanged As Boolean=False
					If IsNothing(value) Then
						If Not IsNothing(_gldate) Then
							haschanged=true
						End If
					ElseIf Not value.Equals(_gldate) Then
						haschanged=True
					End If
                    If haschanged Then
                        _gldate = value
                        PropertyHasChanged("gldate")
                    End If
				End Set
			End Property
			Private _gldate As Date?

			<DataMember()> _
			Public Overridable Property docrefno As Integer?
				Get
					Return _docrefno 
				End Get
				Set (value As Integer?)
					Dim haschanged As Boolean=False
					If IsNothing(value) Then
						If Not IsNothing(_docrefno) Then
							haschanged=true
						End If
					ElseIf Not value.Equals(_docrefno) Then
						haschanged=True
					End If
                    If haschanged Then
                        _docrefno = value
                        PropertyHasChanged("docrefno")
                    End If
				End Set
			End Property
			Private _docrefno As Integer?
#End Region

    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim output As Dictionary(Of String, Type)
        output = New Dictionary(Of String, Type)(9)
        output("debits") = GetType(Decimal)
        output("credits") = GetType(Decimal)
        output("auditno") = GetType(Integer?)
        output("rc") = GetType(Integer?)
        output("diff") = GetType(Decimal)
        output("absdiff") = GetType(Decimal)
        output("module_") = GetType(String)
        output("gldate") = GetType(Date?)
        output("docrefno") = GetType(Integer?)
        Return output
    End Function

    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        Dim o As Object = Nothing
        If dict.TryGetValue("debits", o) Then
            ' For a Decimal, Nothing means 0, so a DBNull sum loads as 0 and cannot be told apart
            ' from a real zero; the reader method below behaves the same way.
            If o Is DBNull.Value Then _debits = Nothing Else _debits = CType(o, Decimal)
        End If
        If dict.TryGetValue("credits", o) Then
            If o Is DBNull.Value Then _credits = Nothing Else _credits = CType(o, Decimal)
        End If
        If dict.TryGetValue("auditno", o) Then
            If o Is DBNull.Value Then _auditno = Nothing Else _auditno = CType(o, Integer?)
        End If
        If dict.TryGetValue("rc", o) Then
            If o Is DBNull.Value Then _rc = Nothing Else _rc = CType(o, Integer?)
        End If
        If dict.TryGetValue("diff", o) Then
            If o Is DBNull.Value Then _diff = Nothing Else _diff = CType(o, Decimal)
        End If
        If dict.TryGetValue("absdiff", o) Then
            If o Is DBNull.Value Then _absdiff = Nothing Else _absdiff = CType(o, Decimal)
        End If
        If dict.TryGetValue("module_", o) Then
            If o Is DBNull.Value Then _module_ = Nothing Else _module_ = CType(o, String)
        End If
        If dict.TryGetValue("gldate", o) Then
            If o Is DBNull.Value Then _gldate = Nothing Else _gldate = CType(o, Date?)
        End If
        If dict.TryGetValue("docrefno", o) Then
            If o Is DBNull.Value Then _docrefno = Nothing Else _docrefno = CType(o, Integer?)
        End If
    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim output As Dictionary(Of String, Object)
        output = New Dictionary(Of String, Object)(9)
        output("debits") = _debits
        output("credits") = _credits
        output("auditno") = _auditno
        output("rc") = _rc
        output("diff") = _diff
        output("absdiff") = _absdiff
        output("module_") = _module_
        output("gldate") = _gldate
        output("docrefno") = _docrefno

        Return output
    End Function

    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))

        Dim idx As Integer = 0

        If colidx.TryGetValue("debits", idx) Then
            If reader.IsDBNull(idx) Then
                _debits = Nothing
            Else
                _debits = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("credits", idx) Then
            If reader.IsDBNull(idx) Then
                _credits = Nothing
            Else
                _credits = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("auditno", idx) Then
            If reader.IsDBNull(idx) Then
                _auditno = Nothing
            Else
                _auditno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("rc", idx) Then
            If reader.IsDBNull(idx) Then
                _rc = Nothing
            Else
                _rc = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("diff", idx) Then
            If reader.IsDBNull(idx) Then
                _diff = Nothing
            Else
                _diff = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("absdiff", idx) Then
            If reader.IsDBNull(idx) Then
                _absdiff = Nothing
            Else
                _absdiff = reader.GetDecimal(idx)
            End If
        End If

        If colidx.TryGetValue("module_", idx) Then
            If reader.IsDBNull(idx) Then
                _module_ = Nothing
            Else
                _module_ = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("gldate", idx) Then
            If reader.IsDBNull(idx) Then
                _gldate = Nothing
            Else
                ' GetDateTime needs the column to be a date or timestamp type.
                _gldate = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("docrefno", idx) Then
            If reader.IsDBNull(idx) Then
                _docrefno = Nothing
            Else
                _docrefno = reader.GetInt32(idx)
            End If
        End If

    End Sub

#Region "Shared Methods"


#End Region

#Region "Standard Methods"

	<System.Runtime.Serialization.IgnoreDataMember>
	Public Overrides ReadOnly Property __SQL_Select_All As String
		Get
			Dim x As XElement
			' Example: auditno 7 has rows debit 100, credit 0 and debit 0, credit 90, giving
			' debits 100, credits 90, diff 10, absdiff 10 and rc 2, so it is reported. With a
			' credit of 100 instead, the sums match and HAVING drops the group. If either sum is
			' null, <> yields unknown and the group is left out as well. module_, gldate and
			' docrefno are separate maximums over the group, so they can come from different rows.
			x = <sql><![CDATA[SELECT
  Sum(GLDETAIL.DEBIT) AS debits,
  Sum(GLDETAIL.CREDIT) AS credits,
  GLDETAIL.AUDITNO as AUDITNO,
  Count(*) as RC,
  Sum(GLDETAIL.DEBIT)-Sum(GLDETAIL.CREDIT) as diff,
  abs(Sum(GLDETAIL.DEBIT)-Sum(GLDETAIL.CREDIT)) as absdiff,
  max(GLDETAIL.module) as module_,
  max(GLDATE) as gldate,
  max(DOCREFNO) as DOCREFNO  
FROM
  GLDETAIL
GROUP BY
  GLDETAIL.AUDITNO
HAVING
  Sum(GLDETAIL.DEBIT) <> Sum(GLDETAIL.CREDIT)     ]]></sql>
			Return x.Value
		End Get
	End Property
	<System.Runtime.Serialization.IgnoreDataMember>	
	Public Overrides ReadOnly Property __SQL_Count_All As String
		Get
			Dim x As XElement
            ' Wraps the select above as a derived table; any change to one must be copied to the
            ' other.
            x = <sql><![CDATA[SELECT count(*) FROM (SELECT
  Sum(GLDETAIL.DEBIT) AS debits,
  Sum(GLDETAIL.CREDIT) AS credits,
  GLDETAIL.AUDITNO as AUDITNO,
  Count(*) as RC,
  Sum(GLDETAIL.DEBIT)-Sum(GLDETAIL.CREDIT) as diff,
  abs(Sum(GLDETAIL.DEBIT)-Sum(GLDETAIL.CREDIT)) as absdiff,
  max(GLDETAIL.module) as module_,
  max(GLDATE) as gldate,
  max(DOCREFNO) as DOCREFNO  
FROM
  GLDETAIL
GROUP BY
  GLDETAIL.AUDITNO
HAVING
  Sum(GLDETAIL.DEBIT) <> Sum(GLDETAIL.CREDIT)     )]]></sql>
            Return x.Value
		End Get
	End Property
#End Region

End Class

''' <summary>
''' Query over rows of type health_gl_st_detail_perday_diff, bound to a single date parameter; it
''' offers no shared All helper.
''' </summary>
Public Class health_gl_st_detail_perday_diff_qry
    Inherits MelreDorQuery(Of health_gl_st_detail_perday_diff)

    Public Sub New(ByVal ddx As MelreDorContext, ByVal datum As Date?)
        MyBase.New(ddx)
        _readonly_fast_mode = True
        ' Clearing first leaves "datum" as the only parameter, whatever the base constructor put
        ' in the collection; a datum of Nothing is stored as given.
        _query_parameters.Clear()
        _query_parameters.Add("datum", datum)
    End Sub

End Class

End Namespace
