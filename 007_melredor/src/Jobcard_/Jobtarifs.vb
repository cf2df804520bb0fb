' Exposes DD.Jobcard_.Jobtarifs in this namespace through a subclass adding no members.
Namespace Jobcard_
    Public Class Jobtarifs
        Inherits DD.Jobcard_.Jobtarifs

    End Class
End Namespace
