' Request and reply shapes for the sectioned stock-take endpoints. They cover the scan reply
' describing the matched item and the count request and reply for one section detail.
Namespace RenveLio.API.v1.dto
Public Class StockTakeSectionCheckOneResponse
    Public Property sectiondetailno As Long
    Public Property counted As Decimal

    Public Property description As String
    Public Property barcode As String
    Public Property itemcode As String

    Public Property sectioncountedsumtotal As Decimal
End Class


Public Class StockTakeSectionCountOneRequest
    Public Property sectiondetailno As Long
    Public Property counted As Decimal
    ''' <summary>
    ''' This is the count the client last saw. The count handler uses it to apply only the
    ''' difference when the stored count has changed.
    ''' </summary>
    Public Property previous_count As Decimal
End Class

Public Class StockTakeSectionCountOneResponse
    Public Property sectiondetailno As Long
    Public Property counted As Decimal
    Public Property sectioncountedsumtotal As Decimal
End Class


End Namespace
