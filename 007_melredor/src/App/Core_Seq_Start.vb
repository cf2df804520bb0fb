' Exposes the current value of the generator named by tblname, read once on first access and then
' cached for the object's lifetime.
Imports melredor.DD

Namespace App

    Public Class Core_Seq_Start
        Inherits melredor.DD.App.Core_Seq_Start

        Private _currentvalue As Integer? = Nothing

        Public ReadOnly Property CurrentValue As Integer
            Get
                If _currentvalue Is Nothing Then
                    _currentvalue = _ddx.Application.CurrentGeneratorValue(tblname)
                End If

                Return _currentvalue
            End Get
        End Property

    End Class

End Namespace
