' Re-exposes the base daily GL summary type unchanged in this namespace.
Namespace GL
Public Class Gl_Summary_Day
    Inherits DD.GL.Gl_Summary_Day
End Class

End Namespace
