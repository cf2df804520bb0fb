''' <summary>
''' One upgrade step. ddSync finds the classes named dbversion&lt;N&gt; and runs those above the
''' stored version: all UpBeforeSync ascending, the schema sync, then all Up ascending.
''' </summary>
Public MustInherit Class dbversion
    Protected _sync As ddSync

    Public Sub New(sync As ddSync)
        _sync = sync
    End Sub

    Public Overridable Sub UpBeforeSync()
    End Sub

    Public Overridable Sub Up()
    End Sub
End Class

Public Class dbversioning
    ''' <summary>
    ''' Schema version this build creates and upgrades to.
    ''' </summary>
    Public Shared DBversion As Integer = 438
End Class
