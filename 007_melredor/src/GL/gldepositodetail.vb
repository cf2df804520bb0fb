' Exposes the generated Gldepositodetail record in this namespace, adding no members of its own.
Imports melredor.DD.GL
Namespace GL
Public Class Gldepositodetail
    Inherits melredor.DD.GL.Gldepositodetail
End Class
End Namespace
