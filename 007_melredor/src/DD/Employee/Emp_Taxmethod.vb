' Maps one row of the EMP_TAXMETHOD table onto a change-tracked record with an integer key, two
' text columns and one decimal percentage. Setters bound the value, route it through
' PropertyModify and notify through PropertyHasChanged only on an actual difference. The two
' loaders assign backing fields directly, and _ToDictionary returns them under the four names that
' _Fields also lists.
Namespace DD.Employee

<System.Serializable()>
<System.Runtime.Serialization.DataContract()>
Public Class Emp_Taxmethod
    Inherits DDbase

    <System.Runtime.Serialization.IgnoreDataMember()>
    Overrides ReadOnly Property __table As String
        Get
            ' Literal table name given to the base class.
            Return "EMP_TAXMETHOD"
        End Get
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    Overrides Property __primarykey As Object
        Get
            ' Proxy for taxmethodno; assigning it converts the Object to Integer at run time and
            ' goes through the typed setter.
            Return taxmethodno
        End Get
        Set(value As Object)
            taxmethodno = value
        End Set
    End Property

    <System.Runtime.Serialization.IgnoreDataMember()>
    Overrides ReadOnly Property __pkcolname As String
        Get
            ' Must match the "taxmethodno" key used throughout this class.
            Return "taxmethodno"
        End Get
    End Property

    Public ReadOnly Property taxmethodno_NiceID As String
        Get
            ' Key as decimal text, for example 3 gives "3", or "0" after a NULL load.
            Return taxmethodno.ToString
        End Get
    End Property

    Private _taxmethodno As Integer
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property taxmethodno As Integer
        Get
            Return Me._taxmethodno 'END_GET
        End Get
        Set
            Dim valueChanged As Boolean = False
            ' Only the value returned by PropertyModify is compared and stored.
            Value = PropertyModify("taxmethodno", Value)
            If Me._taxmethodno <> Value Then
                valueChanged = True
            End If
            If valueChanged Then
                Me._taxmethodno = Value
                PropertyHasChanged("taxmethodno")
            End If
        End Set
    End Property
    Private _nota As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property nota As String
        Get
            Return Me._nota 'END_GET
        End Get
        Set
            Dim valueChanged As Boolean = False
            ' Text over 255 characters keeps its first 255, and the forced flag makes it notify
            ' even if unchanged after the cut.
            If Value IsNot Nothing AndAlso Value.Length > 255 Then
                Value = Value.Substring(0, 255)
                valueChanged = True
            End If
            Value = PropertyModify("nota", Value)
            ' Nothing against "" counts as a change; Equals is case-sensitive.
            If Value Is Nothing Then
                If Me._nota IsNot Nothing Then
                    valueChanged = True
                End If
            Else
                If Not Value.Equals(Me._nota) Then
                    valueChanged = True
                End If
            End If
            If valueChanged Then
                Me._nota = Value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property
    Private _percentage As Decimal
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property percentage As Decimal
        Get
            Return Me._percentage 'END_GET
        End Get
        Set
            Dim valueChanged As Boolean = False
            ' Clamped to the (12, 2) bounds except while _ddx is present and loading.
            If Value > Main.MaxValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MaxValuePrecisionScale(12, 2)
                End If
            End If
            If Value < Main.MinValuePrecisionScale(12, 2) Then
                If _ddx Is Nothing OrElse Not _ddx._loading Then
                    Value = Main.MinValuePrecisionScale(12, 2)
                End If
            End If
            Value = PropertyModify("percentage", Value)
            If Me._percentage <> Value Then
                valueChanged = True
            End If
            If valueChanged Then
                Me._percentage = Value
                PropertyHasChanged("percentage")
            End If
        End Set
    End Property
    Private _taxmethod As String
    <System.Runtime.Serialization.DataMember()>
    Public Overridable Property taxmethod As String
        Get
            Return Me._taxmethod 'END_GET
        End Get
        Set
            Dim valueChanged As Boolean = False
            ' Limited to 50 characters, for example 60 characters keep the first 50.
            If Value IsNot Nothing AndAlso Value.Length > 50 Then
                Value = Value.Substring(0, 50)
                valueChanged = True
            End If
            Value = PropertyModify("taxmethod", Value)
            If Value Is Nothing Then
                If Me._taxmethod IsNot Nothing Then
                    valueChanged = True
                End If
            Else
                If Not Value.Equals(Me._taxmethod) Then
                    valueChanged = True
                End If
            End If
            If valueChanged Then
                Me._taxmethod = Value
                PropertyHasChanged("taxmethod")
            End If
        End Set
    End Property

    Private Shared Function _Fields() As Dictionary(Of String, Type)
        ' Four-entry type map rebuilt per call for _SanitizeDictionary. Its names must match the
        ' loaders and _ToDictionary.
        Dim result As New Dictionary(Of String, Type)(4) From {
               _
            {"taxmethodno", GetType(Integer)},
               _
            {"nota", GetType(String)},
               _
            {"percentage", GetType(Decimal)},
               _
            {"taxmethod", GetType(String)}
           }
        Return result
    End Function
    Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function
    Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        ' The dictionary is sanitized first when asked, before any lookup.
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim _val As Object = Nothing
        ' Missing keys are skipped, and DBNull sets the field to Nothing, which is 0 for numbers.
        If dict.TryGetValue("taxmethodno", _val) Then
            If _val Is DBNull.Value Then
                _taxmethodno = Nothing
            Else
                _taxmethodno = CType(_val, Integer)
            End If
        End If
        If dict.TryGetValue("nota", _val) Then
            If _val Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = CType(_val, String)
            End If
        End If
        If dict.TryGetValue("percentage", _val) Then
            If _val Is DBNull.Value Then
                _percentage = Nothing
            Else
                ' No clamping here, unlike the percentage setter.
                _percentage = CType(_val, Decimal)
            End If
        End If
        If dict.TryGetValue("taxmethod", _val) Then
            If _val Is DBNull.Value Then
                _taxmethod = Nothing
            Else
                _taxmethod = CType(_val, String)
            End If
        End If
    End Sub
    Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Snapshot of the backing fields, with Nothing for null text.
        Dim result As New Dictionary(Of String, Object)(4) From {
                _
            {"taxmethodno", Me._taxmethodno},
                _
            {"nota", Me._nota},
                _
            {"percentage", Me._percentage},
                _
            {"taxmethod", Me._taxmethod}
            }
        Return result
    End Function
    Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        ' Only columns present in colidx are read; the rest keep their values.
        If colidx.TryGetValue("taxmethodno", idx) Then
            If reader.IsDBNull(idx) Then
                _taxmethodno = Nothing
            Else
                _taxmethodno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("nota", idx) Then
            If reader.IsDBNull(idx) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("percentage", idx) Then
            If reader.IsDBNull(idx) Then
                _percentage = Nothing
            Else
                ' Capped above at the (12, 2) bound but not raised to the lower bound.
                _percentage = System.Math.Min(reader.GetDecimal(idx), Main.MaxValuePrecisionScale(12, 2))
            End If
        End If
        If colidx.TryGetValue("taxmethod", idx) Then
            If reader.IsDBNull(idx) Then
                _taxmethod = Nothing
            Else
                ' Read without the 50-character limit of the setter.
                _taxmethod = reader.GetString(idx)
            End If
        End If
    End Sub

End Class
End Namespace
