Imports AppCore


Namespace Stock
Public Class St_Serial_Number
    Inherits DD.Stock.St_Serial_Number

    Private Class serialcache
        Public exists As Boolean = False
        Public updated As DateTime = DateTime.Now.AddDays(-1)
    End Class
    Private Shared _cache_serialexists As New Dictionary(Of String, serialcache)

    ''' <summary>
    ''' Check if a serialnumber is known
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <param name="stockno"></param>
    ''' <param name="serial"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SerialExists(ddx As MelreDorContext, stockno As Integer, serial As String) As Boolean
        ' The key uses the untruncated serial and is case-sensitive, while the query is
        ' case-insensitive, so differently cased serials get separate entries.
        Dim cachename As String = String.Format("{0}-{1}", stockno, serial)
        Dim sc As serialcache
        SyncLock _cache_serialexists
            If _cache_serialexists.ContainsKey(cachename) Then
                sc = _cache_serialexists(cachename)
                ' A result is reused for 5 seconds. The cache is shared by all contexts.
                If (DateTime.Now - sc.updated).TotalSeconds < 5 Then
                    Return sc.exists
                End If
            Else
                ' A new entry starts with updated a day old, so it is always stale and the query runs.
                sc = New serialcache
                _cache_serialexists(cachename) = sc
            End If
        End SyncLock


        serial = Left(serial, 50)
        Dim dq As New MelreDorQuery(Of St_Serial_Number)(ddx)
        dq.addWhereStringInsensitive("serialno", serial)
        dq.AddWhere("stockno", stockno)

        ' cache result
        sc.updated = DateTime.Now
        ' Exists only when exactly one row matches; two matches give False.
        sc.exists = dq.Count = 1
        Return sc.exists
    End Function
    ''' <summary>
    ''' Check if this serialnumber is used
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property InStock() As Boolean
        Get
            Return Not IsUsed
        End Get
    End Property

    ''' <summary>
    ''' check if this serialnumber is used
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IsUsed() As Boolean
        Get
            Dim b As Boolean = False
            ' Invoicing marks the serial used, a credit note clears that, and is_lost marks it
            ' used regardless of both.
            If invoiceno IsNot Nothing Then
                b = True
            End If
            If creditnoteno IsNot Nothing Then
                b = False
            End If
            If is_lost = True Then
                b = True
            End If
            Return b
        End Get
    End Property

    ''' <summary>
    ''' Check if a serialnumber is used
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <param name="stockno"></param>
    ''' <param name="serial"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsSerialNumberUsed(ddx As MelreDorContext, stockno As Integer, serial As String) As Boolean
        serial = Left(serial, 50)
        Dim dq As New MelreDorQuery(Of St_Serial_Number)(ddx)
        dq.addWhereStringInsensitive("serialno", serial)
        dq.AddWhere("stockno", stockno)
        dq.Run()
        ' An unknown serial counts as not used; when several match, only the first is checked.
        If dq.List.Count = 0 Then Return False
        Dim serialnumber As St_Serial_Number = dq.List(0)
        Return serialnumber.IsUsed()
    End Function

    ''' <summary>
    ''' For a given serialnumber an stockno find a
    ''' St_Serial_Number object
    ''' Creates a new St_Serial_Number object if it does not exist yet
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <param name="serial"></param>
    ''' <param name="stockno"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ForSerialAndStockNo(ddx As  _
        MelreDorContext, serial As String, stockno As Integer) As St_Serial_Number
        serial = Left(serial, 50)
        Dim dq As New MelreDorQuery(Of St_Serial_Number)(ddx)
        dq.addWhereStringInsensitive("serialno", serial)
        dq.AddWhere("stockno", stockno)
        dq.Run()
        Dim serialno As St_Serial_Number
        ' When missing, the serial is created and saved immediately in its own save block, stored
        ' truncated to 50 characters.
        If dq.List.Count = 0 Then
            serialno = New St_Serial_Number
            serialno.stockno = stockno
            serialno.serialno = serial
            ddx.BeginSave(False, False, Nothing, Nothing)
            ddx.Save(serialno)
            ddx.EndSave(False)
        Else
            serialno = dq.List(0)
        End If
        Return serialno
    End Function

    ''' <summary>
    ''' For a given serialnumber an stock find a
    ''' St_Serial_Number object
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <param name="serial"></param>
    ''' <param name="stockno"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ForSerialAndStockNoNoCreate(ddx As  _
        MelreDorContext, serial As String, stockno As Integer) As St_Serial_Number
        serial = Left(serial, 50)
        Dim dq As New MelreDorQuery(Of St_Serial_Number)(ddx)
        dq.addWhereStringInsensitive("serialno", serial)
        dq.AddWhere("stockno", stockno)
        dq.Run()
        If dq.List.Count = 0 Then
            Return Nothing
        End If
        Return dq.List(0)
    End Function


    ''' <summary>
    ''' For a given serialnumber an stockno find a
    ''' St_Serial_Number object
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <param name="serial"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FindBySerialNo(ddx As MelreDorContext, serial As String) As St_Serial_Number
        serial = Left(serial, 50)
        Dim dq As New MelreDorQuery(Of St_Serial_Number)(ddx)
        ' Not filtered by stock item, so the first match across all items is returned.
        dq.addWhereStringInsensitive("serialno", serial)
        dq.Run()
        If dq.List.Count = 0 Then
            Return Nothing
        End If
        Return dq.List(0)
    End Function
    Public Shared Sub OnInvoiceProcess(ddx As MelreDorContext)
    End Sub
End Class
End Namespace
