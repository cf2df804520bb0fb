' Loads every DBMASTER customer with its code, name fields, aktief flag, TEL and BRANCHNO, plus
' one non-null cellno from DBCONTACTDETAIL where one exists. customer_combo_lookup_qry.All builds
' the query on a context, calls Run and returns its List of customer_combo_lookup rows. Each row
' carries ten values. _FromSQLReader fills them from a data reader and _FromDictionary from a
' dictionary, and _ToDictionary writes them out, all with the same lower-case keys.
' __SQL_Count_All wraps the select text unchanged to count its rows. Setters raise
' PropertyHasChanged only on a real change, while the load paths write fields directly and raise
' nothing.
Imports System.Text
Imports melredor.Extensions
Imports FirebirdSql.Data.FirebirdClient
Imports ServiceStack.Text


Namespace Queries

''' <summary>
''' Query over customer_combo_lookup rows, set up in the same way as the allocation query: a
''' constructor plus an All shortcut.
''' </summary>
Public Class customer_combo_lookup_qry : Inherits MelreDorQuery(Of customer_combo_lookup)
     Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        ' Assigned in the constructor, so it holds before Run can be called on the instance.
        _readonly_fast_mode = True 
    End Sub

    ''' <summary>
    ''' Convenience entry point that creates a query on ddx, runs it and returns List. Each call
    ''' builds and runs its own query object, so results are never shared between calls.
    ''' </summary>
    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of customer_combo_lookup)
        Dim qry As New customer_combo_lookup_qry(ddx)
        qry.Run()
        Return qry.List        
    End Function    

End Class

