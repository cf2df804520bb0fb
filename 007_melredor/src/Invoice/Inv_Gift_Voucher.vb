' Gift vouchers are looked up by trimmed, case-insensitive voucher number, created on demand, and
' given a balance equal to the sum of their transaction amounts. GeneratePromoVoucher uses these
' helpers to pick an unused number and create a promotional voucher with one opening transaction.
' It then stores the voucher's balance, all inside one save block that is rolled back on any
' error.
Namespace Invoice
Public Class Inv_Gift_Voucher
    Inherits DD.Invoice.Inv_Gift_Voucher

    Public Sub CalcBalance(ddx As MelreDorContext)

        Dim balance As Decimal
        Dim sql = String.Format("SELECT sum(amount) FROM INV_GIFT_VOUCHER_TRANSACTION WHERE GIFTVOUCHERNO = {0}", Me.giftvoucherno)
        balance = ddx.getSQLvalueDecimal(sql)

        Me.balance = balance
    End Sub


    Public Shared Function Exists(ddx As MelreDorContext, voucherno As String) As Boolean
        voucherno = voucherno.Trim()
        Dim ddq = New MelreDorQuery(Of Inv_Gift_Voucher)(ddx)
        ddq.addWhereStringInsensitive("voucherno", voucherno)
        ddq.Run()
        If ddq.List.Count = 0 Then Return False Else Return True
    End Function

    Public Shared Function FindOrCreate(ddx As MelreDorContext, voucherno As String) As Inv_Gift_Voucher

        Dim ret As Inv_Gift_Voucher
        voucherno = voucherno.Trim()

        Dim ddq = New MelreDorQuery(Of Inv_Gift_Voucher)(ddx)
        ddq.addWhereStringInsensitive("voucherno", voucherno)
        ddq.Run()
        If ddq.List.Count = 0 Then
            ret = New Inv_Gift_Voucher
            ret.voucherno = voucherno
            ddx.Save(ret)
        Else
            ret = ddq.List(0)
        End If

        Return ret
    End Function

    Public Shared Function GeneratePromoVoucher(ddx As MelreDorContext, amount As Decimal, exdate As Date?, voucherno As String) As String
        ' A blank number gets a random short code; a caller-supplied number that already exists is
        ' refused rather than reused.
        If String.IsNullOrEmpty(voucherno) Then
            voucherno = ddx.Application.siLicense.RandomShortCode()
        ElseIf Exists(ddx, voucherno) Then
            Throw New InvalidBizException("Voucherno Already Exists")
        End If

        ' Only a random code can collide here, so new codes are drawn until one is unused.
        Do While Exists(ddx, voucherno)
            voucherno = ddx.Application.siLicense.RandomShortCode()
        Loop

        Try
            ddx.BeginSave(False, False, Nothing, Nothing)
            Dim v = FindOrCreate(ddx, voucherno)
            v.is_promotional = True
            v.expiry_date = exdate
            ddx.Save(v)

            Dim v2 As New Inv_Gift_Voucher_Transaction()
            v2.amount = amount
            v2.setGiftvoucher(v)
            ddx.Save(v2)

            ' The balance is recomputed after the transaction is saved so the sum includes it,
            ' then saved again.
            v.CalcBalance(ddx)
            ddx.Save(v)

            ddx.EndSave(False)
        Catch ex As Exception
            ddx.RollbackTransaction()
            Throw
        End Try

        Return voucherno
    End Function
End Class

End Namespace
