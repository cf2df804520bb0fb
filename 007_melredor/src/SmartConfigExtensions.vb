' Reads and writes the production-run stock reservation mode through a single SmartConfig key. The
' stored text "none" or "manual" maps to the enum and back. Any other text, including a different
' case, reads as None.
Imports MelreDorBase
Imports AppCore
Public Module SmartConfigExtensions

    <System.Runtime.CompilerServices.Extension()>
    Function GetProdRunStockReservationMode(config As SmartConfig) As melredor.Stock.St_Bom_Production_Run.StockReservationModes
        Dim md = config.getConfigStr("server.prodrun.reserve_stock_mode", True)
        If md = "none" Then
            Return melredor.Stock.St_Bom_Production_Run.StockReservationModes.None
        ElseIf md = "manual" Then
            Return melredor.Stock.St_Bom_Production_Run.StockReservationModes.Manual
        Else
            Return melredor.Stock.St_Bom_Production_Run.StockReservationModes.None
        End If
    End Function

    ''' <summary>
    ''' Only None and Manual are written; any other enum value leaves the setting unchanged.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Sub SetProdRunStockReservationMode(config As SmartConfig, mode As melredor.Stock.St_Bom_Production_Run.StockReservationModes)
        Select Case mode
            Case Stock.St_Bom_Production_Run.StockReservationModes.None
                config.setConfig("server.prodrun.reserve_stock_mode", "none")
            Case Stock.St_Bom_Production_Run.StockReservationModes.Manual
                config.setConfig("server.prodrun.reserve_stock_mode", "manual")
        End Select
    End Sub


End Module
