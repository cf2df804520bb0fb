' Binding list of a make's models, linked to the make through the makeno column.
Imports melredor.Stock

Namespace Customer
Public Class propDb_Serviceitem_Model : Inherits MelreDorDetailBindingList(Of Db_Serviceitem_Make, Db_Serviceitem_Model)

    Public Sub New(stm As Db_Serviceitem_Make)
        MyBase.New("makeno", stm)
    End Sub


End Class
End Namespace
