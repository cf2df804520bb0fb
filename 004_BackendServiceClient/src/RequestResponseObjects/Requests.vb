Public Class Hello
    Public Property Name As String
End Class
Public Class HelloResponse
    Public Property Result As String
End Class

Public Class ScheduledTaskInfo
    Public Property Name As String
    Public Property Enabled As Boolean
    Public Property NextRun As DateTime
    Public Property LastRun As DateTime
End Class

''' <summary>
''' GET /update (fn Nothing: the update info) and /update/{fn}.
''' </summary>
Public Class ProgramUpdateRequest
    Public Property fn As String
End Class
''' <summary>
''' Update download links and version; also the JSON the update server answers.
''' </summary>
Public Class ProgramUpdateInfo
    Public Property backend As New List(Of String)
    Public Property frontend As New List(Of String)
    Public Property version As String
    Public Property update_available As Boolean
    Public Property latest As Boolean
    Public Property build_date As DateTime
    Public Property build_date_isostring As String
End Class

Public Class api_DatabaseScheduleInfo_Request
    Public Property DatabaseID As String
End Class

Public Class api_DatabaseActiveQueries_Request
    Public Property DatabaseID As String
End Class
''' <summary>
''' One running statement with its attachment and record statistics (Firebird MON$ tables).
''' </summary>
Public Class api_DatabaseActiveQueries_Response
    Public Property STATEMENT_ID As Long
    Public Property CONNECTION_ID As Long
    Public Property TRANSACTION_ID As Long
    Public Property STATEMENT_STATE As Integer
    Public Property DATUM As DateTime
    Public Property SQLTEXT As String
    Public Property CONNECTION_STATE As Integer
    Public Property CONNECTION_DB As String
    Public Property CONNECTION_IP As String
    Public Property CONNECTION_HOSTNAME As String
    Public Property CONNECTION_START As DateTime
    Public Property SEQ_READS As Long
    Public Property IDX_READS As Long
    Public Property INSERTS As Long
    Public Property UPDATES As Long
    Public Property DELETES As Long
End Class

Public Class api_DatabaseTransaction_Request
    Public Property DatabaseID As String
    Public Property TRANSACTION_ID As Long
    Public Property CONNECTION_ID As Long
End Class
Public Class api_DatabaseTransaction_Response
End Class

Public Class query_request
    Public Property sql As String
    Public Property parameters As Object
    Public Property databaseID As String
    Public Property response_type As Type
End Class
Public Class query_response
    Public Property result As List(Of Dictionary(Of String, Object))
End Class
Public Class query_response(Of T)
    Public Property result As List(Of T)
End Class

Public Class BuyNow_Request
End Class
Public Class LicenseRetailRegisterService_Request
End Class
