' Holds a queue entry posted by BackendClient.AddToQueue. IDent joins name, key, value and
' database ID with hyphens, so database must be set before IDent is read.
Namespace RequestResponseObjects
Public Class Queue
    Public Property queue_name As String
    Public Property qkey As String
    Public Property qvalue As String
    Public Property database As ServerDatabase
    ReadOnly Property IDent As String
        Get
            Return String.Format("{0}-{1}-{2}-{3}", queue_name, qkey, qvalue, database.ID)
        End Get
    End Property
End Class
End Namespace