''' <summary>
''' One row per DBMASTER customer as produced by the left join below. The row has no table or key of
''' its own, so the table and key members return fixed empty values.
''' </summary>
Public Class customer_combo_lookup : Inherits DDBaseGeneric(Of customer_combo_lookup)
    
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public ReadOnly Property __qhash() As String
        Get
            Return "ca1b24974c9ab2ee2f4c795b065ab48d74b89f37"
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' The getter always returns Nothing and the setter ignores its value, so assigning a key has
    ''' no effect on the row.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property [__primarykey]() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)
            
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property


    ''' <summary>
    ''' Nullable customer number. The setter treats Nothing and a value as different, so replacing
    ''' 12 with Nothing raises PropertyHasChanged("custno"), while Nothing over Nothing raises
    ''' nothing.
    ''' </summary>
    Private _custno As Int32?
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property custno() As Int32?
        Get
            Return _custno
        End Get
        Set(ByVal Value As Int32?)
            Dim [__changed__] As Boolean = False
            If Not Value.HasValue Then
                If _custno.HasValue Then
                    [__changed__] = True
                End If
            ElseIf Not Value.Equals(_custno) Then
                [__changed__] = True
            End If

            If [__changed__] Then
                _custno = Value
                PropertyHasChanged("custno")
            End If
        End Set
    End Property
    

    Private _dbcode As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property dbcode() As String
        Get
            Return _dbcode
        End Get
        Set(ByVal Value As String)
            Dim [__changed__] As Boolean = False
            If Value Is Nothing Then
                If _dbcode IsNot Nothing Then
                    [__changed__] = True
                End If
            ElseIf Not Value.Equals(_dbcode) Then
                [__changed__] = True
            End If

            If [__changed__] Then
                _dbcode = Value
                PropertyHasChanged("dbcode")
            End If
        End Set
    End Property
    

    Private _name As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property name() As String
        Get
            Return _name
        End Get
        Set(ByVal Value As String)
            Dim [__changed__] As Boolean = False
            If Value Is Nothing Then
                If _name IsNot Nothing Then
                    [__changed__] = True
                End If
            ElseIf Not Value.Equals(_name) Then
                [__changed__] = True
            End If

            If [__changed__] Then
                _name = Value
                PropertyHasChanged("name")
            End If
        End Set
    End Property
    

    Private _initial As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property initial() As String
        Get
            Return _initial
        End Get
        Set(ByVal Value As String)
            Dim [__changed__] As Boolean = False
            If Value Is Nothing Then
                If _initial IsNot Nothing Then
                    [__changed__] = True
                End If
            ElseIf Not Value.Equals(_initial) Then
                [__changed__] = True
            End If

            If [__changed__] Then
                _initial = Value
                PropertyHasChanged("initial")
            End If
        End Set
    End Property
    

    Private _firstname As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property firstname() As String
        Get
            Return _firstname
        End Get
        Set(ByVal Value As String)
            Dim [__changed__] As Boolean = False
            If Value Is Nothing Then
                If _firstname IsNot Nothing Then
                    [__changed__] = True
                End If
            ElseIf Not Value.Equals(_firstname) Then
                [__changed__] = True
            End If

            If [__changed__] Then
                _firstname = Value
                PropertyHasChanged("firstname")
            End If
        End Set
    End Property
    

    Private _nameregistered As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property nameregistered() As String
        Get
            Return _nameregistered
        End Get
        Set(ByVal Value As String)
            Dim [__changed__] As Boolean = False
            If Value Is Nothing Then
                If _nameregistered IsNot Nothing Then
                    [__changed__] = True
                End If
            ElseIf Not Value.Equals(_nameregistered) Then
                [__changed__] = True
            End If

            If [__changed__] Then
                _nameregistered = Value
                PropertyHasChanged("nameregistered")
            End If
        End Set
    End Property
    

    ''' <summary>
    ''' aktief is a plain Boolean, so a null column cannot be held; both load paths turn DBNull into
    ''' False.
    ''' </summary>
    Private _aktief As Boolean
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property aktief() As Boolean
        Get
            Return _aktief
        End Get
        Set(ByVal Value As Boolean)
            Dim [__changed__] As Boolean = False
            ' Setting True over False raises PropertyHasChanged("aktief"); setting False over
            ' False raises nothing.
            If _aktief <> Value Then 
                [__changed__] = True
            End If

            If [__changed__] Then
                _aktief = Value
                PropertyHasChanged("aktief")
            End If
        End Set
    End Property
    

    Private _tel As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property tel() As String
        Get
            Return _tel
        End Get
        Set(ByVal Value As String)
            Dim [__changed__] As Boolean = False
            If Value Is Nothing Then
                If _tel IsNot Nothing Then
                    [__changed__] = True
                End If
            ElseIf Not Value.Equals(_tel) Then
                [__changed__] = True
            End If

            If [__changed__] Then
                _tel = Value
                PropertyHasChanged("tel")
            End If
        End Set
    End Property
    

    ''' <summary>
    ''' Nullable like custno, so a customer without a BRANCHNO keeps Nothing rather than 0.
    ''' </summary>
    Private _branchno As Int32?
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property branchno() As Int32?
        Get
            Return _branchno
        End Get
        Set(ByVal Value As Int32?)
            Dim [__changed__] As Boolean = False
            If Not Value.HasValue Then
                If _branchno.HasValue Then
                    [__changed__] = True
                End If
            ElseIf Not Value.Equals(_branchno) Then
                [__changed__] = True
            End If

            If [__changed__] Then
                _branchno = Value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property
    

    ''' <summary>
    ''' Taken from the left-joined DBCONTACTDETAIL row. It is Nothing when the customer has no
    ''' contact with a non-null CELLNO.
    ''' </summary>
    Private _cellno As String
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property cellno() As String
        Get
            Return _cellno
        End Get
        Set(ByVal Value As String)
            Dim [__changed__] As Boolean = False
            If Value Is Nothing Then
                If _cellno IsNot Nothing Then
                    [__changed__] = True
                End If
            ElseIf Not Value.Equals(_cellno) Then
                [__changed__] = True
            End If

            If [__changed__] Then
                _cellno = Value
                PropertyHasChanged("cellno")
            End If
        End Set
    End Property
    


    ''' <summary>
    ''' Ten column keys with their property types. The aktief entry is Boolean, not a nullable,
    ''' matching its property.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As New Dictionary(Of String, Type)(10)
         d("custno") = GetType(Int32?)
         d("dbcode") = GetType(String)
         d("name") = GetType(String)
         d("initial") = GetType(String)
         d("firstname") = GetType(String)
         d("nameregistered") = GetType(String)
         d("aktief") = GetType(Boolean)
         d("tel") = GetType(String)
         d("branchno") = GetType(Int32?)
         d("cellno") = GetType(String)
        Return d
    End Function

    ''' <summary>
    ''' Copies only the keys found in dict into backing fields, so a partial dictionary updates part
    ''' of the row and leaves the rest untouched, with no change events. CType from Object performs
    ''' VB runtime conversion, so a boxed Short 7 or the string "7" both land in _custno as 7.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        Dim value As Object = Nothing
        
        If dict.TryGetValue("custno", value) Then
            If value Is DBNull.Value Then
                _custno = Nothing
            Else
               _custno = CType(value, System.Nullable(of Int32))
            End If
        End If
        
        
        If dict.TryGetValue("dbcode", value) Then
            If value Is DBNull.Value Then
                _dbcode = Nothing
            Else
                _dbcode = CType(value, System.String)
            End If
        End If
        
        
        If dict.TryGetValue("name", value) Then
            If value Is DBNull.Value Then
                _name = Nothing
            Else
                _name = CType(value, System.String)
            End If
        End If
        
        
        If dict.TryGetValue("initial", value) Then
            If value Is DBNull.Value Then
                _initial = Nothing
            Else
                _initial = CType(value, System.String)
            End If
        End If
        
        
        If dict.TryGetValue("firstname", value) Then
            If value Is DBNull.Value Then
                _firstname = Nothing
            Else
                _firstname = CType(value, System.String)
            End If
        End If
        
        
        If dict.TryGetValue("nameregistered", value) Then
            If value Is DBNull.Value Then
                _nameregistered = Nothing
            Else
                _nameregistered = CType(value, System.String)
            End If
        End If
        
        
        If dict.TryGetValue("aktief", value) Then
            If value Is DBNull.Value Then
                ' An explicit False for a null flag, the same result the reader path gets by
                ' assigning Nothing to a Boolean.
                _aktief = False
            Else
                _aktief = CType(value, System.Boolean)
            End If
        End If
        
        
        If dict.TryGetValue("tel", value) Then
            If value Is DBNull.Value Then
                _tel = Nothing
            Else
                _tel = CType(value, System.String)
            End If
        End If
        
        If dict.TryGetValue("branchno", value) Then
            If value Is DBNull.Value Then
                _branchno = Nothing
            Else
               _branchno = CType(value, System.Nullable(of Int32))
            End If
        End If
        
        
        If dict.TryGetValue("cellno", value) Then
            If value Is DBNull.Value Then
                _cellno = Nothing
            Else
                _cellno = CType(value, System.String)
            End If
        End If
        
        
    End Sub

    ''' <summary>
    ''' Emits all ten fields under the keys _FromDictionary reads. Null strings and nullables are
    ''' stored as Nothing rather than DBNull, and _FromDictionary's CType turns them back into
    ''' Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(10)
        d("custno") = Me._custno
        d("dbcode") = Me._dbcode
        d("name") = Me._name
        d("initial") = Me._initial
        d("firstname") = Me._firstname
        d("nameregistered") = Me._nameregistered
        d("aktief") = Me._aktief
        d("tel") = Me._tel
        d("branchno") = Me._branchno
        d("cellno") = Me._cellno
        Return d
    End Function

    ''' <summary>
    ''' Fills fields from the reader's current row, with colidx giving the ordinal for each key;
    ''' keys it lacks leave their fields unchanged. IsDBNull is tested before every typed getter
    ''' because those getters cannot return a null.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx as Integer = 0

        If colidx.TryGetValue("custno", idx) Then
            If reader.IsDBNull(idx) Then
                _custno = Nothing
            Else
                _custno = reader.GetInt32(idx)
            End If
        End If
        
        If colidx.TryGetValue("dbcode", idx) Then
            If reader.IsDBNull(idx) Then
                _dbcode = Nothing
            Else
                _dbcode = reader.GetString(idx)
            End If
        End If
        
        If colidx.TryGetValue("name", idx) Then
            If reader.IsDBNull(idx) Then
                _name = Nothing
            Else
                _name = reader.GetString(idx)
            End If
        End If
        
        If colidx.TryGetValue("initial", idx) Then
            If reader.IsDBNull(idx) Then
                _initial = Nothing
            Else
                _initial = reader.GetString(idx)
            End If
        End If
        
        If colidx.TryGetValue("firstname", idx) Then
            If reader.IsDBNull(idx) Then
                _firstname = Nothing
            Else
                _firstname = reader.GetString(idx)
            End If
        End If
        
        If colidx.TryGetValue("nameregistered", idx) Then
            If reader.IsDBNull(idx) Then
                _nameregistered = Nothing
            Else
                _nameregistered = reader.GetString(idx)
            End If
        End If
        
        If colidx.TryGetValue("aktief", idx) Then
            If reader.IsDBNull(idx) Then
                ' Nothing assigned to a Boolean is False, matching the dictionary path.
                _aktief = Nothing
            Else
                _aktief = reader.GetBoolean(idx)
            End If
        End If
        
        If colidx.TryGetValue("tel", idx) Then
            If reader.IsDBNull(idx) Then
                _tel = Nothing
            Else
                _tel = reader.GetString(idx)
            End If
        End If
        
        If colidx.TryGetValue("branchno", idx) Then
            If reader.IsDBNull(idx) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(idx)
            End If
        End If
        
        If colidx.TryGetValue("cellno", idx) Then
            If reader.IsDBNull(idx) Then
                _cellno = Nothing
            Else
                _cellno = reader.GetString(idx)
            End If
        End If
        
    End Sub

    
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
           ' The left join matches on one contactno chosen by a correlated subselect: a
           ' DBCONTACTDETAIL row of the same custno with a non-null CELLNO, limited to one by ROWS
           ' 1. Example: a customer with contact A, whose CELLNO is null, and contact B, whose
           ' CELLNO is set, can only join to B; a customer with no such contact is still listed,
           ' with cellno null. CDATA keeps the text literal, and .Value returns it.
           Return <sql><![CDATA[SELECT
  DBMASTER.CUSTNO,
  DBCODE,
  DBMASTER.NAME,
  INITIAL,
  FIRSTNAME,
  NAMEREGISTERED,
  aktief,
  TEL,
  BRANCHNO,
  DBCONTACTDETAIL.cellno
FROM
  DBMASTER           
  left join DBCONTACTDETAIL on DBCONTACTDETAIL.contactno = (select contactno FROM DBCONTACTDETAIL WHERE DBCONTACTDETAIL.custno = DBMASTER.custno AND CELLNO is not null ROWS 1)]]></sql>.Value
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
   Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' The same select wrapped in a derived table, so the count matches the list row for
            ' row. Edits to either query text must be repeated in the other.
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  DBMASTER.CUSTNO,
  DBCODE,
  DBMASTER.NAME,
  INITIAL,
  FIRSTNAME,
  NAMEREGISTERED,
  aktief,
  TEL,
  BRANCHNO,
  DBCONTACTDETAIL.cellno
FROM
  DBMASTER           
  left join DBCONTACTDETAIL on DBCONTACTDETAIL.contactno = (select contactno FROM DBCONTACTDETAIL WHERE DBCONTACTDETAIL.custno = DBMASTER.custno AND CELLNO is not null ROWS 1))]]></sql>.Value
        End Get
    End Property

End Class

End Namespace
