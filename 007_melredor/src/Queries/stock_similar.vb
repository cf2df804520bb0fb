' Looks up every stock item linked to a given stock number through the STMASTER_SIMILAR link
' table, whichever side of the link that number is on. The query class binds the number as its
' only parameter, stno, and the row class supplies the SELECT and COUNT text that use it. Each
' result row is filled from a data reader or a dictionary straight into the backing fields, so
' loading raises no change notifications; only the public setters report changes. The row names no
' table and no primary key, so it describes the output of a join rather than one stored table.
Imports System.Runtime.Serialization


Namespace Queries

    ''' <summary>
    ''' Runs the similar-stock query for one stock number and yields stock_similar rows.
    ''' </summary>
    Public Class stock_similar_qry
        Inherits MelreDorQuery(Of stock_similar)

        Sub New(ddx As MelreDorContext, stno As Integer?)
            MyBase.New(ddx)
            Me._readonly_fast_mode = True
            ' Clearing first leaves stno as the only entry, so it is the one value bound to @stno
            ' in the SQL.
            Me._query_parameters.Clear()
            Me._query_parameters.Add("stno", stno)
        End Sub

    End Class

    ''' <summary>
    ''' One result row: the link id, the stock number on the other side of the link, and that item's
    ''' code.
    ''' </summary>
    Public Class stock_similar
        Inherits DDBaseGeneric(Of stock_similar)

        ''' <summary>
        ''' Returns a fixed string; it is not recomputed when the SQL below is edited.
        ''' </summary>
        <IgnoreDataMember>
        Public ReadOnly Property __qhash As String
            Get
                Return "3186353dd5f579462a44429bce48714b9f4776c3"
            End Get
        End Property
        ''' <summary>
        ''' No table, a primary key that is always Nothing and discards assignments, and no key
        ''' column name together mark these rows as join output.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __table As String
            Get
                Return Nothing
            End Get
        End Property
        <IgnoreDataMember>
        Public Overrides Property __primarykey As Object
            Get
                Return Nothing
            End Get
            Set(value As Object)
            End Set
        End Property
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return ""
            End Get
        End Property

        <DataMember>
        Public Overridable Property stmaster_similar_no As Integer?
            Get
                Return Me._stmaster_similar_no
            End Get
            Set(value As Integer?)
                ' Notifies only on a real change: Nothing to Nothing, or 7 to 7, raises no
                ' PropertyHasChanged, while 7 to 8 or 7 to Nothing does.
                Dim changed = False
                If value Is Nothing Then
                    If (Me._stmaster_similar_no IsNot Nothing) Then changed = True
                Else
                    If Not value.Equals(Me._stmaster_similar_no) Then changed = True
                End If
                If changed Then
                    Me._stmaster_similar_no = value
                    PropertyHasChanged("stmaster_similar_no")
                End If
            End Set
        End Property
        Private _stmaster_similar_no As Integer?

        <DataMember>
        Public Overridable Property stockno As Integer?
            Get
                Return Me._stockno
            End Get
            Set(value As Integer?)
                Dim changed = False
                If value Is Nothing Then
                    If (Me._stockno IsNot Nothing) Then changed = True
                Else
                    If Not value.Equals(Me._stockno) Then changed = True
                End If
                If changed Then
                    Me._stockno = value
                    PropertyHasChanged("stockno")
                End If
            End Set
        End Property
        Private _stockno As Integer?

        <DataMember>
        Public Overridable Property stcode As String
            Get
                Return Me._stcode
            End Get
            Set(value As String)
                Dim changed = False
                If value Is Nothing Then
                    If (Me._stcode IsNot Nothing) Then changed = True
                Else
                    ' String.Equals is ordinal and case-sensitive, so changing "abc" to "ABC"
                    ' counts as a change.
                    If Not value.Equals(Me._stcode) Then changed = True
                End If
                If changed Then
                    Me._stcode = value
                    PropertyHasChanged("stcode")
                End If
            End Set
        End Property
        Private _stcode As String

        Private Shared Function _Fields() As Dictionary(Of String, Type)
            ' Maps each column name to its .NET type, using the same three names as the dictionary
            ' and reader loaders.
            Dim dict = New Dictionary(Of String, Type)(3)
            dict("stmaster_similar_no") = GetType(Integer?)
            dict("stockno") = GetType(Integer?)
            dict("stcode") = GetType(String)
            Return dict
        End Function

        ''' <summary>
        ''' Keys missing from dict leave their field as it was, DBNull becomes Nothing, and values
        ''' go straight into the fields, bypassing the setters and their notifications.
        ''' </summary>
        Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            Dim v As Object = Nothing
            If dict.TryGetValue("stmaster_similar_no", v) Then
                If v Is DBNull.Value Then
                    Me._stmaster_similar_no = Nothing
                Else
                    ' DirectCast needs a boxed Integer or Nothing; a boxed Long or a numeric
                    ' string throws InvalidCastException.
                    Me._stmaster_similar_no = DirectCast(v, Integer?)
                End If
            End If
            If dict.TryGetValue("stockno", v) Then
                If v Is DBNull.Value Then
                    Me._stockno = Nothing
                Else
                    Me._stockno = DirectCast(v, Integer?)
                End If
            End If
            If dict.TryGetValue("stcode", v) Then
                If v Is DBNull.Value Then
                    Me._stcode = Nothing
                Else
                    ' CType converts non-string values, unlike the DirectCast calls above, so a
                    ' boxed 42 becomes "42".
                    Me._stcode = CType(v, String)
                End If
            End If
        End Sub

        Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' Fields are written as stored, so Nothing stays Nothing rather than becoming DBNull;
            ' passing the result back to _FromDictionary restores the same values.
            Dim dict = New Dictionary(Of String, Object)(3)
            dict("stmaster_similar_no") = Me._stmaster_similar_no
            dict("stockno") = Me._stockno
            dict("stcode") = Me._stcode
            Return dict
        End Function

        ''' <summary>
        ''' colidx maps each column name to its ordinal in reader; a column missing from the map
        ''' leaves its field as it was. GetInt32 and GetString expect int and string columns and can
        ''' throw on other types.
        ''' </summary>
        Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim idx As Integer = 0
            If colidx.TryGetValue("stmaster_similar_no", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._stmaster_similar_no = Nothing
                Else
                    Me._stmaster_similar_no = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("stockno", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._stockno = Nothing
                Else
                    Me._stockno = reader.GetInt32(idx)
                End If
            End If
            If colidx.TryGetValue("stcode", idx) Then
                If reader.IsDBNull(idx) Then
                    Me._stcode = Nothing
                Else
                    Me._stcode = reader.GetString(idx)
                End If
            End If
        End Sub

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Select_All As String
            Get
                ' The CDATA keeps the SQL verbatim and .Value returns it as plain text. The first
                ' half returns the similar item where stno is the main one; the second returns the
                ' main item where stno is the similar one. Example: a link row with
                ' STMASTER_SIMILAR_NO 5, MAIN_STOCKNO 10 and SIMILAR_STOCKNO 20 gives (5, 20, code
                ' of 20) for stno 10 and (5, 10, code of 10) for stno 20. UNION drops identical
                ' rows, and the inner joins drop links whose item has no STMASTER row.
                Dim ___sql_xml = <sql><![CDATA[SELECT
  STMASTER_SIMILAR.STMASTER_SIMILAR_NO,
  STMASTER_SIMILAR.SIMILAR_STOCKNO as stockno,
  stmaster.stcode as stcode
FROM
  STMASTER_SIMILAR            
inner join STMASTER on stmaster.stockno = STMASTER_SIMILAR.SIMILAR_STOCKNO  
where MAIN_STOCKNO = @stno 
UNION
SELECT
  STMASTER_SIMILAR.STMASTER_SIMILAR_NO,
  STMASTER_SIMILAR.MAIN_STOCKNO as stockno,
  stmaster.stcode as stcode
FROM
  STMASTER_SIMILAR            
inner join STMASTER on stmaster.stockno = STMASTER_SIMILAR.MAIN_STOCKNO  
where SIMILAR_STOCKNO = @stno 

 ]]></sql>
                Return ___sql_xml.Value
            End Get
        End Property
        <IgnoreDataMember>
        Public Overrides ReadOnly Property __SQL_Count_All As String
            Get
                ' Counts the rows of the same union by wrapping it as a subquery; its inner text
                ' must match __SQL_Select_All, or the count and the list will disagree.
                Dim ___sql_xml = <sql><![CDATA[SELECT count(*) FROM (SELECT
  STMASTER_SIMILAR.STMASTER_SIMILAR_NO,
  STMASTER_SIMILAR.SIMILAR_STOCKNO as stockno,
  stmaster.stcode as stcode
FROM
  STMASTER_SIMILAR            
inner join STMASTER on stmaster.stockno = STMASTER_SIMILAR.SIMILAR_STOCKNO  
where MAIN_STOCKNO = @stno 
UNION
SELECT
  STMASTER_SIMILAR.STMASTER_SIMILAR_NO,
  STMASTER_SIMILAR.MAIN_STOCKNO as stockno,
  stmaster.stcode as stcode
FROM
  STMASTER_SIMILAR            
inner join STMASTER on stmaster.stockno = STMASTER_SIMILAR.MAIN_STOCKNO  
where SIMILAR_STOCKNO = @stno 

 )]]></sql>
                Return ___sql_xml.Value
            End Get
        End Property

    End Class

End Namespace
