' Exposes DD.Jobcard_.Jobtypes in this namespace through a subclass adding no members.
Namespace Jobcard_
    Public Class Jobtypes
        Inherits DD.Jobcard_.Jobtypes

    End Class
End Namespace
