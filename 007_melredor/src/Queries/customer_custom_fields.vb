' Holds one row of the DBMASTER select defined below: aktief, dbcode, two name columns, custno,
' and four custom slots each of Boolean, String, Integer? and DateTime?. A row is filled either
' from an open data reader through _FromSQLReader, which uses a map from column name to ordinal,
' or from a name/value dictionary through _FromDictionary. _ToDictionary turns the row back into
' the same 21 keys. Both loaders write the private backing fields directly, so loading raises no
' PropertyHasChanged, while the public setters raise it only when the value really differs. The
' select and count SQL texts are built on first read and then kept in shared fields for every
' instance.
Namespace Queries
Public Class customer_custom_fields
    Inherits DDBaseGeneric(Of customer_custom_fields)

#Region " Properties "

    ''' <summary>
    ''' Metadata members carry IgnoreDataMember, so data-contract serialization writes only the
    ''' DataMember columns below.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> Public ReadOnly Property __qhash As String
        Get
            ' Returns the same fixed literal on every read; nothing in this class derives it from
            ' the columns or checks it.
            Return "58fb506276f58a7afd4fa3259642c4fb02010191"
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __table As String
        Get
            ' No table name is reported; every read returns Nothing.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The row carries no primary key value: the getter always returns Nothing and the setter drops
    ''' whatever is assigned, so a value set here cannot be read back.
    ''' </summary>
    <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides Property __primarykey As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)
            'nothing
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __pkcolname As String
        Get
            ' Returns an empty string rather than Nothing, unlike __table and __primarykey above.
            Return ""
        End Get
    End Property

#End Region

#Region " Columns "

    ''' <summary>
    ''' Backing field for aktief; being a plain Boolean it is False until loaded or set, and a NULL
    ''' column also leaves it False (see the loaders).
    ''' </summary>
    Private _aktief As Boolean
    ''' <summary>
    ''' DataMember puts the column into data-contract serialization; Overridable lets a derived type
    ''' wrap the getter or setter.
    ''' </summary>
    <System.Runtime.Serialization.DataMember()> Public Overridable Property aktief() As Boolean
        Get
            Return _aktief
        End Get
        Set(value As Boolean)
            ' Change check for a value type: Boolean has no null state, so a plain comparison is
            ' enough. Example: stored False, assigning False raises nothing; assigning True stores
            ' it and raises one notification.
            Dim changed As Boolean = False
            If Not _aktief = value Then
                changed = True
            End If

            If changed Then
                _aktief = value
                ' The field is written before the notification, so anything reading aktief in
                ' response already sees the new value.
                PropertyHasChanged("aktief")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Backing field for dbcode; Nothing until loaded or set.
    ''' </summary>
    Private _dbcode As String
    <System.Runtime.Serialization.DataMember()> Public Overridable Property dbcode() As String
        Get
            Return _dbcode
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' Null handling for reference values: Nothing over Nothing is no change, Nothing over
            ' a string is a change, and the ElseIf is only reached with a non-null value, so
            ' Equals is never called on Nothing.
            If value Is Nothing Then
                If Not _dbcode Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_dbcode) Then
                ' String.Equals compares ordinally and case-sensitively, so AB replaced by ab
                ' counts as a change; Equals against a stored Nothing returns False, so a first
                ' assignment also notifies.
                changed = True
            End If

            If changed Then
                _dbcode = value
                ' The literal passed to PropertyHasChanged is not checked against the property, so
                ' renaming the property means updating this string by hand.
                PropertyHasChanged("dbcode")
            End If
        End Set
    End Property

    Private _nameregistered As String
    <System.Runtime.Serialization.DataMember()> Public Overridable Property nameregistered() As String
        Get
            Return _nameregistered
        End Get
        Set(value As String)
            ' Same null-aware, case-sensitive check as dbcode.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _nameregistered Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_nameregistered) Then
                changed = True
            End If

            If changed Then
                _nameregistered = value
                PropertyHasChanged("nameregistered")
            End If
        End Set
    End Property

    Private _name As String
    <System.Runtime.Serialization.DataMember()> Public Overridable Property name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            ' Same null-aware, case-sensitive check as dbcode.
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _name Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_name) Then
                changed = True
            End If

            If changed Then
                _name = value
                PropertyHasChanged("name")
            End If
        End Set
    End Property

    ''' <summary>
    ''' custno is Integer? so a NULL column stays distinguishable from 0.
    ''' </summary>
    Private _custno As Integer?
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custno() As Integer?
        Get
            Return _custno
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
            ' For Integer? the first branch handles the empty case; otherwise Nullable Equals
            ' compares against the boxed stored value. Example: stored Nothing, assigning 5 gives
            ' 5.Equals(Nothing) = False, so it changes; stored 5, assigning 5 gives True and
            ' nothing is raised.
            If value Is Nothing Then
                If Not _custno Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_custno) Then
                changed = True
            End If

            If changed Then
                _custno = value
                PropertyHasChanged("custno")
            End If
        End Set
    End Property

    ''' <summary>
    ''' First of four custom Boolean slots; each uses the same plain compare-then-notify setter as
    ''' aktief.
    ''' </summary>
    Private _custom_bool_1 As Boolean
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_bool_1() As Boolean
        Get
            Return _custom_bool_1
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If Not _custom_bool_1 = value Then
                changed = True
            End If

            If changed Then
                _custom_bool_1 = value
                PropertyHasChanged("custom_bool_1")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Second custom Boolean slot; False until loaded or set, like the others.
    ''' </summary>
    Private _custom_bool_2 As Boolean
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_bool_2() As Boolean
        Get
            Return _custom_bool_2
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If Not _custom_bool_2 = value Then
                changed = True
            End If

            If changed Then
                _custom_bool_2 = value
                PropertyHasChanged("custom_bool_2")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Third custom Boolean slot, same setter pattern.
    ''' </summary>
    Private _custom_bool_3 As Boolean
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_bool_3() As Boolean
        Get
            Return _custom_bool_3
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If Not _custom_bool_3 = value Then
                changed = True
            End If

            If changed Then
                _custom_bool_3 = value
                PropertyHasChanged("custom_bool_3")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fourth custom Boolean slot, same setter pattern.
    ''' </summary>
    Private _custom_bool_4 As Boolean
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_bool_4() As Boolean
        Get
            Return _custom_bool_4
        End Get
        Set(value As Boolean)
            Dim changed As Boolean = False
            If Not _custom_bool_4 = value Then
                changed = True
            End If

            If changed Then
                _custom_bool_4 = value
                PropertyHasChanged("custom_bool_4")
            End If
        End Set
    End Property

    ''' <summary>
    ''' First of four custom String slots, each with the null-aware, case-sensitive check used by
    ''' dbcode.
    ''' </summary>
    Private _custom_str_1 As String
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_str_1() As String
        Get
            Return _custom_str_1
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            ' Example: stored Nothing, assigning an empty string is a change, because the value is
            ' not Nothing and String.Equals(Nothing) is False.
            If value Is Nothing Then
                If Not _custom_str_1 Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_custom_str_1) Then
                changed = True
            End If

            If changed Then
                _custom_str_1 = value
                PropertyHasChanged("custom_str_1")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Second custom String slot, same setter pattern.
    ''' </summary>
    Private _custom_str_2 As String
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_str_2() As String
        Get
            Return _custom_str_2
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _custom_str_2 Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_custom_str_2) Then
                changed = True
            End If

            If changed Then
                _custom_str_2 = value
                PropertyHasChanged("custom_str_2")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Third custom String slot, same setter pattern.
    ''' </summary>
    Private _custom_str_3 As String
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_str_3() As String
        Get
            Return _custom_str_3
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _custom_str_3 Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_custom_str_3) Then
                changed = True
            End If

            If changed Then
                _custom_str_3 = value
                PropertyHasChanged("custom_str_3")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fourth custom String slot, same setter pattern.
    ''' </summary>
    Private _custom_str_4 As String
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_str_4() As String
        Get
            Return _custom_str_4
        End Get
        Set(value As String)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _custom_str_4 Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_custom_str_4) Then
                changed = True
            End If

            If changed Then
                _custom_str_4 = value
                PropertyHasChanged("custom_str_4")
            End If
        End Set
    End Property

    ''' <summary>
    ''' First of four custom Integer? slots, each compared like custno.
    ''' </summary>
    Private _custom_int_1 As Integer?
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_int_1() As Integer?
        Get
            Return _custom_int_1
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
            ' Assigning Nothing over Nothing is no change; Nothing over a stored 3 is a change and
            ' notifies.
            If value Is Nothing Then
                If Not _custom_int_1 Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_custom_int_1) Then
                changed = True
            End If

            If changed Then
                _custom_int_1 = value
                PropertyHasChanged("custom_int_1")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Second custom Integer? slot, same setter pattern.
    ''' </summary>
    Private _custom_int_2 As Integer?
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_int_2() As Integer?
        Get
            Return _custom_int_2
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _custom_int_2 Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_custom_int_2) Then
                changed = True
            End If

            If changed Then
                _custom_int_2 = value
                PropertyHasChanged("custom_int_2")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Third custom Integer? slot, same setter pattern.
    ''' </summary>
    Private _custom_int_3 As Integer?
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_int_3() As Integer?
        Get
            Return _custom_int_3
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _custom_int_3 Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_custom_int_3) Then
                changed = True
            End If

            If changed Then
                _custom_int_3 = value
                PropertyHasChanged("custom_int_3")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fourth custom Integer? slot, same setter pattern.
    ''' </summary>
    Private _custom_int_4 As Integer?
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_int_4() As Integer?
        Get
            Return _custom_int_4
        End Get
        Set(value As Integer?)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _custom_int_4 Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_custom_int_4) Then
                changed = True
            End If

            If changed Then
                _custom_int_4 = value
                PropertyHasChanged("custom_int_4")
            End If
        End Set
    End Property

    ''' <summary>
    ''' First of four custom DateTime? slots, compared like the nullable integers.
    ''' </summary>
    Private _custom_date_1 As DateTime?
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_date_1() As DateTime?
        Get
            Return _custom_date_1
        End Get
        Set(value As DateTime?)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _custom_date_1 Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_custom_date_1) Then
                changed = True
            End If

            If changed Then
                _custom_date_1 = value
                PropertyHasChanged("custom_date_1")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Second custom DateTime? slot, same setter pattern.
    ''' </summary>
    Private _custom_date_2 As DateTime?
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_date_2() As DateTime?
        Get
            Return _custom_date_2
        End Get
        Set(value As DateTime?)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _custom_date_2 Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_custom_date_2) Then
                changed = True
            End If

            If changed Then
                _custom_date_2 = value
                PropertyHasChanged("custom_date_2")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Third custom DateTime? slot, same setter pattern.
    ''' </summary>
    Private _custom_date_3 As DateTime?
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_date_3() As DateTime?
        Get
            Return _custom_date_3
        End Get
        Set(value As DateTime?)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _custom_date_3 Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_custom_date_3) Then
                changed = True
            End If

            If changed Then
                _custom_date_3 = value
                PropertyHasChanged("custom_date_3")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fourth custom DateTime? slot, same setter pattern.
    ''' </summary>
    Private _custom_date_4 As DateTime?
    <System.Runtime.Serialization.DataMember()> Public Overridable Property custom_date_4() As DateTime?
        Get
            Return _custom_date_4
        End Get
        Set(value As DateTime?)
            Dim changed As Boolean = False
            If value Is Nothing Then
                If Not _custom_date_4 Is Nothing Then
                    changed = True
                End If
            ElseIf Not value.Equals(_custom_date_4) Then
                changed = True
            End If

            If changed Then
                _custom_date_4 = value
                PropertyHasChanged("custom_date_4")
            End If
        End Set
    End Property


#End Region


#Region " Standard Serialize/Deserialize "

    ''' <summary>
    ''' Lists each column name with its CLR type: 5 base columns plus 4 slots of 4 types gives the
    ''' 21 entries the dictionary is sized for. The names match the keys written by _ToDictionary
    ''' and read by _FromDictionary one-to-one. Nullable types mark columns whose NULL survives
    ''' loading; the Boolean columns are non-nullable. A new dictionary is built on every call, so a
    ''' caller that edits it does not affect later calls.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
        Dim tmp As New Dictionary(Of String, System.Type)(21)


        tmp("aktief") = GetType(Boolean)
        tmp("dbcode") = GetType(String)
        tmp("nameregistered") = GetType(String)
        tmp("name") = GetType(String)
        tmp("custno") = GetType(Integer?)
        tmp("custom_bool_1") = GetType(Boolean)
        tmp("custom_bool_2") = GetType(Boolean)
        tmp("custom_bool_3") = GetType(Boolean)
        tmp("custom_bool_4") = GetType(Boolean)
        tmp("custom_str_1") = GetType(String)
        tmp("custom_str_2") = GetType(String)
        tmp("custom_str_3") = GetType(String)
        tmp("custom_str_4") = GetType(String)
        tmp("custom_int_1") = GetType(Integer?)
        tmp("custom_int_2") = GetType(Integer?)
        tmp("custom_int_3") = GetType(Integer?)
        tmp("custom_int_4") = GetType(Integer?)
        tmp("custom_date_1") = GetType(DateTime?)
        tmp("custom_date_2") = GetType(DateTime?)
        tmp("custom_date_3") = GetType(DateTime?)
        tmp("custom_date_4") = GetType(DateTime?)

        Return tmp
    End Function

#Region " From Dictionary "

    ''' <summary>
    ''' Copies only the keys present in dict; an absent key leaves that field as it was, so a
    ''' partial dictionary updates just those columns. Fields are assigned directly, bypassing the
    ''' setters, so no PropertyHasChanged is raised while loading.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' tmp is reused for every key; it is only read when TryGetValue has just returned True and
        ' set it.
        Dim tmp As Object = Nothing

        If dict.TryGetValue("aktief", tmp) Then
            ' DBNull.Value stands for a database NULL. Assigning Nothing to a Boolean gives False,
            ' so after loading, NULL and False look the same.
            If tmp Is DBNull.Value Then
                _aktief = Nothing
            Else
                ' CType follows VB conversion rules, so besides a boxed Boolean it accepts numbers
                ' (0 is False, anything else True) and the strings True or False; an unconvertible
                ' value throws InvalidCastException.
                _aktief = CType(tmp, Boolean)
            End If
        End If


        If dict.TryGetValue("dbcode", tmp) Then
            If tmp Is DBNull.Value Then
                ' NULL becomes Nothing for string columns.
                _dbcode = Nothing
            Else
                ' CType to String converts non-string values through VB rules (a boxed 12 becomes
                ' the text 12), and a plain Nothing stays Nothing.
                _dbcode = CType(tmp, String)
            End If
        End If


        If dict.TryGetValue("nameregistered", tmp) Then
            If tmp Is DBNull.Value Then
                _nameregistered = Nothing
            Else
                _nameregistered = CType(tmp, String)
            End If
        End If


        If dict.TryGetValue("name", tmp) Then
            If tmp Is DBNull.Value Then
                _name = Nothing
            Else
                _name = CType(tmp, String)
            End If
        End If

        If dict.TryGetValue("custno", tmp) Then
            If tmp Is DBNull.Value Then
                ' NULL gives an empty Integer?, kept apart from 0.
                _custno = Nothing
            Else
                ' DirectCast only unboxes: a boxed Integer or a plain Nothing works, but any other
                ' numeric type, for example a boxed Long, throws InvalidCastException, so values
                ' must already be Integer here. A plain Nothing, which _ToDictionary emits for an
                ' empty custno, loads back as Nothing, so a dictionary round trip keeps it.
                _custno = DirectCast(tmp, Integer?)
            End If
        End If


        If dict.TryGetValue("custom_bool_1", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_bool_1 = Nothing
            Else
                ' Same conversion and NULL-to-False rule as aktief.
                _custom_bool_1 = CType(tmp, Boolean)
            End If
        End If


        If dict.TryGetValue("custom_bool_2", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_bool_2 = Nothing
            Else
                _custom_bool_2 = CType(tmp, Boolean)
            End If
        End If


        If dict.TryGetValue("custom_bool_3", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_bool_3 = Nothing
            Else
                _custom_bool_3 = CType(tmp, Boolean)
            End If
        End If


        If dict.TryGetValue("custom_bool_4", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_bool_4 = Nothing
            Else
                _custom_bool_4 = CType(tmp, Boolean)
            End If
        End If


        If dict.TryGetValue("custom_str_1", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_str_1 = Nothing
            Else
                ' Same String conversion as dbcode.
                _custom_str_1 = CType(tmp, String)
            End If
        End If


        If dict.TryGetValue("custom_str_2", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_str_2 = Nothing
            Else
                _custom_str_2 = CType(tmp, String)
            End If
        End If


        If dict.TryGetValue("custom_str_3", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_str_3 = Nothing
            Else
                _custom_str_3 = CType(tmp, String)
            End If
        End If


        If dict.TryGetValue("custom_str_4", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_str_4 = Nothing
            Else
                _custom_str_4 = CType(tmp, String)
            End If
        End If

        If dict.TryGetValue("custom_int_1", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_int_1 = Nothing
            Else
                ' Same unboxing rule as custno: only a boxed Integer or Nothing is accepted.
                _custom_int_1 = DirectCast(tmp, Integer?)
            End If
        End If

        If dict.TryGetValue("custom_int_2", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_int_2 = Nothing
            Else
                _custom_int_2 = DirectCast(tmp, Integer?)
            End If
        End If

        If dict.TryGetValue("custom_int_3", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_int_3 = Nothing
            Else
                _custom_int_3 = DirectCast(tmp, Integer?)
            End If
        End If

        If dict.TryGetValue("custom_int_4", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_int_4 = Nothing
            Else
                _custom_int_4 = DirectCast(tmp, Integer?)
            End If
        End If

        If dict.TryGetValue("custom_date_1", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_date_1 = Nothing
            Else
                ' DirectCast accepts only a boxed DateTime or Nothing; a date given as text is not
                ' parsed here and throws.
                _custom_date_1 = DirectCast(tmp, DateTime?)
            End If
        End If

        If dict.TryGetValue("custom_date_2", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_date_2 = Nothing
            Else
                _custom_date_2 = DirectCast(tmp, DateTime?)
            End If
        End If

        If dict.TryGetValue("custom_date_3", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_date_3 = Nothing
            Else
                _custom_date_3 = DirectCast(tmp, DateTime?)
            End If
        End If

        If dict.TryGetValue("custom_date_4", tmp) Then
            If tmp Is DBNull.Value Then
                _custom_date_4 = Nothing
            Else
                ' Last column; any dict keys beyond these 21 are ignored.
                _custom_date_4 = DirectCast(tmp, DateTime?)
            End If
        End If

    End Sub

#End Region

#Region " To Dictionary "

    ''' <summary>
    ''' Builds a new dictionary holding all 21 columns, read from the backing fields rather than
    ''' through the Overridable getters. Values are boxed: Booleans become boxed True/False, and an
    ''' empty nullable becomes Nothing, not DBNull.Value. Example: custno 7 yields key custno with a
    ''' boxed 7, and passing that dictionary to _FromDictionary restores 7 through DirectCast.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict As New Dictionary(Of String, Object)(21)
        dict("aktief") = _aktief
        dict("dbcode") = _dbcode
        dict("nameregistered") = _nameregistered
        dict("name") = _name
        ' An empty Integer? boxes to Nothing, so the key is present even when the value is empty.
        dict("custno") = _custno
        dict("custom_bool_1") = _custom_bool_1
        dict("custom_bool_2") = _custom_bool_2
        dict("custom_bool_3") = _custom_bool_3
        dict("custom_bool_4") = _custom_bool_4
        dict("custom_str_1") = _custom_str_1
        dict("custom_str_2") = _custom_str_2
        dict("custom_str_3") = _custom_str_3
        dict("custom_str_4") = _custom_str_4
        dict("custom_int_1") = _custom_int_1
        dict("custom_int_2") = _custom_int_2
        dict("custom_int_3") = _custom_int_3
        dict("custom_int_4") = _custom_int_4
        ' Dates are stored as the boxed DateTime, Kind included, with no formatting applied.
        dict("custom_date_1") = _custom_date_1
        dict("custom_date_2") = _custom_date_2
        dict("custom_date_3") = _custom_date_3
        dict("custom_date_4") = _custom_date_4

        Return dict
    End Function

