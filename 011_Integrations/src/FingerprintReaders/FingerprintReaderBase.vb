' Defines the common contract and plumbing for fingerprint readers. AutoDetect creates each
' supported reader, keeps those that report Installed and calls Init on them. It then polls for up
' to three seconds for one whose State is Ready and calls Cleanup on the other installed readers.
' AutoDetectAsync does this on a background task and hands the result over on the caller's
' synchronization context. Subclasses report progress and results only through the protected
' helpers, which post events to syncContext and drop them while it is Nothing; Dispose routes to
' Cleanup.
Imports System.Threading.Tasks

Namespace FingerprintReaders
Public MustInherit Class FingerprintReaderBase
    Implements IDisposable

    Public Enum Modes
        None
        Enroll
        Identify
        Verify
    End Enum

    Public Enum States
        NotInitialized
        Failed
        Ready
    End Enum

    ''' <summary>
    ''' Set by subclasses through BeginRegistration and BeginIdentify; a subclass's capture handler
    ''' decides what each print is used for.
    ''' </summary>
    Public Mode As Modes = Integrations.FingerprintReaders.FingerprintReaderBase.Modes.None
    ''' <summary>
    ''' Set to Ready or Failed by the subclass; AutoDetect reads it to choose the active reader.
    ''' </summary>
    Public State As States = Integrations.FingerprintReaders.FingerprintReaderBase.States.NotInitialized

    ''' <summary>
    ''' Context that every event is posted to; while it is Nothing, all feedback and results are
    ''' silently dropped.
    ''' </summary>
    Protected syncContext As System.Threading.SynchronizationContext
    ''' <summary>
    ''' Stays -1 until BeginRegistration stores the finger position that goes into enrolled
    ''' templates.
    ''' </summary>
    Public EnrollFingerIndex As Integer = -1

    ''' <summary>
    ''' Runs AutoDetect off the calling thread, since it can take three seconds, then posts the
    ''' reader, or Nothing if none became Ready, to the caller's context before invoking AndThen.
    ''' The caller needs a current synchronization context, because Post is called on it.
    ''' </summary>
    Public Shared Sub AutoDetectAsync(ByVal AndThen As Action(Of FingerprintReaderBase))

        Dim synchcontext As System.Threading.SynchronizationContext = System.Threading.SynchronizationContext.Current

        Task.Factory.StartNew(Sub()

                                  Dim reader As FingerprintReaderBase = FingerprintReaderBase.AutoDetect()
                                  If reader IsNot Nothing Then
                                      ' Init ran on the pool thread, where
                                      ' SynchronizationContext.Current is normally Nothing, so
                                      ' this assignment is what lets later events reach the
                                      ' caller's thread.
                                      reader.syncContext = synchcontext
                                  End If

                                  synchcontext.Post(
                                      Sub()
                                          'Once we're in the UI thread we hand the result over
                                          AndThen.Invoke(reader)
                                      End Sub, Nothing)

                              End Sub)


    End Sub

    Public Shared Function AutoDetect() As FingerprintReaderBase

        Dim supported_readers As New List(Of FingerprintReaderBase)
        ' The order of this list decides which reader wins when more than one is Ready in the same
        ' pass.
        supported_readers.Add(New Integrations.FingerprintReaders.DigitalPersonaFingerprintReader())
        supported_readers.Add(New Integrations.FingerprintReaders.ZKTecoFingerprintReader())

        Dim installed_readers As New List(Of FingerprintReaderBase)

        'determine whats installed 
        For Each reader As FingerprintReaderBase In supported_readers
            If reader.Installed() Then
                installed_readers.Add(reader)
            End If
        Next

        'initialize all
        For Each reader As FingerprintReaderBase In installed_readers
            Try
                reader.Init()
            Catch ex As Exception
                'the reader allowed to go into a failure state
            End Try
        Next

        'Detection Phase 
        Dim detection_watch As New Stopwatch()
        detection_watch.Start()

        Dim active_reader As FingerprintReaderBase = Nothing
        ' Busy-polls State with no sleep for up to 3 seconds; Exit While leaves both loops as soon
        ' as one reader is Ready.
        While detection_watch.Elapsed.TotalSeconds <= 3
            For Each reader In installed_readers
                If reader.State = States.Ready Then
                    active_reader = reader
                    Exit While
                End If
            Next

        End While

        'Cleanup any extraneous readers which are not in use 
        For Each reader As FingerprintReaderBase In installed_readers
            ' Only the chosen reader keeps running; if none became Ready, every installed reader
            ' is cleaned up and Nothing is returned.
            If reader Is active_reader Then Continue For

            Try
                'allow other readers to cleanup for vendor specific reasons 
                reader.Cleanup()
            Catch ex As Exception

            End Try
        Next

        Return active_reader

    End Function



    Protected Sub New()

    End Sub

    Public MustOverride Function Installed() As Boolean

    Public MustOverride Sub Init()

    Public MustOverride Sub BeginRegistration(finger_index As Integer)

    Public MustOverride Sub BeginIdentify()

    Public MustOverride Sub Cleanup()

    Public MustOverride Sub LoadTemplates(templates As IList(Of melredor.Employee.Emp_Fingerprint_Template))

    Public Class FeedbackArg
        Inherits EventArgs

        Public Property Message As String

        Public Sub New(ByVal m As String)
            Me.Message = m
        End Sub

    End Class

    Public Event Feedback As EventHandler(Of FeedbackArg)

    Protected Sub GiveFeedback(ByVal m As String)
        ' Post queues the event rather than raising it inline, so the calling thread does not wait
        ' for handlers.
        If Me.syncContext Is Nothing Then Return
        'Marshall the data back to the UI thread
        Me.syncContext.Post(Sub(o)
                                RaiseEvent Feedback(Me, New FeedbackArg(m))
                            End Sub, Nothing)
    End Sub


    Public Event ErrorFeedback As EventHandler(Of FeedbackArg)

    Protected Sub GiveErrorFeedback(ByVal m As String)
        If Me.syncContext Is Nothing Then Return
        'Marshall the data back to the UI thread
        Me.syncContext.Post(Sub(o)
                                RaiseEvent ErrorFeedback(Me, New FeedbackArg(m))
                            End Sub, Nothing)
    End Sub

    Public Event FingerEnrolled(ByVal enrolled_template As melredor.Employee.Emp_Fingerprint_Template)

    Protected Sub RaiseFingerEnrolled(ByVal et As melredor.Employee.Emp_Fingerprint_Template)
        If Me.syncContext Is Nothing Then Return
        'Marshall the data back to the UI thread
        Me.syncContext.Post(Sub()
                                RaiseEvent FingerEnrolled(et)
                            End Sub, Nothing)
    End Sub

    Public Event EmployeeIdentified(ByVal empno As Long)

    Protected Sub RaiseEmployeeIdentified(ByVal empno As Long)
        If Me.syncContext Is Nothing Then Return
        'Marshall the data back to the UI thread
        Me.syncContext.Post(Sub()
                                RaiseEvent EmployeeIdentified(empno)
                            End Sub, Nothing)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Cleanup runs at most once, and its exceptions are swallowed so that Dispose does not
        ' propagate them.
        If Not Me.disposedValue Then
            If disposing Then
                Try
                    Me.Cleanup()
                Catch ex As Exception
                End Try
            End If

        End If
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code. Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
End Namespace
