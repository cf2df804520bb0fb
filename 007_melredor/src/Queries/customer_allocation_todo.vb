' Lists each customer whose summed credits minus allocations are not zero, with the customer's
' balance and a few DBMASTER fields. customer_allocation_todo_qry is the entry point: All builds
' it over a context, calls Run and returns its List of customer_allocation_todo rows. Each row
' holds six values. _FromSQLReader fills them from a data reader and _FromDictionary from a keyed
' dictionary, and _ToDictionary writes them out, all with the same lower-case keys.
' __SQL_Count_All wraps the text of __SQL_Select_All to count its rows. Setters raise
' PropertyHasChanged only on a real change, while the load paths write fields directly.
Imports System.Text
Imports melredor.Extensions
Imports FirebirdSql.Data.FirebirdClient
Imports ServiceStack.Text


Namespace Queries

''' <summary>
''' Query over customer_allocation_todo rows; it adds only a constructor and the All shortcut to
''' what MelreDorQuery provides.
''' </summary>
Public Class customer_allocation_todo_qry : Inherits MelreDorQuery(Of customer_allocation_todo)
     Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        ' Set in the constructor, so the flag is already in place before Run can be called on this
        ' instance.
        _readonly_fast_mode = True 
    End Sub

    ''' <summary>
    ''' Builds a new query on the given context, runs it and returns its list, so callers need not
    ''' keep Run and List in order themselves. Each call creates and runs its own query object.
    ''' </summary>
    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of customer_allocation_todo)
        Dim qry As New customer_allocation_todo_qry(ddx)
        qry.Run()
        Return qry.List        
    End Function    

End Class

