' Resolves supplier stock codes that are shared by several rows of one supplier. For each distinct
' supplier code with two or more rows, each row takes its stock item's own stcode if no row of
' that supplier already uses it. Codes still found at least twice are added to Exceptions with the
' supplier's trading name. The whole pass runs inside one BeginSave/EndSave pair.
Imports melredor.Supplier

Namespace Stock

Public Class FixDuplicateSupplierCodes
    Inherits DataTaskBase

    Public Overrides ReadOnly Property TaskName As String
        Get
            Return "Fix Duplicate Supplier Codes"
        End Get
    End Property

    Private Function SupplierCodeCount(ddx As MelreDorContext, supplierno As Integer, suppliercode As String) As Long
        Dim q As New MelreDorQuery(Of Stock_Supplier)(ddx)
        q.AddWhere("SUPPLIERNO", supplierno)
        q.AddWhere("SUPPLIER_STCODE", suppliercode)

        Return q.Count
    End Function

    Public Overrides Sub Run(ddx As MelreDorContext)
        ddx.BeginSave(False, False, Nothing, Nothing)

        Me.ReportProgress(0, "Get Suppliers")

        Dim suppliernos As List(Of Integer) = ddx.getSQLScalarValuesInteger("select distinct SUPPLIERNO from stock_supplier", Nothing)

        ' The total starts at the supplier count and grows by each supplier's code count as that
        ' supplier is reached, so the denominator rises during the run. With 3 suppliers and 4
        ' codes for the first, the display goes from 2/7 to 5/7.
        Dim totalcodecount As Long = suppliernos.Count
        Dim totalcodeprogress As Long = 0

        For Each s In suppliernos
            Dim supplierRecord As Crmaster = ddx.Load(Of Crmaster)(s)
            Dim scl As List(Of String) = ddx.getSQLScalarValues(Of String)("select distinct SUPPLIER_STCODE from stock_supplier where SUPPLIERNO = @supplierno", New With {.supplierno = s})

            totalcodeprogress += 1
            totalcodecount += scl.Count

            For Each sc In scl
                totalcodeprogress += 1
                Me.ReportProgress(1, $"{totalcodeprogress}/{totalcodecount} {s}:{sc}")

                Dim codecheck As New MelreDorQuery(Of Stock_Supplier)(ddx)
                codecheck.AddWhere("SUPPLIERNO", s)
                codecheck.AddWhere("SUPPLIER_STCODE", sc)
                codecheck.Run()

                If codecheck.List.Count >= 2 Then
                    'fix them
                    For Each ss In codecheck.List
                        ' The count is re-read after each Save. If two duplicates point to the
                        ' same stock item, the first is renamed and the second sees a count of 1,
                        ' so it keeps the old code.
                        Dim itemcodecount As Long = SupplierCodeCount(ddx, s, ss.Stock.stcode)
                        If itemcodecount = 0 Then
                            ss.supplier_stcode = ss.Stock.stcode
                            ddx.Save(ss)
                        End If
                    Next

                    If SupplierCodeCount(ddx, s, sc) >= 2 Then
                        'still got a problem
                        Me.Exceptions.Add(New Exception($"Could not resolve duplicates for supplier/code: {supplierRecord.nametrading}/{sc}"))
                    End If

                End If

            Next

        Next

        ddx.EndSave(False)
    End Sub

    Public Overrides Sub Setup(dtc As DataTaskController)

    End Sub
End Class

End Namespace
