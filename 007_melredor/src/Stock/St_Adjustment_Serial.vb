' A serial number row whose parent is a stock adjustment line.
Namespace Stock

   Public Class St_Adjustment_Serial
      Inherits Global.melredor.DD.Stock.St_Adjustment_Serial
      Implements IDetailObject(Of St_Adjustment_Detail)

      Public Sub setParent(ob As St_Adjustment_Detail) Implements IDetailObject(Of St_Adjustment_Detail).setParent
         setStadjdetail(ob)
      End Sub
   End Class

End Namespace
