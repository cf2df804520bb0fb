' Contract for a progress-reporting sync task that is set up, run and cleaned up against a
' MelreDorContext, plus the selectable sync modes.
Imports melredor

Namespace Prestashop
    Public Interface IWSItem
        Event ItemProgress(total As Integer, currentpos As Integer, msg As String)
        Sub Run(ddx As MelreDorContext)
        Sub Cleanup(ddx As MelreDorContext)
        Sub Setup(ddx As MelreDorContext)
        Property Title As String
    End Interface
    Public Enum PrestashopSyncModes
        Full
        StockLevelsOrders
        FastUpdate
        ImageCheck
    End Enum
End Namespace
