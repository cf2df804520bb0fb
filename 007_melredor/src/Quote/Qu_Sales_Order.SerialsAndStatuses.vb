' Wraps the generated sales-order serial, status and status2 records and holds the serial-number
' list of a sales-order detail, plus two sets of string constants. The serial list keeps its row
' count equal to the absolute allocated quantity plus the number of invoiced serials, or to zero
' when the stock item is not serialised. It reattaches the detail and context to every row so that
' each serial can validate itself. Assigning a serial re-runs validation, and list changes raise a
' "serials" change on the detail.
Imports MelreDorBase
Imports melredor.DD
Imports DDbase
Imports melredor.Stock
Imports melredor.Manufacturing
Imports ServiceStack.Text
Imports melredor.Config
Imports melredor.Tax
Imports melredor.Core
Imports melredor.CorePrefs
Imports melredor.DD.Quote

Namespace Quote


#Region "Helper classes"

Public Class Qu_Sales_Order_Serial
    Inherits melredor.DD.Quote.Qu_Sales_Order_Serial
    Implements IDetailObject(Of Qu_Sales_Order_Detail)

    ''' <summary>
    ''' Context for validation, set by Init or by the list's AssureSerialsNumbers; while it is
    ''' Nothing the strict existence and use checks are skipped.
    ''' </summary>
    Friend _ddx As MelreDorContext

    Public Sub setParent(ob As Qu_Sales_Order_Detail) Implements IDetailObject(Of Qu_Sales_Order_Detail).setParent
        setSalesorderdetail(ob)
    End Sub

    Public Sub Init(ByVal ddx As MelreDorContext)
        _ddx = ddx
    End Sub

    ''' <summary>
    ''' Checks run in order and stop at the first failure, which is recorded with SetColumnError on
    ''' the "serial" column.
    ''' </summary>
    Public Function IsValid() As Boolean
        ClearErrors()
        ' if any invoice then return true
        Dim _invoiceno = invoiceno
        ' An invoiced serial is accepted without any checks, so rows already on an invoice never
        ' show errors.
        If _invoiceno.HasValue Then Return True
        'strict requires us to look if this serial s in the system
        '
        If Salesorderdetail Is Nothing Or String.IsNullOrEmpty(serial) Then
            SetColumnError("serial", "Serial Number Empty")
            Return False
        End If
        If Not _ddx Is Nothing Then
            ' The "stock.serial.strict" setting defaults to True, so the lookups run unless it is
            ' turned off.
            If _ddx.Config.getConfigBool("stock.serial.strict", True) Then
                If Not St_Serial_Number.SerialExists(_ddx, CType(Salesorderdetail, melredor.DD.Quote.Qu_Sales_Order_Detail).stockno, serial) Then
                    SetColumnError("serial", "Serial Number Does Not Exist")
                    Return False
                End If
                If St_Serial_Number.IsSerialNumberUsed(_ddx, CType(Salesorderdetail, melredor.DD.Quote.Qu_Sales_Order_Detail).stockno, serial) Then
                    SetColumnError("serial", "Serial Number Already Invoiced")
                    Return False
                End If
            End If
        End If
        Return True

    End Function

    Public Overrides Property serial As String
        Get
            Return MyBase.serial
        End Get
        Set(ByVal value As String)
            MyBase.serial = value
            ' Validation only records column errors, and any exception it raises is discarded, so
            ' the assignment always stands.
            Try
                IsValid()
            Catch ex As Exception

            End Try
        End Set
    End Property


End Class

