' Sets the default exchange rate to 1 on every credit note where it is stored as 0, run through
' the shared Go entry point.
Imports FirebirdSql.Data.FirebirdClient

Namespace Invoice
Public Class CreditNoteMaintenance

  Inherits MaintenanceBase

  Public Overrides Sub Run(ddx As MelreDorContext)
    ddx.runSQL("update inv_creditnote set CURRENCY_ROE_DEFAULT = 1 where CURRENCY_ROE_DEFAULT = 0")

  End Sub

  Public Shared Sub Go(ddx As MelreDorContext)

    Dim m As New CreditNoteMaintenance
    m.Run(ddx)

  End Sub

End Class
End Namespace
