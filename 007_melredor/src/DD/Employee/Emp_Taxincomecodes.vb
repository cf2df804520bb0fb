' Maps one row of the EMP_TAXINCOMECODES table onto a change-tracked record with an integer key,
' three text columns and one decimal percentage. Each setter bounds the value where a limit
' exists, passes it through PropertyModify, and then stores it and calls PropertyHasChanged only
' if it differs from the current value. _FromDictionary and _FromSQLReader fill the backing fields
' directly without those steps, and _ToDictionary reads the same fields back under the five column
' names listed in _Fields.
Namespace DD.Employee

<System.Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class Emp_Taxincomecodes
    Inherits DDbase

    <System.Runtime.Serialization.IgnoreDataMember()>
    Overrides ReadOnly Property __table As String
        Get
            ' Literal table name reported to the base class.
            Return "EMP_TAXINCOMECODES"
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    Overrides Property __primarykey As Object
        Get
            ' Forwards to taxincomecodeno; setting it converts the Object to Integer at run time
            ' and runs the typed setter, with Nothing becoming 0.
            Return taxincomecodeno
        End Get
        Set(value As Object)
            taxincomecodeno = value
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    Overrides ReadOnly Property __pkcolname As String
        Get
            ' Must equal the key string used in _Fields, both dictionary methods and the reader
            ' lookup.
            Return "taxincomecodeno"
        End Get
    End Property

    Public ReadOnly Property taxincomecodeno_NiceID As String
        Get
            ' Decimal text of the key, for example 7 gives "7".
            Return taxincomecodeno.ToString
        End Get
    End Property

    Private _taxincomecodeno As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property taxincomecodeno As Integer
        Get
            Return Me._taxincomecodeno 'END_GET
        End Get
        Set
            Dim valueChanged As Boolean = False
            ' The comparison uses the value PropertyModify returns, so notification depends on the
            ' final value, not on the one assigned.
            Value = PropertyModify("taxincomecodeno", Value)
            If Me._taxincomecodeno <> Value Then
                valueChanged = True
            End If
            If valueChanged Then
                Me._taxincomecodeno = Value
                PropertyHasChanged("taxincomecodeno")
            End If
        End Set
    End Property
    Private _description As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property description As String
        Get
            Return Me._description 'END_GET
        End Get
        Set
            Dim valueChanged As Boolean = False
            ' Longer text is cut to its first 255 characters, and the change flag is forced on, so
            ' a truncated value notifies even when it matches the stored one.
            If Value IsNot Nothing AndAlso Value.Length > 255 Then
                Value = Value.Substring(0, 255)
                valueChanged = True
            End If
            Value = PropertyModify("description", Value)
            ' Nothing differs from any string including "", and Equals compares case-sensitively.
            If Value Is Nothing Then
                If Me._description IsNot Nothing Then
                    valueChanged = True
                End If
            Else
                If Not Value.Equals(Me._description) Then
                    valueChanged = True
                End If
            End If
            If valueChanged Then
                Me._description = Value
                PropertyHasChanged("description")
            End If
        End Set
    End Property
    Private _explanation As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property explanation As String
        Get
            Return Me._explanation 'END_GET
        End Get
        Set
            ' explanation has no length cap, so any length is passed on to PropertyModify.
            Dim valueChanged As Boolean = False
            Value = PropertyModify("explanation", Value)
            If Value Is Nothing Then
                If Me._explanation IsNot Nothing Then
                    valueChanged = True
                End If
            Else
                If Not Value.Equals(Me._explanation) Then
                    valueChanged = True
                End If
            End If
            If valueChanged Then
                Me._explanation = Value
                PropertyHasChanged("explanation")
            End If
        End Set
    End Property
    Private _sarsincomecodeno As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property sarsincomecodeno As String
        Get
            Return Me._sarsincomecodeno 'END_GET
        End Get
        Set
            Dim valueChanged As Boolean = False
            ' Limited to 8 characters, for example "1234567890" is stored as "12345678", and
            ' always counts as a change.
            If Value IsNot Nothing AndAlso Value.Length > 8 Then
                Value = Value.Substring(0, 8)
                valueChanged = True
            End If
            Value = PropertyModify("sarsincomecodeno", Value)
            If Value Is Nothing Then
                If Me._sarsincomecodeno IsNot Nothing Then
                    valueChanged = True
                End If
            Else
                If Not Value.Equals(Me._sarsincomecodeno) Then
                    valueChanged = True
                End If
            End If
            If valueChanged Then
                Me._sarsincomecodeno = Value
                PropertyHasChanged("sarsincomecodeno")
            End If
        End Set
    End Property
    Private _taxpercentage As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property taxpercentage As Decimal
        Get
            Return Me._taxpercentage 'END_GET
        End Get
        Set
            Dim valueChanged As Boolean = False
            ' Clamped to the bounds for (8, 2), narrower arguments than the (12, 2) used for
            ' percentages elsewhere. The clamp is skipped while _ddx is present and loading.
            If Value > Main.MaxValuePrecisionScale(8, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MaxValuePrecisionScale(8, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(8, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MinValuePrecisionScale(8, 2)
                End If
            End If
            ' PropertyModify sees the already clamped value, and its result is not re-clamped.
            Value = PropertyModify("taxpercentage", Value)
            If Me._taxpercentage <> Value Then
                valueChanged = True
            End If
            If valueChanged Then
                Me._taxpercentage = Value
                PropertyHasChanged("taxpercentage")
            End If
        End Set
    End Property

    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Rebuilt on each call and used only by _SanitizeDictionary. The five names must stay in
        ' step with the loaders and _ToDictionary.
        Dim result As New Dictionary(Of String, Type)(5) From {
               _
            {"taxincomecodeno", GetType(Integer)},
               _
            {"description", GetType(String)},
               _
            {"explanation", GetType(String)},
               _
            {"sarsincomecodeno", GetType(String)},
               _
            {"taxpercentage", GetType(Decimal)}
           }
        Return result
    End Function
    Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' The optional sanitize pass replaces the dictionary before any field is read.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim _val As Object = Nothing
        ' Absent keys leave fields unchanged. DBNull gives Nothing, which is 0 for the Integer key
        ' and the Decimal.
        If dict.TryGetValue("taxincomecodeno", _val) Then
            If _val Is DBNull.Value Then
                _taxincomecodeno = Nothing
            Else
                ' A value that cannot be converted by CType throws, leaving the fields read before
                ' it already assigned.
                _taxincomecodeno = CType(_val, Integer)
            End If
        End If
        If dict.TryGetValue("description", _val) Then
            If _val Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CType(_val, String)
            End If
        End If
        If dict.TryGetValue("explanation", _val) Then
            If _val Is DBNull.Value Then
                _explanation = Nothing
            Else
                _explanation = CType(_val, String)
            End If
        End If
        If dict.TryGetValue("sarsincomecodeno", _val) Then
            If _val Is DBNull.Value Then
                _sarsincomecodeno = Nothing
            Else
                _sarsincomecodeno = CType(_val, String)
            End If
        End If
        If dict.TryGetValue("taxpercentage", _val) Then
            If _val Is DBNull.Value Then
                _taxpercentage = Nothing
            Else
                ' Stored without the (8, 2) clamping the setter applies.
                _taxpercentage = CType(_val, Decimal)
            End If
        End If
    End Sub
    Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Values come from the backing fields, so null text is returned as Nothing and not DBNull.
        Dim result As New Dictionary(Of String, Object)(5) From {
                _
            {"taxincomecodeno", Me._taxincomecodeno},
                _
            {"description", Me._description},
                _
            {"explanation", Me._explanation},
                _
            {"sarsincomecodeno", Me._sarsincomecodeno},
                _
            {"taxpercentage", Me._taxpercentage}
            }
        Return result
    End Function
    Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        ' Columns missing from colidx are skipped, and their fields keep their previous values.
        If colidx.TryGetValue("taxincomecodeno", idx) Then
            If reader.IsDBNull(idx) Then
                _taxincomecodeno = Nothing
            Else
                _taxincomecodeno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("description", idx) Then
            If reader.IsDBNull(idx) Then
                _description = Nothing
            Else
                _description = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("explanation", idx) Then
            If reader.IsDBNull(idx) Then
                _explanation = Nothing
            Else
                ' explanation is read at full length, as its setter also has no cap.
                _explanation = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("sarsincomecodeno", idx) Then
            If reader.IsDBNull(idx) Then
                _sarsincomecodeno = Nothing
            Else
                ' Read without the 8-character cut the setter applies.
                _sarsincomecodeno = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("taxpercentage", idx) Then
            If reader.IsDBNull(idx) Then
                _taxpercentage = Nothing
            Else
                ' Only the upper bound is enforced on read; a value below the lower (8, 2) bound
                ' is stored unchanged.
                _taxpercentage = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(8, 2))
            End If
        End If
    End Sub

End Class
End Namespace
