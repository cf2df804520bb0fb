' Maps one row of the C_TAX_SYSTEM table to a DDbase object. The row holds a numeric key, three
' text fields capped at 255 characters, two flags and an optional country reference. Each property
' setter passes the incoming value through PropertyModify and stores the result only when it
' differs from the current field, then calls PropertyHasChanged with the column name. The country
' reference is held both as the nullable countryno column and as a lazily loaded C_Country object;
' loadCountry, setCountry and the countryno setter keep the two in step. The serialization region
' fills or dumps the backing fields directly from a dictionary or a data reader, skipping the
' setters and their checks.
Imports System
Imports System.Data
Imports melredor.JSON
Imports System.Runtime.Serialization
Namespace DD.Common
    <Serializable()>
    <DataContract()>
    Public Class C_Tax_System
        Inherits DDbase

        ''' <summary>
        ''' Fixed table name reported for this entity; like the other double-underscore members it
        ''' is excluded from data-contract serialization.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __table As String
            Get
                Return "C_TAX_SYSTEM"
            End Get
        End Property

        ''' <summary>
        ''' Generic key accessor. The getter boxes taxsystemno. The setter converts with CInt, so an
        ''' Int64 12 or the string "12" both become 12. It then goes through the taxsystemno setter,
        ''' so the same PropertyModify step and change notification apply.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides Property __primarykey As Object
            Get
                Return Me.taxsystemno
            End Get
            Set(value As Object)
                Me.taxsystemno = CInt(value)
            End Set
        End Property

        ''' <summary>
        ''' Column name that pairs with the key returned by __primarykey.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "taxsystemno"
            End Get
        End Property

        ''' <summary>
        ''' Key rendered as plain decimal text; for example 42 gives "42", and an object whose key
        ''' is still 0 gives "0".
        ''' </summary>
        Public ReadOnly Property taxsystemno_NiceID As String
            Get
                Return Me.taxsystemno.ToString()
            End Get
        End Property


        Private _taxsystemno As Int32
        <DataMember()>
        Public Overridable Property taxsystemno() As Int32
            Get
                Return Me._taxsystemno
            End Get
            Set(value As Int32)
                ' _ch records whether a notification is due. For value types it is set only when
                ' the value returned by PropertyModify differs from the stored one, so assigning
                ' the same number twice raises nothing.
                Dim _ch As Boolean = False
                value = PropertyModify("taxsystemno", value)
                If Me._taxsystemno <> value Then
                    _ch = True
                End If
                If _ch Then
                    Me._taxsystemno = value
                    PropertyHasChanged("taxsystemno")
                End If
            End Set
        End Property

        Private _description As String
        <DataMember()>
        Public Overridable Property description() As String
            Get
                Return Me._description
            End Get
            Set(value As String)
                Dim _ch As Boolean = False
                ' Text longer than 255 characters is cut to its first 255 and the change flag is
                ' forced on. A 300-character value whose first 255 characters equal the stored
                ' text therefore still raises PropertyHasChanged.
                If (Not value Is Nothing) AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    _ch = True
                End If
                ' PropertyModify runs after truncation, and its result, not the caller's value, is
                ' what gets compared and stored.
                value = PropertyModify("description", value)
                ' Null-safe comparison: null replacing null is no change, and null replacing text
                ' is a change. Otherwise String.Equals compares ordinally and case-sensitively, so
                ' "abc" replacing "ABC" counts as a change.
                If value Is Nothing Then
                    If Not Me._description Is Nothing Then _ch = True
                ElseIf Not value.Equals(Me._description) Then
                    _ch = True
                End If
                If _ch Then
                    Me._description = value
                    PropertyHasChanged("description")
                End If
            End Set
        End Property

        Private _name_short As String
        <DataMember()>
        Public Overridable Property name_short() As String
            Get
                Return Me._name_short
            End Get
            Set(value As String)
                Dim _ch As Boolean = False
                ' Same 255-character cap and forced notification as description.
                If (Not value Is Nothing) AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    _ch = True
                End If
                value = PropertyModify("name_short", value)
                If value Is Nothing Then
                    If Not Me._name_short Is Nothing Then _ch = True
                ElseIf Not value.Equals(Me._name_short) Then
                    _ch = True
                End If
                If _ch Then
                    Me._name_short = value
                    PropertyHasChanged("name_short")
                End If
            End Set
        End Property

        Private _name_long As String
        <DataMember()>
        Public Overridable Property name_long() As String
            Get
                Return Me._name_long
            End Get
            Set(value As String)
                Dim _ch As Boolean = False
                ' Same 255-character cap and forced notification as description and name_short.
                If (Not value Is Nothing) AndAlso value.Length > 255 Then
                    value = value.Substring(0, 255)
                    _ch = True
                End If
                value = PropertyModify("name_long", value)
                If value Is Nothing Then
                    If Not Me._name_long Is Nothing Then _ch = True
                ElseIf Not value.Equals(Me._name_long) Then
                    _ch = True
                End If
                If _ch Then
                    Me._name_long = value
                    PropertyHasChanged("name_long")
                End If
            End Set
        End Property

        Private _inclusive As Boolean
        <DataMember()>
        Public Overridable Property inclusive() As Boolean
            Get
                Return Me._inclusive
            End Get
            Set(value As Boolean)
                Dim _ch As Boolean = False
                ' The flag is stored and announced only when the value returned by PropertyModify
                ' differs from the current one.
                value = PropertyModify("inclusive", value)
                If Me._inclusive <> value Then
                    _ch = True
                End If
                If _ch Then
                    Me._inclusive = value
                    PropertyHasChanged("inclusive")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Optional foreign key to C_COUNTRY; Nothing means no country, and _Country caches the
        ''' object it points to.
        ''' </summary>
        Private _countryno As Int32?
        <DataMember()>
        Public Overridable Property countryno() As Int32?
            Get
                Return Me._countryno
            End Get
            Set(value As Int32?)
                Dim _ch As Boolean = False
                ' Zero is normalised to Nothing before PropertyModify, so assigning 0 clears the
                ' reference rather than pointing it at row 0.
                If value IsNot Nothing AndAlso value = 0 Then
                    value = Nothing
                End If
                value = PropertyModify("countryno", value)
                ' Nullable comparison: clearing an already empty value is no change, but clearing
                ' a set one is. Equals on Int32? compares the numbers, so 5 replacing 5 is no
                ' change.
                If Not value.HasValue Then
                    If Me._countryno.HasValue Then _ch = True
                ElseIf Not value.Equals(Me._countryno) Then
                    _ch = True
                End If
                If _ch Then
                    ' The existence query runs only when the value changes, a data context is
                    ' attached, the value is non-null, the context is not loading and
                    ' __checkForeignExists is on. A missing country throws before any field is
                    ' touched, leaving the old number and cached object in place.
                    If Not _ddx Is Nothing AndAlso value.HasValue AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of melredor.Common.C_Country)(value) Then
                        Throw New DatabaseNotFoundException(String.Format("C_COUNTRY #{0} Does Not Exist In Database [C_Tax_System]", value))
                    End If
                    ' Dropping the cached object makes the next Country access or loadCountry call
                    ' fetch the row for the new number.
                    Me._Country = Nothing
                    Me._countryno = value
                    PropertyHasChanged("countryno")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Lazily loaded country object; Nothing means either not yet loaded or no country.
        ''' </summary>
        Private _Country As melredor.Common.C_Country = Nothing
        <System.ComponentModel.Browsable(True)> _
        <Newtonsoft.Json.JsonIgnoreAttribute()> _
        <IgnoreDataMember()>
        Public Overridable ReadOnly Property Country() As melredor.Common.C_Country
            Get
                ' No key means no country, whatever __AutoLoad says.
                If (Not Me._countryno.HasValue) Then Return Nothing

                ' With __AutoLoad on, a missing object is fetched on first access; if loadCountry
                ' then finds no data context it returns quietly and this getter yields Nothing.
                ' With __AutoLoad off, callers must call loadCountry first or the getter throws.
                If Me._Country Is Nothing AndAlso Me.__AutoLoad Then
                    loadCountry()
                ElseIf Me._Country Is Nothing Then
                    Throw New Exception("Attempted to access Country before calling loadCountry [C_COUNTRY]")
                End If

                Return Me._Country
            End Get
        End Property

        ''' <summary>
        ''' Reads through the public countryno getter; an empty reference yields Nothing rather than
        ''' an empty string.
        ''' </summary>
        Public ReadOnly Property countryno_NiceID As System.String
            Get
                If (Not Me.countryno.HasValue) Then Return Nothing
                Return Me.countryno.ToString()
            End Get
        End Property

        ''' <summary>
        ''' True once any C_Country object is cached, whether it came from loadCountry or
        ''' setCountry.
        ''' </summary>
        Public Function isloadedCountry() As Boolean
            If Me._Country Is Nothing Then Return False
            Return True
        End Function

        ''' <summary>
        ''' Drops only the cached object and keeps countryno, so a later load fetches the same row
        ''' again.
        ''' </summary>
        Sub unloadCountry()
            Me._Country = Nothing
        End Sub

        ''' <summary>
        ''' reload forces a fresh fetch even when an object is cached. cached chooses the context's
        ''' LoadCached over Load.
        ''' </summary>
        Sub loadCountry(Optional ByVal reload As Boolean = False, Optional ByVal cached As Boolean = False)
            Dim _ddx As MelreDorContext = Me._ddx
            ' Without a data context, auto-loading objects give up silently while others throw.
            If _ddx Is Nothing AndAlso Me.__AutoLoad Then Exit Sub
            If _ddx Is Nothing Then Throw New Exception("_ddx DataContext not set - loadCountry")
            If Not Me._countryno.HasValue Then
                Me._Country = Nothing
                Exit Sub
            End If

            ' A cached object is reused only if reload is False and its key still equals
            ' countryno. For example, a cached country 5 with countryno now 7 falls through and
            ' loads 7. The empty reload branch also falls through to a fetch.
            If Not Me._Country Is Nothing Then
                If reload Then

                ElseIf Me._Country.__primarykey <> Me._countryno Then
                    'fall through - reload
                Else
                    Exit Sub 'don't reload - already loaded
                End If
            End If

            If cached Then
                Me._Country = _ddx.LoadCached(Of melredor.Common.C_Country)(Me._countryno)
            Else
                Me._Country = _ddx.Load(Of melredor.Common.C_Country)(Me._countryno)
            End If
        End Sub

        ''' <summary>
        ''' Assigns the country object directly and derives countryno from its key, bypassing
        ''' PropertyModify and the existence check in the countryno setter.
        ''' </summary>
        Sub setCountry(ob As melredor.Common.C_Country)
            Dim _ch As Boolean
            ' First decide from the object reference: a different object counts as a change, and
            ' so does having nothing cached before.
            If isloadedCountry() Then
                If Me.Country IsNot ob Then
                    _ch = True
                Else
                    _ch = False
                End If
            Else
                _ch = True
            End If
            Me._Country = ob
            ' Then the key decides. Nothing clears countryno, keeping the earlier decision. A
            ' country whose key already equals countryno suppresses notification, and any other
            ' key is copied and notifies. For example, with countryno 5, setCountry(country 7)
            ' stores 7 and raises PropertyHasChanged("countryno").
            If ob Is Nothing Then
                Me._countryno = Nothing
            ElseIf Me._countryno.HasValue AndAlso Me._countryno = ob.__primarykey Then
                _ch = False
            Else
                Me._countryno = Convert.ToInt32(ob.__primarykey)
                _ch = True
            End If
            If _ch Then PropertyHasChanged("countryno")
        End Sub

        ''' <summary>
        ''' Stored and announced only when PropertyModify's result differs from the current flag.
        ''' </summary>
        Private _fixed As Boolean
        <DataMember()>
        Public Overridable Property [fixed]() As Boolean
            Get
                Return Me._fixed
            End Get
            Set(value As Boolean)
                Dim _ch As Boolean = False
                value = PropertyModify("fixed", value)
                If Me._fixed <> value Then
                    _ch = True
                End If
                If _ch Then
                    Me._fixed = value
                    PropertyHasChanged("fixed")
                End If
            End Set
        End Property

#Region "Serialization"

        ''' <summary>
        ''' Map from column name to type, handed to SanitizeDictionary; besides the stored columns
        ''' it lists Country, typed as the nullable key.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim dict As New Dictionary(Of String, Type)(7) From _
                {
                    {"taxsystemno", GetType(Int32)},
                    {"description", GetType(System.String)},
                    {"name_short", GetType(System.String)},
                    {"name_long", GetType(System.String)},
                    {"inclusive", GetType(System.Boolean)},
                    {"countryno", GetType(Int32?)},
                    {"Country", GetType(Int32?)},
                    {"fixed", GetType(System.Boolean)}
                }
            Return dict
        End Function

        ''' <summary>
        ''' Cleans an incoming dictionary against _Fields; _FromDictionary calls it when sanitize is
        ''' True.
        ''' </summary>
        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields, dict)
        End Function

        ''' <summary>
        ''' Writes the backing fields directly, so none of the setters run: no truncation, no
        ''' zero-to-Nothing rule, no foreign-key check and no PropertyHasChanged. Absent keys leave
        ''' a field as it was, and DBNull resets it to its default (0, False or Nothing).
        ''' </summary>
        Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim o As Object = Nothing
            If dict.TryGetValue("taxsystemno", o) Then
                If o Is DBNull.Value Then
                    Me._taxsystemno = CType(CType(Nothing, Int32), Int32)
                Else
                    ' CType converts the boxed value, so a numeric value within range is accepted,
                    ' while one that cannot become an Int32 throws.
                    Me._taxsystemno = CType(o, Int32)
                End If
            End If
            If dict.TryGetValue("description", o) Then
                If o Is DBNull.Value Then
                    Me._description = CType(Nothing, System.String)
                Else
                    Me._description = CType(o, System.String)
                End If
            End If
            If dict.TryGetValue("name_short", o) Then
                If o Is DBNull.Value Then
                    Me._name_short = CType(Nothing, System.String)
                Else
                    Me._name_short = CType(o, System.String)
                End If
            End If
            If dict.TryGetValue("name_long", o) Then
                If o Is DBNull.Value Then
                    Me._name_long = CType(Nothing, System.String)
                Else
                    Me._name_long = CType(o, System.String)
                End If
            End If
            If dict.TryGetValue("inclusive", o) Then
                If o Is DBNull.Value Then
                    Me._inclusive = CType(CType(Nothing, System.Boolean), System.Boolean)
                Else
                    Me._inclusive = CType(o, System.Boolean)
                End If
            End If
            ' Only the number is written and _Country is left as it is; loadCountry compares keys
            ' before reusing any cached object.
            If dict.TryGetValue("countryno", o) Then
                If o Is DBNull.Value Then
                    Me._countryno = CType(Nothing, Int32?)
                Else
                    Me._countryno = CType(o, Int32?)
                End If
            End If
            If dict.TryGetValue("fixed", o) Then
                If o Is DBNull.Value Then
                    Me._fixed = CType(CType(Nothing, System.Boolean), System.Boolean)
                Else
                    Me._fixed = CType(o, System.Boolean)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Snapshot of the stored columns taken from the backing fields; countryno is Nothing when
        ''' unset, and the Country object itself is not included.
        ''' </summary>
        Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
            Dim dict As New Dictionary(Of String, Object)(7) From _
                {
                    {"taxsystemno", Me._taxsystemno},
                    {"description", Me._description},
                    {"name_short", Me._name_short},
                    {"name_long", Me._name_long},
                    {"inclusive", Me._inclusive},
                    {"countryno", Me._countryno},
                    {"fixed", Me._fixed}
                }
            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals, and columns missing from it are skipped and
        ''' keep their current values. Like _FromDictionary, this bypasses the setters and leaves
        ''' _Country untouched.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
            Dim i As Integer = 0
            If colidx.TryGetValue("taxsystemno", i) Then
                ' SQL NULL becomes 0 for the key, False for the flags and Nothing for text and
                ' countryno.
                If reader.IsDBNull(i) Then
                    Me._taxsystemno = CType(Nothing, Int32)
                Else
                    Me._taxsystemno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("description", i) Then
                If reader.IsDBNull(i) Then
                    Me._description = CType(Nothing, System.String)
                Else
                    Me._description = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("name_short", i) Then
                If reader.IsDBNull(i) Then
                    Me._name_short = CType(Nothing, System.String)
                Else
                    Me._name_short = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("name_long", i) Then
                If reader.IsDBNull(i) Then
                    Me._name_long = CType(Nothing, System.String)
                Else
                    Me._name_long = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("inclusive", i) Then
                If reader.IsDBNull(i) Then
                    Me._inclusive = CType(Nothing, System.Boolean)
                Else
                    Me._inclusive = reader.GetBoolean(i)
                End If
            End If
            If colidx.TryGetValue("countryno", i) Then
                If reader.IsDBNull(i) Then
                    Me._countryno = CType(Nothing, Int32?)
                Else
                    ' GetInt32 is a typed read, so the column must come back as a 32-bit integer;
                    ' the result widens implicitly into Int32?.
                    Me._countryno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("fixed", i) Then
                If reader.IsDBNull(i) Then
                    Me._fixed = CType(Nothing, System.Boolean)
                Else
                    Me._fixed = reader.GetBoolean(i)
                End If
            End If
        End Sub

#End Region

    End Class

End Namespace
