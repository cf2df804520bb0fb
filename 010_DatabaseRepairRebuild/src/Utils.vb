''' <summary>
''' Declares a public class that has no members of any kind.
''' </summary>
Public Class Utils

End Class
