''' <summary>
''' Up drops packdescription from stmaster, with no error suppression.
''' </summary>
Public Class dbversion3
    Inherits dbversion
    Public Sub New(sync As ddSync)
        MyBase.New(sync)

    End Sub
    Public Overrides Sub Up()
        _sync.ExecuteSQL("ALTER TABLE stmaster DROP packdescription")
    End Sub
End Class
