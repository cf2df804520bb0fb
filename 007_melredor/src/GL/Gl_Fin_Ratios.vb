' Re-exposes the base Gl_Fin_Ratios data type in this namespace without adding members.
Namespace GL
Public Class Gl_Fin_Ratios
    Inherits DD.GL.Gl_Fin_Ratios
End Class
End Namespace
