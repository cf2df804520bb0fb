' Looks up address types by description, creating and saving a new one when none matches, and
' offers named shortcuts for the "Bill To" and "Delivery" types. The numbers of those types are
' gathered once into a shared cached list. SystemRequired checks that list, and the delete and
' save handlers use it to refuse changes to those types. InUse asks the two master address tables
' whether any row references the type. The description also serves as the portable transport ID.
Namespace Common
Public Class C_Addresstype
    Inherits melredor.DD.Common.C_Addresstype
    Implements ITransportable

    ''' <summary>
    ''' Matching ignores case. On a miss the new record is saved in its own BeginSave/EndSave
    ''' bracket, so reading Delivery against an empty table creates that row.
    ''' </summary>
    Public Shared Function AddressTypeFromName(ddx As MelreDorContext, addresstypename As String) As melredor.Common.C_Addresstype
        Dim l As New MelreDorQuery(Of C_Addresstype)(ddx)
        l.addWhereStringInsensitive("description", addresstypename)
        l.Run()
        If l.List.Count = 0 Then
            Dim a As New C_Addresstype
            a.description = addresstypename
            ddx.BeginSave()
            ddx.Save(a)
            ddx.EndSave()
            Return a
        Else
            Return l.List.First
        End If

    End Function

    ''' <summary>
    ''' Billing and BillTo both resolve to "Bill To", so they return the same record, and
    ''' GetSystemAddressTypeNos lists its number twice.
    ''' </summary>
    Public Shared ReadOnly Property Billing(ddx As MelreDorContext) As C_Addresstype
        Get
            Return AddressTypeFromName(ddx, "Bill To")
        End Get
    End Property
    Public Shared ReadOnly Property BillTo(ddx As MelreDorContext) As C_Addresstype
        Get
            Return AddressTypeFromName(ddx, "Bill To")
        End Get
    End Property
    Public Shared ReadOnly Property Delivery(ddx As MelreDorContext) As C_Addresstype
        Get
            Return AddressTypeFromName(ddx, "Delivery")
        End Get
    End Property


    ''' <summary>
    ''' Shared by all instances and contexts. It is filled on the first call and never reset, so the
    ''' numbers read through the first context are reused afterwards.
    ''' </summary>
    Private Shared GetSystemAddressTypeNosCached As List(Of Integer) = Nothing
    Public Shared Function GetSystemAddressTypeNos(ddx As MelreDorContext) As List(Of Integer)
        If GetSystemAddressTypeNosCached IsNot Nothing Then Return GetSystemAddressTypeNosCached
        Dim l As New List(Of Integer)
        l.Add(Billing(ddx).addresstypeno)
        l.Add(BillTo(ddx).addresstypeno)
        l.Add(Delivery(ddx).addresstypeno)
        GetSystemAddressTypeNosCached = l
        Return l
    End Function

    Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return AddressTypeFromName(ddx, id).addresstypeno
    End Function

    Function TransportID() As String Implements ITransportable.TransportID
        Return description
    End Function

    ReadOnly Property SystemRequired As Boolean
        Get
            ' Without an attached context the type is never treated as system required, so the
            ' delete and save guards below do nothing for such instances.
            If _ddx Is Nothing Then Return False
            Return GetSystemAddressTypeNos(_ddx).Contains(addresstypeno)
        End Get
    End Property


    Private InUseCached As Boolean? = Nothing

    ReadOnly Property InUse As Boolean
        Get
            ' A zero number means the record is unsaved, so no address can reference it yet.
            If addresstypeno = 0 Then Return False
            If _ddx Is Nothing Then Return False
            ' The answer is cached per instance, so addresses added or removed after the first
            ' read are not reflected.
            If InUseCached.HasValue Then Return InUseCached.Value
            ' "rows 1" stops after the first hit; any returned row means the type is in use.
            Dim l = _ddx.getSQLvalues(<sql>
select 1 as inuse from DBMASTERADDRESS where ADDRESSTYPENO = @addresstypeno
union
select 1 as inuse from CRMASTERADDRESS where ADDRESSTYPENO = @addresstypeno
rows 1
                           </sql>.Value, Me)

            InUseCached = l.Count >= 1

            Return InUseCached
        End Get
    End Property


    Private Sub C_Addresstype_BeforeDelete() Handles Me.BeforeDelete
        If SystemRequired Then Throw New InvalidBizException("Can't Delete System Required")
    End Sub

    Private Sub C_Addresstype_ModifiedBeforeSave() Handles Me.ModifiedBeforeSave
        If SystemRequired Then Throw New InvalidBizException("Can't Change System Required")
    End Sub

End Class
End Namespace
