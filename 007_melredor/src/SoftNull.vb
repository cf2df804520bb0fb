Namespace AppCode
''' <summary>
''' Stand-in values meaning "no limit" where a figure is required but does not apply, such as the
''' stock of an item that holds none. Large enough never to bind, small enough to add to.
''' </summary>
Public NotInheritable Class SoftNull
    Private Sub New()
    End Sub

    Public Shared ReadOnly [Decimal] As Decimal = Main.MaxValuePrecisionScale(18, 4)
End Class
End Namespace
