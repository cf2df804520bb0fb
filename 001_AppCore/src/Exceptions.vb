Namespace Exceptions

    ''' <summary>
    ''' A value or document is not valid for the operation asked; the message says why.
    ''' </summary>
    Public Class InvalidException
        Inherits Exception

        Public Sub New(msg As String)
            MyBase.New(msg)
        End Sub

        ''' <summary>
        ''' source names what was invalid, for example "Invoice".
        ''' </summary>
        Public Sub New(msg As String, source As String)
            MyBase.New(msg)
            Me.Source = source
        End Sub
    End Class

End Namespace
