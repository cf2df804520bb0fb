' Adds derived figures to a jobcard labour line. Minutes are turned into hours rounded to two
' places, and hours times the employee's normal or overtime rate give wages. The
' jobcard.labour.is_time setting decides whether booked time reads as hours or as a raw quantity.
' Init must set the context first, because HoursBooked and the change handler read its config.
' Changing minutes_booked fills minutes_worked when it is still zero and, in time mode, updates
' the parent detail's quantity from the booked hours.
Namespace Jobcard_
Public Class Jobcard_Detail_Labour
    Inherits DD.Jobcard_.Jobcard_Detail_Labour
    Implements IDetailObject(Of Jobdetails)

    Public Sub Init(ddx As MelreDorContext)
        Me._ddx = ddx
        date_begin = Date.Today
    End Sub
    Public Sub setParent(ob As Jobdetails) Implements IDetailObject(Of Jobdetails).setParent
        setJobcardetail(ob)
    End Sub

    'Total booked hours, if config=Time,return Decimal format 3.25 
    'if config=qty,rerutn qty booked
    Public ReadOnly Property HoursBooked As Decimal
        Get
            ' In time mode the value is rounded to two decimals, e.g. 200 minutes gives 3.33.
            If _ddx.Config.getConfigBool("jobcard.labour.is_time", True) Then
                Dim val As Decimal = minutes_booked / 60D
                val = Math.Round(val, 2)
                Return val
            Else
                Return minutes_booked
            End If
        End Get
    End Property


    ''' <summary>
    ''' The result is in minutes, not hours; it is positive when more was worked than booked.
    ''' </summary>
    Public ReadOnly Property Difference As Decimal
        Get
            Return minutes_worked - minutes_booked
        End Get
    End Property
    Public ReadOnly Property HoursWorkNormal As Decimal
        Get
            Dim val As Decimal = minutes_worked / 60D
            val = Math.Round(val, 2)
            Return val
        End Get
    End Property
    Public ReadOnly Property HoursWorkOvertime As Decimal
        Get
            Dim val As Decimal = minutes_overtime / 60D
            val = Math.Round(val, 2)
            Return val
        End Get
    End Property
    Public ReadOnly Property WagesNormal As Decimal
        Get
            ' Without an employee or context the wage is 0. Otherwise the employee is loaded and
            ' hours are multiplied by worknormal. For example, 150 minutes is 2.5 hours, which at
            ' a rate of 80 gives 200.00.
            If employeeno.HasValue AndAlso _ddx IsNot Nothing Then
                loadEmployee(False, False)
                Dim val As Decimal = HoursWorkNormal * Employee.worknormal
                val = Math.Round(val, 2)
                Return val
            Else
                Return 0
            End If
        End Get
    End Property
    Public ReadOnly Property WagesOvertime As Decimal
        Get
            If employeeno.HasValue AndAlso _ddx IsNot Nothing Then
                loadEmployee(False, False)
                Dim val As Decimal = HoursWorkOvertime * Employee.overnormal
                val = Math.Round(val, 2)
                Return val
            Else
                Return 0
            End If
        End Get
    End Property


    Private Sub Jobcard_Detail_Labour_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "minutes_booked" Then
            ' The booked value is copied only while worked time is still zero, so a worked time
            ' already entered is kept.
            If minutes_worked = 0 Then
                minutes_worked = minutes_booked
            End If
            If _ddx.Config.getConfigBool("jobcard.labour.is_time", True) Then
                Jobcardetail.SetQtyToTotalHoursBooked()
            End If
        End If
    End Sub
End Class
End Namespace
