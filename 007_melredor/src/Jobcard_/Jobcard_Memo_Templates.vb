' Adds no members to the inherited jobcard memo template record.
Namespace Jobcard_
Public Class Jobcard_Memo_Templates
    Inherits DD.Jobcard_.Jobcard_Memo_Templates

End Class
End Namespace
