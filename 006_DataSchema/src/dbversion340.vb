''' <summary>
''' After sync, marks every creditor as VAT-registered and sets each lead time to seven days.
''' </summary>
Public Class dbversion340
    Inherits dbversion

    Sub New(sync As ddSync)
        MyBase.New(sync)
    End Sub

    Public Overrides Sub Up()
        _sync.ExecuteSQL("UPDATE CRMASTER SET IS_VAT_REGISTERED = 1,LEAD_TIME_DAYS=7")
    End Sub

End Class
