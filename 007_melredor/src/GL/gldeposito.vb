' Adds no members to the generated Gldeposito record; all behaviour comes from its base.
Imports melredor.DD.GL

Namespace GL
    Public Class Gldeposito
        Inherits melredor.DD.GL.Gldeposito
    End Class
End Namespace
