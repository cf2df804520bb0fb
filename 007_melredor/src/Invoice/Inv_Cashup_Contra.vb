' Represents one contra line of a cashup. It keeps the parent's contra total and its own VAT
' amount in step with edits to amount, account and VAT code. The stored amount is VAT-inclusive,
' and amount_exclusive converts to and from it through the VAT entry. For transport, the line is
' written as a dictionary that carries the VAT id, the account id and the full account dictionary.
' On load, the account is matched locally by id or created from the nested dictionary. Change
' events are suspended while loading.
Namespace Invoice
Public Class Inv_Cashup_Contra
    Inherits DD.Invoice.Inv_Cashup_Contra
    Implements IDetailObject(Of Inv_Cashup_Main), ITransportable, ITransportableDictionary

    ''' <summary>
    ''' Choosing an account copies that account's default VAT code into vatno.
    ''' </summary>
    Private Sub Inv_Cashup_Contra_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "amount" Then
            Me.Cashup_.CalcContraTotal()
        End If
        If e.PropertyName = "accountno" Then

            If Me.accountno.HasValue Then
                Me.loadAccount(False, False)
                vatno = Account.vatdefaultno
            End If
        End If
        ' vat_amount is recomputed from amount, treated as inclusive, whenever amount or vatno
        ' changes. With no vatno, the previous vat_amount stays.
        If e.PropertyName = "vatno" Or e.PropertyName = "amount" Then
            If vatno.HasValue Then
                loadVat(False, False)
                Me.vat_amount = Me.Vat.amountFromInclusiveWithSign(amount)
            End If
        End If
    End Sub


    ''' <summary>
    ''' With a VAT code set, the getter derives the exclusive figure from the inclusive amount, and
    ''' the setter converts back to an inclusive amount.
    ''' </summary>
    Public Property amount_exclusive As Decimal
        Get
            If Me.vatno.HasValue Then
                Return Me.Vat.ExclusiveFromInclusive(amount, True, 3)
            Else
                Return amount
            End If
        End Get
        Set(value As Decimal)
            If vatno.HasValue Then
                amount = Vat.InclusiveFromExclusive(value, True, 3)
            End If

        End Set
    End Property

    Public Sub setParent(ob As Inv_Cashup_Main) Implements IDetailObject(Of Inv_Cashup_Main).setParent
        Me.setCashup_(ob)
    End Sub

    
    ''' <summary>
    ''' The transport id is cashup_contra_no as text.
    ''' </summary>
    Public Function TransportID() As String Implements ITransportable.TransportID
        Return CStr(Me.cashup_contra_no)
    End Function

    ''' <summary>
    ''' No lookup is made: every id maps to Nothing.
    ''' </summary>
    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return Nothing
    End Function

    ''' <summary>
    ''' Begins with the base field dictionary, then adds the keys that
    ''' LoadFromTransportableDictionary reads. The nested "[account]" entry lets the receiving side
    ''' recreate an account it does not have.
    ''' </summary>
    Public Shadows Function GetTransportableDictionary() As System.Collections.Generic.Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        Dim outd As System.Collections.Generic.Dictionary(Of String, Object) = DDbase.TransportDictionary(Of Inv_Cashup_Contra)(Me)
        If Me.vatno.HasValue Then
            loadVat(False, False)
            outd("[vat.id]") = Vat.TransportID()

        End If
        If Me.accountno.HasValue Then
            outd("[account.id]") = Account.TransportID()
            outd("[account]") = Account.GetTransportableDictionary()

        End If

        Return outd
    End Function

    ''' <summary>
    ''' Events are suspended so that the PropertyChanged handler does not recompute totals, the VAT
    ''' default or vat_amount from half-loaded values. vat_amount therefore comes from the
    ''' dictionary, not from recalculation.
    ''' </summary>
    Public Shadows Sub LoadFromTransportableDictionary(d As System.Collections.Generic.Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        Me.SuspendPropertyChangeEvent()
        DDbase.BaseLoadFromTransportableDictionary(Of Inv_Cashup_Contra)(Me, d)
        Dim ob As melredor.GL.Glaccount

        ' The account id is mapped to a local account first. The nested dictionary is used only
        ' when that lookup yields no value.
        If d.ContainsKey("[account.id]") Then
            Me.accountno = New GL.Glaccount().GetLocalIDByTransportID(_ddx, CStr(d("[account.id]")))
            If Not Me.accountno.HasValue Then
                'create account
                ob = melredor.GL.Glaccount.CreateForTransportable(_ddx, CStr(d("[account.id]")), CType(d("[account]"), System.Collections.Generic.Dictionary(Of String, Object)))
                Me.setAccount(ob)

            End If

        End If
        If d.ContainsKey("[vat.id]") Then
            ' vatno is set to whatever local id the lookup returns for the transported VAT id.
            Me.vatno = (New Common.C_Vattable().GetLocalIDByTransportID(_ddx, CStr(d("[vat.id]"))))
        End If
        Me.ResumePropertyChangeEvent()
    End Sub

End Class
End Namespace
