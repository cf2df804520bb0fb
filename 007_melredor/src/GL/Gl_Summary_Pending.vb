' Queues GL dates that still need daily summaries. The maintenance task finds every distinct
' gldate in GLDETAIL that has no GL_SUMMARY_DAY row and inserts it into GL_SUMMARY_PENDING.
Namespace GL
Public Class Gl_Summary_Pending
    Inherits DD.GL.Gl_Summary_Pending
End Class

Public Class Gl_Summary_Pending_maintenance
    Inherits MaintenanceBase

    ''' <summary>
    ''' Label under which the maintenance framework lists this task.
    ''' </summary>
    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "GL Summary"
        End Get
    End Property

    Public Overrides Sub Run(ddx As MelreDorContext)
        'Inserts Into Summary_Pending Any GLdates in GLdetail that do not
        'Exist in Gl_summary_day
        ddx.runSQL("INSERT INTO GL_SUMMARY_PENDING (gldate) select A.GLDATE FROM (select distinct gldate from GLDETAIL) as A left join (select distinct gldate from GL_SUMMARY_DAY) as B on a.gldate=b.gldate WHERE B.gldate is null")
    End Sub
End Class
End Namespace
