Imports OfficeOpenXml
Imports OfficeOpenXml.Style
Imports AppCore.Exceptions

Public Class XLSReader


    Public Shared Function RSfromXLS(fn As String, Optional rowstart As Integer = 1) As List(Of Dictionary(Of String, Object))

        Dim ans As New List(Of Dictionary(Of String, Object))
        Dim headeritems As New Dictionary(Of Integer, String)

        Using fs As New IO.FileStream(fn, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Using ep As New ExcelPackage(fs)
                Dim worksheet = ep.Workbook.Worksheets(1)

                'read in the header
                For i As Integer = 1 To worksheet.Dimension.End.Column
                    Dim c = worksheet.Cells(rowstart, i)
                    If String.IsNullOrWhiteSpace(c.Value) Then
                        Throw New InvalidException(String.Format("Header cell {0} empty", c.Address))
                    End If
                    headeritems(i) = c.Value
                Next


                'begin reading data
                For rr As Integer = rowstart + 1 To worksheet.Dimension.End.Row
                    Dim a As New Dictionary(Of String, Object)
                    For Each k In headeritems.Keys
                        a(headeritems(k)) = Nothing
                    Next
                    For i As Integer = 1 To worksheet.Dimension.End.Column
                        Dim c = worksheet.Cells(rr, i)
                        a(headeritems(i)) = c.Value
                    Next
                    ans.Add(a)
                Next
            End Using
        End Using

        Return ans
    End Function

    Public Shared Function RSfromXLSXADV(fn As String, worksheetname As String, Optional rowstart As Integer = 1) As List(Of Dictionary(Of String, Object))

        Dim ans As New List(Of Dictionary(Of String, Object))
        Dim headeritems As New Dictionary(Of Integer, String)

        Using fs As New IO.FileStream(fn, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Using ep As New ExcelPackage(fs)
                Dim worksheet = ep.Workbook.Worksheets(worksheetname)

                'read in the header
                For i As Integer = 1 To worksheet.Dimension.End.Column
                    Dim c = worksheet.Cells(rowstart, i)
                    Dim s As String
                    If String.IsNullOrWhiteSpace(c.Value) Then
                        s = String.Format("Column {0}", i)
                    Else
                        s = c.Value
                        s = s.Trim
                    End If

                    If headeritems.ContainsValue(s) Then
                        s = String.Format("Column {0}", i)
                    End If

                    headeritems(i) = s
                Next


                'begin reading data
                For rr As Integer = rowstart + 1 To worksheet.Dimension.End.Row
                    Dim a As New Dictionary(Of String, Object)
                    For Each k In headeritems.Keys
                        a(headeritems(k)) = Nothing
                    Next
                    For i As Integer = 1 To worksheet.Dimension.End.Column
                        Dim c = worksheet.Cells(rr, i)
                        a(headeritems(i)) = c.Value
                    Next
                    ans.Add(a)
                Next
            End Using
        End Using

        Return ans
    End Function
End Class
