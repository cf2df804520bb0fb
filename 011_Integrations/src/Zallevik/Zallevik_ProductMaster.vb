' Exports every stock item as a fixed-width product line to a PR file for the day, then appends
' the file path to the ZallevikDay files list for the upload step. Besides the item's own fields,
' each line draws on its main unit, its preferred supplier and its sales VAT record.
Imports System.IO
Imports melredor
Imports AppCore

Namespace Zallevik

Public Class Zallevik_ProductMaster
    Inherits MaintenanceBase


    Private main As ZallevikDay
    Public Sub New(m As ZallevikDay)
    	main=m
    End Sub
	Public Overrides ReadOnly Property TaskName As String
		Get
			Return "Product Master"
		End Get
	End Property
	
    Public Overrides Sub Run(ddx as melredor.MelreDorContext)
        Dim ds As New MelreDorQuery(Of Stock.Stmaster)(ddx)

        ds.Run()
        Dim filename as String = main.folder
        ' The name is PR plus the year less 2000, the month and the day, each padded to at least
        ' two digits, with the company code as the extension.
        filename &= String.Format("\PR{0:00}{1:00}{2:00}.{3}",main.datum.Year - 2000,main.datum.Month,main.datum.Day,main.companycode)
        Using inventoryFile As StreamWriter = New StreamWriter(filename, False, System.Text.Encoding.ASCII)

        Dim c as Integer = 0
        Dim max As Integer = ds.list.count

        ddx.BeginSave()

        For Each stmaster In ds.List
            c += 1
            ReportTaskProgressNonPerc(max,c, "")


            Dim line As String = ""
            ' The column widths add up to 185 characters; the two literal "0" fields hold fixed
            ' zeros in their columns.
            line += Utils.FixedWidth(stmaster.barcode, 15)
            line +=	Utils.FixedWidth(stmaster.stockno, 15)
            line +=	Utils.FixedWidth(stmaster.description1, 50)
            line +=	Utils.FixedWidth(stmaster.Main_Unit.unit_quantity, 10)
            line +=	Utils.FixedWidth(stmaster.Main_Unit.unit_quantity, 10)
            line +=	Utils.FixedWidth(stmaster.Main_Unit.unit_name, 15)
            line +=	Utils.FixedWidth(stmaster.PreferredSupplier.supplier_stcode, 10)
            line += Utils.FixedWidth("0", 10)
            line +=	Utils.FixedWidth(stmaster.Vatsales.rate_per, 15)
            line +=	Utils.FixedWidth(stmaster.Main_Unit.pr10_exc, 10)
            line +=	Utils.FixedWidth(stmaster.last_purchase_cost, 10)
            line +=	Utils.FixedWidth(stmaster.avecopr, 10)
            line +=	Utils.FixedWidth("0", 5)

            inventoryFile.WriteLine(line)

            ' Cancelling stops after the current line, but the partly written file is still added
            ' to main.files below.
            If CancellationRequested Then Exit For

        Next

        ddx.EndSave()
        End Using

        main.files.Add(filename)


    End Sub

End Class

End Namespace
