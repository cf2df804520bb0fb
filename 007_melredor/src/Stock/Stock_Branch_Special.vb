
' Handles a special price that applies to one stock unit at one branch. It can look the record up,
' with optional caching, and it can check whether today falls inside the special's date range. It
' also keeps the VAT-exclusive and VAT-inclusive special prices in step with each other. Find
' fetches the record by unit and branch. IsActive combines Find with the date check. When either
' price changes, PropertyChanged recomputes the other price using the VAT number reached through
' the record's unit and that unit's stock item.
Namespace Stock
Public Class Stock_Branch_Special
    Inherits DD.Stock.Stock_Branch_Special

    ''' <summary>
    ''' Compares whole days and includes both bounds: a special whose begin and end are both today
    ''' counts as active all day. If either date is missing, the special is inactive.
    ''' </summary>
    Public Shared Function SharedIsSpecialActive(special_begin As Date?, special_end As Date?) As Boolean
        If special_begin.HasValue AndAlso special_end.HasValue Then
            If Date.Now.Date >= special_begin And Date.Now.Date <= special_end Then
                Return True
            End If
            Return False
        End If
        Return False
    End Function
    Public Shared Function IsActive(ddx As MelreDorContext, unitno As Integer, branchno As Integer) As Boolean
        ' Asks Find to cache, so repeated checks for the same unit and branch can reuse the stored
        ' row.
        Dim spc As Stock_Branch_Special = Find(ddx, unitno, branchno, True)
        If spc Is Nothing Then Return False
        Return spc.IsSpecialActive
    End Function
    Public Shared Function Find(ByVal ddx As MelreDorContext, ByVal unitno As Integer, branchno As Integer, Optional ByVal cache As Boolean = False) As Stock_Branch_Special
        ' The cache key is built from the class name, the method name, unitno and branchno, so
        ' each unit and branch pair has its own entry.
        Dim cc As String = AppCore.Utils.cachekeybuild("Stock_Branch_Special", "Find", unitno, branchno)
        Dim spc As Stock_Branch_Special = Nothing
        If cache AndAlso ddx.CacheTryGet(spc, cc) = True Then
            Return spc
        Else
            Dim mp As New MelreDorQuery(Of Stock_Branch_Special)(ddx)
            mp.AddWhere("unitno", unitno)
            Call mp.AddWhere("branchno", branchno)
            mp.Run()
            ' Only a single match is accepted. Zero rows or several rows both give Nothing, and
            ' with caching on that Nothing is stored under the key as well.
            If mp.List.Count = 1 Then
                spc = mp.List.First
                If cache Then ddx.CacheSet(spc, cc)
                Return spc
            Else
                If cache Then ddx.CacheSet(Nothing, cc)
            End If
        End If
        Return Nothing
    End Function

    Private Sub Stock_Branch_Special_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        ' Each branch derives the counterpart price from the one just edited, using vatnosales.
        ' That VAT number is Nothing when the unit or its stock cannot be reached.
        If e.PropertyName = "special_exc" Then
            special_inc = UtilPricing.IncFromEx(_ddx, vatnosales, special_exc, True)
        End If
        If e.PropertyName = "special_inc" Then
            special_exc = UtilPricing.ExFromInc(_ddx, vatnosales, special_inc, 2)
        End If
    End Sub
    Private ReadOnly Property vatnosales As Integer?
        Get
            ' Returns Nothing when unitno is unset, and also when loading the unit or its stock
            ' throws, because the exception is swallowed.
            Try
                If Me.unitno Is Nothing Then Exit Try
                Me.loadUnit(False, False)
                Me.Unit.loadStock(False, False)
                Return Unit.Stock.vatnosales
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property IsSpecialActive As Boolean
        Get
            Return SharedIsSpecialActive(special_begin, special_end)
        End Get
    End Property
End Class
End Namespace
