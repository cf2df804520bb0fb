''' <summary>
''' The rest of Utils: the helpers the other parts call that Utils.vb does not hold.
''' </summary>
Partial Public Module Utils

    ''' <summary>
    ''' Markup is on cost and margin on price, both in percent: a markup of 100 is a margin of 50.
    ''' A markup of -100 (price 0) gives 0.
    ''' </summary>
    Public Function MarkupToMargin(markup As Decimal) As Decimal
        If markup = -100D Then Return 0D
        Return markup / (100D + markup) * 100D
    End Function

    ''' <summary>
    ''' Inverse of MarkupToMargin: a margin of 50 is a markup of 100. A margin of 100 (cost 0)
    ''' gives 0.
    ''' </summary>
    Public Function MarginToMarkup(margin As Decimal) As Decimal
        If margin = 100D Then Return 0D
        Return margin / (100D - margin) * 100D
    End Function

    ''' <summary>
    ''' Cuts d to digits decimal places, toward zero, in Decimal arithmetic: 1.23459 to 4 places
    ''' gives 1.2345.
    ''' </summary>
    Public Function TruncateDec(d As Decimal, digits As Integer) As Decimal
        Dim p As Decimal = 1D
        For i = 1 To digits
            p *= 10D
        Next
        Return Math.Truncate(d * p) / p
    End Function

    ''' <summary>
    ''' The largest multiple of multiple not above value: 750 to a multiple of 32 gives 736.
    ''' </summary>
    Public Function RoundDownTo(value As Double, multiple As Integer) As Integer
        Return CInt(Math.Floor(value / multiple)) * multiple
    End Function

    ''' <summary>
    ''' The "__type" a .sie export file (JSON) names, or Nothing when it names none.
    ''' </summary>
    Public Function GetSIEType(fn As String) As String
        Dim jo = Newtonsoft.Json.Linq.JObject.Parse(IO.File.ReadAllText(fn))
        Dim t = jo("__type")
        If t Is Nothing Then Return Nothing
        Return t.ToString
    End Function

    Public Sub AssertIsNotNothingOrEmptyString(s As String)
        If String.IsNullOrEmpty(s) Then Throw New ArgumentException("Value must not be empty")
    End Sub

    ''' <summary>
    ''' A list of objects, as JSON text or as any object that serializes to a JSON array, as a list
    ''' of dictionaries. Nothing gives an empty list.
    ''' </summary>
    Public Function JSONObjectToDictionary(o As Object) As List(Of Dictionary(Of String, Object))
        If o Is Nothing Then Return New List(Of Dictionary(Of String, Object))
        Dim js = If(TypeOf o Is String, CStr(o), Newtonsoft.Json.JsonConvert.SerializeObject(o))
        Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of List(Of Dictionary(Of String, Object)))(js)
    End Function

End Module
