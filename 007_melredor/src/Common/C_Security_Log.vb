' Init binds a log entry to a context and stamps it with the current time; SetDocRefNoFromUniqueID
' sets docrefno on every log row with that unique_id through a parameterised update.
Namespace Common
Public Class C_Security_Log
    Inherits Global.melredor.DD.Common.C_Security_Log


    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        datum = Now
    End Sub


    Public Shared Sub SetDocRefNoFromUniqueID(ddx As MelreDorContext, docrefno As Integer, unique_id As String)
        ddx.runSQL("UPDATE C_Security_Log SET docrefno = @docrefno WHERE unique_id = @unique_id", New With {docrefno, unique_id})

    End Sub


End Class


End Namespace
