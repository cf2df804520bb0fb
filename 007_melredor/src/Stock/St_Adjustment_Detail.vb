' Each line of a stock adjustment is one stock item and unit with a quantity, and it carries a
' list of serial numbers. The serial list is bound to the line through the `stadjdetailno` key.
' `Init` supplies the data context and starts a fresh serial list. Before save, the line writes
' its lot data; after save, it saves its serials using the stored context. Two read-only
' properties give the cost effect of a quantity change and of a cost price change.
Option Strict On
Imports AppCore
Imports AppCore.Utils

Namespace Stock

   Partial Public Class St_Adjustment_Detail
      Inherits Global.melredor.DD.Stock.St_Adjustment_Detail
      Implements IStockRelatedDetail,
                 IDetailObject(Of St_Adjustment),
                 ITransportable,
                 ITransportableDictionary

      Public WithEvents Serials As New propAdjustmentSerial(Me)

      Public Sub New()
      End Sub

      ''' <summary>
      ''' Call this on a new line before it is saved, because `St_Adjustment_Detail_AfterSave` saves
      ''' the serials through `_ddx`.
      ''' </summary>
      Public Sub Init(ddx As MelreDorContext)
         _ddx = ddx
         Serials.NewMaster()
      End Sub

      ''' <summary>
      ''' These overrides only pass through to the base property, so the interfaces can be
      ''' implemented on them.
      ''' </summary>
      Public Overrides Property stockno As Integer? Implements IStockRelatedDetail.stockno
         Get
            Return MyBase.stockno
         End Get
         Set(value As Integer?)
            MyBase.stockno = value
         End Set
      End Property

      Public Overrides Property unitno As Integer?
         Get
            Return MyBase.unitno
         End Get
         Set(value As Integer?)
            MyBase.unitno = value
         End Set
      End Property

      Public Overrides Property quantity As Decimal Implements IStockRelatedDetail.quantity
         Get
            Return MyBase.quantity
         End Get
         Set(value As Decimal)
            MyBase.quantity = value
         End Set
      End Property

      Public Sub setParent(ob As St_Adjustment) Implements IDetailObject(Of St_Adjustment).setParent
         setStadj(ob)
      End Sub

      ''' <summary>
      ''' Consignment stock gives 0. Otherwise the value is cost price times the quantity
      ''' difference, rounded to 2 places; for example, 2.5 × 3 gives 7.50.
      ''' </summary>
      Public ReadOnly Property AdjustmentCostQty As Decimal
         Get

            If Stock.is_consignment Then Return 0

            Return SmartRound(costprice * quantitydiff, 2)
         End Get
      End Property

      ''' <summary>
      ''' Consignment stock gives 0. Otherwise the price change is applied to the larger of local
      ''' and global on hand; for example, with cost 12, current 10, onhand 5 and global 8, the
      ''' result is 2 × 8 = 16.
      ''' </summary>
      Public ReadOnly Property AdjustmentCostCostPriceChange As Decimal
         Get

            If Stock.is_consignment Then Return 0

            Return SmartRound(CostpriceDiff * Math.Max(onhand, onhand_global), 2)
         End Get
      End Property

      Public ReadOnly Property CostpriceDiff As Decimal
         Get
            Return costprice - current_costprice
         End Get
      End Property

      Private Sub St_Adjustment_Detail_AfterSave() Handles Me.AfterSave

         Serials.Save(_ddx)

      End Sub

      Private Sub St_Adjustment_Detail_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave

         SaveLoadLot()

      End Sub

      Private Sub Serials_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles Serials.ListChanged

         ' Events raised while the serials are still loading are ignored, so loading alone does
         ' not mark the line as changed.
         If Not Serials.IsLoaded Then Exit Sub

         If e.ListChangedType = System.ComponentModel.ListChangedType.ItemAdded Or
            e.ListChangedType = System.ComponentModel.ListChangedType.ItemDeleted Or
            e.ListChangedType = System.ComponentModel.ListChangedType.ItemChanged Then

            PropertyHasChanged("serials")

         End If

      End Sub

      Public Function TransportID() As String Implements ITransportable.TransportID

         Return CStr(stadjdetailno)

      End Function

      Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
         ' Transport IDs are never mapped back to a local row; every call gives Nothing.
         Return Nothing
      End Function

      ''' <summary>
      ''' A line needs its stock item and unit.
      ''' </summary>
      Public Function isValid() As Boolean Implements IStockRelatedDetail.isValid
         ClearErrors()
         ' Checking stops at the first error, so when both values are missing only the `stockno`
         ' error is set.
         If Not stockno.HasValue Then SetColumnError("stockno", "Stock Item Required") : Return False
         If Not unitno.HasValue Then SetColumnError("unitno", "Unit Required") : Return False
         Return True
      End Function

      Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
         Return DDbase.TransportDictionary(Me)
      End Function

      Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
         DDbase.BaseLoadFromTransportableDictionary(Me, d)
      End Sub

      Public Sub Unload()

      End Sub
   End Class

   ''' <summary>
   ''' A serial list keyed on `stadjdetailno`, whose rows are children of one adjustment line.
   ''' </summary>
   Public Class propAdjustmentSerial
      Inherits MelreDorDetailBindingList(Of St_Adjustment_Detail, St_Adjustment_Serial)
      Public Sub New(ByVal stm As St_Adjustment_Detail)
         MyBase.New("stadjdetailno", stm)
      End Sub
   End Class

End Namespace