''' <summary>
''' One grouped row per customer: the amount left to allocate, the balance, and number, name,
''' initial and CLERKNO_EMPNO from DBMASTER. The row comes from a join with aggregates, so the table
''' and key members below return fixed empty values.
''' </summary>
Public Class customer_allocation_todo : Inherits DDBaseGeneric(Of customer_allocation_todo)
    
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public ReadOnly Property __qhash() As String
        Get
            Return "3a15f7aba0f807049bcd1096489439992641557a"
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property


    ''' <summary>
    ''' Rows have no key: the getter always yields Nothing and the setter discards whatever it is
    ''' given.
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
    ''' Sum of CREDIT minus ALLOCATIONS over the customer's detail rows. For rows read through the
    ''' select it is never zero, because of the HAVING clause.
    ''' </summary>
    Private _toallocate As Decimal
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property toallocate() As Decimal
        Get
            Return _toallocate
        End Get
        Set(ByVal Value As Decimal)
            ' Notifies only on a real change. Setting 40 when the field already holds 40 raises
            ' nothing, while setting 40.5 raises PropertyHasChanged("toallocate") once.
            Dim [__changed__] As Boolean = False
            If _toallocate <> Value Then 
                [__changed__] = True
            End If

            If [__changed__] Then
                _toallocate = Value
                PropertyHasChanged("toallocate")
            End If
        End Set
    End Property
    

    ''' <summary>
    ''' Sum of DEBIT minus CREDIT over the customer's detail rows; for example, debits of 250 and
    ''' credits of 100 give 150.
    ''' </summary>
    Private _balance As Decimal
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property balance() As Decimal
        Get
            Return _balance
        End Get
        Set(ByVal Value As Decimal)
            Dim [__changed__] As Boolean = False
            If _balance <> Value Then 
                [__changed__] = True
            End If

            If [__changed__] Then
                _balance = Value
                PropertyHasChanged("balance")
            End If
        End Set
    End Property
    

    Private _custno As Int32?
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property custno() As Int32?
        Get
            Return _custno
        End Get
        Set(ByVal Value As Int32?)
            Dim [__changed__] As Boolean = False
            ' Null-aware change test. Nothing over Nothing is no change and Nothing over 5 is a
            ' change. Both 5 over Nothing and 7 over 5 fail Equals and so count as a change.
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
    

    Private _clerkno_empno As Int32?
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property clerkno_empno() As Int32?
        Get
            Return _clerkno_empno
        End Get
        Set(ByVal Value As Int32?)
            Dim [__changed__] As Boolean = False
            If Not Value.HasValue Then
                If _clerkno_empno.HasValue Then
                    [__changed__] = True
                End If
            ElseIf Not Value.Equals(_clerkno_empno) Then
                [__changed__] = True
            End If

            If [__changed__] Then
                _clerkno_empno = Value
                PropertyHasChanged("clerkno_empno")
            End If
        End Set
    End Property
    


    ''' <summary>
    ''' Column keys paired with each property's CLR type. These are the same strings the load and
    ''' save methods use, so renaming a column means changing every one of them.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As New Dictionary(Of String, Type)(6)
         d("toallocate") = GetType(Decimal)
         d("balance") = GetType(Decimal)
         d("custno") = GetType(Int32?)
         d("name") = GetType(String)
         d("initial") = GetType(String)
         d("clerkno_empno") = GetType(Int32?)
        Return d
    End Function

    ''' <summary>
    ''' Copies only the keys present in dict into the backing fields; a missing key leaves its field
    ''' as it was. No PropertyHasChanged is raised. CType from Object uses VB runtime conversion, so
    ''' a boxed Integer 5 or the string "5" both become 5D, while values that cannot convert throw
    ''' InvalidCastException.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        Dim value As Object = Nothing
        
        If dict.TryGetValue("toallocate", value) Then
            If value Is DBNull.Value Then
                ' Nothing assigned to a Decimal is 0, so a null amount arrives as 0 rather than as
                ' a missing value.
                _toallocate = Nothing
            Else
                _toallocate = CType(value, System.Decimal)
            End If
        End If
        
        
        If dict.TryGetValue("balance", value) Then
            If value Is DBNull.Value Then
                _balance = Nothing
            Else
                _balance = CType(value, System.Decimal)
            End If
        End If
        
        If dict.TryGetValue("custno", value) Then
            If value Is DBNull.Value Then
                _custno = Nothing
            Else
               _custno = CType(value, System.Nullable(of Int32))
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
        
        If dict.TryGetValue("clerkno_empno", value) Then
            If value Is DBNull.Value Then
                _clerkno_empno = Nothing
            Else
               _clerkno_empno = CType(value, System.Nullable(of Int32))
            End If
        End If
        
        
    End Sub

    ''' <summary>
    ''' Snapshot of all six fields under the keys _FromDictionary reads, so passing it back restores
    ''' the same values. Null custno, clerkno_empno, name and initial are stored as Nothing, not
    ''' DBNull, and CType turns them back into Nothing.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)(6)
        d("toallocate") = Me._toallocate
        d("balance") = Me._balance
        d("custno") = Me._custno
        d("name") = Me._name
        d("initial") = Me._initial
        d("clerkno_empno") = Me._clerkno_empno
        Return d
    End Function

    ''' <summary>
    ''' Reads the reader's current row, with colidx supplying the ordinal for each key; keys missing
    ''' from colidx are skipped and those fields keep their earlier values. IsDBNull is tested first
    ''' because the typed getters cannot return a null.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx as Integer = 0

        If colidx.TryGetValue("toallocate", idx) Then
            If reader.IsDBNull(idx) Then
                ' A null SUM, for example when every CREDIT or ALLOCATIONS in the group is null,
                ' becomes 0 here.
                _toallocate = Nothing
            Else
                _toallocate = reader.GetDecimal(idx)
            End If
        End If
        
        If colidx.TryGetValue("balance", idx) Then
            If reader.IsDBNull(idx) Then
                _balance = Nothing
            Else
                _balance = reader.GetDecimal(idx)
            End If
        End If
        
        If colidx.TryGetValue("custno", idx) Then
            If reader.IsDBNull(idx) Then
                _custno = Nothing
            Else
                _custno = reader.GetInt32(idx)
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
        
        If colidx.TryGetValue("clerkno_empno", idx) Then
            If reader.IsDBNull(idx) Then
                _clerkno_empno = Nothing
            Else
                _clerkno_empno = reader.GetInt32(idx)
            End If
        End If
        
    End Sub

    
    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
           ' Each row's difference is taken before summing, so a row with a null CREDIT or
           ' ALLOCATIONS drops out, since SUM skips nulls. Example: rows of credit 100/allocations
           ' 60 and credit 50/allocations 50 give toallocate 40, so the customer is listed; had
           ' both been fully allocated, HAVING would drop them. The inner join leaves out detail
           ' rows with no matching DBMASTER row. CDATA lets the <> operator sit unescaped in the
           ' XML literal, and .Value returns the bare text.
           Return <sql><![CDATA[SELECT        SUM(DBDETAIL.CREDIT - DBDETAIL.ALLOCATIONS) AS toallocate, SUM(DBDETAIL.DEBIT - DBDETAIL.CREDIT) AS Balance, DBDETAIL.CUSTNO, 
                         DBMASTER.NAME, DBMASTER.INITIAL, DBMASTER.CLERKNO_EMPNO
FROM            DBDETAIL INNER JOIN
                         DBMASTER ON DBDETAIL.CUSTNO = DBMASTER.CUSTNO
GROUP BY DBDETAIL.CUSTNO, DBMASTER.NAME, DBMASTER.INITIAL, DBMASTER.CLERKNO_EMPNO
HAVING        (SUM(DBDETAIL.CREDIT - DBDETAIL.ALLOCATIONS) <> 0)]]></sql>.Value
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
   Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' Counts groups, not detail rows, by wrapping the exact select as a derived table. Any
            ' edit to __SQL_Select_All must be repeated here, or the count and the list will
            ' disagree.
            Return <sql><![CDATA[SELECT count(*) FROM (SELECT        SUM(DBDETAIL.CREDIT - DBDETAIL.ALLOCATIONS) AS toallocate, SUM(DBDETAIL.DEBIT - DBDETAIL.CREDIT) AS Balance, DBDETAIL.CUSTNO, 
                         DBMASTER.NAME, DBMASTER.INITIAL, DBMASTER.CLERKNO_EMPNO
FROM            DBDETAIL INNER JOIN
                         DBMASTER ON DBDETAIL.CUSTNO = DBMASTER.CUSTNO
GROUP BY DBDETAIL.CUSTNO, DBMASTER.NAME, DBMASTER.INITIAL, DBMASTER.CLERKNO_EMPNO
HAVING        (SUM(DBDETAIL.CREDIT - DBDETAIL.ALLOCATIONS) <> 0))]]></sql>.Value
        End Get
    End Property

End Class

End Namespace
