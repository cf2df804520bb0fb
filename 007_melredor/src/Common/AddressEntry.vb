' Extends PostcodeEntry with three street lines and renders the whole address as one colon-joined
' string for debugging or display.
Namespace Common
    Public Class AddressEntry
        Inherits PostcodeEntry

        Public Property Line1 As String

        Public Property Line2 As String

        Public Property Line3 As String

        Public Overrides Function ToString() As String
            Dim lines As String() = {Line1, Line2, Line3, Suburb, City, Province, Postcode}
            Dim lineslist As New List(Of String)(lines)
            ' Blank parts are kept, so they leave empty slots between colons.
            Return String.Format("AddressEntry {0}", Join(lineslist.ToArray, ":"))
        End Function
    End Class
End Namespace
