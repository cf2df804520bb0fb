' Holds one STOCK_TAKE_SERIAL row: a serial text of at most 100 characters tied by a nullable key
' to a stock take detail row, built on DDbase change tracking. Setters pass values through
' PropertyModify and raise PropertyHasChanged on change. The key setter also checks that the
' parent detail exists and drops the cached parent. The parent is loaded lazily through
' loadTakedetail or the Takedetail getter, and stays cached until the key changes or
' unloadTakedetail is called. The dictionary and reader methods write backing fields directly,
' bypassing truncation, checks and notifications.
Namespace DD.Stock
    ''' <summary>
    ''' OBJECT for table STOCK_TAKE_SERIAL
    ''' </summary>
    <Serializable()>
    <Runtime.Serialization.DataContract()>
    Public Class Stock_Take_Serial
        Inherits DDbase

        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __table() As String ' Table Name
            Get
                Return "STOCK_TAKE_SERIAL"
            End Get
        End Property

#Region "1) Property definitions ------------------------------------------"
        Private _takeserialno As Int32 ' STOCK_TAKE_SERIAL_ID

        ''' <summary>
        ''' Routes through takeserialno, so key writes get the same hook and notification; CInt
        ''' turns Nothing into 0.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides Property __primarykey() As Object ' Property override of default '__primary_key'
            Get
                Return takeserialno
            End Get
            Set(value As Object)
                takeserialno = CInt(value)
            End Set
        End Property

        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname() As String ' Primary Key Col Name
            Get
                Return "takeserialno"
            End Get
        End Property

        Public ReadOnly Property takeserialno_NiceID() As String
            Get ' Nice formatted ID number
                Return takeserialno.ToString()
            End Get
        End Property

        <Runtime.Serialization.DataMember()>
        Public Overridable Property takeserialno() As Int32 ' STOCK_TAKE_SERIAL_ID
            Get
                Return _takeserialno
            End Get
            Set(value As Int32)
                Dim myset As Boolean = False
                value = CInt(PropertyModify("takeserialno", value))
                If _takeserialno <> value Then
                    myset = True
                End If
                If myset Then
                    _takeserialno = value
                    PropertyHasChanged("takeserialno")
                End If
            End Set
        End Property

        <Runtime.Serialization.DataMember()>
        Public Overridable Property takedetailno() As Integer?
            Get
                Return _takedetailno
            End Get
            Set(value As Integer?)
                ' Setting 0 stores no reference. When a context is set, not loading and
                ' __checkForeignExists is on, a non-zero key must exist as a STOCK_TAKE_DETAIL
                ' row, or the setter throws and keeps the old key and cached parent.
                If value = 0 Then value = Nothing
                Dim myset As Boolean = False
                value = DirectCast(PropertyModify("takedetailno", value), Integer?)
                If Not value.HasValue Then
                    If _takedetailno.HasValue Then myset = True
                Else
                    If Not value.Equals(_takedetailno) Then myset = True
                End If

                If myset Then
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Stock.Stock_Take_Detail)(value) Then Throw New DatabaseNotFoundException(String.Format("STOCK_TAKE_DETAIL #{0} Does Not Exist In Database [Stock_Take_Serial]", value))
                    ' Clearing the cached detail forces the next Takedetail access to load the row
                    ' for the new key.
                    _Takedetail = Nothing
                    _takedetailno = value
                    PropertyHasChanged("takedetailno")
                End If
            End Set

        End Property
        Private _takedetailno As Integer?  ' [STOCK_TAKE_DETAIL_ID|STOCK_TAKE_DETAIL] Reference to parent Table

        Private _Takedetail As melredor.Stock.Stock_Take_Detail = Nothing ' Parent STOCK_TAKE_DETAIL
        <Runtime.Serialization.IgnoreDataMember()>
        <Newtonsoft.Json.JsonIgnore(), ComponentModel.Browsable(True)>
        Public Overridable ReadOnly Property Takedetail() As melredor.Stock.Stock_Take_Detail
            Get
                ' Returns Nothing for no key. Otherwise an uncached parent is loaded via
                ' loadTakedetail when __AutoLoad is on, or an exception is thrown; with AutoLoad
                ' on and no _ddx the result is still Nothing, since loadTakedetail then does
                ' nothing.
                If Not _takedetailno.HasValue Then Return Nothing ' null check!
                If _Takedetail Is Nothing Then
                    If __AutoLoad Then
                        loadTakedetail()
                    Else
                        Throw New Exception("Attempted to access Takedetail before calling loadTakedetail [STOCK_TAKE_DETAIL]")
                    End If
                End If
                Return _Takedetail
            End Get
        End Property
        Public ReadOnly Property takedetailno_NiceID() As String
            Get
                If Not takedetailno.HasValue Then Return Nothing
                Return CInt(takedetailno).ToString()
            End Get
        End Property

        Public Function isloadedTakedetail() As Boolean ' Return True If Takedetail is loaded
            If _Takedetail Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadTakedetail()
            _Takedetail = Nothing
        End Sub

        ''' <summary>
        ''' Without _ddx this throws only when __AutoLoad is off. A held object is refreshed when
        ''' reload is set or its key differs from _takedetailno; cached picks LoadCached instead of
        ''' Load.
        ''' </summary>
        Public Sub loadTakedetail(Optional reload As Boolean = False, Optional cached As Boolean = False)
            Dim ddx = _ddx
            If ddx Is Nothing Then
                If Not __AutoLoad Then ' Ignore when AutoLoad Is off ..
                    Throw New Exception("_ddx DataContext not set - loadTakedetail")
                Else
                    Return
                End If
            End If
            If Not _takedetailno.HasValue Then
                _Takedetail = Nothing
            Else
                If _Takedetail Is Nothing OrElse reload OrElse DirectCast(_Takedetail, Stock_Take_Detail).__primarykey <> _takedetailno Then
                    If cached Then
                        _Takedetail = ddx.LoadCached(Of melredor.Stock.Stock_Take_Detail)(_takedetailno) ' Return the cached object
                    Else
                        _Takedetail = ddx.Load(Of melredor.Stock.Stock_Take_Detail)(_takedetailno)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Stores the object and copies its key into _takedetailno directly, skipping
        ''' PropertyModify and the existence check; passing Nothing clears the key too.
        ''' </summary>
        Public Sub setTakedetail(ob As melredor.Stock.Stock_Take_Detail) ' this will set relationship (but not set foreign key!)
            Dim change As Boolean
            If isloadedTakedetail() Then
                change = If(ob Is Takedetail, False, True) ' check if new object
            Else ' not loaded 
                change = True
            End If

            _Takedetail = ob
            If ob Is Nothing Then
                _takedetailno = Nothing
            Else
                ' For a non-null object only the key decides the event. With 3 held, an object
                ' keyed 3 gives no event; an object keyed 9 sets 9 and fires.
                If _takedetailno.HasValue AndAlso _takedetailno = DirectCast(ob, Stock_Take_Detail).__primarykey Then
                    change = False
                Else
                    _takedetailno = Convert.ToInt32(DirectCast(ob, Stock_Take_Detail).__primarykey)
                    change = True
                End If
            End If
            If change Then PropertyHasChanged("takedetailno")
        End Sub

        <Runtime.Serialization.DataMember()>
        Public Overridable Property serial() As String
            Get
                Return _serial
            End Get
            Set(ByVal value As String)
                Dim myset As Boolean = False
                ' Text over 100 characters is cut to its first 100 before PropertyModify, and the
                ' cut alone marks a change: a 120-character value whose first 100 equal the stored
                ' serial still raises PropertyHasChanged.
                If Not value Is Nothing AndAlso value.Length > 100 Then
                    value = value.Substring(0, 100)
                    myset = True
                End If
                value = CStr(PropertyModify("serial", value))
                ' Equals is an ordinal, case-sensitive comparison, so "ab" replacing "AB" counts
                ' as a change.
                If value Is Nothing Then
                    If Not _serial Is Nothing Then myset = True
                Else
                    If Not value.Equals(_serial) Then myset = True
                End If
                If myset Then
                    _serial = value
                    PropertyHasChanged("serial")
                End If
            End Set
        End Property
        Private _serial As String
#End Region

        ''' <summary>
        ''' Name-to-type map for DDbase.SanitizeDictionary; Takedetail is listed with its key's
        ''' nullable integer type.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type) ' Property : Field Type ' .. Returns NETtype 
            Return New Dictionary(Of String, Type)(3) From {
                         {"takeserialno", GetType(Int32)},
                         {"takedetailno", GetType(System.Nullable(Of Integer))}, ' FK -> STOCK_TAKE_DETAIL
                         {"Takedetail", GetType(System.Nullable(Of Integer))},
                         {"serial", GetType(String)}
            }
        End Function

        Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)

            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Missing keys leave fields unchanged. DBNull gives 0 for the key and Nothing for
        ''' takedetailno and serial. Direct field writes skip the 100-character cut, PropertyModify,
        ''' the existence check and change events, and leave any cached Takedetail in place.
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)

            Dim value As Object = Nothing
            If dict.TryGetValue("takeserialno", value) Then
                If value Is System.DBNull.Value Then _takeserialno = Nothing Else _takeserialno = CInt(value)
            End If

            If dict.TryGetValue("takedetailno", value) Then
                ' [NULLABLE REFERENCE FK Int32?] // TYPE: System.Nullable(Of Integer)  // DBTYPE: Int32 
                If value Is System.DBNull.Value Then
                    _takedetailno = Nothing
                Else
                    ' The value must be a boxed Integer or Nothing for DirectCast to succeed.
                    _takedetailno = DirectCast(value, System.Nullable(Of Integer))
                End If
            End If

            If dict.TryGetValue("serial", value) Then
                If value Is System.DBNull.Value Then _serial = Nothing Else _serial = CStr(value)
            End If
        End Sub

        ''' <summary>
        ''' Returns the raw fields under the keys _FromDictionary reads, so this output feeds back
        ''' in unchanged.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)

            Dim dict = New Dictionary(Of String, Object)(3) From {
                    {"takeserialno", _takeserialno},
                    {"takedetailno", _takedetailno},
                    {"serial", _serial}
                    }

            Return dict
        End Function

        ''' <summary>
        ''' Columns absent from colidx are skipped; serial is read with GetString and is not
        ''' truncated here.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))

            Dim index As Integer = 0
            If colidx.TryGetValue("takeserialno", index) Then If reader.IsDBNull(index) Then _takeserialno = Nothing Else _takeserialno = reader.GetInt32(index) ' (STOCK_TAKE_SERIAL_ID) [Int32] 
            If colidx.TryGetValue("takedetailno", index) Then If reader.IsDBNull(index) Then _takedetailno = Nothing Else _takedetailno = reader.GetInt32(index) ' [FK Int32] (STOCK_TAKE_DETAIL_ID)
            If colidx.TryGetValue("serial", index) Then If reader.IsDBNull(index) Then _serial = Nothing Else _serial = reader.GetString(index) ' [String] 

        End Sub

    End Class
End Namespace
