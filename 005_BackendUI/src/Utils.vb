' Shared helpers for the WinForms front end: message boxes with fixed captions, a Yes/No/Cancel
' confirmation, reflection copying of same-named properties, an HTTP text fetch with retries,
' launching the help file and its updater, revealing files in Explorer, byte formatting and
' reading the install location from the registry. The help and updater paths are resolved one
' directory above the application folder. OpenHelp falls back to ConfirmSerious and then
' UpdateHelp when the help file is missing. The only shared state is helpParent, which OpenHelp
' creates on demand and reuses.
Imports ServiceStack.ServiceClient.Web
Imports System.IO
Imports System.Net

Module Utils
    ''' <summary>
    ''' Created on the first topic lookup in OpenHelp and kept afterwards, so every later topic
    ''' request uses the same owner form.
    ''' </summary>
    Private helpParent As Form

    Public Sub msgboxerror(ByVal ex As Exception)
        Dim e As String = ex.Message
        e &= vbNewLine
        e &= ex.StackTrace.ToString

        ' Compares the exact runtime type, so only a plain WebServiceException drops the stack
        ' trace; other exceptions keep message plus trace.
        If ex.GetType Is GetType(WebServiceException) Then
            e = ex.Message
        End If
        MsgBox(e, MsgBoxStyle.Critical, "Si")
    End Sub

    Public Sub msgboxerror(ByVal s As String)
        MsgBox(s, MsgBoxStyle.Critical, "Si")
    End Sub
    Public Sub msgboxExclaim(ByVal s As String)
        MsgBox(s, MsgBoxStyle.Exclamation, "Si")
    End Sub
    Public Sub msgboxInfo(ByVal s As String)
        MsgBox(s, MsgBoxStyle.Information, "Si")
    End Sub

    ''' <summary>
    ''' Only Yes returns True; No, Cancel and closing the dialog all return False.
    ''' </summary>
    Public Function ConfirmSerious(msg As String) As Boolean
        Dim choice = MessageBox.Show(msg, "Smart-IT", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
        If choice = System.Windows.Forms.DialogResult.Yes Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Properties are matched by name only, so a same-named destination property with an
    ''' incompatible type or no setter makes SetValue throw partway through the copy.
    ''' </summary>
    Public Sub PropertyTransfer(source As Object, destination As Object)
        Dim sourceProperties = New Dictionary(Of String, System.Reflection.PropertyInfo)()

        Dim destinationProperties = New Dictionary(Of String, System.Reflection.PropertyInfo)()

        For Each sp In source.[GetType]().GetProperties()
            sourceProperties(sp.Name) = sp
        Next

        For Each dp In destination.[GetType]().GetProperties()
            destinationProperties(dp.Name) = dp
        Next

        For Each k In sourceProperties.Keys
            If Not destinationProperties.ContainsKey(k) Then
                Continue For
            End If
            destinationProperties(k).SetValue(destination, sourceProperties(k).GetValue(source, Nothing), Nothing)
        Next
    End Sub

    ''' <summary>
    ''' Recursion on failure gives retriesleft + 1 attempts in total; with retriesleft = 2, up to
    ''' three requests are made before the last exception is rethrown.
    ''' </summary>
    Public Function GetWebPageAsString(uri As String, Optional timeout_seconds? As Integer = Nothing, Optional ByVal etag As String = Nothing, Optional ByVal retriesleft As Integer = 0) As String
        Dim request As System.Net.HttpWebRequest = WebRequest.Create(uri)
        If timeout_seconds.HasValue Then
            ' Seconds are converted to milliseconds for both connect and read timeouts, so 30
            ' becomes 30000.
            request.Timeout = timeout_seconds * 1000
            request.ReadWriteTimeout = timeout_seconds * 1000
        End If
        If Not (etag Is Nothing) Then
            request.Headers("If-None-Match") = etag
        End If

        ' The request skips local caching and the default proxy.
        Dim noCachePolicy As _
            New System.Net.Cache.HttpRequestCachePolicy(System.Net.Cache.HttpRequestCacheLevel.NoCacheNoStore)
        request.CachePolicy = noCachePolicy
        request.Proxy = Nothing
        Try
            Using webResponse As HttpWebResponse = request.GetResponse()
                Using responseReader As New StreamReader(webResponse.GetResponseStream())
                    GetWebPageAsString = responseReader.ReadToEnd()
                End Using
            End Using
        Catch ex As Exception
            If retriesleft > 0 Then
                GetWebPageAsString = Utils.GetWebPageAsString(uri, timeout_seconds, etag, retriesleft - 1)
            Else
                Throw
            End If

        End Try
    End Function

    Public Sub UpdateHelp()
        ' GetFullPath collapses the ".." so the warning shows a plain absolute path.
        Dim p = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "..\Help_AutoUpdater.exe")
        p = System.IO.Path.GetFullPath(p)
        If Not My.Computer.FileSystem.FileExists(p) Then
            msgboxExclaim(String.Format("Update not found at expected location: {0}", p))
            Return
        End If
        ' Errors from starting the updater are swallowed, so the user gets no message if launch
        ' fails.
        Try
            Dim pp As New Process()
            pp.StartInfo.FileName = p
            pp.Start()
        Catch ex As Exception

        End Try
    End Sub
    Public Sub OpenHelp(Optional topicID As String = Nothing, Optional bookmark As String = Nothing)
        Dim p = System.IO.Path.Combine(My.Application.Info.DirectoryPath, "..\smart-itplushelp.chm")
        p = System.IO.Path.GetFullPath(p)

        If Not My.Computer.FileSystem.FileExists(p) Then
            If ConfirmSerious("The help file does not exist. Download Now?") Then
                UpdateHelp()
            End If
            Return
        End If

        Try
            If topicID Is Nothing Then
                Help.ShowHelp(Nothing, p)
                Return
            End If
            ' Hyphens become underscores, so topic "order-edit" with bookmark "notes" opens
            ' "/order_edit.htm#notes".
            topicID = topicID.Replace("-", "_")
            Dim s As String
            If bookmark Is Nothing Then
                s = String.Format("/{0}.htm", topicID)
            Else
                s = String.Format("/{0}.htm#{1}", topicID, bookmark)
            End If
            If helpParent Is Nothing Then
                helpParent = New Form
            End If
            Help.ShowHelp(helpParent, p, HelpNavigator.Topic, s)
        Catch ex As Exception

        End Try
    End Sub


    Public Sub ShowInFolder(ByVal fn As String)
        Try
            ' The filename is quoted so paths with spaces survive; if starting Explorer throws,
            ' the parent folder is opened instead, and a second failure is ignored.
            Process.Start("explorer.exe", "/select,""" & fn & """")
        Catch ex As Exception
            Try
                Process.Start(My.Computer.FileSystem.GetParentPath(fn))
            Catch ex2 As Exception
            End Try
        End Try
    End Sub


    ''' <summary>
    ''' Divides in Decimal by 1024 per step, so 1536 gives "1.50 Kb" and 3145728 gives "3.00 Mb";
    ''' anything at or beyond 1024 Mb still reports in Mb.
    ''' </summary>
    Public Function HumanizeBytes(ByVal bytes As Long) As String
        Dim v As Decimal = bytes
        If v < 1024 Then
            Return String.Format("{0:n2} b", v)
        End If
        v /= 1024
        If v < 1024 Then
            Return String.Format("{0:n2} Kb", v)
        End If
        v /= 1024
        Return String.Format("{0:n2} Mb", v)
    End Function

    Public Function GetInstallDirectory() As String
        Try
            ' Returns Nothing when the key is missing or reading it throws.
            Using registryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Smart-It+ 2.0")
                If registryKey IsNot Nothing Then
                    Return CStr(registryKey.GetValue("InstallLocation"))
                End If
            End Using
        Catch e As Exception
            Return Nothing
        End Try
        Return Nothing

    End Function

End Module
