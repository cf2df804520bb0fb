''' <summary>
''' Holds one voucher's sale details as plain settable properties, with the untouched response text
''' kept in RawPayload, and a separate list type that groups products under string keys.
''' </summary>
Public Class BlueLabelAeon_Voucher
    Public Property TransRef As String
    Public Property ProductName As String
    Public Property [PIN] As String
    Public Property Amount As Decimal
    Public Property Serial As String
    Public Property Ref As String
    Public Property Datum As Date
    Public Property BarCode As String
    Public Property Text As String
    Public Property RawPayload As String
End Class

''' <summary>
''' The constructor creates both collections, so callers can add to them at once without null
''' checks. Nothing ties the Manufacturers entries to the dictionary keys.
''' </summary>
Public Class BlueLabelAeon_VoucherList
    Public Manufacturers As List(Of String)
    Public ManufacturerVouchers As Dictionary(Of String, List(Of Product))

    Public Sub New()
        Me.Manufacturers = New List(Of String)
        ManufacturerVouchers = New Dictionary(Of String, List(Of Product))
    End Sub

    Public Class Product
        Public Property Name As String
        Public Property Value As Decimal
        Public Property ID As Integer
    End Class

End Class
