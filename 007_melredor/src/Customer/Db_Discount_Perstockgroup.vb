' Adds a UI selection flag, a readable stock group description, and a lookup of one customer's
' discount row for a stock group on top of the generated discount entity.
Namespace Customer
    Public Class Db_Discount_Perstockgroup
        Inherits DD.Customer.Db_Discount_Perstockgroup


        Private _selected As Boolean = False
        Public Property Selected As Boolean
            Get
                Return _selected
            End Get
            Set(value As Boolean)
                _selected = value
                ' Raises change notification so bound views refresh when the selection toggles.
                PropertyHasChanged("Selected")
            End Set
        End Property

        Public ReadOnly Property GroupDescription As String
            Get
                ' Loading the group needs both a group number and an attached context; without
                ' them an empty string is returned.
                If Me.stockgroupno.HasValue AndAlso Me._ddx IsNot Nothing Then
                    Me.loadStockgroup()
                    Return Me.Stockgroup.display_text
                Else
                    Return ""
                End If
            End Get
        End Property


        Public Shared Function FindByCustno(ddx As MelreDorContext, ByVal custno As Integer, stgroupno As Integer) As Db_Discount_Perstockgroup
            Dim qry As New MelreDorQuery(Of Db_Discount_Perstockgroup)(ddx)
            qry.AddWhere("customerno", custno)
            qry.AddWhere("stockgroupno", stgroupno)
            qry.Run()
            ' Returns the first row the query yields if several share the pair, and Nothing when
            ' none match.
            If qry.List.Count > 0 Then
                Return qry.List(0)
            Else
                Return Nothing
            End If
        End Function
    End Class
End Namespace
