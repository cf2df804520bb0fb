' Queries document_image rows in read-only fast mode. All builds one query, runs it and returns
' the resulting list.
Namespace Queries
Public Class document_image_qry
Inherits MelreDorQuery(Of document_image)
Public Sub New(ByVal ddx As MelreDorContext)
MyBase.New(ddx) : _readonly_fast_mode=True
End Sub
Public Shared Function All(ByVal ddx As MelreDorContext) As MelreDorBindingList(Of document_image)
Dim qry As New document_image_qry(ddx)
qry.Run()
Return qry.List
End Function

End Class
End Namespace
