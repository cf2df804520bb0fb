' Serves one page at a time from a MelreDorQuery's rows and keeps the current page, page count and
' row count between calls. The constructor builds a read-only fast-mode query with a fixed order
' and forwards its progress as ListRetrieve. Each Move method or PageSize change adjusts the page
' number and then calls Retrieve. Retrieve recounts rows only when the where clause changed or a
' recount is forced, fetches only when needed, and always raises Changed.
Imports System.ComponentModel

Public Class MelreDorPagingContext(Of T As {DDbase, New})
    Implements IMelreDorPagingContext
    Private _ddx As MelreDorContext
    Private _page_size As Integer = 5000
    Dim _page_current As Integer = 1
    Dim _page_count As Integer = 0
    Dim _rowcount As Integer = 0
    ''' <summary>
    ''' This value differs from a normal where clause, so the first Retrieve counts rows.
    ''' </summary>
    Dim _last_where As String = "-notawhereclause-"
    ''' <summary>
    ''' -1 matches no page, so the first Retrieve always fetches.
    ''' </summary>
    Dim _last_page As Integer = -1
    Public _qry As MelreDorQuery(Of T)
    Public ReadOnly Property __datatype As Type Implements IMelreDorPagingContext.__datatype
        Get
            Return GetType(T)
        End Get
    End Property

    Public ReadOnly Property __List As Object Implements IMelreDorPagingContext.__List
        Get
            Return _qry.List
        End Get
    End Property

    ReadOnly Property List As MelreDorBindingList(Of T)
        Get
            Return _qry.List
        End Get
    End Property

    Public Event ListRetrieve(idx As Integer)
    Public Sub New(orderby As String, pagesize As Integer, ddx As MelreDorContext)
        _ddx = ddx
        _page_size = pagesize
        _qry = _ddx.NewQuery(Of T)()
        ' Progress comes from this object's own query, so the shared context holds no handler.
        AddHandler _qry.RetrieveProgress, AddressOf _ListRetrieve
        _qry._readonly_fast_mode = True
        _qry.AddOrderByInside(orderby)
    End Sub




    Private Shared MaxPageSize As Integer = 999999999

    Private Sub _ListRetrieve(idx As Integer)
        RaiseEvent ListRetrieve(idx)
    End Sub
    Sub Refresh(Optional recalc As Boolean = False)
        Retrieve(recalc)
    End Sub
    Public Event Changed() Implements IMelreDorPagingContext.Changed
    Private Sub Retrieve(Optional recalc As Boolean = False)

        Dim rungood As Boolean = False
        ' A changed filter forces a fetch even when the page number is the same, because the rows
        ' on that page differ.
        If recalc OrElse _last_where <> _qry.GetWhere() Then
            _rowcount = _qry.Count
            ' Rounds up so a partial last page counts: 12001 rows at 5000 per page give 3 pages,
            ' and 0 rows give 0 pages.
            _page_count = Math.Ceiling(_rowcount / _page_size)
            _last_where = _qry.GetWhere()
            rungood = True
        End If
        If _last_page <> _page_current Then
            rungood = True
        End If
        If rungood Then
            _qry._ddx.BeginRead()
            ' Upper bound for the start row, which keeps start plus page size within Integer.
            Dim ol As Integer = (Integer.MaxValue - _page_size - 1)
            Dim n As Integer
            Try
                ' Start row is 1-based, so page 3 at 5000 per page starts at row 10001. Integer
                ' arithmetic is checked, so an overflow throws and is clamped instead.
                n = ((_page_current - 1) * _page_size) + 1
            Catch ex As OverflowException
                n = ol
            End Try
            If n > ol Then n = ol
            Try
                ' Fetches page_size rows from row n. The Finally pairs EndRead with the BeginRead
                ' above even if Run throws.
                _qry.Run(_page_size, n)
            Finally
                _qry._ddx.EndRead()    'get the data
            End Try
            _last_page = _page_current
        End If

        ' Raised even when nothing was fetched, so listeners update after every move.
        RaiseEvent Changed()

    End Sub

    Sub MoveFirst() Implements IMelreDorPagingContext.MoveFirst
        _page_current = 1
        Retrieve()
    End Sub
    Sub MoveLast() Implements IMelreDorPagingContext.MoveLast
        ' Max keeps the page at 1 when the count is 0.
        _page_current = Math.Max(1, _page_count)
        Retrieve()
    End Sub
    Sub MoveNext() Implements IMelreDorPagingContext.MoveNext
        _page_current += 1
        ' Stops at the last page; with zero pages it stays at 1.
        If _page_current > _page_count Then
            _page_current = Math.Max(1, _page_count)
        End If
        Retrieve()
    End Sub
    Sub MovePrevious() Implements IMelreDorPagingContext.MovePrevious
        _page_current -= 1
        If _page_current < 1 Then
            _page_current = 1
        End If
        Retrieve()
    End Sub


    ReadOnly Property Text As String Implements IMelreDorPagingContext.Text
        Get
            Return String.Format("Page: {0:n0} of {1:n0}", _page_current, _page_count)
        End Get
    End Property
    ReadOnly Property PageCurrent As Integer
        Get
            Return _page_current
        End Get
    End Property
    Property PageSize As Integer Implements IMelreDorPagingContext.PageSize
        Get
            Return _page_size
        End Get
        Set(value As Integer)
            ' The same size does nothing. A new size restarts at page 1 and forces a recount,
            ' since the page count depends on the size.
            If _page_size = value Then Exit Property
            _page_size = value
            _page_current = 1
            Retrieve(True)
        End Set
    End Property
    ReadOnly Property RecordCount As Integer Implements IMelreDorPagingContext.RecordCount
        Get
            Return _rowcount
        End Get
    End Property
End Class
