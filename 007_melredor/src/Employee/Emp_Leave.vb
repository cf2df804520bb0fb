' Holds an employee's leave record. Editing leavefrom or leaveto recomputes leavetaken, and each
' modified save stamps the edit date and the active user. The record owns an image list that
' answers its IHasDocImage calls. propEmp_Leave is an employee's leave list keyed by empno: it
' builds new records with the employee's context and Init, and can reload itself for a leavefrom
' date range.
Imports AppCore, ServiceStack
Imports System.ComponentModel

Namespace Employee


Public Class Emp_Leave
    Inherits DD.Employee.Emp_Leave
    Implements IDetailObject(Of Employees)
    Implements IHasDocImage


    ''' <summary>
    ''' Images exists from construction, so the image calls below never meet an unset list.
    ''' </summary>
    Public Sub New()
        Images = New propEmp_Leave_Image(Me)
    End Sub
    Public WithEvents Images As propEmp_Leave_Image

    Public Sub Init()
        Images.NewMaster()

    End Sub

    Public Sub setParent(ob As Employees) Implements IDetailObject(Of Employees).setParent
        setEmp(ob)
    End Sub

    Private Sub Emp_Leave_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        editdate = Date.Now
        ' Needs _ddx and its ActiveUser to be set, as the AddingNew handler below arranges for new
        ' records.
        usereditno = _ddx.ActiveUser.empno
    End Sub

    Private Sub Emp_Leave_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged

        If e.PropertyName = "leavefrom" Or e.PropertyName = "leaveto" Then
            If (leavefrom IsNot Nothing) AndAlso (leaveto IsNot Nothing) Then
                ' Equal times of day count whole days inclusively: 1 to 3 March, both at 08:00,
                ' gives 2 + 1 = 3. Other times count whole days plus the hour part over eight: 1
                ' March 08:00 to 2 March 12:00 gives 1 + 4/8 = 1.5. L.Hours is only the 0-23 hour
                ' part, so minutes are dropped.
                Dim L As TimeSpan = leaveto - leavefrom
                If leaveto.Value.TimeOfDay = leavefrom.Value.TimeOfDay Then
                    L = leaveto.Value.Date - leavefrom.Value.Date
                    leavetaken = (L.TotalDays + 1)
                Else  ' count up hours

                    leavetaken = Math.Floor(L.TotalDays) + (L.Hours / 8)
                End If

            End If

        End If

        ' Defaults the end to the start when only a start is entered. The calculation above ran
        ' before this copy, so in this pass it saw leaveto as Nothing.
        If (e.PropertyName = "leavefrom") Then
            If leaveto Is Nothing Then
                leaveto = leavefrom
            End If
        End If


    End Sub

    Public Function getDocImages() As MelreDorBindingList(Of Common.C_Document_Image) Implements IHasDocImage.getDocImages
        Return Images.getDocImages()
    End Function

    Public Sub saveDocImages(dimgs As BindingList(Of Common.C_Document_Image)) Implements IHasDocImage.saveDocImages

        Images.saveDocImages(dimgs)

    End Sub


End Class

Public Class propEmp_Leave
    Inherits MelreDorDetailBindingList(Of Employees, Emp_Leave)

    Public Sub New(stm As Employees)
        MyBase.New("empno", stm, Nothing)
    End Sub

    Private Sub propEmp_Leave_AddingNew(sender As Object, e As AddingNewEventArgs) Handles Me.AddingNew
        Dim leave As New Emp_Leave()
        ' The context comes from the owning employee before Init runs Images.NewMaster.
        leave._ddx = _master._ddx
        leave.Init()
        e.NewObject = leave
    End Sub

    ''' <summary>
    ''' Limits to the owning employee's primary key and to leavefrom within the two dates, then
    ''' loads the results into this list using the ddx passed in.
    ''' </summary>
    Public Sub LoadDateRange(ddx As MelreDorContext, fromdate As Date?, todate As Date?)
        Dim query As New MelreDorQuery(Of Emp_Leave)(ddx)
        query.AddWhere("empno", _master.__primarykey)
        query.AddWhereBetweenDates("leavefrom", fromdate, todate)
        query.Run()
        __LoadInto(query.List)
    End Sub
End Class
End Namespace
