' Re-exposes the base monthly GL summary type unchanged in this namespace.
Namespace GL
Public Class Gl_Summary_Month
    Inherits DD.GL.Gl_Summary_Month
End Class

End Namespace
