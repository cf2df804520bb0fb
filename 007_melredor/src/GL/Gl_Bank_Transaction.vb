' Extends the bank transaction record with reconciliation against its detail lines, automatic
' posting of those lines, and attached document images. AutoPost first calls EnsureDetail. If the
' transaction has no lines, EnsureDetail either copies the lines of the best-matching earlier
' transaction or adds one balancing line through AddMatch. Each unprocessed line is then linked to
' an existing GL entry or processed in its own save. UpdateReconciled recomputes Reconciled from
' the processed lines, after posting and after ReverseAndDeleteDetail undoes every line.
' propGl_Bank_Transaction is the list of transactions held under a Gl_Bank, keyed by bankno.
Imports System.ComponentModel
Imports System.IO, System.Reflection
Imports AppCore, AppCore.Utils
Imports AppFrame.cli.framework
Imports melredor.Common
Imports i4
Imports System.Data.SqlClient
Imports melredor.Utils

Namespace GL
Public Class Gl_Bank_Transaction
    Inherits DD.GL.Gl_Bank_Transaction
    Implements IDetailObject(Of Gl_Bank), IHasDocImage, IHasDocImageHelperSupport

    Public Sub New()
        Reconciled = False
    End Sub

    ''' <summary>
    ''' Image rows tied to this transaction through the banktransno column; getDocImages loads them
    ''' on demand.
    ''' </summary>
    Public WithEvents Images As New MelreDorDetailBindingList(Of Gl_Bank_Transaction, Gl_Image)("banktransno", Me)

    Public WithEvents Details As New propGl_Bank_Detail(Me)
    ''' <summary>
    ''' Called when the owning bank list attaches this row; EnsureDetail and AddMatch rely on Bank
    ''' being set here.
    ''' </summary>
    Public Sub setParent(ob As Gl_Bank) Implements IDetailObject(Of Gl_Bank).setParent
        setBank(ob)
    End Sub

    Public Property Reconciled As Boolean

    Public Property RunningTotalBank As Decimal
    Public Property RunningTotalGL As Decimal
    Public Property RunningRealGL As Decimal
    Public Property RunningRealGLDiff As Decimal

    Private _selected As Boolean

    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            _selected = value
            ' Raises change notification so that bound views see the new selection state.
            PropertyHasChanged("Selected")
        End Set
    End Property
    ''' <summary>
    ''' Details are reloaded first so the flag reflects stored lines, and only Processed lines
    ''' count: with an amount of 100, processed lines of 60 and 40 give Reconciled True, but 60
    ''' processed and 40 pending give False.
    ''' </summary>
    Public Sub UpdateReconciled()
        Details.Load()
        Dim sum As Decimal = 0
        For Each det As Gl_Bank_Detail In Me.Details
            If det.Processed Then
                sum += det.amount
            End If
        Next
        If sum = Me.amount Then
            Reconciled = True
        Else
            Reconciled = False
        End If
        Me.PropertyHasChanged("Reconciled")
    End Sub

    ''' <summary>
    ''' Sums every line, processed or not; AddMatch uses it to size the balancing line.
    ''' </summary>
    Public Function DetailAmountSum() As Decimal
        Dim sum As Decimal = 0
        For Each det As Gl_Bank_Detail In Me.Details
            sum += det.amount
        Next
        Return sum
    End Function

    ''' <summary>
    ''' Acts only when no lines exist after loading. Lines are copied only if auto-match is enabled
    ''' (default on), a match exists with more than one line, and its amount equals this one. For
    ''' example, 250 matched to an earlier 250 split 200/50 yields new lines of 200 and 50 with the
    ''' same coding. Otherwise a single line comes from AddMatch.
    ''' </summary>
    Public Sub EnsureDetail(ddx As MelreDorContext)
        Dim bnk As Gl_Bank = Me.Bank
        With Me
            Me.Details.Load(ddx)
            If .Details.Count = 0 Then
                Dim match As Gl_Bank_Transaction = bnk.FindBestTransactionMatch(ddx, Me)
                If ddx.Config.getConfigBool("gl.bankmanager.automatch", True) AndAlso Not match Is Nothing AndAlso match.Details.Count > 1 AndAlso match.amount = .amount Then
                    For Each dsrc As Gl_Bank_Detail In match.Details
                        Dim ndet As New Gl_Bank_Detail
                        ' Init runs before the copied fields so that the source's values replace
                        ' whatever defaults Init sets.
                        ndet.Init(ddx, Me)
                        ndet._ddx = ddx
                        ndet.amount = dsrc.amount
                        ndet.setBanktrans(Me)
                        ndet.glaccountno = dsrc.glaccountno
                        ndet.description = dsrc.description
                        ndet.supplierno = dsrc.supplierno
                        ndet.customerno = dsrc.customerno
                        ndet.branchno = dsrc.branchno
                        ndet.projectno = dsrc.projectno
                        ndet.vattypeno = dsrc.vattypeno
                        Me.Details.Add(ndet)
                    Next
                Else
                    AddMatch(ddx)
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' The new line takes the still unallocated amount: for an amount of 300 with existing lines
    ''' totalling 120, it gets 180. It defaults to the context's branch, the not-applicable VAT type
    ''' and the transaction's description.
    ''' </summary>
    Public Function AddMatch(ddx As MelreDorContext) As Gl_Bank_Detail
        'add a detail line to fit into bank/gl.
        Dim det As New Gl_Bank_Detail
        det.Init(ddx, Me)

        det._ddx = ddx
        det.amount = Me.amount() - Me.DetailAmountSum()
        det.setBanktrans(Me)

        det.branchno = ddx.DefaultBranchNo
        det.vattypeno = ddx.DefaultTaxSystem.NotApplicable().vatno
        det.description = Me.description


        'look for match
        If ddx.Config.getConfigBool("gl.bankmanager.automatch", True) And det.amount <> 0 Then 'only run automatch for a non-zero amount
            ' The code first tries to tie the line to an existing GL detail. Only when none is
            ' found does it copy account, party, branch, project and VAT from the best earlier
            ' bank detail. That description is taken only when the match came from a rule.
            det.LoadGlDetails(ddx)
            det.AutoFillExistingGLDetailno()
            If det.existing_gldetailno Is Nothing Then
                Dim match As Gl_Bank_Detail = Me.Bank.FindBestMatch(ddx, Me, False)
                If Not match Is Nothing Then
                    det.glaccountno = match.glaccountno
                    If match.__FromRuleMatch Then det.description = match.description
                    det.supplierno = match.supplierno
                    det.customerno = match.customerno
                    det.branchno = match.branchno
                    det.projectno = match.projectno
                    det.vattypeno = match.vattypeno
                End If
            End If
        End If
        Me.Details.Add(det)
        Return det
    End Function

    ''' <summary>
    ''' Each line is reversed inside its own save block. An InvalidBizException from one line is
    ''' ignored and its save is still ended, so the remaining lines are attempted. Any other failure
    ''' rolls back and rethrows. Afterwards the lines are reloaded and reconciliation is recomputed.
    ''' </summary>
    Public Sub ReverseAndDeleteDetail(ddx As MelreDorContext)
        Try
            Me.Details.Load(ddx)
            For Each bd As Gl_Bank_Detail In Me.Details
                ddx.BeginSave(True, False, Nothing, Nothing)
                Try
                    bd.ReverseAndDelete(ddx)
                Catch ex As InvalidBizException
                End Try
                ddx.EndSave(True)
            Next
            Me.Details.Load(ddx, True)
            Me.UpdateReconciled()
        Catch ex As Exception
            ddx.RollbackTransaction()
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Reconciled transactions are left alone. Processed lines are skipped, lines with an existing
    ''' GL detail are associated, and valid lines are processed in their own save. A failure there
    ''' is rolled back and swallowed, so one bad line does not stop the rest. Invalid lines stay
    ''' unposted.
    ''' </summary>
    Public Sub AutoPost(ddx As MelreDorContext)
        If Me.Reconciled Then Exit Sub
        'ensure detail
        Me.EnsureDetail(ddx)
        'for each line
        Dim i As Integer = 0
        For Each brec As Gl_Bank_Detail In Me.Details
            i += 1
            If brec.Processed Then
            ElseIf Not brec.existing_gldetailno Is Nothing Then
                brec.Associate(ddx)
            ElseIf brec.isValid() Then
                Try
                    ddx.BeginSave(False, False, Nothing, Nothing)
                    brec.Process(ddx)
                    ddx.EndSave(False)
                Catch ex As Exception
                    ddx.RollbackTransaction()
                End Try
            End If
        Next
        Me.UpdateReconciled()
    End Sub


