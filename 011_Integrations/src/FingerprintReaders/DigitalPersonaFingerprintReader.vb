' Drives a fingerprint reader through the DPUruNet library for employee enrollment and
' identification. Init stores the caller's synchronization context and starts a background task
' that keeps searching for a reader, opening the first one it finds with StartupReader, which
' starts asynchronous capture. Each capture arrives in ActiveReader_On_Captured, which converts it
' to a feature set and then, depending on Mode, either collects it toward an enrollment or matches
' it against the templates held by LoadTemplates. Status and results go out through the base
' class's posted feedback and event helpers. LoadTemplates must run before identification can
' match anyone, and Cleanup stops the search and releases the reader.
Imports Integrations.FingerprintReaders
Imports System.Threading.Tasks
Imports DPUruNet


Namespace FingerprintReaders
Public Class DigitalPersonaFingerprintReader
    Inherits FingerprintReaderBase

    ''' <summary>
    ''' Background search task started by Init and waited on by Cleanup.
    ''' </summary>
    Dim FindReaders As Task
    ''' <summary>
    ''' Loop condition for _FindReaders; Cleanup sets it False so the task ends after its current
    ''' pass, which sleeps at most about a second.
    ''' </summary>
    Dim IsActive As Boolean = True

    ''' <summary>
    ''' When this is Nothing, _FindReaders searches for a reader. The capture handler sets it back
    ''' to Nothing on device failure, so the search starts again.
    ''' </summary>
    Private WithEvents ActiveReader As DPUruNet.Reader

    ''' <summary>
    ''' Used only to derive the threshold passed to Comparison.Identify.
    ''' </summary>
    Const DPFJ_PROBABILITY_ONE As Integer = &H7FFFFFFF
    ''' <summary>
    ''' enrolled and employeeindex are parallel lists filled by LoadTemplates: position i holds a
    ''' template and the employee number it belongs to, so an index returned by Identify maps back
    ''' through employeeindex.
    ''' </summary>
    Dim enrolled As New List(Of Fmd)
    Dim employeeindex As New List(Of Integer)
    Dim active_template As Fmd

    Public Event EmployeeVerified(ByVal employeeno As Long)

    ''' <summary>
    ''' Counts as installed whenever the library can enumerate readers, even if zero are attached;
    ''' any exception, such as a missing native library, means not installed.
    ''' </summary>
    Public Overrides Function Installed() As Boolean

        Try

            ReaderCollection.GetReaders()

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overrides Sub Init()

        Try

            ' Stored so that later feedback raised from the search task and capture callbacks is
            ' posted back to this thread.
            Me.syncContext = System.Threading.SynchronizationContext.Current

            ' Probes the library again so that load failures surface here, in the catch blocks,
            ' rather than inside the task.
            ReaderCollection.GetReaders()

            GiveFeedback("Detecting Readers...")

            ' Init returns at once; State becomes Ready only later, from StartupReader, which
            ' AutoDetect polls for.
            FindReaders = New Task(New Action(AddressOf _FindReaders))
            FindReaders.Start()


        Catch nffex As DllNotFoundException

            ' Every catch block below reacts the same way: it reports the reader as unavailable
            ' and marks it Failed, so AutoDetect will not select it.
            GiveErrorFeedback("Fingerprint Reader Not Available")
            Me.State = States.Failed

        Catch biex As BadImageFormatException

            GiveErrorFeedback("Fingerprint Reader Not Available")
            Me.State = States.Failed

        Catch ioex As InvalidOperationException

            GiveErrorFeedback("Fingerprint Reader Not Available")
            Me.State = States.Failed

        Catch fnfex As System.IO.FileNotFoundException

            GiveErrorFeedback("Fingerprint Reader Not Available")
            Me.State = States.Failed

        Catch epnex As EntryPointNotFoundException

            GiveErrorFeedback("Fingerprint Reader Not Available")
            Me.State = States.Failed

        Catch ex As Exception

            GiveErrorFeedback("Fingerprint Reader Not Available")
            Me.State = States.Failed

        Finally

        End Try

    End Sub

    Public Overrides Sub Cleanup()

        Try

            ' Cleared before the Wait below so the search loop can exit; otherwise Wait would
            ' block indefinitely.
            Me.IsActive = False

            FindReaders.Wait()

            If Not ActiveReader Is Nothing Then
                ' Capture is cancelled before the reader is disposed and the reference dropped.
                ActiveReader.CancelCapture()
                ActiveReader.Dispose()

                ActiveReader = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Feature sets collected for the registration in progress; they are cleared when a
    ''' registration starts, completes or fails.
    ''' </summary>
    Dim EnrollmentPrints As New List(Of Fmd)
    Const REGISTER_FINGER_COUNT As Integer = 4 'number of good reads required for a complete registration
    ''' <summary>
    ''' Only changes Mode; the capture already running feeds the next prints into enrollment.
    ''' finger_index is written into the finished template.
    ''' </summary>
    Public Overrides Sub BeginRegistration(finger_index As Integer)
        Me.Mode = Modes.Enroll
        Me.EnrollFingerIndex = finger_index
        EnrollmentPrints.Clear()
        GiveFeedback("Place Finger On Reader For Registration")
    End Sub

    ''' <summary>
    ''' Only changes Mode; matching uses whatever LoadTemplates last loaded.
    ''' </summary>
    Public Overrides Sub BeginIdentify()
        Me.Mode = Modes.Identify
        GiveFeedback("Place Finger On Reader")
    End Sub

    ''' <summary>
    ''' Runs once a second while IsActive. With no reader open it enumerates devices, takes the
    ''' first and calls StartupReader; if startup fails, it disposes that reader and retries on the
    ''' next pass. With a reader open it only sleeps, until the capture handler clears ActiveReader.
    ''' </summary>
    Private Sub _FindReaders()
        Dim errtoggle As Boolean = True
        While (IsActive)

            Try

                If Me.ActiveReader Is Nothing Then
                    Dim readers As ReaderCollection = ReaderCollection.GetReaders()
                    Dim reader_count As Integer = readers.Count

                    If reader_count = 0 Then
                        ' Flipping errtoggle alternates the text each second, so consecutive
                        ' messages are never identical.
                        errtoggle = Not errtoggle
                        If errtoggle Then
                            GiveFeedback("No Fingerprint Readers Detected !")
                        Else
                            GiveFeedback("No Fingerprint Readers Detected !!")
                        End If
                        Threading.Thread.Sleep(1000)
                    Else
                        Me.ActiveReader = readers.First()
                        If Not Me.StartupReader() Then
                            Try
                                Me.ActiveReader.Dispose()
                            Catch dex As Exception
                            End Try
                            Me.ActiveReader = Nothing
                            Threading.Thread.Sleep(1000)
                        End If
                    End If
                Else
                    Threading.Thread.Sleep(1000)
                End If

            Catch ex As Exception

                ' Errors only delay the next attempt by a second; the loop ends only when IsActive
                ' is False.
                Threading.Thread.Sleep(1000)

            End Try

        End While

    End Sub


    ''' <summary>
    ''' Opens the reader in cooperative priority, checks its status, calibrates it if needed and
    ''' starts asynchronous capture. Returns True only once capture has started, and State is then
    ''' Ready. Every failure is reported as error feedback and returns False instead of throwing, so
    ''' _FindReaders can dispose the reader and retry.
    ''' </summary>
    Public Function StartupReader() As Boolean
        Try
            Dim details As String = "Setup"
            GiveFeedback(details)
            Dim rc As Constants.ResultCode
            Dim OpenReturnCode As Constants.ResultCode = CType(&H5BA001F, Constants.ResultCode) 'initialize to something that is not DP_SUCCESS

            OpenReturnCode = ActiveReader.Open(Constants.CapturePriority.DP_PRIORITY_COOPERATIVE)

            If Not OpenReturnCode = DPUruNet.Constants.ResultCode.DP_SUCCESS Then
                GiveErrorFeedback("Error:  " & OpenReturnCode.ToString())
                Return (False)
            End If

            OpenReturnCode = Me.ActiveReader.GetStatus()
            If Not OpenReturnCode = DPUruNet.Constants.ResultCode.DP_SUCCESS Then

                If Me.ActiveReader Is Nothing Then
                Else
                    ' The throw lands in the catch below, which reports the message and returns
                    ' False.
                    Throw New Exception("" & OpenReturnCode.ToString())

                End If

            End If

            ' A ready reader goes straight on. A busy one waits 150 ms and then goes on to
            ' capture. One needing calibration is calibrated first. Any other status aborts
            ' startup.
            If Me.ActiveReader.Status.Status = Constants.ReaderStatuses.DP_STATUS_READY Then
                GiveFeedback("Ready")
            ElseIf Me.ActiveReader.Status.Status = Constants.ReaderStatuses.DP_STATUS_BUSY Then
                GiveFeedback("Busy")
                System.Threading.Thread.Sleep(150)
            ElseIf Me.ActiveReader.Status.Status = Constants.ReaderStatuses.DP_STATUS_NEED_CALIBRATION Then
                GiveFeedback("Calibrating...")
                Me.ActiveReader.Calibrate()
            ElseIf Not Me.ActiveReader.Status.Status = Constants.ReaderStatuses.DP_STATUS_READY Then
                Throw New Exception("Reader Status - " & Me.ActiveReader.Status.Status.ToString())
            End If

            ' Results arrive in ActiveReader_On_Captured; Resolutions(0) is the first resolution
            ' the device reports.
            rc = ActiveReader.CaptureAsync(Constants.Formats.Fid.ANSI, Constants.CaptureProcessing.DP_IMG_PROC_DEFAULT, ActiveReader.Capabilities.Resolutions(0))
            If Not rc = DPUruNet.Constants.ResultCode.DP_SUCCESS Then
                Throw New Exception("" & rc.ToString())
            End If

            GiveFeedback("Ready - Place finger on reader")
            ' State is set to Ready only here, which is what ends AutoDetect's wait.
            State = States.Ready
            Return (True)
        Catch ex As Exception
            GiveErrorFeedback("Error:  " & ex.Message)
            Return (False)
        End Try
    End Function

    Private Sub SetStatus(ByVal s As String)
        GiveFeedback(s)
    End Sub

    Private Sub SetError(ByVal s As String)
        GiveErrorFeedback(s)
    End Sub

    ''' <summary>
    ''' Handles every capture the library delivers. It drops the reader on device failure, ignores
    ''' captures while Mode is None, extracts an ANSI feature set and routes it to enrollment or
    ''' identification. Any exception becomes capture error feedback rather than escaping the event.
    ''' </summary>
    Private Sub ActiveReader_On_Captured(ByVal CaptureResult As CaptureResult) Handles ActiveReader.On_Captured
        Try

            ' On this result code the reader is released and set to Nothing, so _FindReaders opens
            ' a reader again on its next pass.
            If CaptureResult.ResultCode = CType(&H5BA001F, Constants.ResultCode) Then
                SetError("Device Failure")
                Try
                    Me.ActiveReader.CancelCapture()
                    Me.ActiveReader.Dispose()
                Catch dex As Exception
                End Try
                Me.ActiveReader = Nothing
                Return
            End If

            If Me.Mode = Modes.None Then
                Return
            End If


            SetStatus("Captured")

            ' Check capture quality and report an error if bad.
            If CaptureResult.Data Is Nothing Or Not (CaptureResult.ResultCode = Constants.ResultCode.DP_SUCCESS) Then
                ' Reached when there is no data or the result code is not success: a failing
                ' result code is reported first, otherwise the capture quality is checked.
                If Not ((CaptureResult.ResultCode = Constants.ResultCode.DP_SUCCESS)) Then
                    SetError(String.Format("Capture ERR:{0}", CaptureResult.ResultCode))
                    Return
                End If

                If Not ((CaptureResult.Quality = CType(2, Constants.CaptureQuality))) Then
                    SetError(String.Format("Capture ERR:{0}", CaptureResult.Quality))
                    Return
                End If

            End If


            ' Create feature set from fingerprint.
            SetStatus("Analyzing...")
            ' A conversion result other than success is thrown and ends up as capture error
            ' feedback.
            Dim resultConversion = FeatureExtraction.CreateFmdFromFid(CaptureResult.Data, Constants.Formats.Fmd.ANSI)
            If Not resultConversion.ResultCode = Constants.ResultCode.DP_SUCCESS Then
                If Not resultConversion.ResultCode = CType(&H5BA0066, Constants.ResultCode) Then

                End If
                Throw New Exception("" & resultConversion.ResultCode.ToString())
            End If

            If Me.Mode = Modes.Enroll Then


                ' Each good capture adds one print until REGISTER_FINGER_COUNT prints are held.
                EnrollmentPrints.Add(resultConversion.Data)

                ' Once 4 prints are held, the library builds one enrollment template from them.
                ' Success, the specific code below and any other code all clear the list, so a
                ' retry starts again from 1 of 4.
                If EnrollmentPrints.Count >= REGISTER_FINGER_COUNT Then
                    Dim result As DataResult(Of Fmd) = DPUruNet.Enrollment.CreateEnrollmentFmd(Constants.Formats.Fmd.ANSI, EnrollmentPrints)

                    If result.ResultCode = Constants.ResultCode.DP_SUCCESS Then
                        GiveFeedback("Fingerprint successfully registered")
                        EnrollmentPrints.Clear()
                        Dim et As New melredor.Employee.Emp_Fingerprint_Template()
                        et.fingerposition = Me.EnrollFingerIndex
                        et.template_type = melredor.Employee.Emp_Fingerprint_Template.template_type_digitalpersona_xml
                        ' Stored as XML so that LoadTemplates can read it back with
                        ' Fmd.DeserializeXml; it leaves through FingerEnrolled.
                        et.template_data = Fmd.SerializeXml(result.Data)

                        RaiseFingerEnrolled(et)
                        Return

                    ElseIf result.ResultCode = CType(&H5BA0130, Constants.ResultCode) Then
                        GiveFeedback("Enrollment was unsuccessful.  Please try again.")
                        EnrollmentPrints.Clear()
                        Return
                    Else
                        GiveFeedback(String.Format("Enrollment was unsuccessful '{0}'.  Please try again.", result.ResultCode))
                        EnrollmentPrints.Clear()
                        Return
                    End If
                Else
                    ' For example, after the second capture this shows "Lift and place the same
                    ' finger on the reader 2 of 4".
                    GiveFeedback(String.Format("Lift and place the same finger on the reader {0} of {1}", EnrollmentPrints.Count, REGISTER_FINGER_COUNT))
                End If
            End If

            If Me.Mode = Modes.Identify Then

                ' With no templates loaded there is nothing to compare against.
                If enrolled.Count = 0 Then
                    SetError("No Employees Registered!")
                    Return
                End If

                SetStatus("Identifying...")
                ' 2147483647 / 100000 = 21474.83647, which CInt rounds to 21475, the target_far
                ' threshold passed to Identify.
                Dim target_far As Int32 = CInt(DPFJ_PROBABILITY_ONE / 100000)

                ' Compares the new feature set (view 0) against every loaded template, asking for
                ' at most 2 candidates.
                Dim result As DPUruNet.IdentifyResult = DPUruNet.Comparison.Identify(resultConversion.Data, 0, enrolled, target_far, 2)

                If result.ResultCode <> DPUruNet.Constants.ResultCode.DP_SUCCESS Then

                    ' Check to see if the fingerprint was identified.
                    If result.Indexes Is Nothing Then
                        If result.ResultCode = CType(&H5BA0014, Constants.ResultCode) Then
                            SetError("Warning: Fake finger was detected.")
                        ElseIf (result.ResultCode = CType(&H5BA000C, Constants.ResultCode)) Then
                            SetError("Warning: No finger was detected.")
                        Else
                            SetError("Error:  " & result.ResultCode.ToString())
                        End If
                    Else
                        SetError("Error:  " & result.ResultCode.ToString())
                    End If

                Else
                    ' Success with an empty Indexes list means no template matched within the
                    ' threshold.
                    If result.Indexes.Count = 0 Then
                        SetError("Fingerprint Not Recognized!")
                    Else
                        For Each id In result.Indexes
                            ' The first value of each pair is a position in enrolled, which
                            ' employeeindex turns into an employee number; for example, a pair
                            ' starting with 3 reports employeeindex(3). Only the first candidate
                            ' is used.
                            Dim template_index As Integer = id(0)
                            Dim adaptation_score As Integer = id(1)
                            Dim empno As Integer = employeeindex(template_index)
                            SetStatus(String.Format("Employee #{0} Identified", empno))
                            RaiseEmployeeIdentified(empno)
                            Exit For
                        Next
                    End If
                End If

            End If

        Catch ex As Exception
            SetError(String.Format("Capture Error:{0}", ex.Message()))
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the loaded templates with those of the XML template type and skips the others, so
    ''' positions in enrolled and employeeindex stay aligned. Each kept template needs an employee
    ''' number, because .Value is read. An empty input leaves identification reporting that no
    ''' employees are registered.
    ''' </summary>
    Public Overrides Sub LoadTemplates(templates As IList(Of melredor.Employee.Emp_Fingerprint_Template))

        enrolled.Clear()

        employeeindex.Clear()

        For Each et As melredor.Employee.Emp_Fingerprint_Template In templates
            If et.template_type = melredor.Employee.Emp_Fingerprint_Template.template_type_digitalpersona_xml Then
                Dim template_fmd As Fmd = Fmd.DeserializeXml(et.template_data)
                enrolled.Add(template_fmd)
                employeeindex.Add(et.employeeno.Value)
            End If
        Next

    End Sub

End Class
End Namespace
