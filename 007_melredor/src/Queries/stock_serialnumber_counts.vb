' Holds one row of a grouped report that, for each stock item, counts the serial-number records
' that are either not invoiced or carry a credit note number, alongside the item's recorded stock
' quantity. A row is filled from a data reader through a map of column names to ordinals, or from
' a dictionary of names to values, and can be turned back into such a dictionary. Both loaders
' write the backing fields directly, while the public setters raise PropertyHasChanged only when a
' value really changes. The row comes from a query rather than one table, so the table, primary
' key and key column members return Nothing or an empty string.
Imports System.Runtime.Serialization
Namespace Queries

Public Class stock_serialnumber_counts
Inherits DDBaseGeneric(Of stock_serialnumber_counts)

    ''' <summary>
    ''' Backing fields for the five query columns. The nullable ones keep a null as null, while
    ''' instock and is_serial_item become 0 and False when loaded from a null.
    ''' </summary>
    Private _stockno As System.Nullable(Of System.Int32)
    Private _stcode As System.String
    Private _instock As System.Decimal
    Private _serial_count As System.Nullable(Of System.Int32)
    Private _is_serial_item As System.Boolean


	Public ReadOnly Property Variance As Integer
		Get
			' A missing serial count is treated as 0, and CInt rounds instock half to even before
			' the subtraction. For example, count 7 with instock 5 gives 2, count 3 with instock
			' 4.5 gives 3 - 4 = -1, and a null count with instock 2 gives -2.
			Return serial_count.GetValueOrDefault(0) - CInt(instock)
		End Get
	End Property

    ''' <summary>
    ''' Like the other double-underscore members, this is kept out of serialization, so only the
    ''' five column properties are serialized.
    ''' </summary>
    <IgnoreDataMember>
    Public Overloads ReadOnly Property __qhash() As String
        Get
            Return "3363e8eb358f26368300178e7924ca4658e7921b"
        End Get
    End Property
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table() As String
        Get
            ' The row is built from a joined, grouped query, so there is no single table to name.
            ' The key members below also return nothing, and the key setter ignores what it is
            ' given.
            Return Nothing
        End Get
    End Property

    <IgnoreDataMember>
    Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(ByVal value As Object)
            
        End Set
    End Property
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return ""
        End Get
    End Property


    <DataMemberAttribute()>
    Public Overridable Property stockno() As System.Nullable(Of System.Int32)
        Get
            Return _stockno
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            ' A null counts as a change only if a value is stored now. Otherwise Nullable.Equals
            ' compares the numbers, so setting 5 over 5 raises no notice.
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _stockno.HasValue Then
                    changed = True
                End If
            Else
                If Not value.Equals(_stockno) Then
                    changed = True
                End If
            End If

            If changed Then
                
                _stockno = value
                PropertyHasChanged("stockno")
            End If
        End Set
    End Property


    <DataMemberAttribute()>
    Public Overridable Property stcode() As System.String
        Get
            Return _stcode
        End Get
        Set(ByVal value As System.String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If _stcode IsNot Nothing Then
                    changed = True
                End If
            Else
                ' String.Equals compares ordinally and is case-sensitive, so replacing "abc" with
                ' "ABC" raises a change notice.
                If Not value.Equals(_stcode) Then
                    changed = True
                End If
            End If

            If changed Then
                
                _stcode = value
                PropertyHasChanged("stcode")
            End If
        End Set
    End Property


    <DataMemberAttribute()>
    Public Overridable Property instock() As System.Decimal
        Get
            Return _instock
        End Get
        Set(ByVal value As System.Decimal)
            Dim changed As Boolean = False
            ' Decimals compare by value, so replacing 1.0 with 1.00 is not a change and raises no
            ' notice.
            If _instock <> value Then
                changed = True
            End If

            If changed Then
                
                _instock = value
                PropertyHasChanged("instock")
            End If
        End Set
    End Property


    <DataMemberAttribute()>
    Public Overridable Property serial_count() As System.Nullable(Of System.Int32)
        Get
            Return _serial_count
        End Get
        Set(ByVal value As System.Nullable(Of System.Int32))
            Dim changed As Boolean = False
            If Not value.HasValue Then
                If _serial_count.HasValue Then
                    changed = True
                End If
            Else
                If Not value.Equals(_serial_count) Then
                    changed = True
                End If
            End If

            If changed Then
                
                _serial_count = value
                PropertyHasChanged("serial_count")
            End If
        End Set
    End Property


    <DataMemberAttribute()>
    Public Overridable Property is_serial_item() As System.Boolean
        Get
            Return _is_serial_item
        End Get
        Set(ByVal value As System.Boolean)
            Dim changed As Boolean = False
            If _is_serial_item <> value Then
                changed = True
            End If

            If changed Then
                
                _is_serial_item = value
                PropertyHasChanged("is_serial_item")
            End If
        End Set
    End Property

#Region "Query Helper functions"
    ''' <summary>
    ''' Pairs each column name with its .NET type, using the same five names as the loaders and
    ''' _ToDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As new Dictionary(Of String, Type)(5)

        ret("stockno") = GetType(System.Nullable(Of System.Int32))
        ret("stcode") = GetType(System.String)
        ret("instock") = GetType(System.Decimal)
        ret("serial_count") = GetType(System.Nullable(Of System.Int32))
        ret("is_serial_item") = GetType(System.Boolean)

        Return ret
    End Function


    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        Dim val As Object = Nothing
        
        ' An absent key leaves its field as it was, and DBNull clears the field. Fields are set
        ' directly here, so no change notice is raised.
        If dict.TryGetValue("stockno", val) Then
            If val Is DBNull.Value Then
                _stockno = Nothing
            Else

                Me._stockno = CType(val, System.Nullable(Of System.Int32))
            End If
        End If
        
        If dict.TryGetValue("stcode", val) Then
            If val Is DBNull.Value Then
                _stcode = Nothing
            Else

                Me._stcode = CType(val, System.String)
            End If
        End If
        
        If dict.TryGetValue("instock", val) Then
            If val Is DBNull.Value Then
                ' Assigning Nothing to a Decimal stores 0, so a null stock quantity reads back as
                ' 0.
                _instock = Nothing
            Else

                Me._instock = CType(val, System.Decimal)
            End If
        End If
        
        If dict.TryGetValue("serial_count", val) Then
            If val Is DBNull.Value Then
                _serial_count = Nothing
            Else

                Me._serial_count = CType(val, System.Nullable(Of System.Int32))
            End If
        End If
        
        If dict.TryGetValue("is_serial_item", val) Then
            If val Is DBNull.Value Then
                ' Assigning Nothing to a Boolean stores False.
                _is_serial_item = Nothing
            Else

                Me._is_serial_item = CType(val, System.Boolean)
            End If
        End If
        
    End Sub

    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Values go out exactly as stored, so a null nullable field appears as Nothing rather than
        ' DBNull.
        Dim dict As new Dictionary(Of String, Object)(5)

        dict("stockno") = Me._stockno
        dict("stcode") = Me._stcode
        dict("instock") = Me._instock
        dict("serial_count") = Me._serial_count
        dict("is_serial_item") = Me._is_serial_item

        Return dict

    End Function


    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim val As Integer = -1
        
        ' colidx gives the reader ordinal for each column name, and columns missing from it are
        ' skipped. Each typed getter expects a matching column type, such as an integer column for
        ' stockno and serial_count.
        If colidx.TryGetValue("stockno", val) Then
            If reader.IsDbNull(val) Then
                _stockno = Nothing
            Else
                _stockno = reader.GetInt32(val)
            End If
        End If
        
        If colidx.TryGetValue("stcode", val) Then
            If reader.IsDbNull(val) Then
                _stcode = Nothing
            Else
                _stcode = reader.GetString(val)
            End If
        End If
        
        If colidx.TryGetValue("instock", val) Then
            If reader.IsDbNull(val) Then
                _instock = Nothing
            Else
                _instock = reader.GetDecimal(val)
            End If
        End If
        
        If colidx.TryGetValue("serial_count", val) Then
            If reader.IsDbNull(val) Then
                _serial_count = Nothing
            Else
                _serial_count = reader.GetInt32(val)
            End If
        End If
        
        If colidx.TryGetValue("is_serial_item", val) Then
            If reader.IsDbNull(val) Then
                _is_serial_item = Nothing
            Else
                _is_serial_item = reader.GetBoolean(val)
            End If
        End If
        
    End Sub
#End Region
#Region "SQL"

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All() As String
        Get
            ' Joins each stock item to its serial-number rows. The where clause keeps only joined
            ' rows that have a serial number and are either not invoiced or carry a credit note
            ' number. Items with no such row therefore drop out, and every count returned is at
            ' least 1. stmaster.SERIALNO is returned as is_serial_item.
            Return <sql><![CDATA[select stmaster.stockno,stcode,instock,count(*) as serial_count,stmaster.SERIALNO as is_serial_item
from stmaster
left join ST_SERIAL_NUMBER on (ST_SERIAL_NUMBER.STOCKNO = stmaster.STOCKNO)
where ST_SERIAL_NUMBER.SERIALNUMNO is not null AND ((ST_SERIAL_NUMBER.invoiceno is null) or (ST_SERIAL_NUMBER.CREDITNOTENO is not null)) 
group by stmaster.stockno,stcode,instock,stmaster.SERIALNO]]></sql>.Value
        End Get
    End Property
    
    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All() As String
        Get
            ' Wraps the same grouped query in a subquery, so the result is the number of
            ' stock-item groups, not the number of serial-number rows.
            Return <sql><![CDATA[SELECT count(*) FROM (select stmaster.stockno,stcode,instock,count(*) as serial_count,stmaster.SERIALNO as is_serial_item
from stmaster
left join ST_SERIAL_NUMBER on (ST_SERIAL_NUMBER.STOCKNO = stmaster.STOCKNO)
where ST_SERIAL_NUMBER.SERIALNUMNO is not null AND ((ST_SERIAL_NUMBER.invoiceno is null) or (ST_SERIAL_NUMBER.CREDITNOTENO is not null)) 
group by stmaster.stockno,stcode,instock,stmaster.SERIALNO)]]></sql>.Value
        End Get
    End Property
#End Region

End Class
End Namespace