#Region "Docimages support"
#Region "Simple Support"
    ''' <summary>
    ''' Passes no tag, so images are counted regardless of tag.
    ''' </summary>
    Public Function ImageCount() As Integer
        Return ImageCountTag()
    End Function

    Public Function ImageCountTag(Optional tag As String = Nothing) As Integer
        Return DDimageSupport.ImageCountTag(Me, tag)
    End Function
#End Region

#Region "Advanced/Multiple Images Support"

    Public Function getDocImages() As MelreDorBindingList(Of C_Document_Image) Implements IHasDocImage.getDocImages
        Me.Images.Load()
        Return DDimageSupport.getDocImagesHelper(Of Gl_Image)(Me.Images)
    End Function

    Public Sub saveDocImages(dimgs As BindingList(Of C_Document_Image)) Implements IHasDocImage.saveDocImages
        ' The helper uses the context stored on this record, so _ddx must already be set.
        DDimageSupport.saveDocImagesHelper(Of Gl_Image, Gl_Bank_Transaction)(_ddx, dimgs, Me.Images, Me)
    End Sub

    ''' <summary>
    ''' Creates an image row linked both to the given document image and to this transaction, for
    ''' use by the image helper.
    ''' </summary>
    Public Function NewImage(img As C_Document_Image) As Object Implements IHasDocImageHelperSupport.NewImage
        Dim imag As New Gl_Image
        imag.setDocimg(img)
        imag.setBanktrans(Me)
        Return imag
    End Function
#End Region

#End Region


End Class

Public Class propGl_Bank_Transaction
    Inherits MelreDorDetailBindingList(Of Gl_Bank, Gl_Bank_Transaction)

    Public Sub New(stm As Gl_Bank)
        MyBase.New("bankno", stm)
    End Sub

    ''' <summary>
    ''' Fills the list directly from data already fetched, rather than loading it by bankno.
    ''' </summary>
    Public Sub SetData(dta As IList(Of Gl_Bank_Transaction))
        __LoadInto(dta)
    End Sub

End Class

End Namespace
