''' <summary>
''' A data source that answers a single-value query; MelreDorContext implements it, and
''' TelemetryWebLogger.LogUsage reads its counts through it.
''' </summary>
Public Interface ISmartConfigDataProvider
    Function getSQLvalue(sql As String) As Object
End Interface

''' <summary>
''' An object that gives the text shown for it in lists and combo boxes.
''' </summary>
Public Interface IDisplayText
    ReadOnly Property DisplayText As String
End Interface

''' <summary>
''' Result of a validation: whether it passed, and why not.
''' </summary>
Public Class validationFeedback
    Public Property valid As Boolean
    Public Property reason As String

    Public Sub New(valid As Boolean, reason As String)
        Me.valid = valid
        Me.reason = reason
    End Sub
End Class
