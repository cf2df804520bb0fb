' Holds a conversation or note entry on a Dbmaster customer. Init stamps the active user, the
' current time and that employee's default topic. isValid requires a customer and an employee. The
' begin and end times are stored as TimeSpan and exposed as DateTime for binding, and each
' property change clamps the follow-up date and recomputes the duration.
Namespace Customer
Public Class Dbconversations
    Inherits DD.Customer.Dbconversations
    Implements IDetailObject(Of Dbmaster)

    Public Sub setParent(ob As Dbmaster) Implements IDetailObject(Of Dbmaster).setParent
        setCust(ob)
    End Sub

    ''' <summary>
    ''' Stores the context first, because loadEmp needs it. If the employee has a default customer
    ''' conversation topic, it becomes aboutno.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        empno = ddx.ActiveUser.empno
        conversationdate = Date.Now
        If empno IsNot Nothing Then
            loadEmp()
            If Emp.customer_conv_aboutno IsNot Nothing Then
                Me.aboutno = Emp.customer_conv_aboutno
            End If
        End If
    End Sub

    Public Overloads Function isValid() As Boolean
        ClearErrors()
        If custno Is Nothing Then
            SetColumnError("custno", "Customer Required")
            Return False
        End If
        If empno Is Nothing Then
            SetColumnError("empno", "Employee Required")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' The date part is fixed at 1 January of year 1, so only the time matters; the getter drops
    ''' fractions of a second, and the setter keeps only the time of day.
    ''' </summary>
    Public Property BeginDT As DateTime
        Get
            Dim tt = time_begin
            Return New Date(1, 1, 1, tt.Hours, tt.Minutes, tt.Seconds)
        End Get
        Set(ByVal value As DateTime)
            time_begin = value.TimeOfDay
        End Set
    End Property

    Public Property EndDT As DateTime
        Get
            Dim tt = time_end
            Return New Date(1, 1, 1, tt.Hours, tt.Minutes, tt.Seconds)
        End Get
        Set(ByVal value As DateTime)
            time_end = value.TimeOfDay
        End Set
    End Property

    Private Sub Dbconversations_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        Try
            ' A follow-up date earlier than the conversation date is raised to match it; any
            ' exception here is ignored.
            If followupdate IsNot Nothing Then
                If conversationdate IsNot Nothing Then
                    If followupdate < conversationdate Then
                        followupdate = conversationdate
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        ' The duration is recomputed only when the begin or end time changes.
        If e.PropertyName = "time_begin" Or e.PropertyName = "time_end" Then
            duration_minutes = CalcDurationMinutes(time_begin, time_end)
        End If
    End Sub

    ''' <summary>
    ''' Rounds the minutes up: 09:00:00 to 09:10:30 gives 11, and an end before the begin gives a
    ''' negative result, such as 10:00 to 09:30 giving -30. An exception yields 0.
    ''' </summary>
    Public Function CalcDurationMinutes(tbegin As TimeSpan, tend As TimeSpan) As Integer
        Dim tdiff As Integer
        Try
            tdiff =
Math.Ceiling((tend - tbegin).TotalMinutes)
        Catch ex As Exception
            tdiff = 0
        End Try
        Return tdiff
    End Function
End Class
End Namespace
