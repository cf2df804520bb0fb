' Loads barcode lookup rows by joining ST_MULTIPLE_BARCODE to STMASTER on STOCKNO. Each row pairs
' a barcode and its note with the stock item's number, code and first description.
' stock_mplu_lookup_qry is the query class over the row type stock_mplu_lookup, and its shared All
' builds a query on a given context, runs it and returns the resulting list. The row type supplies
' its own SQL text, fills its five fields from a data reader or a dictionary, and exports them to
' a dictionary under the same five keys. It reports no table, primary key or key column name.
Imports melredor.Attributes
Imports Newtonsoft.Json

Namespace Queries
Public Class stock_mplu_lookup_qry
    Inherits MelreDorQuery(Of stock_mplu_lookup)
    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.new(ddx)
        ' Set in the constructor, so every instance, including the one All creates, is in this
        ' mode before Run is ever called.
        _readonly_fast_mode = True
    End Sub
    ''' <summary>
    ''' Creates the query, calls Run, then returns List, so the caller gets the list only after Run
    ''' has finished on the given context.
    ''' </summary>
    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of stock_mplu_lookup)
        Dim qry = New stock_mplu_lookup_qry(ddx)
        qry.Run()

        Return qry.List
    End Function


End Class

''' <summary>
''' One row of the barcode lookup: each public property wraps one private field and adds change
''' detection.
''' </summary>
Public Class stock_mplu_lookup
    Inherits DDBaseGeneric(Of stock_mplu_lookup)

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public ReadOnly Property __qhash() As System.String
        Get
            Return "c07fb4b7b84b71e7b1e812328d9f97d2db8fb4ed"
        End Get
    End Property

    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of System.String, Object)
        ' Uses the same five keys that _FromDictionary reads, so a dictionary produced here can be
        ' fed back into _FromDictionary to restore the same values, with empty fields coming back
        ' as Nothing.
        Dim dict = New System.Collections.Generic.Dictionary(Of System.String, Object)(5)
        dict("barcode") = _barcode
        dict("description1") = _description1
        dict("stockno") = _stockno
        dict("stcode") = _stcode
        dict("note") = _note
        Return dict
    End Function

    ''' <summary>
    ''' Reads the current reader row by column name through colidx. A name missing from colidx
    ''' leaves that field as it was, and a database NULL becomes Nothing. Fields are written
    ''' directly, so loading raises no PropertyHasChanged.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of System.String, Int32))
        Dim i As Integer = 0
        If colidx.TryGetValue("barcode", i) Then
            If reader.IsDBNull(i) Then
                _barcode = Nothing
            Else
                _barcode = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("description1", i) Then
            If reader.IsDBNull(i) Then
                _description1 = Nothing
            Else
                _description1 = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("stockno", i) Then
            If reader.IsDBNull(i) Then
                _stockno = Nothing
            Else
                ' GetInt32 requires STOCKNO to come back as a 32-bit integer column. The value is
                ' stored in the nullable field.
                _stockno = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("stcode", i) Then
            If reader.IsDBNull(i) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(i)
            End If
        End If
        If colidx.TryGetValue("note", i) Then
            If reader.IsDBNull(i) Then
                _note = Nothing
            Else
                _note = reader.GetString(i)
            End If
        End If
    End Sub

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As System.String
        Get
            ' The row comes from a join rather than a single table, so the table name is Nothing.
            Return Nothing
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
        Get
            ' There is no primary key: the getter always returns Nothing and the setter discards
            ' what it is given.
            Return CType(Nothing, Object)
        End Get
        Set(value As Object)

        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property

    Private _barcode As System.String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property barcode() As System.String
        Get
            Return _barcode
        End Get
        Set(ByVal value As System.String)
            ' Assigns and raises PropertyHasChanged only on a real change. For example, "A" over
            ' "A" or Nothing over Nothing does nothing, while "a" over "A" counts because
            ' String.Equals is case-sensitive. The other string properties follow the same
            ' pattern.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _barcode IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_barcode) Then
                changed = True
            End If
            If changed Then
                _barcode = value
                PropertyHasChanged("barcode")
            End If
        End Set
    End Property


    Private _description1 As System.String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property description1() As System.String
        Get
            Return _description1
        End Get
        Set(ByVal value As System.String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _description1 IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_description1) Then
                changed = True
            End If
            If changed Then
                _description1 = value
                PropertyHasChanged("description1")
            End If
        End Set
    End Property

    Private _stockno As System.Nullable(Of System.Int32)
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property stockno() As System.Nullable(Of System.Int32)
        Get
            Return _stockno
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            ' Same rule for the nullable number. With _stockno empty, assigning 5 makes
            ' value.Equals(_stockno) false and raises the change; 5 over 5 does not; Nothing over
            ' 5 does.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _stockno.HasValue Then changed = True
            ElseIf Not value.Equals(_stockno) Then
                changed = True
            End If
            If changed Then
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property

    Private _stcode As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property stcode() As String
        Get
            Return _stcode
        End Get
        Set(ByVal value As System.String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _stcode IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_stcode) Then
                changed = True
            End If
            If changed Then
                _stcode = value
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property

    Private _note As System.String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property note() As System.String
        Get
            Return _note
        End Get
        Set(ByVal value As System.String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _note IsNot Nothing Then changed = True
            ElseIf Not value.Equals(_note) Then
                changed = True
            End If
            If changed Then
                _note = value
                PropertyHasChanged("note")
            End If
        End Set
    End Property

    Private Shared Function _Fields() As System.Collections.Generic.Dictionary(Of String, System.Type)
        ' Declares the .NET type behind each of the five keys, matching what the loaders store.
        ' stockno is nullable so a NULL STOCKNO can be held.
        Dim f = New System.Collections.Generic.Dictionary(Of String, System.Type)(5)
        f("barcode") = GetType(System.String)
        f("description1") = GetType(System.String)
        f("stockno") = GetType(System.Nullable(Of System.Int32))
        f("stcode") = GetType(System.String)
        f("note") = GetType(System.String)
        Return f
    End Function

    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        ' Copies values by key: a missing key leaves its field unchanged and DBNull.Value becomes
        ' Nothing. Like _FromSQLReader, this writes the fields directly, so no change notification
        ' is raised.
        Dim o As Object = Nothing
        If dict.TryGetValue("barcode", o) Then
            If o Is DBNull.Value Then
                _barcode = Nothing
            Else
                _barcode = CType(o, System.String)
            End If
        End If
        If dict.TryGetValue("description1", o) Then
            If o Is DBNull.Value Then
                _description1 = Nothing
            Else
                _description1 = CType(o, System.String)
            End If
        End If
        If dict.TryGetValue("stockno", o) Then
            If o Is DBNull.Value Then
                _stockno = Nothing
            Else
                _stockno = CType(o, Global.System.Nullable(Of Global.System.Int32))
            End If
        End If
        If dict.TryGetValue("stcode", o) Then
            If o Is DBNull.Value Then
                _stcode = Nothing
            Else
                _stcode = CType(o, System.String)
            End If
        End If
        If dict.TryGetValue("note", o) Then
            If o Is DBNull.Value Then
                _note = Nothing
            Else
                _note = CType(o, System.String)
            End If
        End If
    End Sub

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' Because this is an inner join, a barcode whose STOCKNO has no STMASTER row is left
            ' out. A stock item with several barcodes yields one row per barcode.
            Return <sql><![CDATA[SELECT        ST_MULTIPLE_BARCODE.BARCODE, STMASTER.DESCRIPTION1, STMASTER.STOCKNO, STMASTER.STCODE,ST_MULTIPLE_BARCODE.note
FROM            ST_MULTIPLE_BARCODE INNER JOIN
                         STMASTER ON ST_MULTIPLE_BARCODE.STOCKNO = STMASTER.STOCKNO]]></sql>.Value
        End Get
    End Property
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' Counts the rows of the same join by wrapping the select text as a subquery, so any
            ' edit to __SQL_Select_All must be repeated here.
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT        ST_MULTIPLE_BARCODE.BARCODE, STMASTER.DESCRIPTION1, STMASTER.STOCKNO, STMASTER.STCODE,ST_MULTIPLE_BARCODE.note
FROM            ST_MULTIPLE_BARCODE INNER JOIN
                         STMASTER ON ST_MULTIPLE_BARCODE.STOCKNO = STMASTER.STOCKNO)]]></sql>.Value
        End Get
    End Property

End Class
End Namespace
