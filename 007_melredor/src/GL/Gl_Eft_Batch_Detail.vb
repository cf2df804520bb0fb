' Links an EFT batch detail to its parent batch and reads the customer's name and active flag,
' loading the customer only when custno is set.
Imports melredor.GL
Imports melredor.ORM

Namespace GL
Public Class Gl_Eft_Batch_Detail
    Inherits DD.GL.Gl_Eft_Batch_Detail
    Implements IDetailObject(Of Gl_Eft_Batch)

    Public Sub setParent(ob As Gl_Eft_Batch) Implements IDetailObject(Of Gl_Eft_Batch).setParent
        setEftbatch(ob)
    End Sub
    Public ReadOnly Property CustomerName As String
        Get
            ' Without a custno no customer load is tried, so an empty string is returned.
            If custno Is Nothing Then Return ""
            loadCust(False, False)
            Return Cust.name
        End Get
    End Property
    Public ReadOnly Property CustomerActive As Boolean
        Get
            If custno Is Nothing Then Return False
            loadCust(False, False)
            Return Cust.aktief
        End Get
    End Property
End Class
End Namespace
