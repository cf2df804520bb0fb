' Writes one fixed-width text line per stock item to an IN file named from the day's date and
' company code, then appends the file path to the files list of the ZallevikDay given to the
' constructor. The items come from an unfiltered Stmaster query. For a day other than today, each
' item's stock figure is first recalculated for the default warehouse as of that day.
Imports System.IO
Imports melredor
Imports AppCore

Namespace Zallevik
Public Class Zallevik_Inventory
	Inherits MaintenanceBase

    Private main As ZallevikDay
    Public Sub New(m As ZallevikDay)
    	main=m
    End Sub
	Public Overrides ReadOnly Property TaskName As String
		Get
			Return "Inventory"
		End Get
	End Property
    Public Overrides Sub Run(ddx as melredor.MelreDorContext)
        Dim ds As New MelreDorQuery(Of Stock.Stmaster)(ddx)

        ds.Run()

        Dim filename as String = main.folder
        filename &= String.Format("\IN{0:00}{1:00}{2:00}.{3}",main.datum.Year - 2000,main.datum.Month,main.datum.Day,main.companycode)
        Using inventoryFile As StreamWriter = New StreamWriter(filename, False, System.Text.Encoding.ASCII)

        Dim c as Integer = 0
        Dim max As Integer = ds.list.count

        ddx.BeginSave()
        Try
        Dim whs As Integer = ddx.DefaultWarehouseno

        For Each stmaster In ds.List
            c += 1
            ReportTaskProgressNonPerc(max,c, "")


            Dim line As String = ""
            line += Utils.FixedWidth(main.datum.ToString("yyyyMMdd"), 8)
            line += Utils.FixedWidth(stmaster.barcode, 20)
            line += Utils.FixedWidth(stmaster.stockno, 20)
            ' A datum other than today triggers the warehouse recalculation, which overwrites
            ' instock on the loaded item; for today the stored figure is written unchanged, and it
            ' fills both 10-wide columns.
            If DateTime.Today <> main.datum then stmaster.instock = stmaster.Calculated_InStock_Warehouse(ddx, whs, main.datum)
            line += Utils.FixedWidth(stmaster.instock, 10)
            line +=	Utils.FixedWidth(stmaster.instock, 10)
            line += Utils.FixedWidth(stmaster.onorder, 10)
            inventoryFile.WriteLine(line)

            If CancellationRequested Then Exit For

        Next

        Finally
            ' Finally makes EndSave run even when a recalculation or a write throws partway
            ' through the loop.
            ddx.EndSave()
        End Try
        End Using

        ' This line is still reached after cancellation, so a partly written file is listed too;
        ' an exception leaves the path out.
        main.files.Add(filename)
    End Sub
    
End Class

End Namespace
