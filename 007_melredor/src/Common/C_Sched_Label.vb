' Adds an unsaved Color view of the label's HTML colour string; a string that fails to parse makes
' the getter return the default Color.
Namespace Common
Public Class C_Sched_Label
    Inherits Global.melredor.DD.Common.C_Sched_Label


    'not saved

    Public Property ColourOb As Drawing.Color
        Get
            Try
                Return Drawing.ColorTranslator.FromHtml(colour)

            Catch ex As Exception
            End Try

        End Get
        Set(ByVal value As Drawing.Color)
            Me.colour = Drawing.ColorTranslator.ToHtml(value)
        End Set
    End Property


End Class

End Namespace
