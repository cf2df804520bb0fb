' Drives a fingerprint reader through the zkfp2 SDK to enrol fingers and to identify employees.
' Init starts a background task that waits for a device. That task opens the first device and a
' matching database, sizes the image buffer and starts a capture thread, then only sleeps while
' the device stays open. The capture thread polls the reader and acts on the current Mode, which
' BeginRegistration and BeginIdentify switch. LoadTemplates fills the SDK database and the
' id-to-employee map that identification reads. Cleanup stops the task and the thread before it
' releases the handles and shuts down the SDK.
Imports AppCore
Imports DPUruNet
Imports libzkfpcsharp
Imports System.Threading
Imports System.Threading.Tasks

Namespace FingerprintReaders
Public Class ZKTecoFingerprintReader
    Inherits FingerprintReaderBase


    Public Property DeviceCount As Integer

    ''' <summary>
    ''' Reports the reader as installed when the SDK's Init succeeds or says it was already
    ''' initialised; any exception from the native library gives False.
    ''' </summary>
    Public Overrides Function Installed() As Boolean
        Try
            Dim ret As Integer = zkfperrdef.ZKFP_ERR_OK
            ret = zkfp2.Init()
            If ret = zkfperrdef.ZKFP_ERR_OK OrElse ret = zkfperrdef.ZKFP_ERR_ALREADY_INIT Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overrides Sub Init()
        syncContext = SynchronizationContext.Current '-- We need to use the sync context at some point, so we can propgate exceptions back to the main thread
        Dim ret As Integer = zkfperrdef.ZKFP_ERR_OK
        ret = zkfp2.Init()
        If ret = zkfperrdef.ZKFP_ERR_OK OrElse ret = zkfperrdef.ZKFP_ERR_ALREADY_INIT Then
            GiveFeedback("Detecting Readers...")
            ' Discovery runs on a task so the caller is not blocked, since it loops and sleeps
            ' until IsActive is cleared.
            FindReaders = New Task(AddressOf _FindReaders)
            FindReaders.Start()
        Else
            GiveFeedback("Could not init")
            State = States.Failed
        End If
    End Sub

    ''' <summary>
    ''' A zero handle means no device is open, and the discovery loop uses it to decide whether to
    ''' look for readers again.
    ''' </summary>
    Dim mDevHandle As IntPtr = IntPtr.Zero
    Dim mDBHandle As IntPtr = IntPtr.Zero
    Dim mfpWidth As Integer = 0
    Dim mfpHeight As Integer = 0

    Dim FPBuffer() As Byte

    Dim captureThread As Threading.Thread = Nothing


    Private Sub _FindReaders()
        Dim captureRunning As Boolean = True

        ' Each pass either tries to open a reader or, once one is open, sleeps a second. A failed
        ' open or DBInit leaves the handle zero, so the next pass tries again. Exceptions are
        ' swallowed and retried after a second.
        While IsActive
            Try
                If mDevHandle = IntPtr.Zero Then
                    Dim cnt As Integer = zkfp2.GetDeviceCount()
                    If cnt > 0 Then
                        DeviceCount = cnt

                        Dim nDeviceIndex As Integer = 0    '-- We'll just hard-code to the first one..
                        mDevHandle = zkfp2.OpenDevice(nDeviceIndex)
                        If mDevHandle = IntPtr.Zero Then
                            GiveErrorFeedback("Open Device Fail")
                            State = States.Failed
                            mDevHandle = IntPtr.Zero
                            Continue While
                        End If
                        mDBHandle = zkfp2.DBInit()
                        If mDBHandle = IntPtr.Zero Then
                            zkfp2.CloseDevice(mDevHandle)
                            mDevHandle = IntPtr.Zero
                            GiveErrorFeedback("DB Init Fail")
                            State = States.Failed
                            Continue While
                        End If

                        ' Rebuilds the four 2048-byte enrolment slots that DoCapture copies
                        ' captures into.
                        iFid = 1
                        For I = 0 To REGISTER_FINGER_COUNT - 1
                            RegTmps(I) = New Byte(2048 - 1) {}
                        Next
                        Dim param() As Byte = New Byte(3) {}

                        ' Parameters 1 and 2 are read into the 4-byte buffer and converted into
                        ' the image width and height.
                        Dim size As Integer = 4
                        zkfp2.GetParameters(mDevHandle, 1, param, size)
                        zkfp2.ByteArray2Int(param, mfpWidth)
                        size = 4
                        zkfp2.GetParameters(mDevHandle, 2, param, size)
                        zkfp2.ByteArray2Int(param, mfpHeight)

                        ' Sized width times height, so a 300 by 400 image gives 120000 bytes,
                        ' indices 0 to 119999.
                        ReDim FPBuffer(mfpWidth * mfpHeight - 1)

                        ' The capture thread is started only after both handles and the buffer
                        ' exist, since DoCapture uses them without checking.
                        captureThread = New Thread(New ThreadStart(AddressOf DoCapture))
                        captureThread.IsBackground = True
                        captureThread.Start()
                        GiveFeedback("Ready - Place finger on reader")
                        State = States.Ready
                    Else
                        GiveFeedback("No Fingerprint Readers Detected")
                        State = States.Failed
                    End If
                Else
                    System.Threading.Thread.Sleep(1000)
                End If

            Catch ex As Exception
                System.Threading.Thread.Sleep(1000)
            End Try

        End While

    End Sub


    Public Overrides Sub Cleanup()

        ' Stops discovery first so it cannot open a device while handles are released, then stops
        ' capture before closing the device and database it reads from.
        IsActive = False
        If FindReaders IsNot Nothing AndAlso FindReaders.Status = TaskStatus.Running Then
            FindReaders.Wait()
        End If

        ' The capture loop checks this flag only between acquisitions, so Join waits for the
        ' current AcquireFingerprint call to return.
        captureRunning = False
        If captureThread IsNot Nothing AndAlso captureThread.IsAlive Then
            captureThread.Join()
        End If
        If (IntPtr.Zero <> mDevHandle) Then
            zkfp2.CloseDevice(mDevHandle)
            mDevHandle = IntPtr.Zero
        End If
        If (IntPtr.Zero <> mDBHandle) Then
            zkfp2.DBFree(mDBHandle)
            mDBHandle = IntPtr.Zero
        End If
        ' Pairs with the zkfp2.Init call made by Init and Installed.
        zkfp2.Terminate()

    End Sub

  
    Private captureRunning As Boolean = True
    Dim RegisterCount As Integer = 0
    ''' <summary>
    ''' Number of captures an enrolment collects before merging.
    ''' </summary>
    Const REGISTER_FINGER_COUNT As Integer = 4

    Dim RegTmps(REGISTER_FINGER_COUNT - 1)() As Byte
    Dim RegTmp() As Byte = New Byte(2048 - 1) {}
    ''' <summary>
    ''' Database id counter. LoadTemplates increments it before each add and never resets it, so ids
    ''' keep growing across reloads.
    ''' </summary>
    Dim iFid As Integer = 1
    Private Sub DoCapture()
        Dim cbCapTmp As Integer = 2048
        Dim vTmp(2048 - 1) As Byte
        While captureRunning

            ' Reset on every pass before it is handed to AcquireFingerprint, because its value
            ' after the call is used below as the length of the template to copy.
            cbCapTmp = 2048
            Dim ret As Integer = zkfp2.AcquireFingerprint(mDevHandle, FPBuffer, vTmp, cbCapTmp)
            If ret = zkfp.ZKFP_ERR_OK Then

                If Mode = Modes.Enroll Then

                   ret = zkfp.ZKFP_ERR_OK

                        ' Every capture after the first must score above zero against the previous
                        ' slot. Otherwise the slot does not advance and the user is asked again.
                        If RegisterCount > 0 AndAlso zkfp2.DBMatch(mDBHandle, vTmp, RegTmps(RegisterCount - 1)) <= 0 Then
                            GiveFeedback(String.Format("Lift and place the SAME finger on the reader {0} of {1}", RegisterCount, REGISTER_FINGER_COUNT))
                            System.Threading.Thread.Sleep(50)
                            Continue While
                        End If
                        Array.Copy(vTmp, RegTmps(RegisterCount), cbCapTmp)
                        RegisterCount += 1
                        ' Example: captures fill slots 0 to 3 and show feedback 1 of 4 through 3
                        ' of 4. The fourth capture resets the counter to 0 and merges the slots
                        ' passed to DBMerge into RegTmp, reusing cbCapTmp for the merged length.
                        If RegisterCount >= REGISTER_FINGER_COUNT Then
                            RegisterCount = 0
                            ret = zkfp2.DBMerge(mDBHandle, RegTmps(0), RegTmps(1), RegTmps(2), RegTmp, cbCapTmp)
                            If ret = zkfp.ZKFP_ERR_OK Then
                                iFid += 1

                                GiveFeedback("Fingerprint successfully registered")
                                ' The merged template is only reported to listeners here. It joins
                                ' the matching database when it is passed back through
                                ' LoadTemplates.
                                Dim tpl = New melredor.Employee.Emp_Fingerprint_Template()
                                tpl.fingerposition = EnrollFingerIndex
                                tpl.template_type = melredor.Employee.Emp_Fingerprint_Template.template_type_zkteco_v1
                                tpl.template_data = Utils.ByteArrayToBase64(RegTmp)

                                RaiseFingerEnrolled(tpl)

                            Else

                                GiveFeedback("enroll fail, error code=" & ret)

                            End If
                        Else
                            GiveFeedback(String.Format("Lift and place the same finger on the reader {0} of {1}", RegisterCount, REGISTER_FINGER_COUNT))
                        End If
                    
                End If

                If Mode = Modes.Identify Then

                    ' Identification needs at least one loaded template mapped to an employee;
                    ' otherwise it reports the problem and keeps polling.
                    If employeemap.Count = 0 Then
                        GiveErrorFeedback("No Employees Registered!")
                        System.Threading.Thread.Sleep(50)
                        Continue While
                    End If

                    GiveFeedback("Identifying...")
                    ret = zkfp.ZKFP_ERR_OK
                    Dim fid As Integer = 0
                    Dim score As Integer = 0
                    ' DBIdentify gives back the database id assigned in LoadTemplates, and
                    ' employeemap turns it into an employee number.
                    ret = zkfp2.DBIdentify(mDBHandle, vTmp, fid, score)
                    If zkfp.ZKFP_ERR_OK = ret Then
                        If employeemap.ContainsKey(fid) Then
                            Dim employee_no = employeemap(fid)
                            GiveFeedback(String.Format("Employee #{0} Identified", employee_no))
                            RaiseEmployeeIdentified(employee_no)
                        Else
                            GiveErrorFeedback("Fingerprint Employee Not Found!")
                        End If
                    Else

                        GiveErrorFeedback("Fingerprint Not Recognized!")
                    End If

                End If

                If Mode = Modes.Verify Then


                End If


            End If

            System.Threading.Thread.Sleep(50)

        End While


    End Sub


    ''' <summary>
    ''' Resetting RegisterCount discards any enrolment captures collected so far.
    ''' </summary>
    Public Overrides Sub BeginRegistration(finger_index As Integer)
        Mode = Modes.Enroll
        EnrollFingerIndex = finger_index
        RegisterCount = 0
        GiveFeedback("Place Finger On Reader For Registration")
    End Sub

    Public Overrides Sub BeginIdentify()
        Mode = Modes.Identify
        GiveFeedback("Place Finger On Reader")
    End Sub


    ''' <summary>
    ''' Maps the database ids assigned in LoadTemplates to employee numbers.
    ''' </summary>
    Dim employeemap As New Dictionary(Of Integer, Long)
    Public Overrides Sub LoadTemplates(templates As System.Collections.Generic.IList(Of melredor.Employee.Emp_Fingerprint_Template))

        ' Clearing the map and the database together keeps the ids in each consistent with the
        ' other.
        employeemap.Clear()
        zkfp2.DBClear(mDBHandle)

        ' Only templates of the matching type are added, each under the next id. For example, with
        ' iFid at 1 the first two get ids 2 and 3. A failed DBAdd still uses up an id but adds no
        ' map entry.
        For Each tpl In templates
            If tpl.template_type = melredor.Employee.Emp_Fingerprint_Template.template_type_zkteco_v1 Then
                Dim t As Byte() = Utils.Base64ToByteArray(tpl.template_data)
                iFid += 1

                Dim ret = zkfp2.DBAdd(mDBHandle, iFid, t)
                If ret = zkfp.ZKFP_ERR_OK Then
                    employeemap(iFid) = tpl.employeeno
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Cleared by Cleanup to end the discovery loop.
    ''' </summary>
    Private IsActive As Boolean = True
    Private FindReaders As Task


End Class
End Namespace