#End Region

#Region " From SQL Reader "

    ''' <summary>
    ''' Reads the row the reader is currently on; this method never calls Read, so the caller must
    ''' advance the reader first. colidx maps a column name to its ordinal, and a column missing
    ''' from the map is skipped, leaving that field unchanged. Fields are set directly, so no change
    ''' notifications fire.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        ' idx is reused for each column and only used when TryGetValue has just returned True.
        Dim idx As Integer = 0
        If colidx.TryGetValue("aktief", idx) Then
            ' IsDBNull is checked before the typed getter; a NULL here then becomes False for this
            ' Boolean.
            If reader.IsDBNull(idx) Then
                _aktief = Nothing
            Else
                _aktief = reader.GetBoolean(idx)
            End If
        End If

        If colidx.TryGetValue("dbcode", idx) Then
            If reader.IsDBNull(idx) Then
                _dbcode = Nothing
            Else
                _dbcode = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("nameregistered", idx) Then
            If reader.IsDBNull(idx) Then
                _nameregistered = Nothing
            Else
                _nameregistered = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("name", idx) Then
            If reader.IsDBNull(idx) Then
                _name = Nothing
            Else
                _name = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("custno", idx) Then
            If reader.IsDBNull(idx) Then
                _custno = Nothing
            Else
                ' GetInt32 returns a plain Integer that widens into Integer? on assignment.
                ' Example: 42 gives custno = 42, while NULL gives Nothing, not 0.
                _custno = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("custom_bool_1", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_bool_1 = Nothing
            Else
                ' Same NULL-to-False rule as aktief applies to every custom Boolean.
                _custom_bool_1 = reader.GetBoolean(idx)
            End If
        End If


        If colidx.TryGetValue("custom_bool_2", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_bool_2 = Nothing
            Else
                _custom_bool_2 = reader.GetBoolean(idx)
            End If
        End If


        If colidx.TryGetValue("custom_bool_3", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_bool_3 = Nothing
            Else
                _custom_bool_3 = reader.GetBoolean(idx)
            End If
        End If


        If colidx.TryGetValue("custom_bool_4", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_bool_4 = Nothing
            Else
                _custom_bool_4 = reader.GetBoolean(idx)
            End If
        End If


        If colidx.TryGetValue("custom_str_1", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_str_1 = Nothing
            Else
                ' Custom strings are read with GetString; NULL becomes Nothing, not an empty
                ' string.
                _custom_str_1 = reader.GetString(idx)
            End If
        End If


        If colidx.TryGetValue("custom_str_2", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_str_2 = Nothing
            Else
                _custom_str_2 = reader.GetString(idx)
            End If
        End If


        If colidx.TryGetValue("custom_str_3", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_str_3 = Nothing
            Else
                _custom_str_3 = reader.GetString(idx)
            End If
        End If


        If colidx.TryGetValue("custom_str_4", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_str_4 = Nothing
            Else
                _custom_str_4 = reader.GetString(idx)
            End If
        End If

        If colidx.TryGetValue("custom_int_1", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_int_1 = Nothing
            Else
                ' Custom integers follow the custno path: NULL gives Nothing, otherwise the
                ' GetInt32 value.
                _custom_int_1 = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("custom_int_2", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_int_2 = Nothing
            Else
                _custom_int_2 = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("custom_int_3", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_int_3 = Nothing
            Else
                _custom_int_3 = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("custom_int_4", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_int_4 = Nothing
            Else
                _custom_int_4 = reader.GetInt32(idx)
            End If
        End If

        If colidx.TryGetValue("custom_date_1", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_date_1 = Nothing
            Else
                ' The DateTime is stored exactly as the reader returns it, Kind included.
                _custom_date_1 = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("custom_date_2", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_date_2 = Nothing
            Else
                _custom_date_2 = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("custom_date_3", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_date_3 = Nothing
            Else
                _custom_date_3 = reader.GetDateTime(idx)
            End If
        End If

        If colidx.TryGetValue("custom_date_4", idx) Then
            If reader.IsDBNull(idx) Then
                _custom_date_4 = Nothing
            Else
                ' Last column; reader columns not named in colidx are never touched.
                _custom_date_4 = reader.GetDateTime(idx)
            End If
        End If

    End Sub

#End Region

#End Region

#Region " SQL "

    ''' <summary>
    ''' Cache for the select text, shared by all instances and Nothing until __SQL_Select_All is
    ''' first read.
    ''' </summary>
    Private Shared _SQL_select_all As String
    <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Select_All As String
        Get
            ' Lazy build: the first read evaluates the XML literal and stores its text; later
            ' reads return the cached string. The CDATA section keeps the SQL verbatim, line
            ' breaks included, and .Value yields only that text, without the sql tags. There is no
            ' WHERE clause, so every DBMASTER row is selected, with the 21 columns the loaders
            ' read.
            If _SQL_select_all Is Nothing Then
                _SQL_select_all = 
<sql><![CDATA[SELECT
  DBMASTER.AKTIEF,
  DBMASTER.DBCODE,
  DBMASTER.NAMEREGISTERED,
  DBMASTER.NAME,
  dbmaster.custno,
  DBMASTER.CUSTOM_BOOL_1,
  DBMASTER.CUSTOM_BOOL_2,
  DBMASTER.CUSTOM_BOOL_3,
  DBMASTER.CUSTOM_BOOL_4,
  DBMASTER.CUSTOM_STR_1,
  DBMASTER.CUSTOM_STR_2,
  DBMASTER.CUSTOM_STR_3,
  DBMASTER.CUSTOM_STR_4,
  DBMASTER.CUSTOM_INT_1,
  DBMASTER.CUSTOM_INT_2,
  DBMASTER.CUSTOM_INT_3,
  DBMASTER.CUSTOM_INT_4,
  DBMASTER.CUSTOM_DATE_1,
  DBMASTER.CUSTOM_DATE_2,
  DBMASTER.CUSTOM_DATE_3,
  DBMASTER.CUSTOM_DATE_4  
FROM
  DBMASTER]]></sql>.Value
            End If
            ' Returns the cached text; reads after the first return the same string.
            Return _SQL_select_all
        End Get
    End Property

    ''' <summary>
    ''' Cache for the count text, filled the same lazy way as the select cache.
    ''' </summary>
    Private Shared _SQL_count_all As String
    <System.Runtime.Serialization.IgnoreDataMember()> Public Overrides ReadOnly Property __SQL_Count_All As String
        Get
            ' Counts by wrapping the full select as a derived table, so the count matches the rows
            ' the select returns; an edit to one column list has to be made in both texts.
            If _SQL_count_all Is Nothing Then
                _SQL_count_all = 
