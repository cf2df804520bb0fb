Namespace Stock
''' <summary>
''' For each item that is neither a service nor a non-stock item, picks the preferred supplier.
''' </summary>
Public Class Stock_Supplier_ChooseCheapest_Task
    Inherits DataTask(Of Stmaster)

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Choose Cheapest Supplier"
        End Get
    End Property

    Protected Overrides Function CreateMelreDorQuery(ddx As MelreDorContext) As MelreDorQuery(Of Stmaster)
        Dim q = New MelreDorQuery(Of Stmaster)(ddx)
        q.AddWhere("SERVICEITEM", False)   ' we do not keep records for online services
        q.AddWhere("NSIITEM", False)    ' we do not keep records for non stock items
        Return q
    End Function

    Protected Overrides Sub Process(itm As Stmaster, ddx As MelreDorContext)
        itm.SupplierChoosePreferred()
        ' The supplier links are saved before the item record.
        itm.Suppliers.Save(ddx)
        ddx.Save(itm)
    End Sub


End Class

End Namespace
