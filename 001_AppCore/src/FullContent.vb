' Converts values to JSON and binary forms and offers small helpers for dates, sequences,
' postcodes and IDs. The SerializeTransform overloads copy a list or dictionary one level deep,
' turning each DateTime into a "dd-MM-yyyy HH:mm" string and passing other values through. The
' ServiceStack-based JSON methods set the static JsConfig date handler to ISO8601 on each call, so
' that setting is shared by all later ServiceStack calls.
Imports System.Data.SqlClient

Imports System.IO
Imports System.Collections.Generic

Imports System.Net.Mail
Imports System.Data.OleDb
Imports System.Text.RegularExpressions

Imports System.Globalization
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports BackendService
Imports System.Text.RegularExpressions.Regex
Imports ServiceStack.Text
Imports NNJ = Newtonsoft.Json
Public Class UtilClasses2

#Region "Data Objects Serialization"

    ''' <summary>
    ''' Throws when ob is Nothing, because GetType is called on it; only an exact DateTime is
    ''' converted.
    ''' </summary>
    Shared Function SerializeTransform(ob As Object) As Object
        Dim t As Type = ob.GetType
        Select Case t
            Case GetType(DateTime)
                Return datetime2string(CDate(ob))
            Case Else
                Return ob
        End Select
    End Function

    Shared Function SerializeTransform(dl As List(Of Object)) As List(Of Object)
        Dim yout As New List(Of Object)
        ' Elements are matched to the Object overload, so nested lists or dictionaries are copied
        ' as they are.
        For Each d In dl
            yout.Add(SerializeTransform(d))
        Next
        Return yout
    End Function

    Shared Function SerializeTransform(d As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Dim yout As New Dictionary(Of String, Object)
        For Each k In d.Keys
            Dim v = d(k)
            yout(k) = SerializeTransform(v)
        Next
        Return yout
    End Function

    ''' <summary>
    ''' Widens Integer values to Object so they match the other dictionary shapes.
    ''' </summary>
    Shared Function SerializeTransform(d As Dictionary(Of String, Integer)) As Dictionary(Of String, Object)
        Dim yout As New Dictionary(Of String, Object)
        For Each k In d.Keys
            yout(k) = d(k)
        Next
        Return yout
    End Function

    Shared Function SerializeJson(Of T)(ByVal d As T) As String
        JsConfig.DateHandler = JsonDateHandler.ISO8601

        Dim x As New JsonSerializer(Of T)
        Return x.SerializeToString(d)
    End Function

    Shared Function DeSerializeJson(Of T)(ByVal s As String) As T
        JsConfig.DateHandler = JsonDateHandler.ISO8601
        Dim x As New JsonSerializer(Of T)
        Return x.DeserializeFromString(s)
    End Function

    Shared Function SerializeJson(d As Dictionary(Of String, Object)) As String
        JsConfig.DateHandler = JsonDateHandler.ISO8601

        Dim x As New JsonSerializer(Of Dictionary(Of String, Object))
        Return x.SerializeToString(d)
    End Function

    Shared Function DeSerializeJson(s As String) As Dictionary(Of String, Object)
        JsConfig.DateHandler = JsonDateHandler.ISO8601

        Dim v = New JsonSerializer(Of Dictionary(Of String, Object))
        Return v.DeserializeFromString(s)
    End Function

    ''' <summary>
    ''' Drops seconds and milliseconds, so 10:15:59.900 becomes 10:15:00; the new value's Kind is
    ''' Unspecified.
    ''' </summary>
    Shared Function TruncateDateTimeToMinute(ByVal s As DateTime) As DateTime
        Return New DateTime(s.Year, s.Month, s.Day, s.Hour, s.Minute, 0)
    End Function


    ''' <summary>
    ''' CObj makes the Object overload handle the whole list before Newtonsoft writes it as indented
    ''' JSON.
    ''' </summary>
    Shared Function SerializeJson(m As List(Of Dictionary(Of String, Object))) As String
        Return NNJ.JsonConvert.SerializeObject(SerializeTransform(CObj(m)), NNJ.Formatting.Indented)
    End Function


    Private Shared Function datetime2string(ByVal td As DateTime) As String
        Dim cultureUS = CultureInfo.InvariantCulture
        ' The invariant culture keeps the separators fixed whatever the thread culture is.
        Return td.ToString("dd-MM-yyyy HH:mm", cultureUS)
    End Function

    Private Shared Function string2datetime(ByVal s As String) As DateTime
        Dim culture = CultureInfo.InvariantCulture
        ' Throws FormatException unless s matches the same pattern exactly.
        Return DateTime.ParseExact(s, "dd-MM-yyyy HH:mm", culture)
    End Function

#End Region

    Shared Function CartesianProduct(Of T)(inputs As IEnumerable(Of IEnumerable(Of T))) As _
    IEnumerable(Of IEnumerable(Of T))

        ' Starts from one empty tuple and extends each tuple with every item of the next input, so
        ' {{1,2},{3}} gives {1,3} and {2,3}. No inputs give one empty tuple, and any empty input
        ' gives none.
        Return inputs.Aggregate(Of IEnumerable(Of IEnumerable(Of T)))(New T()() {New T() {}}, Function(soFar, input) From prevProductItem In soFar From item In input Select prevProductItem.Concat({item}))
    End Function



    Shared Function SerializeBinary(Of T As ISerializable)(ByVal ob As T) As Byte()
        Dim formatter As New BinaryFormatter
        Using stream As New MemoryStream
            formatter.Serialize(stream, ob)
            stream.Flush()
            stream.Position = 0
            ' ToArray returns the whole buffer whatever Position is.
            Return stream.ToArray()
        End Using
    End Function

    Shared Function DetectZAPostcode(content As String) As String
        If String.IsNullOrEmpty(content) Then
            Return Nothing
        End If
        ' Takes the first four digits found, so "1234567" yields "1234".
        Dim Form_pattern As String = "(?<num>\d{4})"

        Dim x = Regex.Match(content, Form_pattern)

        If x.Success Then
            Return x.Groups("num").Value
        End If
        Return Nothing
    End Function


End Class

Public Class LongIDHelper

    Public Shared Function NiceID(pk As Integer?) As String
        If pk.HasValue Then
            ' For example, 42 gives "42", and a missing value gives Nothing.
            Return String.Format("{0}", pk.Value)
        Else
            Return Nothing
        End If
    End Function

End Class
