' Holds a sick-leave record whose sickdays value follows its sickfrom and sickto dates. The value
' is recomputed when either date changes and filled in after a load when it is zero. Modified
' saves stamp the edit date and the active user, and the image list answers the IHasDocImage
' calls. propEmp_Leave_Sick lists an employee's sick leave keyed by empno, creates new records
' with the employee's context and Init, and reloads by a sickfrom date range.
Imports AppCore, ServiceStack
Imports System.ComponentModel

Namespace Employee


Public Class Emp_Leave_Sick
    Inherits DD.Employee.Emp_Leave_Sick
    Implements IDetailObject(Of Employees)
    Implements IHasDocImage
   

    Public Sub New()
        Images = New propEmp_Leave_Sick_Image(Me)

    End Sub
    Public WithEvents Images As propEmp_Leave_Sick_Image

    Public Sub Init()
        Images.NewMaster()

    End Sub

    Public Sub setParent(ob As Employees) Implements IDetailObject(Of Employees).setParent
        setEmp(ob)
    End Sub

    Private Sub Emp_Leave_Sick_AfterLoad() Handles Me.AfterLoad
        ' A stored zero is treated as not yet computed; a record missing either date still ends at
        ' zero.
        If sickdays = 0 Then
            sickdays = CalculateDays()
        End If

    End Sub

    Private Sub _ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        editdate = Date.Now
        usereditno = _ddx.ActiveUser.empno
    End Sub

    ''' <summary>
    ''' Either missing date gives 0. Equal times of day count whole days inclusively: 5 to 6 May,
    ''' both at 00:00, gives 1 + 1 = 2. Otherwise the result is whole days plus the hour part over
    ''' eight: 5 May 09:00 to 5 May 13:00 gives 0 + 4/8 = 0.5, and minutes are dropped.
    ''' </summary>
    Private Function CalculateDays() As Decimal
        If sickfrom Is Nothing Then
            Return 0
        End If
        If sickto Is Nothing Then
            Return 0
        End If
        Dim L As TimeSpan = sickto - sickfrom
        If sickto.Value.TimeOfDay = sickfrom.Value.TimeOfDay Then
            L = sickto.Value.Date - sickfrom.Value.Date
            Return (L.TotalDays + 1)
        Else  ' count up hours

            Return Math.Floor(L.TotalDays) + (L.Hours / 8)
        End If

    End Function
    Private Sub Emp_Leave_Sick_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        ' Unlike leave in Emp_Leave, this recomputes even when one date is missing, so clearing
        ' either date resets sickdays to 0.
        If e.PropertyName = "sickfrom" Or e.PropertyName = "sickto" Then
            sickdays = CalculateDays()
        End If


        ' Defaults the end to the start; sickdays was already computed above, before this copy.
        If (e.PropertyName = "sickfrom") Then
            If sickto Is Nothing Then
                sickto = sickfrom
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

Public Class propEmp_Leave_Sick
    Inherits MelreDorDetailBindingList(Of Employees, Emp_Leave_Sick)

    Public Sub New(stm As Employees)
        MyBase.New("empno", stm, Nothing)
    End Sub

    Private Sub propEmp_Leave_AddingNew(sender As Object, e As AddingNewEventArgs) Handles Me.AddingNew
        Dim leave As New Emp_Leave_Sick()
        ' The employee's context is set before Init runs Images.NewMaster.
        leave._ddx = _master._ddx
        leave.Init()
        e.NewObject = leave
    End Sub

    Public Sub LoadDateRange(ddx As MelreDorContext, fromdate As Date?, todate As Date?)
        Dim query As New MelreDorQuery(Of Emp_Leave_Sick)(ddx)
        query.AddWhere("empno", _master.__primarykey)
        query.AddWhereBetweenDates("sickfrom", fromdate, todate)
        query.Run()
        __LoadInto(query.List)
    End Sub
End Class
End Namespace
