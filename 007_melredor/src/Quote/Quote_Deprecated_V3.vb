' Holds the image link of a quote and the measure rows of a quote line. For measure rows, a
' quantity typed in any unit of measure is converted into the quote line's quantity and into every
' other unit. propQuoteDetailMeasures is the list of measure rows for one quote line; its Assure
' makes sure there is one row per conversion of the stock item's measure. It also gives each row a
' reference back to the list. A raw_qty edit on one row updates the other rows through that
' reference, then sets the line's quantity. A quantity change on the line flows back to every row
' through UpdateFromQuoteDetail.
Imports melredor.Transaction
Imports melredor.DD.Quote

Namespace Quote

#Region "Deprecated - Move to Transaction"
    Public Class Quote_Image
        Inherits DD.Quote.Quote_Image
        Implements IDocImageImpl, IDetailObject(Of melredor.Quote.Quote)

        ''' <summary>
        ''' Shadows the base member so that it can implement IDocImageImpl. Reading loads the image
        ''' record on demand; writing goes through setDocimg.
        ''' </summary>
        Public Shadows Property Docimg As melredor.Common.C_Document_Image Implements IDocImageImpl.Docimg
            Get
                loadDocimg(False, False)
                Return MyBase.Docimg
            End Get
            Set(value As melredor.Common.C_Document_Image)
                setDocimg(value)
            End Set
        End Property

        Public Shadows Property docimgno As Integer? Implements IDocImageImpl.docimgno
            Get
                Return MyBase.docimgno
            End Get
            Set(value As Integer?)
                MyBase.docimgno = value
            End Set
        End Property

        Public Sub setParent(ob As melredor.Quote.Quote) Implements IDetailObject(Of melredor.Quote.Quote).setParent
            setQuote(ob)
        End Sub

    End Class

    Public Class Quote_Detail_Measure
        Inherits DD.Quote.Quote_Detail_Measure
        Implements IDetailObject(Of Quotedetail)

        ''' <summary>
        ''' Set by propQuoteDetailMeasures.Assure. While it is Nothing, a raw_qty edit does not
        ''' reach the other rows.
        ''' </summary>
        Public container As propQuoteDetailMeasures

        Public Sub setParent(ob As Quotedetail) Implements IDetailObject(Of Quotedetail).setParent
            MyBase.setQuotedetail(ob)
        End Sub

        ReadOnly Property ConversionMeasureName As String
            Get
                If Me.measureconversionno Is Nothing Then Return Nothing
                Return Me.Measureconversion.ConversionMeasureName
            End Get
        End Property

        ''' <summary>
        ''' With no stored dimensions, this shows N/A even when a conversion is linked.
        ''' </summary>
        ReadOnly Property DimensionsExplain As String
            Get
                If String.IsNullOrEmpty(Me.dimension_store) Then Return "N/A"
                If Me.measureconversionno Is Nothing Then Return Nothing
                Return Me.Measureconversion.DimensionsExplain
            End Get
        End Property

        ''' <summary>
        ''' Loads the conversion, its measure and the measure's dimensions. It then restores the
        ''' dimension values saved in dimension_store. Each step stops early when the link it needs
        ''' is missing.
        ''' </summary>
        Private Sub Quote_Detail_Measure_AfterLoad() Handles Me.AfterLoad
            If Me.measureconversionno Is Nothing Then Exit Sub
            Me.loadMeasureconversion(False, False)
            If Me.Measureconversion.conversion_measureno Is Nothing Then Exit Sub
            Me.Measureconversion.loadConversion_Measure(False, False)
            Me.Measureconversion.Conversion_Measure.Dimensions.Load(Nothing, False)
            If Not String.IsNullOrEmpty(Me.dimension_store) Then
                Me.Measureconversion.Conversion_Measure.SetDimensionValuesStorable(Me.dimension_store)
            End If
        End Sub

        Private Sub Quote_Detail_Measure_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
            If e.PropertyName = "raw_qty" Then

                ' A factor of 0 would divide by zero further down, so the edit is ignored.
                If Me.Measureconversion.conversion_factor = 0 Then Exit Sub

                ' Example with whole-quantity-only stock: raw_qty 2.3 and factor 3 give 6.9 base
                ' units. That rounds up to 7. With a unit size of 6, the line quantity is
                ' ceiling(7 / 6) = 2, and rounded_qty becomes round(7 / 3, 4) = 2.3333. Without
                ' that flag, the quantity is round(6.9 / 6, 4) = 1.15.
                Dim roundedqty = Me.raw_qty * Me.Measureconversion.conversion_factor
                Dim roundedamount As Decimal = roundedqty

                If Me.Quotedetail.Stock.sales_wholeqty_only Then
                    roundedamount = Math.Ceiling(roundedamount)
                End If

                If Me.container IsNot Nothing Then
                    Me.container.UpdateOthers(roundedqty, roundedamount, Me)
                End If

                ' The quantity is set with events suspended and then announced as NotSet rather
                ' than quantity. The line's handler still works out totals and tells the quote.
                ' But it skips UpdateFromQuoteDetailQty, which would overwrite the raw_qty just
                ' typed in this row.
                Me.Quotedetail.SuspendPropertyChangeEvent()
                Dim rqty As Decimal
                If Me.Quotedetail.Stock.sales_wholeqty_only Then
                    rqty = Math.Ceiling(roundedamount / Me.Quotedetail.Stock_Unit.unit_quantity)
                Else
                    rqty = Math.Round(roundedamount / Me.Quotedetail.Stock_Unit.unit_quantity, 4)
                End If
                Me.Quotedetail.quantity = rqty
                Me.Quotedetail.ResumePropertyChangeEvent()
                Me.Quotedetail.PropertyHasChanged("NotSet")

                Me.SuspendPropertyChangeEvent()
                Me.rounded_qty = Math.Round(roundedamount / Me.Measureconversion.conversion_factor, 4)
                Me.ResumePropertyChangeEvent()
            End If
        End Sub

        ''' <summary>
        ''' Expresses the quote line's quantity, in base units, in this row's unit.
        ''' </summary>
        Public Sub UpdateFromQuoteDetail()
            ' Example: quantity 3 in units of 12 gives 36 base units. With a conversion factor of
            ' 4, raw_qty and rounded_qty both become 9.
            If Me.Measureconversion.conversion_factor = 0 Then Exit Sub
            Dim baseqty As Decimal = Me.Quotedetail.quantity * Me.Quotedetail.Stock_Unit.unit_quantity
            UpdateFromOther(baseqty, baseqty)
        End Sub

        ''' <summary>
        ''' Both values are in base units and are divided by this row's factor, to 4 places. Events
        ''' are suspended so the raw_qty branch of this row's handler does not run. NotSet then
        ''' refreshes bindings without running it either.
        ''' </summary>
        Public Sub UpdateFromOther(rawqty As Decimal, roundedqty As Decimal)
            If Me.Measureconversion.conversion_factor = 0 Then Exit Sub
            Me.SuspendPropertyChangeEvent()
            Me.raw_qty = Math.Round(rawqty / Me.Measureconversion.conversion_factor, 4)
            Me.rounded_qty = Math.Round(roundedqty / Me.Measureconversion.conversion_factor, 4)
            Me.ResumePropertyChangeEvent()
            Me.PropertyHasChanged("NotSet")
        End Sub

    End Class

    Public Class propQuoteDetailMeasures
        Inherits MelreDorDetailBindingList(Of Quotedetail, Quote_Detail_Measure)

        Public Sub New(stm As Quotedetail)
            MyBase.New("quotedetailno", stm, Nothing)
        End Sub

        ''' <summary>
        ''' Every load is followed by Assure, so rows for conversions that have no stored row yet
        ''' are added straight away.
        ''' </summary>
        Public Overrides Sub Load(Optional ddx As MelreDorContext = Nothing, Optional reload As Boolean = False)
            MyBase.Load(ddx, reload)
            Me.Assure()
        End Sub

        ''' <summary>
        ''' Does nothing until the list is loaded, so a quantity change before Load leaves the rows
        ''' alone.
        ''' </summary>
        Public Sub UpdateFromQuoteDetailQty()
            If Not Me.IsLoaded Then Exit Sub
            For Each vr In Me
                vr.UpdateFromQuoteDetail()
            Next
        End Sub

        ''' <summary>
        ''' The edited row is skipped by reference, so its own typed value stays as entered.
        ''' </summary>
        Public Sub UpdateOthers(rawqty As Decimal, roundedqty As Decimal, source As Quote_Detail_Measure)
            If Not Me.IsLoaded Then Exit Sub
            For Each vr In Me
                If vr Is source Then
                    Continue For
                End If
                vr.UpdateFromOther(rawqty, roundedqty)
            Next
        End Sub

        Public Sub Reload()
            If Not Me.IsLoaded Then Exit Sub
            For Each vr In Me
                vr.loadMeasureconversion(True, False)
            Next
        End Sub

        ''' <summary>
        ''' Nothing is added without a context, a stock item and a stock measure. For each
        ''' conversion of the measure, any existing row with the same conversion number is pointed
        ''' back at this line; otherwise a new row is added. Rows whose conversion no longer exists
        ''' stay in the list. Every row, old or new, then gets this list as its container.
        ''' </summary>
        Public Sub Assure()
            Dim ddx As MelreDorContext = Me._master._ddx
            If ddx Is Nothing Then Exit Sub

            If Me._master.stockno Is Nothing Then Exit Sub
            If Me._master.Stock.measureno Is Nothing Then Exit Sub

            Dim stm As melredor.Stock.Stock_Measure = Me._master.Stock.Measure

            stm.Conversions.Load(ddx, False)

            For Each sm In stm.Conversions
                Dim ok As Boolean = False
                For Each vr In Me
                    If sm.measureconversionno = vr.measureconversionno Then
                        ok = True
                        vr.setQuotedetail(Me._master)
                    End If
                Next
                If Not ok Then
                    Dim vr As New Quote_Detail_Measure
                    vr._ddx = ddx
                    vr.setQuotedetail(Me._master)
                    vr.setMeasureconversion(sm)
                    Me.Add(vr)
                End If
            Next

            For Each vr In Me
                vr.container = Me
            Next

        End Sub

    End Class

#End Region

End Namespace
