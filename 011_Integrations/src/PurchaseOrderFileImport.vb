' Adds order lines to a supplied purchase order from an Excel sheet. The Excel provider is created
' in the constructor, so InspectFileHeader and Run can use it without choosing by extension.
' Header names are matched to mappings exactly, ignoring case. Run checks the order and the
' required mappings and attaches a row handler that turns each row into an order line. It then
' saves the order, parses the file, recalculates, and saves the details.
Imports melredor

Imports System.ComponentModel

Public Class PurchaseOrderFileImport
    Inherits ColumnBasedImportStore

    Sub New()

        ' The provider is always the Excel one; StartRow below casts to it.
        provider = New TableFileImport_ExcelProvider
        provider.RowStart = 1
        ColumnMapping = New BindingList(Of ColumnImportMapping)

        ' A local helper that appends a mapping to ColumnMapping, the same way the base class's
        ' addMap does.
        Dim addMap = Function(descr As String, code As String) As ColumnImportMapping

                         Dim cm As New ColumnImportMapping
                         cm.Key = code
                         cm.Description = descr
                         ColumnMapping.Add(cm)

                         Return cm
                     End Function

        Dim m As ColumnImportMapping

        m = addMap("Item Code", "itemcode")
        m.Required = True

        m = addMap("Order Qty", "qty")
        m.Required = True

        m = addMap("Unit Price Excl", "unitpr.excl")
        m.Required = False

        m = addMap("Description", "description")
        m.Required = False

    End Sub

    Private _filename As String
    Public Property FileName As String
        Get
            Return (_filename)
        End Get
        Set(value As String)
            If _filename <> value Then
                _filename = value
            End If
            MyBase.PropertyHasChanged("FileName")
        End Set
    End Property

    ''' <summary>
    ''' The start row lives on the provider, so setting it affects the next Pre or Parse directly.
    ''' </summary>
    Public Property StartRow As Integer
        Get
            Return DirectCast(provider, TableFileImport_ExcelProvider).RowStart
        End Get
        Set(value As Integer)
            DirectCast(provider, TableFileImport_ExcelProvider).RowStart = value
            MyBase.PropertyHasChanged("StartRow")
        End Set
    End Property

    Public Sub InspectFileHeader()

        ' The file is opened by the Excel provider whatever its extension.
        provider.Pre(FileName, True)

        Dim cols As New BindingList(Of ColumnImportMapping)

        For Each h As TableFileImport_FileProvider.HeaderEntry In Me.provider.Headers

            Dim col As New ColumnImportMapping

            col.Description = h.Name
            col.ColumnIndex = h.Position
            cols.Add(col)

        Next

        FileColumns = cols
        PropertyHasChanged("FileColumns")


        For Each fcol As ColumnImportMapping In FileColumns

            For Each cmap As ColumnImportMapping In ColumnMapping
                ' A match needs the header to equal the mapping's Description or Key, ignoring
                ' case. For example, header "ITEMCODE" maps "itemcode". Every match is applied, so
                ' a later header with the same name overrides an earlier one.
                If cmap.Description.ToLowerInvariant = fcol.Description.ToLowerInvariant Or
                    cmap.Key.ToLowerInvariant = fcol.Description.ToLowerInvariant Then
                    Me.setMap(cmap.Key, fcol.ColumnIndex, False)
                End If
            Next

        Next

    End Sub

    Property PurchaseOrder As Stock.St_Order
    Public Overrides Sub Run(ddx As melredor.MelreDorContext)
        Notices.Clear()
        Exceptions.Clear()


        ' Lines are added to this order, so it must be set before running.
        If PurchaseOrder Is Nothing Then
            Throw New InvalidBizException("Purchase Order Required")
        End If

        Dim rcnt As Integer
        Dim requiredColumns As New List(Of ColumnImportMapping)

        For Each m As ColumnImportMapping In Me.ColumnMapping
            If m.Required = True And Not m.ColumnIndex.HasValue Then
                Throw New InvalidBizException(String.Format("{0} Required", m.Description))
            End If

            If m.Required = True Then
                requiredColumns.Add(m)
            End If
        Next

        ' The handler runs once per parsed row. Rows are not checked for blank required cells; a
        ' blank or non-numeric qty makes CDec throw, and the catch records the error and skips the
        ' row.
        AddHandler provider.Row, Sub(row As Dictionary(Of Integer, String))


                                     ' rcnt is incremented at the end of the handler, so progress
                                     ' reports the number of rows finished before this one.
                                     Me.ReportTaskProgressNonPerc(provider.RowCount, rcnt, "")


                                     Try

                                         Dim descr As String = Nothing
                                         Dim itemcode As String = row(getMap("itemcode").ColumnIndex)
                                         ' itemcode and qty are read by index without a null check
                                         ' because the required check in Run guarantees they are
                                         ' mapped.
                                         Dim qty As Decimal = CDec(row(getMap("qty").ColumnIndex))

                                         Dim unitpr As Decimal
                                         If getMap("unitpr.excl").ColumnIndex Is Nothing Then
                                             ' An unmapped price leaves unitpr at zero, and zero
                                             ' never overrides the line's own price below.
                                             unitpr = Nothing
                                         Else
                                             unitpr = CDec(row(getMap("unitpr.excl").ColumnIndex))
                                         End If
                                         If getMap("description").ColumnIndex IsNot Nothing Then
                                             descr = row(getMap("description").ColumnIndex)
                                         End If


                                         ' Exit Try skips rows with a zero or negative quantity,
                                         ' but rcnt is still incremented.
                                         If qty <= 0 Then Exit Try

                                         Dim st As Stock.Stmaster = Stock.Stmaster.findByStCode(ddx, itemcode)
                                         If st Is Nothing Then
                                             Notices.Add(String.Format("ItemCode:{0} not found in database", itemcode))
                                         Else


                                             Dim hd As Stock.St_Order_Detail = Me.PurchaseOrder.addLine(st.stockno, Nothing)
                                             hd.quantity = qty
                                             ' Only a positive price from the file replaces the
                                             ' price that addLine set; a blank description keeps
                                             ' the default too.
                                             If unitpr > 0 Then
                                                 hd.unit_price_exc = unitpr
                                             End If
                                             If Not String.IsNullOrWhiteSpace(descr) Then
                                                 hd.description = descr
                                             End If
                                         End If

                                     Catch ex As Exception
                                         ' Errors are only added to Exceptions, with no notice or
                                         ' rollback; lines are added in memory and saved after
                                         ' parsing.
                                         Exceptions.Add(ex)
                                     End Try

                                     rcnt = rcnt + 1

                                 End Sub

        ReportProgress(99, "Saving...")
        ' The order is saved before parsing, and its details are saved separately after the lines
        ' are added.
        ddx.Save(Me.PurchaseOrder)


        ' Property change events are held back while lines are added row by row.
        PurchaseOrder.SuspendPropertyChangeEvent()
        provider.Parse(FileName, True)
        PurchaseOrder.ResumePropertyChangeEvent()

        ' Totals are recalculated from all the new lines before the details are saved.
        Me.PurchaseOrder.Calc()
        Me.PurchaseOrder.Details.Save(ddx)

    End Sub

End Class
