' Supplier ledger lines with validation and document lookups, plus group entities and allocation
' mode codes. New lines start UnReconciled, and Maintenance gives the same value to stored lines
' that lack one. isValid checks the purchase date against the configured GL posting window unless
' allocation mode is on. A save without a supplier is refused. The RTS properties fetch return and
' goods-received documents on demand and yield Nothing on any failure.
Namespace Supplier
Public Class Crdetail
    Inherits melredor.DD.Supplier.Crdetail

    ''' <summary>
    ''' When true, isValid skips the posting-date checks entirely.
    ''' </summary>
    Public crallocationMode As Boolean
    Public Property RptBalance As Decimal

    Public Function isValid() As Boolean
        Dim valid As Boolean = True
        ' Clears earlier errors, so a line that passes after a failure no longer shows the old
        ' errors.
        ClearErrors()
        If crallocationMode Then Return valid

        ' Both limits are read from configuration on every call.
        Dim critNotBefore As Date = _ddx.Config.getConfigDate("gl.date.notbefore")
        Dim critNotAfter As Date = _ddx.Config.getConfigDate("gl.date.notafter")

        ' Each failed check records an error on purdate and makes the result False.
        If Me.purdate > critNotAfter Then
            SetColumnError("purdate", "Date after Not Post After setting: " & critNotAfter.ToShortDateString)
            valid = False
        End If
        If Me.purdate < critNotBefore Then
            SetColumnError("purdate", "Date before Not Post Before setting: " & critNotBefore.ToShortDateString)
            valid = False
        End If

        Return valid
    End Function
    Private Sub Crdetail_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        ' A modified line with no supplier number is refused before saving.
        If Me.creditorno Is Nothing Then
            Throw New InvalidBizException("Supplier Required")
        End If
    End Sub
    Private Sub Crdetail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
    End Sub
    Public Shared Sub Maintenance()
        Dim ddx As MelreDorContext = Main.newMelreDorContext()
        ' Gives stored lines without a reconciliation state the same UnReconciled value that the
        ' constructor gives new lines.
        Dim sql = String.Format("UPDATE crdetail SET CRREKONNO={0} WHERE CRREKONNO is null", Crrecondescriptions.UnReconciled)
        ddx.runSQL(sql)

    End Sub
    Public Sub New()
        crallocationMode = False
        _RTS_SupplierDocNo = Nothing

        ' Every new line starts UnReconciled, so Cr_Recon.Create skips it until its state is
        ' changed.
        Me.crrekonno = Crrecondescriptions.UnReconciled
    End Sub
    Public ReadOnly Property CreditMinDebit As Decimal
        Get
            Return Me.credit - Me.debit
        End Get
    End Property


    Public ReadOnly Property RTS_GRNNo As Integer?
        Get

            ' Only lines from the "RTS" module refer to a return document through docrefno; a
            ' failed load gives Nothing.
            If Me.module_ = "RTS" Then
                Try
                    Dim r As melredor.Stock.St_Return_To_Supplier = _ddx.Load(Of melredor.Stock.St_Return_To_Supplier)(Me.docrefno)
                    Return r.grvno
                Catch ex As Exception
                    Return Nothing
                End Try
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public ReadOnly Property RTS_GRN_SupplierDocno As String
        Get
            ' Follows the return to its goods-received document and reads that document's supplier
            ' number; any missing step gives Nothing.
            Dim gno As Integer? = Me.RTS_GRNNo
            If gno IsNot Nothing Then
                Try
                    Dim grn As melredor.Stock.St_Goods_Receiving = _ddx.Load(Of melredor.Stock.St_Goods_Receiving)(gno.Value)
                    Return grn.supplier_docno
                Catch ex As Exception
                    Return Nothing
                End Try
            Else
                Return Nothing
            End If
        End Get
    End Property
    Public Property RowSelected As Boolean
        Get
            Return _RowSelected
        End Get
        Set(value As Boolean)
            _RowSelected = value
            PropertyHasChanged("RowSelected")
        End Set
    End Property
    Private _RowSelected As Boolean

    Private _RTS_SupplierDocNo As String
    Public ReadOnly Property RTS_SupplierDocNo As String
        Get
            ' Checked in order: the line's own suppinvno, then the cached value, then Nothing when
            ' there is no context, and only then a load. A loaded value is cached for the life of
            ' the object.
            If (Me.module_ = "RTS") Then
                If Not String.IsNullOrEmpty(Me.suppinvno) Then Return Me.suppinvno
                If (_RTS_SupplierDocNo IsNot Nothing) Then Return _RTS_SupplierDocNo
                If (_ddx Is Nothing) Then Return Nothing
                Try
                    Dim r As melredor.Stock.St_Return_To_Supplier = _ddx.Load(Of melredor.Stock.St_Return_To_Supplier)(Me.docrefno)
                    _RTS_SupplierDocNo = r.supplier_docno
                    Return _RTS_SupplierDocNo
                Catch ex As Exception
                    Return Nothing
                End Try

            Else
                Return Nothing
            End If
        End Get
    End Property

    Public ReadOnly Property BranchName As String
        Get
            ' Gives Nothing when the line has no context, since loading the branch needs one.
            If _ddx Is Nothing Then Return Nothing
            If Me.branchno IsNot Nothing Then
                Me.loadBranch(False, False)
                Return Me.Branch.branch_name
            Else
                Return Nothing
            End If

        End Get
    End Property

End Class

Public Class Crgroups
    Inherits melredor.DD.Supplier.Crgroups

End Class

Public Class SupplierAllocationModes
    Public Shared Property Status As String = "S" ''To be used in Crdetail.creditor_allocation when updating an credit line for a statement
    Public Shared Property Invoice As String = "I" ''To be used in Crdetail.creditor_allocation when updating a Debit line for an Invoice referring to a credit document
End Class
End Namespace
