' Adds a settable Amount and a text form of docrefno, or Nothing when absent, to a supplier recon
' row.
Imports melredor.Utility
Namespace Queries
Public Class ReconDetail : Inherits supplier_crdetail_recon

    Public Property Amount As Decimal

    Public ReadOnly Property docrefno_NiceID As String
        Get
            If Me.docrefno.HasValue Then
                Return Me.docrefno.Value.ToString()
            End If
            Return Nothing
        End Get
    End Property
End Class
End Namespace
