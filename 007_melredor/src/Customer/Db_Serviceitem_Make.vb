' Represents a make that owns its list of models. forName finds a make by description, ignoring
' case, and otherwise creates and saves a new one. An empty name returns Nothing.
Namespace Customer
Public Class Db_Serviceitem_Make : Inherits DD.Customer.Db_Serviceitem_Make


    Public WithEvents Models As propDb_Serviceitem_Model

    Public Sub New()
        Models = New propDb_Serviceitem_Model(Me)
    End Sub

    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        Models.NewMaster()
    End Sub


    Public Shared Function forName(ddx As MelreDorContext, name As String) As Db_Serviceitem_Make
        If String.IsNullOrEmpty(name) Then Return Nothing
        Dim q As New MelreDorQuery(Of Db_Serviceitem_Make)(ddx)
        q.addWhereStringInsensitive("description", name)
        q.Run()
        If q.List.Count > 0 Then Return q.List.First
        'Create if not found:
        Dim o As New Db_Serviceitem_Make
        ' Init prepares the Models list through NewMaster before the new make is saved.
        o.Init(ddx)
        o.description = name
        ddx.Save(o)
        Return o
    End Function

End Class
End Namespace