''' <summary>
''' Serial-number rows of one sales-order detail, linked through "salesorderdetailno".
''' </summary>
Public Class propSalesOrderSerials
    Inherits MelreDorDetailBindingList(Of Qu_Sales_Order_Detail, Qu_Sales_Order_Serial)
    Public Sub New(stm As Qu_Sales_Order_Detail)
        MyBase.New("salesorderdetailno", stm)
    End Sub

    Public Overrides Sub Load(Optional ddx As MelreDorContext = Nothing, Optional reload As Boolean = False)
        MyBase.Load(ddx, reload)
        ' The row count is reconciled after every load, so callers always see one slot per
        ' allocated unit.
        AssureSerialsNumbers()
    End Sub

    ''' <summary>
    ''' Example: allocated -3 with one invoiced row among five gives required 4, so one trailing
    ''' uninvoiced row is deleted. Trimming stops at the first invoiced row from the end, so the
    ''' count can stay above required.
    ''' </summary>
    Public Sub AssureSerialsNumbers()
        If Not CType(_master, melredor.DD.Quote.Qu_Sales_Order_Detail).stockno.HasValue Then Exit Sub
        Dim ddx = _master._ddx
        If ddx Is Nothing Then Exit Sub
        _master.loadStock()
        'does the stock require serials, if not then remove all
        Dim required As Decimal = Math.Abs(_master.quantity_allocated)

        For Each s In Me
            If s.invoiceno.HasValue Then required += 1
        Next


        Dim change As Boolean = False

        ' Non-serialised stock needs no rows, so every trailing uninvoiced row is removed.
        If Not _master.Stock.serialno Then
            required = 0
        End If

        Do Until (Me.Count >= required)
            AddNew()
            change = True
        Loop

        Do Until (Me.Count <= required)
            ' Each single deletion is bracketed by BeginSave and EndSave, including the early exit
            ' for an invoiced row.
            ddx.BeginSave()
            If Me.Count > 0 Then
                Dim del = Me(Me.Count - 1)
                If del.invoiceno.HasValue Then
                    ddx.EndSave()
                    Exit Do
                End If
                Me.RemoveAt(Me.Count - 1)
                ddx.Delete(del)
                change = True
            End If
            ddx.EndSave()
        Loop


        ' New rows from AddNew lack a parent and context, and IsValid needs both.
        For Each ser In Me
            ser.setSalesorderdetail(_master)
            ser._ddx = ddx
        Next

    End Sub


    ''' <summary>
    ''' Ignores empty or already-present serials and fills only the first blank slot; with no blank
    ''' slot nothing is added. The assignment triggers the serial's validation.
    ''' </summary>
    Public Sub AddIfNotExists(seria As String)
        If String.IsNullOrEmpty(seria) Then Exit Sub

        For Each p In Me
            If p.serial = seria Then Exit Sub
        Next

        For Each p In Me
            If String.IsNullOrEmpty(p.serial) Then
                p.serial = seria
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>
    ''' Adds, removals and edits all report a "serials" change on the parent detail.
    ''' </summary>
    Private Sub propSalesOrderSerials_ItemAddedOrRemoved() Handles MyBase.ItemAddedOrRemoved
        _master.PropertyHasChanged("serials")
    End Sub

    Private Sub propSalesOrderSerials_ItemChanged() Handles MyBase.ItemChanged
        _master.PropertyHasChanged("serials")
    End Sub


End Class

#End Region


Public Class Qu_Sales_Order_Status
    Inherits melredor.DD.Quote.Qu_Sales_Order_Status

    Public Shared Function AllOrdered(ddx As MelreDorContext) As MelreDorBindingList(Of Qu_Sales_Order_Status)
        Dim qry As New MelreDorQuery(Of Qu_Sales_Order_Status)(ddx)
        qry.Run()
        Return qry.List
    End Function

    ''' <summary>
    ''' The description is matched case-insensitively and the first match is returned. When there is
    ''' no match, a new status with that description is saved and returned.
    ''' </summary>
    Public Shared Function ForName(ddx As MelreDorContext, name As String) As Qu_Sales_Order_Status
        Dim qry As New MelreDorQuery(Of Qu_Sales_Order_Status)(ddx)
        qry.addWhereStringInsensitive("description", name)
        qry.Run()

        If qry.List.Count > 0 Then
            Return qry.List.First
        Else
            Dim n As New Qu_Sales_Order_Status With {.description = name}
            ddx.Save(n)
            Return n
        End If

    End Function

End Class

Public Class Qu_Sales_Order_Status2
    Inherits melredor.DD.Quote.Qu_Sales_Order_Status2

End Class

''' <summary>
''' Single-letter codes that distinguish cash quotes from on-account quotes.
''' </summary>
Public NotInheritable Class QuotePayTypes

    Public Const Cash As String = "C"

    Public Const OnAccount As String = "A"

End Class

''' <summary>
''' Names for the two ways a cost price can be chosen.
''' </summary>
Public NotInheritable Class CostpriceMethod

    Public Const PRICING As String = "PRICING"
    Public Const VALUATION As String = "VALUATION"
End Class

End Namespace
