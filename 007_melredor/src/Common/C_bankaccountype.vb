' Bank account types are found or created by description. The Savings and Cheque shortcuts are
' built on that lookup, and forAccess maps a numeric account type code onto them. The description
' doubles as the transport ID, resolved back through a single-column lookup on banktypedesc.
Namespace Common
Public Class C_Bankaccountype
    Inherits melredor.DD.Common.C_Bankaccountype
    Implements ITransportable

    ''' <summary>
    ''' Matching ignores case. On a miss, a new type with the context attached is saved in its own
    ''' BeginSave/EndSave bracket and returned.
    ''' </summary>
    Shared Function forName(name As String, ddx As MelreDorContext) As C_Bankaccountype
        Dim l As New MelreDorQuery(Of C_Bankaccountype)(ddx)
        l.addWhereStringInsensitive("banktypedesc", name)
        l.Run()
        If l.List.Count = 0 Then
            Dim a As New C_Bankaccountype
            a._ddx = ddx
            a.banktypedesc = name
            ddx.BeginSave()
            ddx.Save(a)
            ddx.EndSave()
            Return a
        Else
            Return l.List(0)
        End If

    End Function

    Shared ReadOnly Property Savings(ddx As MelreDorContext) As C_Bankaccountype
        Get
            Return forName("Savings", ddx)
        End Get
    End Property


    'have seen "Trans Account(Current Account)" - must create on the fly to accomodate 
    Shared ReadOnly Property Cheque(ddx As MelreDorContext) As C_Bankaccountype
        Get
            ' The description is fixed, so every caller shares the one "Cheque/Current" record,
            ' created on first use if absent.
            Return forName("Cheque/Current", ddx)
        End Get
    End Property


    ''' <summary>
    ''' Code 1 gives "Cheque/Current" and 2 gives "Savings". Any other value, such as 0 or 3, gives
    ''' "Other". Each of these is created on first use if missing.
    ''' </summary>
    Shared Function forAccess(accessAccTypeNo As Int64, ddx As MelreDorContext) As C_Bankaccountype
        Select Case accessAccTypeNo
            Case 1
                Return C_Bankaccountype.Cheque(ddx)
            Case 2
                Return C_Bankaccountype.Savings(ddx)
            Case Else
                Return C_Bankaccountype.forName("Other", ddx)
        End Select
    End Function


    Public Function TransportID() As String Implements ITransportable.TransportID
        Return banktypedesc
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of C_Bankaccountype)(ddx, id, "banktypedesc")
    End Function
End Class
End Namespace