<sql><![CDATA[SELECT count(*) FROM (SELECT
  DBMASTER.AKTIEF,
  DBMASTER.DBCODE,
  DBMASTER.NAMEREGISTERED,
  DBMASTER.NAME,
  dbmaster.custno,
  DBMASTER.CUSTOM_BOOL_1,
  DBMASTER.CUSTOM_BOOL_2,
  DBMASTER.CUSTOM_BOOL_3,
  DBMASTER.CUSTOM_BOOL_4,
  DBMASTER.CUSTOM_STR_1,
  DBMASTER.CUSTOM_STR_2,
  DBMASTER.CUSTOM_STR_3,
  DBMASTER.CUSTOM_STR_4,
  DBMASTER.CUSTOM_INT_1,
  DBMASTER.CUSTOM_INT_2,
  DBMASTER.CUSTOM_INT_3,
  DBMASTER.CUSTOM_INT_4,
  DBMASTER.CUSTOM_DATE_1,
  DBMASTER.CUSTOM_DATE_2,
  DBMASTER.CUSTOM_DATE_3,
  DBMASTER.CUSTOM_DATE_4  
FROM
  DBMASTER)]]></sql>.Value
            End If
            ' Returns the cached count text.
            Return _SQL_count_all
        End Get
    End Property

#End Region

End Class
End Namespace
