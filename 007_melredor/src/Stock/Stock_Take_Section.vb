' Stock take sections split a take into separately counted parts, which can be filtered by
' employee. A section keeps a lazily loaded list of count lines, each linked to one take line.
' That line is found either directly or from a scanned barcode or item code. The section's counted
' total is cached and stays at zero until it is refreshed from the database.
Option Strict On

Namespace Stock
Public Class Stock_Take_Section
    Inherits DD.Stock.Stock_Take_Section

    ''' <summary>
    ''' Collects the sections of every take whose is_processed flag is 0, one query per take.
    ''' </summary>
    Public Shared Function GetActiveListAllTakes(ddx As MelreDorContext, Optional employeeno As Integer? = Nothing) As MelreDorBindingList(Of Stock_Take_Section)
        Dim idlist = ddx.getSQLScalarValuesInteger("SELECT takeno FROM Stock_Take WHERE is_processed = 0", Nothing)

        Dim result As New MelreDorBindingList(Of Stock_Take_Section)

        For Each t In idlist
            result.AddRange(Stock_Take_Section.GetList(ddx, t, employeeno))
        Next

        Return result

    End Function

    Public Shared Function GetList(ddx As MelreDorContext, takeno As Integer, Optional employeeno As Integer? = Nothing) As MelreDorBindingList(Of Stock_Take_Section)
        Dim q = New MelreDorQuery(Of Stock_Take_Section)(ddx)
        q.AddWhere("takeno", takeno)
        ' The employee condition is added only when an employee is given; otherwise all sections
        ' of the take are returned.
        If employeeno Is Nothing = False Then
            q.AddWhere("employeeno", employeeno.Value).OrValue(Nothing)
        End If
        q.Run()
        Return q.List
    End Function

    Public WithEvents Details As New MelreDorDetailBindingList(Of Stock_Take_Section, Stock_Take_Sectiondetail)("sectionno", Me)
    Private _counttotal As Decimal? = Nothing
    Public ReadOnly Property CountedSumTotal As Decimal
        Get
            ' Gives 0 until UpdateCountedSumTotal has been called.
            If _counttotal IsNot Nothing Then Return _counttotal.Value
            Return 0
        End Get
    End Property

    Public Sub UpdateCountedSumTotal(ddx As MelreDorContext)
        _counttotal = CalculateCountedSumTotal(ddx, sectionno)
    End Sub

    Public Shared Function CalculateCountedSumTotal(ddx As MelreDorContext, sectionno As Int64) As Decimal
        ' SUM gives NULL when the section has no lines; GetValueOrDefault turns that into 0.
        Return ddx.getSQLvalueDecimal("select sum(counted) from STOCK_TAKE_SECTIONDETAIL where sectionno = @sectionno", New With {.sectionno = sectionno}).GetValueOrDefault
    End Function

    Public ReadOnly Property TakeDescription As String
        Get
            Me.loadTake()
            Return Me.Take.description
        End Get
    End Property

    ''' <summary>
    ''' Returns the existing count line for the take line, or adds a new one that is linked to this
    ''' section and that take line; nothing is saved here.
    ''' </summary>
    Public Function FindOrAdd(takedetail As Stock_Take_Detail) As Stock_Take_Sectiondetail
        If Details.IsLoaded = False Then
            Details.Load()
        End If
        For Each d In Details
            If d.takedetailno = takedetail.takedetailno Then
                Return d
            End If
        Next
        Dim detail As New Stock_Take_Sectiondetail
        detail._ddx = Me._ddx
        detail.setSection(Me)
        detail.setTakedetail(takedetail)
        Details.Add(detail)
        Return detail
    End Function

    Public Function FindOrAddByBarcodeItemCode(ddx As MelreDorContext, barcode As String) As Stock_Take_Sectiondetail
        ' Barcode is tried first, then the item code.
        Dim stk = Stmaster.findByBarcode(ddx, barcode)
        If stk Is Nothing Then
            stk = Stmaster.findByStCode(ddx, barcode)
            If stk Is Nothing Then
                Throw New InvalidBizException(String.Format("Item with barcode or itemcode '{0}' not found", barcode))
            End If
        End If
        Dim dquery = New MelreDorQuery(Of Stock_Take_Detail)(ddx)
        dquery.AddWhere("takeno", Me.takeno)
        dquery.AddWhere("stockno", stk.stockno)
        dquery.Run()
        ' The item must appear exactly once on this take, otherwise an InvalidBizException is
        ' thrown.
        If dquery.List.Count = 0 Then Throw New InvalidBizException("Item not found on stock take")
        If dquery.List.Count > 1 Then Throw New InvalidBizException("more than one line matched")
        Dim detail = dquery.List.Item(0)
        Return Me.FindOrAdd(detail)
    End Function
End Class
End Namespace
