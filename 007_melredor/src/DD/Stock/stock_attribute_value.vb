' Maps one row of the STOCK_ATTRIBUTE_VALUE table onto a DDbase object: an integer key, an
' optional link to a Stock_Attribute row, two text values capped at 255 characters, an ordering
' integer and raw image bytes. Public setters pass each value through PropertyModify, compare it
' with the stored field and call PropertyHasChanged only on a difference. The loaders
' _FromDictionary and _FromSQLReader write the backing fields directly, so loading raises no
' change notifications. The linked Stock_Attribute object is cached next to its key number, and
' the key setter and setStock_Attribute_ keep the two in step.
Imports Newtonsoft.Json

Namespace DD.Stock
    <Serializable()>
    <System.Runtime.Serialization.DataContract()>
    Public Class Stock_Attribute_Value
        Inherits DDbase

        Private _stock_attribute_value_no As Integer
        Private _stock_attribute_no As Nullable(Of Integer)
        ''' <summary>
        ''' Cached related row. Nothing means either no link or not loaded yet, and Stock_Attribute_
        ''' tells the two apart by checking _stock_attribute_no.
        ''' </summary>
        Private _Stock_Attribute_ As melredor.Stock.Stock_Attribute = Nothing
        Private _atr_value As String
        Private _atr_value2 As String
        Private _orderer As Integer
        Private _imagebits As Byte()

        ''' <summary>
        ''' Kept out of data-contract serialization, like the other double-underscore members, so
        ''' only column values are serialized.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __table As String
            Get
                Return "STOCK_ATTRIBUTE_VALUE"
            End Get
        End Property

        ''' <summary>
        ''' Setting the key goes through the stock_attribute_value_no setter, so PropertyModify and
        ''' change notification apply here too.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember()>
        Public Overrides Property __primarykey() As Object
            Get
                Return stock_attribute_value_no
            End Get
            Set(ByVal Value As Object)
                stock_attribute_value_no = Value
            End Set
        End Property

        <System.Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "stock_attribute_value_no"
            End Get
        End Property

        Public ReadOnly Property stock_attribute_value_no_NiceID As String
            Get
                Return stock_attribute_value_no.ToString
            End Get
        End Property

        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property stock_attribute_value_no() As Integer
            Get
                Return _stock_attribute_value_no
            End Get

            Set(ByVal value As Integer)
                Dim hasChanged = False
                ' PropertyModify may replace the incoming value, and change detection compares its
                ' result rather than the original argument.
                value = PropertyModify("stock_attribute_value_no", value)

                If Me._stock_attribute_value_no <> value Then hasChanged = True
                If hasChanged Then
                    _stock_attribute_value_no = value
                    Me.PropertyHasChanged("stock_attribute_value_no")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property stock_attribute_no() As Nullable(Of Integer)
            Get
                Return _stock_attribute_no
            End Get

            Set(ByVal value As Nullable(Of Integer))
                ' A key of 0 is stored as no link, so setting 0 and setting Nothing behave the
                ' same.
                If value = 0 Then value = Nothing
                Dim hasChanged = False
                value = PropertyModify("stock_attribute_no", value)

                ' Two Nothing values count as unchanged, Nothing against a value counts as
                ' changed, and two values are compared with Equals; for example, 5 then 5 raises
                ' no notification.
                If Not value.HasValue Then
                    If Me._stock_attribute_no.HasValue Then hasChanged = True
                Else
                    If Not value.Equals(Me._stock_attribute_no) Then hasChanged = True
                End If
                If hasChanged Then
                    ' The existence check runs only with a data context attached, a non-null
                    ' value, no load in progress and __checkForeignExists set. Because it throws
                    ' before any field is written, a failed set leaves the old key and cached
                    ' object in place.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso Not _ddx._loading And __checkForeignExists Then
                        If Not _ddx.Exists(Of melredor.Stock.Stock_Attribute)(value) Then
                            Throw New DatabaseNotFoundException(System.String.Format("STOCK_ATTRIBUTE #{0} Does Not Exist In Database [Stock_Attribute_Value]", value))
                        End If
                    End If
                    ' Dropping the cached object makes the next Stock_Attribute_ access load the
                    ' row matching the new key.
                    Me._Stock_Attribute_ = Nothing
                    _stock_attribute_no = value
                    Me.PropertyHasChanged("stock_attribute_no")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Lazy accessor for the linked row, hidden from JSON and data-contract output so
        ''' serializing does not pull in the related object.
        ''' </summary>
        <System.ComponentModel.Browsable(True), JsonIgnore(), System.Runtime.Serialization.IgnoreDataMember()>
        Public Overridable ReadOnly Property Stock_Attribute_() As melredor.Stock.Stock_Attribute
            Get
                ' With no key there is nothing to load, so Nothing is returned without touching
                ' the data context.
                If Not _stock_attribute_no.HasValue Then Return Nothing
                If _Stock_Attribute_ Is Nothing Then
                    ' loadStock_Attribute_ exits quietly when no data context is set and
                    ' __AutoLoad is on, so this getter can still return Nothing while a key is
                    ' present.
                    If __AutoLoad Then
                        loadStock_Attribute_()
                    Else
                        Throw New Exception("Attempted to access Stock_Attribute_ before calling loadStock_Attribute_ [STOCK_ATTRIBUTE]")
                    End If
                End If
                Return Me._Stock_Attribute_
            End Get
        End Property

        Public ReadOnly Property stock_attribute_no_NiceID As String
            Get
                If Not Me.stock_attribute_no.HasValue Then Return Nothing
                Dim tmpnullable As Nullable(Of Integer) = Me.stock_attribute_no
                Return tmpnullable.ToString
            End Get
        End Property

        ''' <summary>
        ''' True only when an object is cached. It does not check that the object's key matches
        ''' _stock_attribute_no.
        ''' </summary>
        Public Function isloadedStock_Attribute_() As Boolean
            If Me._Stock_Attribute_ Is Nothing Then Return False
            Return True
        End Function

        Public Sub unloadStock_Attribute_()
            Me._Stock_Attribute_ = Nothing
        End Sub

        ''' <summary>
        ''' Passing reload forces a fresh fetch, and cached selects LoadCached instead of Load. With
        ''' no key the cached object is cleared.
        ''' </summary>
        Public Sub loadStock_Attribute_(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim ddx = Me._ddx
            If ddx Is Nothing Then
                If __AutoLoad Then Exit Sub
                Throw New Exception("_ddx DataContext not set - loadStock_Attribute_")
            End If
            If Not Me._stock_attribute_no.HasValue Then
                Me._Stock_Attribute_ = Nothing
            Else
                ' Also reloads when the cached object's key differs from the field. That happens
                ' after _FromDictionary or _FromSQLReader change the key, because they do not
                ' clear the cache.
                If Me._Stock_Attribute_ Is Nothing OrElse reload OrElse Me._Stock_Attribute_.__primarykey <> Me._stock_attribute_no Then
                    If cached Then
                        Me._Stock_Attribute_ = ddx.LoadCached(Of melredor.Stock.Stock_Attribute)(Me._stock_attribute_no)
                    Else
                        Me._Stock_Attribute_ = ddx.Load(Of melredor.Stock.Stock_Attribute)(Me._stock_attribute_no)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Sets the object and key together without using the stock_attribute_no setter, so
        ''' PropertyModify, the 0-to-Nothing rule and the existence check are all skipped.
        ''' </summary>
        Public Sub setStock_Attribute_(ByVal ob As melredor.Stock.Stock_Attribute)
            Dim changed = False
            If isloadedStock_Attribute_() Then
                If Not Me.Stock_Attribute_ Is ob Then
                    changed = True
                Else
                    changed = False
                End If
            Else
                changed = True
            End If
            Me._Stock_Attribute_ = ob
            If ob Is Nothing Then
                Me._stock_attribute_no = Nothing
            Else
                ' A matching key cancels the notification even for a different instance. For
                ' example, if the cached row has key 5 and a new instance with key 5 is passed,
                ' nothing is raised. Passing Nothing when nothing was loaded still notifies, even
                ' if the key was already Nothing.
                If Me._stock_attribute_no.HasValue AndAlso Me._stock_attribute_no = ob.__primarykey Then
                    changed = False
                Else
                    Me._stock_attribute_no = Convert.ToInt32(ob.__primarykey)
                    changed = True
                End If
            End If
            If changed Then PropertyHasChanged("stock_attribute_no")
        End Sub

        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property atr_value() As String
            Get
                Return _atr_value
            End Get

            Set(ByVal value As String)
                Dim hasChanged = False
                ' Text longer than 255 characters is cut to 255 and always counts as changed.
                ' Assigning the same 300-character string twice therefore notifies twice.
                If Not value Is Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    hasChanged = True
                End If
                ' PropertyModify runs after truncation, so its result is not truncated again.
                value = PropertyModify("atr_value", value)

                If value Is Nothing Then
                    If Me._atr_value IsNot Nothing Then hasChanged = True
                Else
                    ' String.Equals is ordinal and case-sensitive, and an empty string differs
                    ' from Nothing.
                    If Not value.Equals(Me._atr_value) Then hasChanged = True
                End If
                If hasChanged Then
                    _atr_value = value
                    Me.PropertyHasChanged("atr_value")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same truncate, modify and compare sequence as atr_value, applied to the second text
        ''' column.
        ''' </summary>
        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property atr_value2() As String
            Get
                Return _atr_value2
            End Get

            Set(ByVal value As String)
                Dim hasChanged = False
                If Not value Is Nothing AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    hasChanged = True
                End If
                value = PropertyModify("atr_value2", value)

                If value Is Nothing Then
                    If Me._atr_value2 IsNot Nothing Then hasChanged = True
                Else
                    If Not value.Equals(Me._atr_value2) Then hasChanged = True
                End If
                If hasChanged Then
                    _atr_value2 = value
                    Me.PropertyHasChanged("atr_value2")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property orderer() As Integer
            Get
                Return _orderer
            End Get

            Set(ByVal value As Integer)
                Dim hasChanged = False
                value = PropertyModify("orderer", value)

                If Me._orderer <> value Then hasChanged = True
                If hasChanged Then
                    _orderer = value
                    Me.PropertyHasChanged("orderer")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMember()>
        Public Overridable Property imagebits() As Byte()
            Get
                Return _imagebits
            End Get

            Set(ByVal value As Byte())
                Dim hasChanged = False
                value = PropertyModify("imagebits", value)

                ' No content comparison is made for the byte array, so every assignment notifies,
                ' even of the same array.
                hasChanged = True
                If hasChanged Then
                    _imagebits = value
                    Me.PropertyHasChanged("imagebits")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Names and types of the accepted dictionary keys, passed to DDbase.SanitizeDictionary. It
        ''' has seven entries, so the initial capacity of 6 is exceeded once.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim tmp As New Dictionary(Of String, Type)(6)
            tmp("stock_attribute_value_no") = GetType(Integer)
            tmp("stock_attribute_no") = GetType(Nullable(Of Integer))
            tmp("Stock_Attribute_") = GetType(Nullable(Of Integer))
            tmp("atr_value") = GetType(String)
            tmp("atr_value2") = GetType(String)
            tmp("orderer") = GetType(Integer)
            tmp("imagebits") = GetType(Byte())
            Return tmp
        End Function

        Public Shared Shadows Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return DDbase.SanitizeDictionary(_Fields(), dict)
        End Function

        ''' <summary>
        ''' Writes fields directly and skips the setters, so there is no truncation, 0-to-Nothing
        ''' rule, existence check, notification or cache clearing. Keys missing from dict leave
        ''' their fields unchanged.
        ''' </summary>
        Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim colvalue As Object = Nothing
            If dict.TryGetValue("stock_attribute_value_no", colvalue) Then
                If colvalue Is System.DBNull.Value Then
                    ' Assigning Nothing to an Integer stores 0, so a DBNull key reads back as 0.
                    Me._stock_attribute_value_no = Nothing
                Else
                    Me._stock_attribute_value_no = CType(colvalue, Integer)
                End If
            End If
            If dict.TryGetValue("stock_attribute_no", colvalue) Then
                If colvalue Is System.DBNull.Value Then
                    Me._stock_attribute_no = Nothing
                Else
                    Me._stock_attribute_no = CType(colvalue, Nullable(Of Integer))
                End If
            End If
            If dict.TryGetValue("atr_value", colvalue) Then
                If colvalue Is System.DBNull.Value Then
                    Me._atr_value = Nothing
                Else
                    Me._atr_value = CType(colvalue, String)
                End If
            End If
            If dict.TryGetValue("atr_value2", colvalue) Then
                If colvalue Is System.DBNull.Value Then
                    Me._atr_value2 = Nothing
                Else
                    Me._atr_value2 = CType(colvalue, String)
                End If
            End If
            If dict.TryGetValue("orderer", colvalue) Then
                If colvalue Is System.DBNull.Value Then
                    ' Here too DBNull becomes 0 rather than a missing value.
                    Me._orderer = Nothing
                Else
                    Me._orderer = CType(colvalue, Integer)
                End If
            End If
            If dict.TryGetValue("imagebits", colvalue) Then
                If colvalue Is System.DBNull.Value Then
                    Me._imagebits = Nothing
                Else
                    Me._imagebits = CType(colvalue, Byte())
                End If
            End If
        End Sub

        ''' <summary>
        ''' The round-trip partner of _FromDictionary, using the same keys. It returns raw fields,
        ''' with Nothing rather than DBNull for a missing link, and omits the cached
        ''' Stock_Attribute_ object.
        ''' </summary>
        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(6)
            dict("stock_attribute_value_no") = Me._stock_attribute_value_no
            dict("stock_attribute_no") = Me._stock_attribute_no
            dict("atr_value") = Me._atr_value
            dict("atr_value2") = Me._atr_value2
            dict("orderer") = Me._orderer
            dict("imagebits") = Me._imagebits
            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals. Columns absent from it are skipped and keep
        ''' their current values, so a query selecting only some columns updates only those fields.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
            Dim pos As Integer = 0
            If colidx.TryGetValue("stock_attribute_value_no", pos) Then
                If reader.IsDBNull(pos) Then
                    Me._stock_attribute_value_no = Nothing
                Else
                    Me._stock_attribute_value_no = reader.GetInt32(pos)
                End If
            End If
            If colidx.TryGetValue("stock_attribute_no", pos) Then
                If reader.IsDBNull(pos) Then
                    Me._stock_attribute_no = Nothing
                Else
                    ' GetInt32 needs the column to be a 32-bit integer in the reader; other
                    ' numeric types are not converted.
                    Me._stock_attribute_no = reader.GetInt32(pos)
                End If
            End If
            If colidx.TryGetValue("atr_value", pos) Then
                If reader.IsDBNull(pos) Then
                    Me._atr_value = Nothing
                Else
                    Me._atr_value = reader.GetString(pos)
                End If
            End If
            If colidx.TryGetValue("atr_value2", pos) Then
                If reader.IsDBNull(pos) Then
                    Me._atr_value2 = Nothing
                Else
                    Me._atr_value2 = reader.GetString(pos)
                End If
            End If
            If colidx.TryGetValue("orderer", pos) Then
                If reader.IsDBNull(pos) Then
                    Me._orderer = Nothing
                Else
                    Me._orderer = reader.GetInt32(pos)
                End If
            End If
            If colidx.TryGetValue("imagebits", pos) Then
                If reader.IsDBNull(pos) Then
                    Me._imagebits = Nothing
                Else
                    ' GetValue returns Object, which is converted implicitly to Byte() on
                    ' assignment.
                    Me._imagebits = reader.GetValue(pos)
                End If
            End If
        End Sub
    End Class
End Namespace
