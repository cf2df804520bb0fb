' Holds an employee's unpaid-leave record. A change to leavefrom or leaveto recomputes leavetaken,
' and modified saves stamp edit_date and edit_userno from the active user. The record's image list
' serves IHasDocImage, and through NewImage it also serves IHasDocImageHelperSupport.
' propEmp_Leave_Unpaid lists an employee's unpaid leave keyed by employeeno, creates records with
' the employee's context and Init, and reloads by a leavefrom date range.
Imports AppCore, ServiceStack
Imports System.ComponentModel

Namespace Employee


Public Class Emp_Leave_Unpaid
    Inherits DD.Employee.Emp_Leave_Unpaid
    Implements IDetailObject(Of Employees)
    Implements IHasDocImage
    Implements IHasDocImageHelperSupport


    Public Sub New()
        ' The list is built here so the delegating image methods below always have a target.
        Images = New propEmp_Leave_Unpaid_Image(Me)
    End Sub
    Public WithEvents Images As propEmp_Leave_Unpaid_Image

    Public Sub Init()
        Images.NewMaster()

    End Sub


    Public Sub setParent(ob As Employees) Implements IDetailObject(Of Employees).setParent
        setEmployee(ob)
    End Sub

    Private Sub _ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        edit_date = Date.Now
        ' Relies on _ddx and its ActiveUser being set, as new records get from the AddingNew
        ' handler.
        edit_userno = _ddx.ActiveUser.empno
    End Sub

    Private Sub _PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged

        If e.PropertyName = "leavefrom" Or e.PropertyName = "leaveto" Then
            If (leavefrom IsNot Nothing) AndAlso (leaveto IsNot Nothing) Then
                ' Both dates must be present. Equal times of day give an inclusive day count: 2 to
                ' 2 June at 00:00 gives 0 + 1 = 1. Otherwise the result is whole days plus the
                ' hour part over eight: 2 June 08:00 to 3 June 10:00 gives 1 + 2/8 = 1.25, and any
                ' minutes are ignored.
                Dim L As TimeSpan = leaveto - leavefrom
                If leaveto.Value.TimeOfDay = leavefrom.Value.TimeOfDay Then
                    L = leaveto.Value.Date - leavefrom.Value.Date
                    leavetaken = (L.TotalDays + 1)
                Else  ' count up hours

                    leavetaken = Math.Floor(L.TotalDays) + (L.Hours / 8)
                End If

            End If

        End If

        ' Copies the start into an empty end after the calculation above has run.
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

    Public Function NewImage(img As Common.C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        ' Hands creation to the image list, which links the new entry to this record.
        Return Images.NewImage(img)
    End Function
End Class

Public Class propEmp_Leave_Unpaid
    Inherits MelreDorDetailBindingList(Of Employees, Emp_Leave_Unpaid)

    Public Sub New(stm As Employees)
        MyBase.New("employeeno", stm, Nothing)
    End Sub

    Private Sub propEmp_Leave_AddingNew(sender As Object, e As AddingNewEventArgs) Handles Me.AddingNew
        Dim leave As New Emp_Leave_Unpaid()
        leave._ddx = _master._ddx
        leave.Init()
        e.NewObject = leave
    End Sub

    Public Sub LoadDateRange(ddx As MelreDorContext, fromdate As Date?, todate As Date?)
        Dim query As New MelreDorQuery(Of Emp_Leave_Unpaid)(ddx)
        ' Filters on this list's employeeno key and on leavefrom within the range, using the given
        ' context.
        query.AddWhere("employeeno", _master.__primarykey)
        query.AddWhereBetweenDates("leavefrom", fromdate, todate)
        query.Run()
        __LoadInto(query.List)
    End Sub
End Class
End Namespace
