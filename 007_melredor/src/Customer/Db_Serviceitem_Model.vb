' Represents a service item model tied to a make through makeno. forName searches only within the
' given make, ignoring case, so the same name under different makes yields separate models. When
' no match exists, it saves and returns a new one; an empty name returns Nothing.
Namespace Customer
Public Class Db_Serviceitem_Model : Inherits DD.Customer.Db_Serviceitem_Model
    Implements IDetailObject(Of Db_Serviceitem_Make)

    Public Sub setParent(ob As Db_Serviceitem_Make) Implements IDetailObject(Of Db_Serviceitem_Make).setParent
        setMake(ob)
    End Sub

    Public Shared Function forName(ddx As MelreDorContext, makeno As Integer, name As String) As Db_Serviceitem_Model
        If String.IsNullOrEmpty(name) Then Return Nothing
        Dim q As New MelreDorQuery(Of Db_Serviceitem_Model)(ddx)
        q.AddWhere("makeno", makeno)
        q.addWhereStringInsensitive("description", name)
        q.Run()
        If q.List.Count > 0 Then Return q.List.First
        'Create if not found:
        Dim o As New Db_Serviceitem_Model
        o.makeno = makeno
        o.description = name
        ddx.Save(o)
        Return o
    End Function

End Class
End Namespace
