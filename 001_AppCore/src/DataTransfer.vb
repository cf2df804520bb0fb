' Converts objects to and from JSON with Newtonsoft.Json, using ISO date formatting in both
' directions. It also wraps JSON in a "json|"-prefixed string for storage. JsonStorableObject and
' DecodeStorableObject form a pair: only strings starting with that prefix are decoded.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters
Imports System.Globalization


Public Class DataTransfer

    ''' <summary>
    ''' Output is indented by default. DecimalAsString writes decimals as invariant-culture strings,
    ''' e.g. 1234.5 becomes "1234.5" in quotes.
    ''' </summary>
    Shared Function SerializeJson(Of T)(d As T, Optional OmitNulls As Boolean = False, Optional DecimalAsString As Boolean = False, Optional Pretty As Boolean = True) As String
        Dim s As JsonSerializerSettings = New JsonSerializerSettings
        If OmitNulls Then
            s.NullValueHandling = NullValueHandling.Ignore
        End If
        s.Converters.Add(New IsoDateTimeConverter)
        If DecimalAsString Then
            s.Converters.Add(New StringDecimalConverter)
        End If
        Dim format As Formatting = Formatting.Indented
        If Not Pretty Then format = Formatting.None
        Return JsonConvert.SerializeObject(d, format, s)
    End Function

    Shared Function SerializeJsonSHA1(Of T)(d As T) As String
        ' Hashes the default serialization (indented, nulls kept), so the same object serialized
        ' with other settings would give a different hash.
        Return Utils.SHA1string(SerializeJson(Of T)(d))
    End Function

    Shared Function DeSerializeJson(Of T)(s As String) As T
        Return JsonConvert.DeserializeObject(Of T)(s, New IsoDateTimeConverter)
    End Function

    ''' <summary>
    ''' Converts Day to ISO 8601 and Assume UTC 
    ''' </summary>
    Public Shared Function toISO8601Date(d As DateTime) As String
        ' The Z is literal and the value is not converted, so a local time is written unchanged
        ' but labelled UTC.
        Return d.ToString("yyyy-MM-ddTHH:mm:ssZ", System.Globalization.CultureInfo.InvariantCulture)
    End Function


    Public Shared Function JsonStorableObject(Of T)(d As T) As String
        Dim pre As String = "json|"
        Return pre & SerializeJson(Of T)(d)
    End Function

    Public Shared Function DecodeStorableObject(Of T)(store As String) As T
        ' Null, empty or unprefixed input returns the default of T.
        If String.IsNullOrEmpty(store) Then Return Nothing
        Dim pre As String = "json|"
        If store.StartsWith(pre) Then
            Dim s = store.IndexOf("json|") + pre.Length
            store = store.Substring(s)
            Return DeSerializeJson(Of T)(store)
        End If
        Return Nothing
    End Function
    
    ''' <summary>
    ''' ReadJson throws. DeSerializeJson does not register this converter, so reading uses the
    ''' normal decimal handling.
    ''' </summary>
    Private Class StringDecimalConverter
        Inherits JsonConverter

        Public Overrides Function ReadJson(reader As JsonReader, objectType As Type, existingValue As Object, serializer As JsonSerializer) As Object
            Throw New NotImplementedException
        End Function

        Public Overrides Function CanConvert(objectType As Type) As Boolean
            If Not objectType Is GetType(Decimal) AndAlso Not objectType Is GetType(Decimal?) Then Return False
            Return True
        End Function

        Public Overrides Sub WriteJson(writer As JsonWriter, value As Object, serializer As JsonSerializer)
            writer.WriteValue(CDec(value).ToString(CultureInfo.InvariantCulture))
        End Sub
    End Class
End Class
