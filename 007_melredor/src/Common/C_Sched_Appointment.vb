Namespace Common
Partial Public Class C_Sched_Appointment
    ''' <summary>
    ''' _ddx is set by Init or by loading. SetDefaultReminder, GetWorkStart and ResourceIds depend
    ''' on it.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Both detail lists are loaded after the appointment loads and saved after it saves.
    ''' </summary>
    Public WithEvents Resources As New propAppointmentResource(Me)
    Public WithEvents Reminders As New propC_Sched_Reminder(Me)

    ''' <summary>
    ''' Prepares a new appointment: both detail lists become new-master lists, and status starts at
    ''' 2.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx

        Resources.NewMaster()
        Reminders.NewMaster()

        status = 2
    End Sub

    Public Sub SetDefaultReminder()
        ' Add the default reminder time
        Dim reminderts = _ddx.Config.getConfigTimeSpan("calendar.defaultreminder.time")
        ' A setting of exactly one tick means no default reminder is added.
        Select Case reminderts
            Case TimeSpan.FromTicks(1) ' Default to not add the reminder
                Return
        End Select
        ' Reuses the first reminder if one exists, so repeated calls do not add more.
        Dim dr = Reminders.GetFirstOrNew()
        dr.ReminderTimeBeforeStart = reminderts
        dr.employee_email = _ddx.Config.getConfigBool("calendar.defaultreminder.employee.send.email", True)
        dr.employee_sms = _ddx.Config.getConfigBool("calendar.defaultreminder.employee.send.sms", True)
        dr.customer_email = _ddx.Config.getConfigBool("calendar.defaultreminder.customer.send.email", True)
        dr.customer_sms = _ddx.Config.getConfigBool("calendar.defaultreminder.customer.send.sms", True)
    End Sub

    ''' <summary>
    ''' Zero or one tick falls back to 09:00.
    ''' </summary>
    Public Function GetWorkStart() As TimeSpan
        Dim ws As TimeSpan = _ddx.Config.getConfigTimeSpan("calendar.workhours.begin")

        If ws = TimeSpan.FromTicks(1) Or ws = TimeSpan.FromTicks(0) Then ws = New TimeSpan(9, 0, 0)
        Return ws
    End Function

    ''' <summary>
    ''' Retrieve the ID of the resource from the XML
    ''' </summary>
    ''' <param name="xmls">The XML containing the list of resources</param>
    ''' <returns>A list of all ids that have been stored on this appointment</returns>
    ''' <remarks></remarks>
    Private Function GetIdsFromXML(xmls As String) As String()
        ' Null or empty XML gives an empty array. Malformed XML throws from XElement.Parse.
        Dim lst As New List(Of String)

        If String.IsNullOrEmpty(xmls) Then
            Return lst.ToArray()
        End If

        Dim root As XElement = XElement.Parse(xmls)

        ' Only direct ResourceId children count. Each must carry a Value attribute, or reading it
        ' throws NullReferenceException.
        For Each itm In root.Elements("ResourceId")
            lst.Add(itm.Attribute("Value").Value)
        Next

        Return lst.ToArray()
    End Function

    ''' <summary>
    ''' XML Load/Save property for the calendar.  A list of XML IDs + key ID Fields.
    ''' </summary>
    ''' <value>None</value>
    ''' <returns>String that is the XML List of Ids for the current appointment</returns>
    ''' <remarks></remarks>
    Public Property ResourceIds As String
        Get
            ' Builds one ResourceId element per id, each with Type "System.Int32" and the id as
            ' Value.
            Dim [nameSpace] As XNamespace = ""
            Dim xnResourceIds = [nameSpace].GetName("ResourceIds")
            Dim xnResourceId = [nameSpace].GetName("ResourceId")
            Dim xnType = [nameSpace].GetName("Type")
            Dim xnValue = [nameSpace].GetName("Value")

            ' Quit now if ddx isn't assigned.
            If _ddx Is Nothing Then Return ""

            Dim lst As List(Of String) = Resources.GetIds()

            Dim rids As XElement = New XElement(xnResourceIds)
            ' The empty text content makes the element serialize with an open and close tag even
            ' when there are no ids.
            rids.Add("")

            For Each itm In lst
                Dim ri As XElement = New XElement(xnResourceId)
                ri.Add(New XAttribute(xnType, "System.Int32"))
                ri.Add(New XAttribute(xnValue, "0"))
                ri.Add("")
                ri.Attribute(xnValue).Value = itm

                rids.Add(ri)
            Next

            Return rids.ToString()
        End Get
        Set(value As String)
            ' Without a context the value is ignored.
            If _ddx Is Nothing Then Exit Property
            If value Is Nothing Then value = ""

            ' Reconciles the resource rows to match the ids in the XML.
            Dim results() = GetIdsFromXML(value)
            SetResources(results.ToList)
        End Set
    End Property

    ''' <summary>
    ''' Given a list of resource keys, set the appointment state until it matches.
    ''' </summary>
    ''' <param name="idlist">A list of unique keys</param>
    Public Sub SetResources(idlist As IEnumerable(Of String))
        ' This code is written to ensure that number of changes is at a minimum.
        Dim cids As List(Of String) = Resources.GetIds() ' these are the current ids

        ' Ids in idlist that have no row yet; rows are created for these below.
        Dim deleted = idlist.Except(cids).ToList
        ' Ids with a row that are no longer in idlist; those rows are deleted below. E.g. current
        ' {1,2} and idlist {2,3}: a row for 3 is added, the row for 1 is deleted, and 2 is left
        ' alone.
        Dim added = cids.Except(idlist).ToList

        ' Load first so the delete loop can find existing rows.
        Resources.Load(_ddx, False)

        For Each itm In deleted
            ' Every id must parse as an integer, or Integer.Parse throws.
            Dim nid As Integer = Integer.Parse(itm)
            Dim nsa = New C_Sched_Aptmnt_Resource
            nsa._ddx = _ddx
            nsa.resourceno = nid
            nsa.appointmentno = Me.appointmentno
            Resources.Add(nsa)
        Next

        For Each itm In added
            Dim nid As Integer = Integer.Parse(itm)
            Dim fsa As C_Sched_Aptmnt_Resource = Nothing
            For Each itm2 In Resources
                ' If several rows share the id, only the last one found is deleted.
                If itm2.resourceno = nid Then fsa = itm2
            Next
            If fsa IsNot Nothing Then
                Resources.DeleteItem(_ddx, fsa)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Process the sub-objects, loading them as needed.
    ''' </summary>
    Private Sub C_Sched_Appointment_AfterLoad() Handles Me.AfterLoad
        ' Detail rows are loaded only after the appointment itself has loaded.
        Resources.Load(_ddx, False)
        Reminders.Load(_ddx, False)
    End Sub

    Private Sub C_Sched_Appointment_AfterSave() Handles Me.AfterSave
        ' Runs after the appointment row is saved, so details are written after their parent.
        Resources.Save(_ddx)
        Reminders.Save(_ddx)
    End Sub

    Public ReadOnly Property HasReminder As Boolean
        Get
            Reminders.Load(Nothing, False)
            Return Reminders.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Given an appointment item, return an ICAL appropriate for use.
    ''' </summary>
    ''' <returns>A string containing an ICal document for the appointment.</returns>
    Public Function GenerateICal() As String
        ' http://stackoverflow.com/questions/2463370/c-sharp-how-to-properly-create-ical-event

        Dim dateFormatter = "yyyyMMddTHHmmssZ"
        ' starttime and endtime must have values, or .Value throws. Lines are joined with CRLF, as
        ' the iCalendar format requires.
        Dim lst As New List(Of String)
        lst.Add("BEGIN:VCALENDAR")
        'this seemed necessary to resolve to *.ics mediatype: it tells the target app/device that this data is not plain text
        lst.Add("VERSION:2.0") ' xml version; not sure if 2.0 is correct for ical.
        lst.Add("PRODID:-//hacksw/handcal//NONSGML v1.0//EN") ' vendor name and language
        lst.Add("BEGIN:VEVENT")

        ' Appointment number, server database id and server uid together keep the UID distinct
        ' across servers.
        lst.Add($"UID:{appointmentno}/{_ddx.Application.ServerDb.ID}/{_ddx.Application.ServerInfo.serverUID}")
        lst.Add(String.Format("DTSTAMP:{0}", starttime.Value.ToUniversalTime.ToString(dateFormatter)))

        ' Code supports multiple resources, add them all as organizers.
        For Each res In Resources
            With res.Resource
                ' Only resources linked to an employee with a valid email become organizers; other
                ' resources are left out.
                If .employeeno.HasValue Then
                    If .Employee.IsEmailValid Then
                        lst.Add(String.Format("ORGANIZER;CN={0}:MAILTO:{1}", .Employee.DisplayName, .Employee.email))
                    End If
                End If
            End With
        Next
        lst.Add(String.Format("DTSTART:{0}", starttime.Value.ToUniversalTime.ToString(dateFormatter)))
        lst.Add(String.Format("DTEND:{0}", endtime.Value.ToUniversalTime.ToString(dateFormatter)))
        lst.Add(String.Format("SUMMARY:{0}", subject))
        lst.Add(String.Format("DESCRIPTION:{0}", description))
        lst.Add(String.Format("LOCATION:{0}", location))
        lst.Add("END:VEVENT")

        lst.Add("END:VCALENDAR")
        Return Join(lst.ToArray, vbCrLf)
    End Function

    Public Function GenerateSubject(Optional stage As String = "Reminder") As String
        ' E.g. "[<trading name>] Appointment Reminder - <subject>" with the default stage.
        Return $"[{_ddx.DefaultBranch.tradingname}] Appointment {stage} - {subject}"
    End Function

    Public Function GenerateDescription() As String
        Dim sb As New Text.StringBuilder
        sb.AppendLine("Please remember your appointment")
        sb.AppendLine(String.Format("Subject: {0}", subject))
        sb.AppendLine(String.Format("Time: {0}", starttime))
        sb.AppendLine(String.Format("Location: {0}", location))
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Clears earlier errors first. Missing times and equal start and end times pass.
    ''' </summary>
    Public Function IsValid() As Boolean
        ClearErrors()

        If starttime.HasValue Then
            If endtime.HasValue Then
                If starttime > endtime Then
                    SetColumnError("starttime", "Start before End")
                    SetColumnError("endtime", "Start before End")
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    Public Sub AutoFix(ddx As MelreDorContext, Optional DoSave As Boolean = False)
        If starttime.HasValue Then
            If endtime.HasValue Then
                If starttime > endtime Then
                    Dim tmp = starttime
                    starttime = endtime
                    endtime = tmp
                    If DoSave Then ddx.Save(Me)
                End If
            End If
        End If
    End Sub
End Class
End Namespace
