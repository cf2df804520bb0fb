' Custom report layouts stored as a byte array, readable as a stream or writable to a file.
' Layouts are fetched by report name, and per-report settings are held as JSON maps from integers
' to integers.
Namespace Common
Public Class C_Report_Custom_Layout
    Inherits melredor.DD.Common.C_Report_Custom_Layout

    Public Property Stream As IO.MemoryStream
        Get
            ' Each read wraps the stored array in a new fixed-size stream; writes to it change
            ' that same array.
            Dim ms As New IO.MemoryStream(Me.bits)
            Return ms
        End Get
        Set(value As IO.MemoryStream)
            ' The setter copies the stream's whole contents, whatever its current position.
            Me.bits = value.ToArray()
        End Set
    End Property

    Public Sub WriteToFile(fn As String)
        ' FileNotFoundException, DirectoryNotFoundException, IOException, UnauthorizedAccessException, PathTooLongException, NotSupportedException, ArgumentException, ArgumentNullException
        IO.File.WriteAllBytes(fn, Me.bits)
    End Sub

    Public Function WriteToTempFile() As String
        ' GetTempFileName creates an empty file first, which WriteToFile then overwrites; the
        ' caller must delete it.
        Dim fn = My.Computer.FileSystem.GetTempFileName()
        Me.WriteToFile(fn)
        Return fn
    End Function

    Public Shared Function forReport(ddx As MelreDorContext, rptstr As String) As MelreDorBindingList(Of C_Report_Custom_Layout)
        Dim qry As New MelreDorQuery(Of C_Report_Custom_Layout)(ddx)
        qry.AddWhere("REPORT", rptstr)
        qry.Run()
        Return qry.List
    End Function

    Public Shared Function forReport(rptstr As String) As MelreDorBindingList(Of C_Report_Custom_Layout)
        ' This overload opens a context of its own for the query.
        Dim ddx = newMelreDorContext()
        Return forReport(ddx, rptstr)
    End Function

    Public Shared Function PerBranchParse(settingvalue As String) As Dictionary(Of Integer, Integer)
        Return AppCore.DataTransfer.DeSerializeJson(Of Dictionary(Of Integer, Integer))(settingvalue)
    End Function

    Public Shared Function PerBranchSerialize(d As Dictionary(Of Integer, Integer)) As String
        Return AppCore.DataTransfer.SerializeJson(Of Dictionary(Of Integer, Integer))(d, False, False, True)
    End Function

    Public Shared Function PerBranchFromSetting(ddx As MelreDorContext, key As String) As Dictionary(Of Integer, Integer)
        Try
            Dim d = ddx.Config.getConfigStr(key, True)
            Return PerBranchParse(d)
        Catch ex As Exception
            ' Any failure, such as a missing setting or text that cannot be parsed, yields an
            ' empty map instead of an error.
            Return New Dictionary(Of Integer, Integer)
        End Try
    End Function
End Class
End Namespace
