' Defines loyalty card type behaviour. It caches a watermark image decoded from stored bytes and
' converts between points and money using points_per_rand. It also writes manual point adjustments
' in their own save transaction and builds the welcome email. The image cache must be reset
' whenever the byte field changes, which the file-loading and clear methods do before raising a
' change notification.
Imports AppCore

Namespace Customer
Public Class Db_Loyaltycard_Type : Inherits DD.Customer.Db_Loyaltycard_Type

    Private _Front_Watermark_Image As Image
    ''' <summary>
    ''' Decodes the image on first read and reuses it until reset; returns Nothing when no bytes are
    ''' stored.
    ''' </summary>
    Public ReadOnly Property Front_Watermark_Image As Image
        Get
            If front_image_watermark Is Nothing Then Return Nothing

            If _Front_Watermark_Image Is Nothing Then
                _Front_Watermark_Image = Utils.ImageFromByteArray(front_image_watermark)
            End If
            Return _Front_Watermark_Image
        End Get

    End Property
    Public Sub Front_Watermark_ImagefromFile(fn As String)
        front_image_watermark = Utils.getByteArrayFromFile(fn)
        _Front_Watermark_Image = Nothing
        PropertyHasChanged("Front_Watermark_Image")
    End Sub
    Public Sub ClearImage()
        front_image_watermark = Nothing
        _Front_Watermark_Image = Nothing
        PropertyHasChanged("Front_Watermark_Image")
    End Sub

    ''' <summary>
    ''' Divides by points_per_rand, floored at 1 so a zero or negative rate cannot divide by zero;
    ''' for example, 250 points at 10 per rand gives 25.00.
    ''' </summary>
    Public Function PointsToValue(p As Decimal) As Decimal
        Dim val = p / Math.Max(points_per_rand, 1)
        Return Utils.SmartRound(val, 2)
    End Function
    ''' <summary>
    ''' Inverse of PointsToValue with the same floor of 1, so 25.00 at 10 per rand gives 250.
    ''' </summary>
    Public Function ValueToPoints(v As Decimal) As Decimal
        Dim p = v * Math.Max(points_per_rand, 1)
        Return Utils.SmartRound(p, 2)
    End Function

    Public Sub New()
        points_per_rand = 1
    End Sub

    ''' <summary>
    ''' Adds a detail row for the customer, recalculates the customer's total, and saves both
    ''' between BeginSave and EndSave on a fresh context. Any failure rolls back and rethrows, so
    ''' neither save is kept. notaB is placed in front of the generated note.
    ''' </summary>
    Public Shared Sub AddCustomPoints(cust As Dbmaster, points As Decimal, Optional ByVal notaB As String = "")
        Dim ddx = Main.newMelreDorContext
        Try
            ddx.BeginSave()
            Dim lc As New Db_Loyaltycard_Detail
            With lc
                ._ddx = ddx
                .customerno = cust.custno
                .datum = Date.Today
                .edit_userno = ddx.ActiveUserNo
                .repno = ddx.ActiveUserNo
                .points = points
                .edit_date = DateTime.Now
                .nota = String.Format("{3}{0} points added by {1} on {2}", points, ddx.ActiveUser.empcode, DateTime.Now, notaB)
                ddx.Save(lc)
            End With

            cust.UpdateLoyaltyPoints(ddx)
            ddx.Save(cust)
            ddx.EndSave()
        Catch ex As Exception
            ddx.RollbackTransaction()
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Throws InvalidBizException naming the card when the subject or the plain text body is empty.
    ''' The plain text view is added first and the HTML view second, only when HTML text exists.
    ''' </summary>
    Public Function GetWelcomeEmail() As System.Net.Mail.MailMessage
        Dim mai As New System.Net.Mail.MailMessage
        mai.Subject = Me.welcome_email_subject
        If String.IsNullOrEmpty(mai.Subject) = True Then Throw New InvalidBizException(String.Format("Card {0}:Welcome email subject empty", cardname))
        If String.IsNullOrEmpty(Me.welcome_email_body_text) = True Then Throw New InvalidBizException(String.Format("Card {0}:Welcome email text body empty", cardname))
        Dim alt As System.Net.Mail.AlternateView = System.Net.Mail.AlternateView.CreateAlternateViewFromString(Me.welcome_email_body_text, Nothing, "text/plain")
        mai.AlternateViews.Add(alt)

        'Add html:
        If String.IsNullOrEmpty(Me.welcome_email_body_html) = False Then
            Dim alt2 As System.Net.Mail.AlternateView = System.Net.Mail.AlternateView.CreateAlternateViewFromString(Me.welcome_email_body_html, Nothing, "text/html")
            mai.AlternateViews.Add(alt2)
        End If
        Return mai
    End Function
End Class
End Namespace
