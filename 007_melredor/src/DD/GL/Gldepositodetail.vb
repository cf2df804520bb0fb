' Holds one row of the GLDEPOSITODETAIL table, keyed by depno. Each property setter first adjusts
' its input by cutting strings to length or bounding the amount. It then passes the value through
' PropertyModify and calls PropertyHasChanged only when the stored value really changes. The bulk
' loaders _FromDictionary and _FromSQLReader write the backing fields directly, so they skip those
' setters and their notifications. _ToDictionary emits the same six keys that _FromDictionary
' reads, and _Fields supplies the name-to-type map used for sanitizing.
Imports System.Runtime.Serialization

Namespace DD.GL
 
 <System.Serializable()>
 <DataContract()> _
Public Class Gldepositodetail
 Inherits DDbase

        ''' <summary>
        ''' IgnoreDataMember keeps this fixed table name out of the DataContract serialized form.
        ''' </summary>
        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __table() As String
            Get
                Return "GLDEPOSITODETAIL"
            End Get
        End Property


        <IgnoreDataMember()>
        Public Overrides Property __primarykey() As Object
            Set(value As Object)
                ' CType from Object throws InvalidCastException on a value that can't convert to
                ' Integer. Assigning through the depno property means the usual change check and
                ' notification apply.
                Me.depno = CType(value, Integer)
            End Set
            Get
                Return Me.depno
            End Get
        End Property

        <IgnoreDataMember()>
        Public Overrides ReadOnly Property __pkcolname() As String
            Get
                Return "depno"
            End Get
        End Property

        Public ReadOnly Property depno_NiceID() As String
            Get
                ' Plain decimal text of the key, e.g. 42 gives "42".
                Return depno.ToString()
            End Get
        End Property



        Private _depno As Integer
        <DataMember()> _
        Public Overridable Property depno() As Integer
            Set(value As Integer)
                Dim valueHasChanged As Boolean = False


                ' PropertyModify may replace the incoming value, and its result, not the caller's,
                ' is what gets compared and stored.
                value = CType(PropertyModify("depno", value), Integer)


                ' Assigning the current value does nothing: the field isn't written and
                ' PropertyHasChanged isn't called.
                If _depno <> value Then
                    valueHasChanged = True
                End If

                If valueHasChanged Then
                    _depno = value
                    PropertyHasChanged("depno")
                End If
            End Set
            Get
                Return _depno
            End Get
        End Property


        Private _amount As Decimal
        <DataMember()> _
        Public Overridable Property amount() As Decimal
            Set(value As Decimal)
                Dim valueHasChanged As Boolean = False

                ' A value above the precision-11, scale-2 maximum from Main is lowered to that
                ' maximum. This is skipped when _ddx exists and its _loading flag is set, in which
                ' case the raw value passes through.
                If value > Main.MaxValuePrecisionScale(11, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MaxValuePrecisionScale(11, 2)
                    End If
                End If
                ' The same rule applies to the lower bound, so outside loading the stored amount
                ' stays within both bounds.
                If value < Main.MinValuePrecisionScale(11, 2) Then
                    If _ddx Is Nothing OrElse Not _ddx._loading Then
                        value = Main.MinValuePrecisionScale(11, 2)
                    End If
                End If


                ' The bounding happens before PropertyModify, so PropertyModify sees the bounded
                ' value. Whatever PropertyModify returns is stored without being bounded again.
                value = CType(PropertyModify("amount", value), Decimal)


                If _amount <> value Then
                    valueHasChanged = True
                End If

                If valueHasChanged Then
                    _amount = value
                    PropertyHasChanged("amount")
                End If
            End Set
            Get
                Return _amount
            End Get
        End Property


        Private _branchno As String
        <DataMember()> _
        Public Overridable Property branchno() As String
            Set(value As String)
                Dim valueHasChanged As Boolean = False

                ' A string longer than 10 characters is cut, e.g. "ABCDEFGHIJKLMN" (14 characters)
                ' becomes "ABCDEFGHIJ". The cut also marks the value as changed, so
                ' PropertyHasChanged fires even when the cut text equals the stored one.
                If Not value Is Nothing AndAlso value.Length > 10 Then
                    value = value.Substring(0, 10)
                    valueHasChanged = True
                End If

                value = CType(PropertyModify("branchno", value), String)

                ' Nothing is checked separately because Equals can't be called on it. Nothing
                ' replacing Nothing is not a change, while any string replacing Nothing is one,
                ' since Equals(Nothing) is False.
                If value Is Nothing Then
                    If Not _branchno Is Nothing Then
                        valueHasChanged = True
                    End If
                Else
                    If Not value.Equals(_branchno) Then
                        valueHasChanged = True
                    End If
                End If

                If valueHasChanged Then
                    _branchno = value
                    PropertyHasChanged("branchno")
                End If
            End Set
            Get
                Return _branchno
            End Get
        End Property


        Private _custno As Integer
        <DataMember()> _
        Public Overridable Property custno() As Integer
            Set(value As Integer)
                Dim valueHasChanged As Boolean = False


                value = CType(PropertyModify("custno", value), Integer)


                If _custno <> value Then
                    valueHasChanged = True
                End If

                If valueHasChanged Then
                    _custno = value
                    PropertyHasChanged("custno")
                End If
            End Set
            Get
                Return _custno
            End Get
        End Property


        Private _dbname As String
        <DataMember()> _
        Public Overridable Property dbname() As String
            Set(value As String)
                Dim valueHasChanged As Boolean = False

                ' This uses the same pattern as branchno, with a 60-character limit.
                If Not value Is Nothing AndAlso value.Length > 60 Then
                    value = value.Substring(0, 60)
                    valueHasChanged = True
                End If

                value = CType(PropertyModify("dbname", value), String)

                If value Is Nothing Then
                    If Not _dbname Is Nothing Then
                        valueHasChanged = True
                    End If
                Else
                    If Not value.Equals(_dbname) Then
                        valueHasChanged = True
                    End If
                End If

                If valueHasChanged Then
                    _dbname = value
                    PropertyHasChanged("dbname")
                End If
            End Set
            Get
                Return _dbname
            End Get
        End Property


        Private _depnote As String
        <DataMember()> _
        Public Overridable Property depnote() As String
            Set(value As String)
                Dim valueHasChanged As Boolean = False

                ' Notes are limited to 150 characters, so a 200-character note keeps its first 150
                ' and counts as changed.
                If Not value Is Nothing AndAlso value.Length > 150 Then
                    value = value.Substring(0, 150)
                    valueHasChanged = True
                End If

                value = CType(PropertyModify("depnote", value), String)

                If value Is Nothing Then
                    If Not _depnote Is Nothing Then
                        valueHasChanged = True
                    End If
                Else
                    If Not value.Equals(_depnote) Then
                        valueHasChanged = True
                    End If
                End If

                If valueHasChanged Then
                    _depnote = value
                    PropertyHasChanged("depnote")
                End If
            End Set
            Get
                Return _depnote
            End Get
        End Property

        ''' <summary>
        ''' Maps each column name to its CLR type and builds a new dictionary on every call.
        ''' _SanitizeDictionary hands this map to SanitizeDictionary.
        ''' </summary>
        Private Shared Function _Fields() As Dictionary(Of String, System.Type)

            Dim dict As New Dictionary(Of String, System.Type)(6)

            dict("depno") = GetType(Integer)
            dict("amount") = GetType(Decimal)
            dict("branchno") = GetType(String)
            dict("custno") = GetType(Integer)
            dict("dbname") = GetType(String)
            dict("depnote") = GetType(String)
            Return dict
        End Function


        Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
            Return SanitizeDictionary(_Fields, dict)
        End Function

        Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

            If sanitize Then
                ' With sanitize set, the caller's dictionary is replaced by the sanitized one
                ' before any key is read.
                dict = _SanitizeDictionary(dict)
            End If

            Dim valueobject As Object = Nothing

            ' Every key is optional, and a missing key leaves its field untouched. DBNull clears
            ' the field, which for Integer and Decimal fields means 0. Fields are written
            ' directly, so no truncation, bounding, PropertyModify or PropertyHasChanged applies
            ' here.
            If dict.TryGetValue("depno", valueobject) Then
                If valueobject Is DBNull.Value Then
                    _depno = Nothing
                Else
                    ' CType throws InvalidCastException if the stored object can't be converted to
                    ' Integer.
                    _depno = CType(valueobject, Integer)
                End If
            End If

            If dict.TryGetValue("amount", valueobject) Then
                If valueobject Is DBNull.Value Then
                    _amount = Nothing
                Else
                    _amount = CType(valueobject, Decimal)
                End If
            End If

            If dict.TryGetValue("branchno", valueobject) Then
                If valueobject Is DBNull.Value Then
                    _branchno = Nothing
                Else
                    _branchno = CType(valueobject, String)
                End If
            End If

            If dict.TryGetValue("custno", valueobject) Then
                If valueobject Is DBNull.Value Then
                    _custno = Nothing
                Else
                    _custno = CType(valueobject, Integer)
                End If
            End If

            If dict.TryGetValue("dbname", valueobject) Then
                If valueobject Is DBNull.Value Then
                    _dbname = Nothing
                Else
                    _dbname = CType(valueobject, String)
                End If
            End If

            If dict.TryGetValue("depnote", valueobject) Then
                If valueobject Is DBNull.Value Then
                    _depnote = Nothing
                Else
                    _depnote = CType(valueobject, String)
                End If
            End If

        End Sub

        Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)

            ' Returns the raw field values under the same keys _FromDictionary reads, so the two
            ' round-trip. A null string comes out as Nothing, not DBNull.
            Dim dict As New Dictionary(Of String, Object)(6)

            dict("depno") = _depno
            dict("amount") = _amount
            dict("branchno") = _branchno
            dict("custno") = _custno
            dict("dbname") = _dbname
            dict("depnote") = _depnote
            Return dict
        End Function

        ''' <summary>
        ''' colidx maps column names to reader ordinals. A column absent from colidx is skipped and
        ''' its field keeps its previous value.
        ''' </summary>
        Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
            Dim i As Integer = 0

            If colidx.TryGetValue("depno", i) Then
                ' GetInt32 expects the column to hold a 32-bit integer, and a NULL column sets the
                ' field to 0.
                If reader.IsDBNull(i) Then _depno = Nothing Else _depno = reader.GetInt32(i)
            End If

            If colidx.TryGetValue("amount", i) Then
                ' Only the upper bound is enforced on this path: Math.Min caps amount at the
                ' precision-11, scale-2 maximum, while values below the minimum are kept as read.
                If reader.IsDBNull(i) Then _amount = Nothing Else _amount = Math.Min(reader.GetDecimal(i), Main.MaxValuePrecisionScale(11, 2))
            End If

            If colidx.TryGetValue("branchno", i) Then
                ' Strings are stored exactly as read, without the length limits the setters apply.
                If reader.IsDBNull(i) Then _branchno = Nothing Else _branchno = reader.GetString(i)
            End If

            If colidx.TryGetValue("custno", i) Then
                If reader.IsDBNull(i) Then _custno = Nothing Else _custno = reader.GetInt32(i)
            End If

            If colidx.TryGetValue("dbname", i) Then
                If reader.IsDBNull(i) Then _dbname = Nothing Else _dbname = reader.GetString(i)
            End If

            If colidx.TryGetValue("depnote", i) Then
                If reader.IsDBNull(i) Then _depnote = Nothing Else _depnote = reader.GetString(i)
            End If

        End Sub


    End Class

End Namespace
