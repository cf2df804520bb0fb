' Exposes DD.Jobcard_.Jobstatus in this namespace through a subclass adding no members.
Namespace Jobcard_
    Public Class Jobstatus
        Inherits DD.Jobcard_.Jobstatus

    End Class
End Namespace
