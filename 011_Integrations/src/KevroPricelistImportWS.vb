' Sets up a pricelist import for one supplier web service. The constructor checks settings from
' the context configuration and copies them onto the object. The pipeline hook then replaces the
' default tasks with a fixed chain. The fetch task reads this object's credentials and fills
' ItemsToImport, and the items task, the optional images task and the post-processing task follow
' in that order.
Imports melredor

Public Class KevroPricelistImportWS
    Inherits PricelistImportWSBase

    Private _ddx As MelreDorContext

    Public Property Username As String
    Public Property Password As String
    Public Property EntityName As String
    Public Property EntityID As Integer
    Public Property Token As String

    ''' <summary>
    ''' Every required setting is checked before any is assigned, so a missing one throws
    ''' InvalidBizException before any property is set. A zero integer or an empty string counts as
    ''' missing.
    ''' </summary>
    Public Sub New(ddx As MelreDorContext)
        If ddx.Config.getConfigInt("integrate.kevro.supplierno") = 0 Then
            Throw New InvalidBizException("Supplier Required")
        End If
        If ddx.Config.getConfigInt("integrate.kevro.stgroupno") = 0 Then
            Throw New InvalidBizException("Group Required")
        End If

        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.kevro.username", True)) Then
            Throw New InvalidBizException("username Required")
        End If

        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.kevro.password", True)) Then
            Throw New InvalidBizException("password Required")
        End If

        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.kevro.entityname", True)) Then
            Throw New InvalidBizException("entityname Required")
        End If

        If ddx.Config.getConfigInt("integrate.kevro.entityid") = 0 Then
            Throw New InvalidBizException("entityid Required")
        End If

        If String.IsNullOrEmpty(ddx.Config.getConfigStr("integrate.kevro.token", True)) Then
            Throw New InvalidBizException("Token Required")
        End If

        Me.supplierno = ddx.Config.getConfigInt("integrate.kevro.supplierno")
        Me.stgroupno = ddx.Config.getConfigInt("integrate.kevro.stgroupno")

        Me.Username = ddx.Config.getConfigStr("integrate.kevro.username", True)
        Me.Password = ddx.Config.getConfigStr("integrate.kevro.password", True)
        Me.EntityName = ddx.Config.getConfigStr("integrate.kevro.entityname", True)
        Me.EntityID = ddx.Config.getConfigInt("integrate.kevro.entityid")
        Me.Token = ddx.Config.getConfigStr("integrate.kevro.token", True)
        Me._ddx = ddx

    End Sub

    Private Sub _AfterPipelineSetup(ddx As MelreDorContext) Handles Me.AfterPipelineSetup

        ' Clearing first removes any tasks that were already registered, so only the chain below
        ' runs. The fetch task comes first because it is what fills ItemsToImport.
        Me.Tasks.Clear()

        Dim getTask As New KevroPricelistImportWS_Get
        getTask.SharedData = Me
        Me.addTask(getTask)

        Dim itemsTask As New PricelistImportWS_ItemsTask
        itemsTask.SharedData = Me
        Me.addTask(itemsTask)

        ' The images task is added only when ImportImages is set, and it sits between item import
        ' and post-processing.
        If ImportImages Then
            Dim imagesTask As New PricelistImportWS_ImagesTask
            imagesTask.SharedData = Me
            Me.addTask(imagesTask)
        End If

        Dim postprocTask As New PricelistImportWS_PostProcessItems
        postprocTask.SharedData = Me
        Me.addTask(postprocTask)

    End Sub
    ''' <summary>
    ''' No file parsing happens here, because items are queued by the fetch task instead.
    ''' </summary>
    Private Sub DoParseFile(fn As String) Handles Me.ParseFile
    End Sub

End Class
