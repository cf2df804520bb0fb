' Maps one row of the DB_PRICE_CONTRACT table, keyed by the integer pricecontractno, to an object
' with three columns that can be loaded from a dictionary or a data reader and written back out as
' a dictionary. Each property setter passes the incoming value through the inherited
' PropertyModify, compares the result with the stored field, and calls PropertyHasChanged only
' when the value differs. The two loaders write the backing fields directly, so they bypass that
' hook and send no change notification. _Fields, _FromDictionary, _ToDictionary and _FromSQLReader
' each spell out the same three column names, so adding a column means changing all of them.
Option Explicit On
Imports System.Runtime.Serialization


Namespace DD.Customer

    <Serializable, DataContract> Public Class Db_Price_Contract
        Inherits DDbase


        Private _pricecontractno As Integer

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __table As String
            Get

                Return "DB_PRICE_CONTRACT"
            End Get
        End Property

        ''' <summary>
        ''' Setting __primarykey goes through the pricecontractno property, so it runs the change
        ''' logic; an Object value is converted to Integer implicitly, because Option Strict is not
        ''' on.
        ''' </summary>
        <IgnoreDataMember>
        Public Overrides Property __primarykey As Object
            Get
                Return pricecontractno
            End Get
            Set(value As Object)
                pricecontractno = value
            End Set
        End Property

        <IgnoreDataMember>
        Public Overrides ReadOnly Property __pkcolname As String
            Get
                Return "pricecontractno"
            End Get
        End Property

        ''' <summary>
        ''' Gives the key as decimal text: 42 becomes "42", and a key that was never set gives "0".
        ''' </summary>
        Public ReadOnly Property pricecontractno_NiceID As String
            Get
                Return pricecontractno.ToString
            End Get
        End Property


        <DataMember> Public Overridable Property pricecontractno As Integer
            Get
                Return _pricecontractno
            End Get
            Set(value As Integer)
                Dim hasChanged As Boolean = False
                ' The comparison and the stored value both use what PropertyModify returns, not
                ' the raw argument.
                value = PropertyModify("pricecontractno", value)
                If _pricecontractno <> value Then hasChanged = True

                If hasChanged Then
                    _pricecontractno = value
                    PropertyHasChanged("pricecontractno")
                End If
            End Set

        End Property


        Private _name As String


        <DataMember> Public Overridable Property name As String
            Get
                Return _name
            End Get
            Set(value As String)
                Dim hasChanged As Boolean = False
                ' Text longer than 255 characters keeps only its first 255, and the cut alone
                ' marks the value as changed. For example, a 300-character string is stored as 255
                ' characters and always notifies, even if that equals the current text.
                If value IsNot Nothing Then
                    If value.Length > 255 Then
                        value = value.Substring(0, 255)
                        hasChanged = True
                    End If
                End If
                value = PropertyModify("name", value)
                ' A Nothing value counts as a change only if text is stored; otherwise
                ' String.Equals compares ordinally and case-sensitively.
                If value Is Nothing Then
                    If _name IsNot Nothing Then
                        hasChanged = True
                    End If
                Else
                    If Not value.Equals(_name) Then
                        hasChanged = True
                    End If
                End If
                If hasChanged Then
                    _name = value
                    PropertyHasChanged("name")
                End If

            End Set
        End Property


        Private _brisavex_export As Boolean


        <DataMember> Public Overridable Property brisavex_export As Boolean
            Get
                Return _brisavex_export
            End Get
            Set(value As Boolean)
                Dim hasChanged As Boolean = False
                value = PropertyModify("brisavex_export", value)
                If _brisavex_export <> value Then hasChanged = True

                If hasChanged Then
                    _brisavex_export = value
                    PropertyHasChanged("brisavex_export")
                End If

            End Set
        End Property

        ''' <summary>
        ''' Maps each column name to its .NET type for the inherited SanitizeDictionary; a new
        ''' dictionary is built on every call.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, Type)
            Dim flds = New Dictionary(Of String, Type)(3)
            flds("pricecontractno") = GetType(Integer)
            flds("name") = GetType(String)
            flds("brisavex_export") = GetType(Boolean)

            Return flds
        End Function

        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields(), dict)
        End Function

        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
            ' Without sanitizing, a value that CType cannot convert raises InvalidCastException.
            If sanitize Then dict = _SanitizeDictionary(dict)
            Dim o As Object = Nothing

            ' Keys missing from the dictionary leave their fields as they were, so a partial
            ' dictionary updates only the columns it contains.
            If dict.TryGetValue("pricecontractno", o) Then
                ' DBNull gives 0 here and False for brisavex_export, because these fields are value
                ' types.
                If o Is DBNull.Value Then _pricecontractno = Nothing Else _pricecontractno = CType(o, Integer)
            End If
            If dict.TryGetValue("name", o) Then
                If o Is DBNull.Value Then _name = Nothing Else _name = CType(o, String)
            End If
            If dict.TryGetValue("brisavex_export", o) Then
                If o Is DBNull.Value Then _brisavex_export = Nothing Else _brisavex_export = CType(o, Boolean)
            End If

        End Sub

        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
            Dim dict = New Dictionary(Of String, Object)(3)
            dict("pricecontractno") = _pricecontractno
            ' A Nothing name is stored as Nothing, not as DBNull.
            dict("name") = _name
            dict("brisavex_export") = _brisavex_export

            Return dict
        End Function


        Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
            Dim ic As Integer = Nothing
            ' colidx maps column names to reader ordinals, and any column it lacks is skipped; the
            ' typed getters expect the column to hold exactly that type.
            If colidx.TryGetValue("pricecontractno", ic) Then
                If reader.IsDBNull(ic) Then _pricecontractno = Nothing Else _pricecontractno = reader.GetInt32(ic)
            End If
            If colidx.TryGetValue("name", ic) Then
                If reader.IsDBNull(ic) Then _name = Nothing Else _name = reader.GetString(ic)
            End If
            If colidx.TryGetValue("brisavex_export", ic) Then
                If reader.IsDBNull(ic) Then _brisavex_export = Nothing Else _brisavex_export = reader.GetBoolean(ic)
            End If
        End Sub
    End Class

End Namespace
