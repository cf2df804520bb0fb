' Maps rows of the DBMARKACTION table to an object keyed by the integer actionno, with four more
' integer columns (actiontypeno, folowupdays, groupdifno, nextactionno) and a description capped
' at 150 characters. Every public setter passes its value through the base class's PropertyModify
' and calls PropertyHasChanged when the stored value changes. _FromDictionary and _FromSQLReader
' fill the six backing fields directly, with no PropertyModify, length cap or notice. _Fields,
' _FromDictionary, _ToDictionary and _FromSQLReader all use the same six names, so a dictionary
' from _ToDictionary reloads into an equal object. A missing key or column leaves its field
' untouched, while DBNull resets it to 0 or Nothing.
Namespace DD.Customer

    <Serializable()>
    <Runtime.Serialization.DataContract()>
    Public Class Dbmarkaction
        Inherits DDbase

        Public Sub New()
            MyBase.New()
        End Sub


        <Runtime.Serialization.IgnoreDataMember()>
        Overrides ReadOnly Property __table() As String
            Get
                Return "DBMARKACTION"
            End Get
        End Property

        ''' <summary>
        ''' Reads and writes use the actionno property, so a key set here is filtered by
        ''' PropertyModify and change-tracked; CInt gives 0 for Nothing and rounds 2.5 to 2.
        ''' </summary>
        <Runtime.Serialization.IgnoreDataMember()>
        Overrides Property __primarykey() As Object
            Get
                Return Me.actionno
            End Get
            Set(value As Object)
                Me.actionno = CInt(value)
            End Set
        End Property

        <Runtime.Serialization.IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "actionno"
            End Get
        End Property

        Public ReadOnly Property actionno_NiceID() As String
            Get
                Return Me.actionno.ToString()
            End Get
        End Property


        Private _actionno As Integer
        <Runtime.Serialization.DataMember()>
        Public Overridable Property actionno() As Integer
            Get
                Return Me._actionno
            End Get
            Set(value As Integer)
                Dim bln As Boolean = False
                ' PropertyModify can substitute the value; its result, converted by CInt so
                ' Nothing becomes 0, is what gets compared and stored.
                value = CInt(Me.PropertyModify("actionno", value))

                ' Setting the same number again changes nothing and raises no notice.
                If Me._actionno <> value Then
                    bln = True

                End If
                If bln Then
                    Me._actionno = value
                    Me.PropertyHasChanged("actionno")
                End If
            End Set
        End Property

        Private _actiontypeno As Integer
        <Runtime.Serialization.DataMember()>
        Public Overridable Property actiontypeno() As Integer
            Get
                Return Me._actiontypeno
            End Get
            Set(value As Integer)
                Dim bln As Boolean = False
                ' As for actionno, PropertyModify's result decides, and the notice fires only if
                ' it differs from the stored actiontypeno.
                value = CInt(Me.PropertyModify("actiontypeno", value))

                If Me._actiontypeno <> value Then
                    bln = True

                End If
                If bln Then
                    Me._actiontypeno = value
                    Me.PropertyHasChanged("actiontypeno")
                End If
            End Set
        End Property

        Private _description As String
        <Runtime.Serialization.DataMember()>
        Public Overridable Property description() As String
            Get
                Return Me._description
            End Get
            Set(value As String)
                Dim bln As Boolean = False

                ' Text over 150 characters keeps its first 150, e.g. 180 characters lose the last
                ' 30. The cut flags a change by itself, so PropertyHasChanged runs even when the
                ' cut text matches the stored description.
                If value IsNot Nothing Then
                    If value.Length > 150 Then
                        value = value.Substring(0, 150)
                        bln = True
                    End If
                End If

                ' The cap runs before this call, so a longer string from PropertyModify is stored
                ' without being cut again.
                value = CStr(Me.PropertyModify("description", value))

                ' Nothing replacing stored text is a change; non-null text is compared with
                ' ordinal, case-sensitive Equals.
                If value Is Nothing Then
                    If Me._description IsNot Nothing Then bln = True
                Else
                    If Not value.Equals(Me._description) Then bln = True
                End If

                If bln Then
                    Me._description = value
                    Me.PropertyHasChanged("description")
                End If
            End Set
        End Property

        Private _folowupdays As Integer
        <Runtime.Serialization.DataMember()>
        Public Overridable Property folowupdays() As Integer
            Get
                Return Me._folowupdays
            End Get
            Set(value As Integer)
                Dim bln As Boolean = False
                ' folowupdays is filtered and compared in the same way, so any Integer, negative
                ' or 0 included, is accepted once PropertyModify has returned it.
                value = CInt(Me.PropertyModify("folowupdays", value))

                If Me._folowupdays <> value Then
                    bln = True

                End If
                If bln Then
                    Me._folowupdays = value
                    Me.PropertyHasChanged("folowupdays")
                End If
            End Set
        End Property

        Private _groupdifno As Integer
        <Runtime.Serialization.DataMember()>
        Public Overridable Property groupdifno() As Integer
            Get
                Return Me._groupdifno
            End Get
            Set(value As Integer)
                Dim bln As Boolean = False
                ' groupdifno follows the same pattern, with PropertyModify's result compared
                ' against the current field before the change notice.
                value = CInt(Me.PropertyModify("groupdifno", value))

                If Me._groupdifno <> value Then
                    bln = True

                End If
                If bln Then
                    Me._groupdifno = value
                    Me.PropertyHasChanged("groupdifno")
                End If
            End Set
        End Property

        Private _nextactionno As Integer
        <Runtime.Serialization.DataMember()>
        Public Overridable Property nextactionno() As Integer
            Get
                Return Me._nextactionno
            End Get
            Set(value As Integer)
                Dim bln As Boolean = False
                ' nextactionno is stored only when PropertyModify's result differs from the held
                ' value; this setter runs no range check of its own.
                value = CInt(Me.PropertyModify("nextactionno", value))

                If Me._nextactionno <> value Then
                    bln = True

                End If
                If bln Then
                    Me._nextactionno = value
                    Me.PropertyHasChanged("nextactionno")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Builds a new six-entry name-to-type map on each call, one entry per stored field, for
        ''' SanitizeDictionary; the capacity of 6 matches the entry count.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, System.Type)
            Dim d As New Dictionary(Of String, Type)(6)
            d.Add("actionno", GetType(Integer))
            d.Add("actiontypeno", GetType(Integer))
            d.Add("description", GetType(String))
            d.Add("folowupdays", GetType(Integer))
            d.Add("groupdifno", GetType(Integer))
            d.Add("nextactionno", GetType(Integer))
            Return d
        End Function

        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields, dict)
        End Function

        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' With sanitize on, SanitizeDictionary's result for this map replaces the caller's
            ' dictionary for all six lookups below.
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim o As Object = Nothing
            ' Each key is optional: an absent key keeps the field's value, and DBNull sets an
            ' Integer field to 0, so a null and a real 0 cannot be told apart afterwards.
            If dict.TryGetValue("actionno", o) Then
                If o Is DBNull.Value Then
                    Me._actionno = Nothing
                Else
                    Me._actionno = CInt(o)
                End If
            End If
            ' CInt accepts any value it can convert, such as the string "7" or the Double 7.4, and
            ' throws on text that is not a number.
            If dict.TryGetValue("actiontypeno", o) Then
                If o Is DBNull.Value Then
                    Me._actiontypeno = Nothing
                Else
                    Me._actiontypeno = CInt(o)
                End If
            End If
            ' Direct assignment skips the 150-character cap, so a longer description is kept in
            ' full.
            If dict.TryGetValue("description", o) Then
                If o Is DBNull.Value Then
                    Me._description = Nothing
                Else
                    Me._description = CStr(o)
                End If
            End If
            If dict.TryGetValue("folowupdays", o) Then
                If o Is DBNull.Value Then
                    Me._folowupdays = Nothing
                Else
                    Me._folowupdays = CInt(o)
                End If
            End If
            If dict.TryGetValue("groupdifno", o) Then
                If o Is DBNull.Value Then
                    Me._groupdifno = Nothing
                Else
                    Me._groupdifno = CInt(o)
                End If
            End If
            If dict.TryGetValue("nextactionno", o) Then
                If o Is DBNull.Value Then
                    Me._nextactionno = Nothing
                Else
                    Me._nextactionno = CInt(o)
                End If
            End If
        End Sub

        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            ' Boxes all six fields in the same order as _Fields; an unset description is added as
            ' Nothing, not DBNull.
            Dim dict As New Dictionary(Of String, Object)(6)
            dict.Add("actionno", Me._actionno)
            dict.Add("actiontypeno", Me._actiontypeno)
            dict.Add("description", Me._description)
            dict.Add("folowupdays", Me._folowupdays)
            dict.Add("groupdifno", Me._groupdifno)
            dict.Add("nextactionno", Me._nextactionno)
            Return dict
        End Function

        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim i As Integer = 0
            ' colidx maps each column name to its reader ordinal, so only the listed columns are
            ' read. GetInt32 expects a 32-bit integer column and throws on other types.
            If colidx.TryGetValue("actionno", i) Then
                If reader.IsDBNull(i) Then
                    Me._actionno = Nothing
                Else
                    Me._actionno = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("actiontypeno", i) Then
                If reader.IsDBNull(i) Then
                    Me._actiontypeno = Nothing
                Else
                    Me._actiontypeno = reader.GetInt32(i)
                End If
            End If
            ' Like the dictionary path, this writes the field directly, so no 150-character cap or
            ' change notice applies.
            If colidx.TryGetValue("description", i) Then
                If reader.IsDBNull(i) Then
                    Me._description = Nothing
                Else
                    Me._description = reader.GetString(i)
                End If
            End If
            If colidx.TryGetValue("folowupdays", i) Then
                If reader.IsDBNull(i) Then
                    Me._folowupdays = Nothing
                Else
                    Me._folowupdays = reader.GetInt32(i)
                End If
            End If
            If colidx.TryGetValue("groupdifno", i) Then
                If reader.IsDBNull(i) Then
                    Me._groupdifno = Nothing
                Else
                    Me._groupdifno = reader.GetInt32(i)
                End If
            End If
            ' Each column is handled on its own, so one missing from colidx leaves only that field
            ' untouched.
            If colidx.TryGetValue("nextactionno", i) Then
                If reader.IsDBNull(i) Then
                    Me._nextactionno = Nothing
                Else
                    Me._nextactionno = reader.GetInt32(i)
                End If
            End If
        End Sub
    End Class
End Namespace
