' Extra barcodes for a stock item, each tied to a stockno and unitno. Find normalizes the input
' and returns the first case-insensitive match; Create reuses that match or saves a new row, and
' IsValid requires both keys.
Imports melredor.DD

Namespace Stock
Public Class St_Multiple_Barcode
    Inherits DD.Stock.St_Multiple_Barcode
    Implements IDetailObject(Of Stmaster)

    Public Overloads Shared Function FindAllByStockno(ByVal ddx As MelreDorContext, ByVal stockno As Integer) As MelreDorBindingList(Of St_Multiple_Barcode)
        Dim q As New MelreDorQuery(Of St_Multiple_Barcode)(ddx)
        q.AddWhere("stockno", stockno)
        q.Run()
        Return q.List
    End Function

    Public Shared Function Find(ByVal ddx As MelreDorContext, ByVal barcode As String) As St_Multiple_Barcode
        If barcode Is Nothing Then Return Nothing
        ' For example, " ab-12 " becomes "AB-12", then anything past 25 characters is dropped.
        barcode = barcode.Trim().ToUpperInvariant()
        barcode = Left(barcode, 25)
        Dim q As New MelreDorQuery(Of St_Multiple_Barcode)(ddx)
        ' The comparison ignores case, so stored mixed-case barcodes still match.
        q.addWhereStringInsensitive("barcode", barcode)
        q.Run()
        If q.List.Count > 0 Then Return q.List.Item(0)
        Return Nothing
    End Function

    Public Shared Function Create(ByVal ddx As MelreDorContext, ByVal stockno As Integer, ByVal unitno As Integer?, ByVal barcode As String) As St_Multiple_Barcode
        Dim mb As St_Multiple_Barcode = Nothing
        ' An existing barcode is returned as found, keeping its own stockno and unitno even if
        ' they differ from the arguments.
        mb = Find(ddx, barcode)
        If mb IsNot Nothing Then Return mb
        mb = New St_Multiple_Barcode
        mb.stockno = stockno
        mb.unitno = unitno
        ' The barcode is stored trimmed and cut to 25 characters, matching the lookup.
        If barcode IsNot Nothing Then barcode = Left(barcode.Trim(), 25)
        mb.barcode = barcode
        ddx.Save(mb)
        Return mb
    End Function

    Public Overloads Sub setParent(ob As Stmaster) Implements IDetailObject(Of Stmaster).setParent
        setStock(ob)
    End Sub

    Public Function IsValid() As Boolean
        ClearErrors()
        ' Checks stop at the first missing key, so only one column error is set per call.
        If Not stockno.HasValue Then
            SetColumnError("stockno", "Stock Item Required")
            Return False
        End If
        If Not unitno.HasValue Then
            SetColumnError("unitno", "Unit Required")
            Return False
        End If
        Return True
    End Function

End Class
End Namespace
