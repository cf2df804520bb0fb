' Declares an empty jobcard class with no members and no base type.
Namespace Jobcard_
Public Class JobcardStatic
End Class
End Namespace
