''' <summary>
''' Records looked up by the values of some of their properties.
''' </summary>
Public Class IndexedContainer(Of T)
    Inherits List(Of T)

    Public Sub New()
    End Sub

    Public Sub New(items As IEnumerable(Of T))
        MyBase.New(items)
    End Sub

    ''' <summary>
    ''' The items whose properties named in keys (dot-separated, e.g. "year.month") equal the
    ''' template's. A name also matches a property spelled with a trailing underscore (year_), as
    ''' columns named after reserved words are.
    ''' </summary>
    Public Function FindAllByTemplate(keys As String, template As T) As List(Of T)
        Dim props As New List(Of Reflection.PropertyInfo)
        For Each k In keys.Split("."c)
            Dim p = GetType(T).GetProperties().FirstOrDefault(Function(x) String.Equals(x.Name, k, StringComparison.OrdinalIgnoreCase))
            If p Is Nothing Then p = GetType(T).GetProperties().First(Function(x) String.Equals(x.Name, k & "_", StringComparison.OrdinalIgnoreCase))
            props.Add(p)
        Next
        Return Me.Where(Function(item) props.All(Function(p) Object.Equals(p.GetValue(item, Nothing), p.GetValue(template, Nothing)))).ToList
    End Function

End Class
