' Aligns stock transaction dates with the ledger. Each distinct auditno/stdate pair in stdetail is
' compared with the latest gldate for that auditno, and when they differ, every stdetail row of
' that auditno gets the GL date. Audit numbers without gldetail rows are left alone. All updates
' run inside one BeginSave/EndSave pair.
Namespace Stock

Public Class StockHealthFixMakeStdetailSameDayAsGLdetail
    Inherits DataTaskBase

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Make Stdetail Same Day As GL Detail"
        End Get
    End Property

    Public Overrides Sub Setup(dtc As DataTaskController)

    End Sub

    Public Overrides Sub Run(ddx As MelreDorContext)
        ddx.BeginSave(False, False, Nothing, Nothing)

        Dim auditnoset As List(Of Dictionary(Of String, Object)) = ddx.getSQLvalues("select auditno,stdate from stdetail group by auditno,stdate")

        Dim i As Integer = 0
        Dim totalcount As Integer = auditnoset.Count

        For Each ans As Dictionary(Of String, Object) In auditnoset
            Dim auditno As Integer = CInt(ans("auditno"))
            Dim stdate As Date = CDate(ans("stdate"))

            i += 1

            ReportTaskProgressNonPerc(totalcount, i, $"{i}/{totalcount} {stdate:d}")

            'brings back the latest date
            Dim auditcheck1 As List(Of Dictionary(Of String, Object)) = ddx.getSQLvalues("select auditno,max(gldate) as gldate from gldetail where auditno=@auditno group by auditno", New With {.auditno = auditno})

            If auditcheck1.Count <> 0 Then
                Dim row1 As Dictionary(Of String, Object) = auditcheck1(0)
                Dim gldate As Date = CDate(row1("gldate"))

                ' An auditno with several stdates appears once per date. The first differing pair
                ' rewrites all its rows, and later pairs that held an old date repeat the same
                ' update.
                If stdate <> gldate Then

                    ddx.runSQL("update stdetail set stdate = @datum where auditno = @auditno", New With {.auditno = auditno, .datum = gldate})

                End If
            End If

        Next

        ddx.EndSave(False)
    End Sub

End Class
End Namespace
