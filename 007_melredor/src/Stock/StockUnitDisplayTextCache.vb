' Maps a unit price number to its unit name for display. It fills a per-instance dictionary either
' in bulk from a loaded price list or lazily from the database on a miss.
Namespace Stock
Public Class StockUnitDisplayTextCache

    Private _unitcache As Dictionary(Of Integer, String)

    Public Sub New()
        _unitcache = New Dictionary(Of Integer, String)
    End Sub

    ''' <summary>
    ''' Keys already cached are kept, so the first unit name seen for a priceno wins.
    ''' </summary>
    Public Sub PreloadFrom(ByVal source As MelreDorDetailBindingList(Of [Stmaster], Stock_Unit_Price))
        For Each up In source
            If Not (_unitcache.ContainsKey(up.priceno)) Then
                _unitcache(up.priceno) = up.unit_name
            End If
        Next
    End Sub

    ''' <summary>
    ''' Null or non-integer values give Nothing. A failed load also gives Nothing and is not cached,
    ''' so the next call tries the database again.
    ''' </summary>
    Public Function GetDisplayText(ByVal ddx As MelreDorContext, ByVal eValue As Object) As String
        If eValue Is Nothing Then
            Return Nothing
        End If

        Dim priceno As Integer
        Try
            priceno = CInt(eValue)
        Catch ex As Exception
            Return Nothing
        End Try

        If _unitcache.ContainsKey(priceno) Then
            Return _unitcache(priceno)
        End If

        Try
            Dim up = ddx.Load(Of Stock_Unit_Price)(priceno)
            _unitcache(priceno) = up.unit_name
            Return up.unit_name
        Catch ex As Exception
        End Try

        Return Nothing
    End Function


End Class
End Namespace
