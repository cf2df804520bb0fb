' Maps one row of the STOCK_VOLUME_DISCOUNT table onto an entity built on DDbase: an integer key,
' a name, and three pairs of quantity and discount-percentage decimals. Each public setter trims
' or bounds its input and passes it through PropertyModify. It calls PropertyHasChanged only when
' the stored value ends up different. Rows come in through _FromDictionary or _FromSQLReader, and
' both write the backing fields directly, so they skip the setters' bounding and change
' notification. _ToDictionary reads the same fields back out under the same column names, and the
' three overridden __ members give the base class the table name, key value and key column name.
Imports ddcore

Namespace DD.Stock
''' <summary>
''' DataContract serialization picks up only members marked DataMember, so the three __ members
''' below are kept out of the contract by IgnoreDataMember while the eight column properties are
''' included.
''' </summary>
<Serializable(), System.Runtime.Serialization.DataContract()>
  Public Class Stock_Volume_Discount
    Inherits DDbase


    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __table As String
      Get
        ' Must match the real table name, since it is the only place this class names its table to
        ' the base class.
        Return "STOCK_VOLUME_DISCOUNT"
      End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides Property __primarykey As Object
      Get
        Return stock_volume_discountno
      End Get
      Set(value As Object)
        stock_volume_discountno = value
      End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> _
    Public Overrides ReadOnly Property __pkcolname As String
      Get
        ' Has to stay identical to the dictionary key and column name used for the key in _Fields,
        ' _FromDictionary, _ToDictionary and _FromSQLReader.
        Return "stock_volume_discountno"
      End Get
    End Property

#Region "Primary Key"


    Private _stock_volume_discountno As Integer ' PK'ish (int) not null
    Public ReadOnly Property stock_volume_discountno_NiceID As String
      Get
        ' Plain integer text with no padding or prefix; a key of 0, which is also what a DBNull
        ' key loads as, gives "0".
        Return stock_volume_discountno.ToString
      End Get
    End Property

    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property stock_volume_discountno() As Integer
      Get
        Return _stock_volume_discountno
      End Get
      Set(ByVal Value As Integer)
        Dim changed As Boolean = False
        ' PropertyModify may replace the incoming value, and the comparison below uses whatever it
        ' returns, not what the caller passed.
        Value = PropertyModify("stock_volume_discountno", Value)
        If _stock_volume_discountno <> Value Then changed = True
        If changed = True Then
          _stock_volume_discountno = Value
          PropertyHasChanged("stock_volume_discountno")
        End If

      End Set
    End Property
#End Region

#Region "Properties"

    Private _name As String ' (varchar(255)) null
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property name() As String
      Get
        Return _name
      End Get
      Set(ByVal Value As String)
        Dim changed As Boolean = False
        ' Cuts the text to the 255 characters of the varchar column; a 300-character string keeps
        ' its first 255.
        If Not Value Is Nothing AndAlso Value.Length > 255 Then
          Value = Value.Substring(0, 255)
          ' Truncation marks the value as changed before any comparison, so PropertyHasChanged
          ' still fires even when the first 255 characters equal the current name.
          changed = True
        End If
        Value = PropertyModify("name", Value)
        ' Compares with Equals rather than <> so that Nothing and an empty string count as
        ' different, and a Nothing value never gets Equals called on it.
        If Value Is Nothing Then
          If Not _name Is Nothing Then changed = True
        Else
          If Not Value.Equals(_name) Then changed = True
        End If
        If changed = True Then
          _name = Value
          PropertyHasChanged("name")
        End If

      End Set
    End Property

    ''' <summary>
    ''' Although the column is nullable, the field is a plain Decimal, so a database NULL is held as
    ''' 0 and cannot be told apart from a real zero.
    ''' </summary>
    Private _level1_qty As Decimal ' (decimal(12,2)) null
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property level1_qty() As Decimal
      Get
        Return _level1_qty
      End Get
      Set(ByVal Value As Decimal)
        Dim changed As Boolean = False
        ' A decimal(12,2) column holds at most ten digits before the point, so an out-of-range
        ' value is replaced by the bound that MaxValuePrecisionScale returns for (12, 2) instead
        ' of failing later on save.
        If Value > MaxValuePrecisionScale(12, 2) Then
          ' The bounding is skipped while _ddx._loading is True, so a value set during loading is
          ' kept as given; with no _ddx at all it always applies.
          If _ddx Is Nothing OrElse _ddx._loading = False Then
            Value = MaxValuePrecisionScale(12, 2) ' Prevent database from throwing rounding error
          End If
        End If
        ' The lower bound follows the same rule as the upper one, including the exemption while
        ' loading.
        If Value < MinValuePrecisionScale(12, 2) Then
          If _ddx Is Nothing OrElse _ddx._loading = False Then
            Value = MinValuePrecisionScale(12, 2)
          End If
        End If
        ' Bounding happens before PropertyModify, so whatever PropertyModify returns is stored
        ' without being bounded again.
        Value = PropertyModify("level1_qty", Value)
        ' Equal values cause no assignment and no PropertyHasChanged call, so setting the same
        ' quantity twice records a single change at most.
        If _level1_qty <> Value Then changed = True
        If changed = True Then
          _level1_qty = Value
          PropertyHasChanged("level1_qty")
        End If

      End Set
    End Property

    ''' <summary>
    ''' The same bounding, loading exemption and change check as level1_qty apply here and to each
    ''' of the remaining level properties.
    ''' </summary>
    Private _level1_discount_perc As Decimal ' (decimal(12,2)) null
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property level1_discount_perc() As Decimal
      Get
        Return _level1_discount_perc
      End Get
      Set(ByVal Value As Decimal)
        Dim changed As Boolean = False
        If Value > MaxValuePrecisionScale(12, 2) Then
          If _ddx Is Nothing OrElse _ddx._loading = False Then
            Value = MaxValuePrecisionScale(12, 2) ' Prevent database from throwing rounding error
          End If
        End If
        If Value < MinValuePrecisionScale(12, 2) Then
          If _ddx Is Nothing OrElse _ddx._loading = False Then
            Value = MinValuePrecisionScale(12, 2)
          End If
        End If
        Value = PropertyModify("level1_discount_perc", Value)
        If _level1_discount_perc <> Value Then changed = True
        If changed = True Then
          _level1_discount_perc = Value
          PropertyHasChanged("level1_discount_perc")
        End If

      End Set
    End Property

    Private _level2_qty As Decimal ' (decimal(12,2)) null
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property level2_qty() As Decimal
      Get
        Return _level2_qty
      End Get
      Set(ByVal Value As Decimal)
        Dim changed As Boolean = False
        If Value > MaxValuePrecisionScale(12, 2) Then
          If _ddx Is Nothing OrElse _ddx._loading = False Then
            Value = MaxValuePrecisionScale(12, 2) ' Prevent database from throwing rounding error
          End If
        End If
        If Value < MinValuePrecisionScale(12, 2) Then
          If _ddx Is Nothing OrElse _ddx._loading = False Then
            Value = MinValuePrecisionScale(12, 2)
          End If
        End If
        Value = PropertyModify("level2_qty", Value)
        If _level2_qty <> Value Then changed = True
        If changed = True Then
          _level2_qty = Value
          PropertyHasChanged("level2_qty")
        End If

      End Set
    End Property

    Private _level2_discount_perc As Decimal ' (decimal(12,2)) null
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property level2_discount_perc() As Decimal
      Get
        Return _level2_discount_perc
      End Get
      Set(ByVal Value As Decimal)
        Dim changed As Boolean = False
        If Value > MaxValuePrecisionScale(12, 2) Then
          If _ddx Is Nothing OrElse _ddx._loading = False Then
            Value = MaxValuePrecisionScale(12, 2) ' Prevent database from throwing rounding error
          End If
        End If
        If Value < MinValuePrecisionScale(12, 2) Then
          If _ddx Is Nothing OrElse _ddx._loading = False Then
            Value = MinValuePrecisionScale(12, 2)
          End If
        End If
        Value = PropertyModify("level2_discount_perc", Value)
        If _level2_discount_perc <> Value Then changed = True
        If changed = True Then
          _level2_discount_perc = Value
          PropertyHasChanged("level2_discount_perc")
        End If

      End Set
    End Property

    Private _level3_qty As Decimal ' (decimal(12,2)) null
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property level3_qty() As Decimal
      Get
        Return _level3_qty
      End Get
      Set(ByVal Value As Decimal)
        Dim changed As Boolean = False
        If Value > MaxValuePrecisionScale(12, 2) Then
          If _ddx Is Nothing OrElse _ddx._loading = False Then
            Value = MaxValuePrecisionScale(12, 2) ' Prevent database from throwing rounding error
          End If
        End If
        If Value < MinValuePrecisionScale(12, 2) Then
          If _ddx Is Nothing OrElse _ddx._loading = False Then
            Value = MinValuePrecisionScale(12, 2)
          End If
        End If
        Value = PropertyModify("level3_qty", Value)
        If _level3_qty <> Value Then changed = True
        If changed = True Then
          _level3_qty = Value
          PropertyHasChanged("level3_qty")
        End If

      End Set
    End Property

    Private _level3_discount_perc As Decimal ' (decimal(12,2)) null
    <System.Runtime.Serialization.DataMember()> _
    Public Overridable Property level3_discount_perc() As Decimal
      Get
        Return _level3_discount_perc
      End Get
      Set(ByVal Value As Decimal)
        Dim changed As Boolean = False
        If Value > MaxValuePrecisionScale(12, 2) Then
          If _ddx Is Nothing OrElse _ddx._loading = False Then
            Value = MaxValuePrecisionScale(12, 2) ' Prevent database from throwing rounding error
          End If
        End If
        If Value < MinValuePrecisionScale(12, 2) Then
          If _ddx Is Nothing OrElse _ddx._loading = False Then
            Value = MinValuePrecisionScale(12, 2)
          End If
        End If
        Value = PropertyModify("level3_discount_perc", Value)
        If _level3_discount_perc <> Value Then changed = True
        If changed = True Then
          _level3_discount_perc = Value
          PropertyHasChanged("level3_discount_perc")
        End If

      End Set
    End Property

#End Region


    ''' <summary>
    ''' Lists every column with its .NET type for SanitizeDictionary, building a new dictionary on
    ''' each call; a column added to the class has to be added here and to the three methods below,
    ''' with the same key spelling.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim ret As New Dictionary(Of String, Type)(8)
      ret("stock_volume_discountno") = GetType(Integer)
      ret("name") = GetType(String)
      ret("level1_qty") = GetType(Decimal)
      ret("level1_discount_perc") = GetType(Decimal)
      ret("level2_qty") = GetType(Decimal)
      ret("level2_discount_perc") = GetType(Decimal)
      ret("level3_qty") = GetType(Decimal)
      ret("level3_discount_perc") = GetType(Decimal)
      Return ret
    End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
      Return SanitizeDictionary(_Fields, dict)
    End Function
    ''' <summary>
    ''' Keys that are missing from dict leave their fields untouched, so a partial dictionary
    ''' updates only the columns it names and the rest keep their earlier values.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
      ' Sanitizing is off by default, so callers that pass unchecked data must ask for it.
      If sanitize = True Then
        dict = _SanitizeDictionary(dict)
      End If
      Dim value As Object = Nothing
      If dict.TryGetValue("stock_volume_discountno", value) Then
        If value Is System.DBNull.Value Then
          ' Assigning Nothing to an Integer field stores 0, so a DBNull key loads as key 0.
          _stock_volume_discountno = Nothing
        Else
          ' CInt and CDec throw if the value cannot be converted, which stops the load partway,
          ' leaving the earlier fields already assigned.
          _stock_volume_discountno = CInt(value)
        End If
      End If
      If dict.TryGetValue("name", value) Then
        If value Is System.DBNull.Value Then
          _name = Nothing
        Else
          _name = CStr(value)
        End If
      End If
      If dict.TryGetValue("level1_qty", value) Then
        If value Is System.DBNull.Value Then
          ' Nothing becomes 0 for a Decimal field, matching how a NULL column reads back.
          _level1_qty = Nothing
        Else
          ' Stored straight into the field with no bounding, PropertyModify or change
          ' notification, unlike the level1_qty setter.
          _level1_qty = CDec(value)
        End If
      End If
      If dict.TryGetValue("level1_discount_perc", value) Then
        If value Is System.DBNull.Value Then
          _level1_discount_perc = Nothing
        Else
          _level1_discount_perc = CDec(value)
        End If
      End If
      If dict.TryGetValue("level2_qty", value) Then
        If value Is System.DBNull.Value Then
          _level2_qty = Nothing
        Else
          _level2_qty = CDec(value)
        End If
      End If
      If dict.TryGetValue("level2_discount_perc", value) Then
        If value Is System.DBNull.Value Then
          _level2_discount_perc = Nothing
        Else
          _level2_discount_perc = CDec(value)
        End If
      End If
      If dict.TryGetValue("level3_qty", value) Then
        If value Is System.DBNull.Value Then
          _level3_qty = Nothing
        Else
          _level3_qty = CDec(value)
        End If
      End If
      If dict.TryGetValue("level3_discount_perc", value) Then
        If value Is System.DBNull.Value Then
          _level3_discount_perc = Nothing
        Else
          _level3_discount_perc = CDec(value)
        End If
      End If
    End Sub
    ''' <summary>
    ''' Values come from the backing fields, so a NULL name is written as Nothing rather than
    ''' DBNull, and NULL decimals appear as 0; the capacity of 8 matches the eight columns.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
      Dim dict As New Dictionary(Of String, Object)(8)
      dict("stock_volume_discountno") = _stock_volume_discountno
      dict("name") = _name
      dict("level1_qty") = _level1_qty
      dict("level1_discount_perc") = _level1_discount_perc
      dict("level2_qty") = _level2_qty
      dict("level2_discount_perc") = _level2_discount_perc
      dict("level3_qty") = _level3_qty
      dict("level3_discount_perc") = _level3_discount_perc
      Return dict
    End Function

		''' <summary>
		''' colidx maps column names to reader ordinals, so only columns present in the query are
		''' read and any others keep their current values.
		''' </summary>
		Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
			Dim idx As Integer = 0
			If colidx.TryGetValue("stock_volume_discountno", idx) Then
				If reader.IsDBNull(idx) Then
					_stock_volume_discountno = Nothing
				Else
					' GetInt32 requires the column to hold a 32-bit integer; another numeric type
					' makes the reader throw instead of converting.
					_stock_volume_discountno = reader.GetInt32(idx)
				End If
			End If
			If colidx.TryGetValue("name", idx) Then
				If reader.IsDBNull(idx) Then
					_name = Nothing
				Else
					_name = reader.GetString(idx)
				End If
			End If
			If colidx.TryGetValue("level1_qty", idx) Then
				If reader.IsDBNull(idx) Then
					_level1_qty = Nothing
				Else
					' Only the upper bound is applied on read, through Math.Min; a value below
					' MinValuePrecisionScale(12, 2) is loaded unchanged, and like the dictionary
					' path this bypasses the setter and its change tracking.
					_level1_qty = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
				End If
			End If
			If colidx.TryGetValue("level1_discount_perc", idx) Then
				If reader.IsDBNull(idx) Then
					_level1_discount_perc = Nothing
				Else
					_level1_discount_perc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
				End If
			End If
			If colidx.TryGetValue("level2_qty", idx) Then
				If reader.IsDBNull(idx) Then
					_level2_qty = Nothing
				Else
					_level2_qty = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
				End If
			End If
			If colidx.TryGetValue("level2_discount_perc", idx) Then
				If reader.IsDBNull(idx) Then
					_level2_discount_perc = Nothing
				Else
					_level2_discount_perc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
				End If
			End If
			If colidx.TryGetValue("level3_qty", idx) Then
				If reader.IsDBNull(idx) Then
					_level3_qty = Nothing
				Else
					_level3_qty = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
				End If
			End If
			If colidx.TryGetValue("level3_discount_perc", idx) Then
				If reader.IsDBNull(idx) Then
					_level3_discount_perc = Nothing
				Else
					' Same upper-bound-only rule as the other decimal columns, so a discount read
					' from the database is never above the (12, 2) bound but may be below the
					' lower one.
					_level3_discount_perc = Math.Min(reader.GetDecimal(idx), MaxValuePrecisionScale(12, 2))
				End If
			End If
		End Sub

  End Class
End Namespace
