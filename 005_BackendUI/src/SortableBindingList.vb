Imports System.ComponentModel

''' <summary>
''' A BindingList that a bound DataGridView can sort by clicking a column header or by calling
''' Sort: items are ordered by the column's property, Nothing first when ascending.
''' </summary>
Public Class SortableBindingList(Of T)
    Inherits BindingList(Of T)

    Private _isSorted As Boolean
    Private _sortProperty As PropertyDescriptor
    Private _sortDirection As ListSortDirection = ListSortDirection.Ascending

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' The items are copied into a new list, so sorting never reorders the caller's list.
    ''' </summary>
    Public Sub New(ByVal list As IList(Of T))
        MyBase.New(New List(Of T)(list))
    End Sub

    Protected Overrides ReadOnly Property SupportsSortingCore As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property IsSortedCore As Boolean
        Get
            Return _isSorted
        End Get
    End Property

    Protected Overrides ReadOnly Property SortPropertyCore As PropertyDescriptor
        Get
            Return _sortProperty
        End Get
    End Property

    Protected Overrides ReadOnly Property SortDirectionCore As ListSortDirection
        Get
            Return _sortDirection
        End Get
    End Property

    Protected Overrides Sub ApplySortCore(ByVal prop As PropertyDescriptor, ByVal direction As ListSortDirection)
        Dim items As List(Of T) = TryCast(Me.Items, List(Of T))
        If items Is Nothing Then Return

        items.Sort(Function(a, b)
                       Dim r As Integer = CompareValues(prop.GetValue(a), prop.GetValue(b))
                       If direction = ListSortDirection.Descending Then r = -r
                       Return r
                   End Function)

        _sortProperty = prop
        _sortDirection = direction
        _isSorted = True
        OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Protected Overrides Sub RemoveSortCore()
        _isSorted = False
        _sortProperty = Nothing
    End Sub

    Private Shared Function CompareValues(ByVal x As Object, ByVal y As Object) As Integer
        If x Is Nothing AndAlso y Is Nothing Then Return 0
        If x Is Nothing Then Return -1
        If y Is Nothing Then Return 1
        Dim cx As IComparable = TryCast(x, IComparable)
        If cx IsNot Nothing Then Return cx.CompareTo(y)
        ' Values that can't compare themselves are ordered by their text.
        Return String.Compare(x.ToString(), y.ToString(), StringComparison.CurrentCulture)
    End Function
End Class
