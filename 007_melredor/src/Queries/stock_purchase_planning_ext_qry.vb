' Runs a query over purchase planning rows in fast read-only mode and acts on the rows it has
' loaded. The mode methods switch every loaded row into warehouse, supplier or item mode, and the
' filters remove rows from List. So Run must come before any of them. All uses the separate
' stock_purchase_planning_qry and returns that query's list.
Imports System.Collections.Generic

Imports melredor.Stock.Forecasting
Imports melredor.Stock

Namespace Queries
Public Class stock_purchase_planning_ext_qry
    Inherits MelreDorQuery(Of stock_purchase_planning_ext)

    Public Sub New(ByVal ddx As MelreDorContext)
        MyBase.New(ddx)
        ' Fast read-only mode is set in the constructor, before any Run.
        Me._readonly_fast_mode = True
    End Sub

    Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of Queries.stock_purchase_planning)
        Dim q As New stock_purchase_planning_qry(ddx)
        q.Run()
        Return q.List
    End Function

    Public Sub GoWarehouseMode(ByVal od As Integer)
        For Each sj As stock_purchase_planning_ext In List
            ' Change events for each row are held back during the switch and resumed after it.
            sj.SuspendPropertyChangeEvent()
            sj.GoWarehouseMode(od)
            sj.ResumePropertyChangeEvent()
        Next
    End Sub
    Public Sub GoSupplierMode(ByVal od As Integer)
        For Each sj As stock_purchase_planning_ext In List
            sj.SuspendPropertyChangeEvent()
            sj.GoSupplierMode(od)
            sj.ResumePropertyChangeEvent()
        Next
    End Sub
    Public Sub GoItemMode(ByVal od As Integer)
        For Each sj As stock_purchase_planning_ext In List
            sj.SuspendPropertyChangeEvent()
            sj.GoItemMode(od)
            sj.ResumePropertyChangeEvent()
        Next
    End Sub

    ''' <summary>
    ''' Drops rows whose maxlevel_min_available is zero or less. They are collected first, so List
    ''' is not changed while it is being looped over.
    ''' </summary>
    Public Sub ApplyFilter_maxminavail()
        Dim rl As New List(Of stock_purchase_planning_ext)
        For Each spp As stock_purchase_planning_ext In List
            If spp.maxlevel_min_available <= 0 Then
                rl.Add(spp)
            End If
        Next
        For Each j As stock_purchase_planning_ext In rl
            List.Remove(j)
        Next
    End Sub

    ''' <summary>
    ''' Same two-pass removal, here on maxlevelminavailableminonorder being zero or less.
    ''' </summary>
    Public Sub ApplyFilter_maxlevelminavailableminonorder()
        Dim rl As New List(Of stock_purchase_planning_ext)
        For Each spp As stock_purchase_planning_ext In List
            If spp.maxlevelminavailableminonorder <= 0 Then
                rl.Add(spp)
            End If
        Next
        For Each j As stock_purchase_planning_ext In rl
            List.Remove(j)
        Next
    End Sub

End Class
End Namespace
