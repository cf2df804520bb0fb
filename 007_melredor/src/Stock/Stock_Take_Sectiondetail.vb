' A section count line that shows the item details of its linked stock take line. The take line is
' loaded right after the count line loads, so the display properties can read its description,
' codes and bin.
Namespace Stock
Public Class Stock_Take_Sectiondetail
    Inherits DD.Stock.Stock_Take_Sectiondetail
    Implements IDetailObject(Of Stock_Take_Section)

    Public Sub setParent(ob As Stock_Take_Section) Implements IDetailObject(Of Stock_Take_Section).setParent
        setSection(ob)
    End Sub

    Private Sub Stock_Take_Sectiondetail_AfterLoad() Handles Me.AfterLoad
        ' Every property below reads Takedetail, so it must already be loaded.
        Me.loadTakedetail(False, True)
    End Sub

    Public ReadOnly Property Description As String
        Get
            Return Takedetail.description
        End Get
    End Property

    Public ReadOnly Property Barcode As String
        Get
            Return Takedetail.barcode
        End Get
    End Property

    Public ReadOnly Property ItemCode As String
        Get
            Return Takedetail.stockcode
        End Get
    End Property

    Public ReadOnly Property BinLocation As String
        Get
            Return Takedetail.bin
        End Get
    End Property
End Class
End Namespace
