Imports System.ComponentModel
Imports melredor.DD.Common
Imports DDbase

Namespace Common
''' <summary>
''' Vattable entry. Object to contain different VAT Types. For use by Units of Measure in stock.
''' </summary>
Public Class C_Vattable
    Inherits DD.Common.C_Vattable
    Implements IDetailObject(Of C_Tax_System)
    Implements ITransportable
    Implements ITransportableDictionary


    Protected Overrides Function PropertyModify(propName As String, ByRef value As Object) As Object
        If propName = "vatkode" Then
            Try
                ' A Nothing or non-string value throws here and is swallowed, so it reaches the
                ' base unchanged. Any string code is stored upper-cased.
                Dim v = CType(value, String)
                value = v.ToUpperInvariant
            Catch ex As Exception

            End Try
        End If
        Return MyBase.PropertyModify(propName, value)
    End Function

    ''' <summary>
    ''' Signed by Type. This returns a multiplier Adjustment for VAT where Input Returns &lt; 0 VAT and Output Returns &gt; 0 VAT. also does not apply to EXEMPT 
    ''' Just change the sign the postive amount
    ''' </summary>
    ''' <param name="amount">The amount to change the VAT Sign of</param>
    ''' <returns></returns>
    ''' <remarks>Not in general use, was used historically to transform the sign of VAT amounts dependant on sign, </remarks>
    Function SignByType(ByVal amount As Decimal) As Decimal
        ' Input is negated and Output is kept as is. Every other identification passes through
        ' unchanged.
        If Me.identification = "I" Then
            amount = amount * -1
        ElseIf Me.identification = "O" Then
            amount = amount * +1
        End If
        'do not worry about anything else, only those that can have vat (i and o)
        Return amount
    End Function

    Public Overridable Function amountFromInclusiveWithSign(amount As Decimal) As Decimal
        Return SignByType(amountFromInclusive(amount))
    End Function


    Public Overridable Function amountFromInclusive(amount As Decimal) As Decimal
        'any amount can be Sent In?? least the ui thinks that.
        'amount is the INCLUSIVE amount. so 
        'amount from total is total / (tax+100%) * tax%
        If is_levy Then
            Return amount
        End If
        ' Worked example, rate_per 15 and an inclusive amount of 115: 115 * 15 / 115 = 15.00 VAT.
        ' A levy returns the amount untouched.
        amount = (amount * rate_per) / (rate_per + 100)
        ' Math.Round with only a digit count rounds midpoints to even, unlike
        ' InclusiveFromExclusive and ExclusiveFromInclusive, which round away from zero.
        amount = Math.Round(amount, 2)
        Return amount
    End Function

    Public Overridable Function amountFromExclusive(amount As Decimal, Optional doround As Boolean = True) As Decimal
        If is_levy Then
            Return amount
        End If
        'any amount can be Sent In?? least the ui thinks that.
        amount = amount * Me.rate
        If doround Then
            amount = Math.Round(amount, (2))
        End If

        Return amount
    End Function

    Public Overridable Function InclusiveFromExclusive(ex_amount As Decimal, Optional doround As Boolean = True, Optional decimalplaces As Integer = 3) As Decimal
        'any amount can be Sent In?? least the ui thinks that.
        If is_levy Then
            Return ex_amount
        End If
        ' Worked example, rate 0.15: 100 * 1.15 = 115.000 at the default three decimals.
        Dim rateMultiplier As Decimal = 1 + rate
        ex_amount = ex_amount * rateMultiplier
        If doround Then
            ex_amount = Math.Round(ex_amount, decimalplaces, MidpointRounding.AwayFromZero)
        End If

        Return ex_amount
    End Function

    Public Overridable Function ExclusiveFromInclusive(inc_amount As Decimal, Optional doround As Boolean = True, Optional decimalplaces As Integer = 3) As Decimal
        'any amount can be Sent In?? least the ui thinks that.
        If is_levy Then
            Return inc_amount
        End If
        inc_amount = (inc_amount * 100) / (100 + Me.rate_per)

        If doround Then
            inc_amount = Math.Round(inc_amount, decimalplaces, MidpointRounding.AwayFromZero)
        End If

        Return inc_amount
    End Function


    ''' <summary>
    ''' GLAccount for vat type, GL LEDGER VAT
    ''' </summary>
    ''' <param name="ddx"></param>
    ''' <value>GLAccount for vat type, GL LEDGER VAT</value>
    ''' <returns></returns>
    ''' <remarks>Only works for Input and Output</remarks>
    Default Public Overridable ReadOnly Property VatGLAccountNo(ddx As MelreDorContext) As Integer
        Get
            If Me.identification = "O" Then
                Return ddx.Config.getConfigInt("gl.acc.vat.output")
            ElseIf Me.identification = "I" Then
                Return ddx.Config.getConfigInt("gl.acc.vat.input")
            ElseIf Me.identification = "Z" Then
                Throw New InvalidBizException("GL Account requested for ZeroExempt type tax")
            ElseIf Me.identification = "N" Then
                Throw New InvalidBizException("GL Account requested for NotApplicable type tax")
            Else
                Throw New InvalidBizException($"GL Account requested for type {identification} which is not input or output")
            End If
        End Get
    End Property

    ''' <summary>
    ''' The VAT control account of this VAT type: the same account as VatGLAccountNo.
    ''' </summary>
    Public ReadOnly Property ControlAccount(ddx As MelreDorContext) As Integer
        Get
            Return VatGLAccountNo(ddx)
        End Get
    End Property

    Public Shared Function NotApplicable(ddx As MelreDorContext) As C_Vattable
        Return LoadViaKode("N", ddx)
    End Function

    Public Shared Function NormalOutput(ddx As MelreDorContext) As C_Vattable
        Return LoadViaKode("O", ddx)
    End Function
    Public Shared Function NormalInput(ddx As MelreDorContext) As C_Vattable
        Return LoadViaKode("I", ddx)
    End Function


#Region "  Cacheing   "

    Private Shared _lock As New Object
    Private Shared _cache_Load As New Dictionary(Of String, C_Vattable)
    Private Shared _cache_LoadViaKode As New Dictionary(Of String, C_Vattable)

    Public Shared Function Load(ByVal ddx As MelreDorContext, vatno As Integer) As C_Vattable
        SyncLock _lock
            'we will cache Vattable

            Dim h = $"{ddx.Application.DatabaseName}-{vatno}"
            If _cache_Load.ContainsKey(h) Then
                Return _cache_Load(h)
            End If

            Dim r As C_Vattable
            r = ddx.Load(Of C_Vattable)(vatno)
            ' The entry is keyed by database name and vatno, and the same instance is returned to
            ' every later caller until ClearCache empties this dictionary.
            _cache_Load(h) = r

            Return r
        End SyncLock
    End Function

#End Region

#Region "All Count And Lists "


    Public Shared Function LoadViaKode(k As String, ByVal ddx As MelreDorContext) As C_Vattable
        ' This shares _lock with Load and runs the query while holding it, so all cached lookups
        ' wait on each other.
        SyncLock _lock
            'caches only one vertical application (as Taxsystemid comes into play here (=standarts))= so, no need for Licence Divide. ok!
            'we will cache Vattable
            Dim h = $"{ddx.Config.getConfigInt("tax.system")}-{k}-{ddx.Application.DatabaseName}"
            If _cache_LoadViaKode.ContainsKey(h) Then
                Return _cache_LoadViaKode(h)
            End If


            'first load tax_system
            Dim ddx2 = ddx
            Dim tsys = C_Tax_System.Current(ddx)

            Dim q As New MelreDorQuery(Of C_Vattable)(ddx2)
            q.AddWhere("vatkode", k)
            q.AddWhere("TAXSYSTEMNO", tsys.taxsystemno)
            q.Run()
            Dim bl = q.List

            ' A missing code returns Nothing and is not cached, so each later call queries the
            ' database again.
            If bl.Count = 0 Then
                Return Nothing
            End If

            ' When several rows share the code in one tax system, the first row returned wins and
            ' stays cached.
            _cache_LoadViaKode(h) = bl(0)
            Return bl(0)
        End SyncLock
    End Function

#End Region

#Region "All Count And Lists "

    Public Shared Function InputAndExempt(ddx As MelreDorContext, Optional ts As C_Tax_System = Nothing) As BindingList(Of C_Vattable)
        If ts Is Nothing Then
            ts = C_Tax_System.Current(ddx)
        End If
        Dim v As New BindingList(Of C_Vattable)
        v = ddx.Cacher(Function()
                           Dim q As New MelreDorQuery(Of C_Vattable)(ddx)
                           ' Input types plus the Z, N and T identifications, cached per tax
                           ' system number under this key.
                           q.AddWhere("IDENTIFICATION", "I").OrValue("Z").OrValue("N").OrValue("T")
                           q.AddWhere("TAXSYSTEMNO", ts.taxsystemno)
                           q.Run()
                           Return q.List
                       End Function, "c_vattable::InputAndExempt", ts.taxsystemno)
        Return v
    End Function
    Public Shared Function OutputAndExempt(ddx As MelreDorContext, Optional ts As C_Tax_System = Nothing) As BindingList(Of C_Vattable)
        If ts Is Nothing Then
            ts = C_Tax_System.Current(ddx)
        End If
        Dim v As New BindingList(Of C_Vattable)
        v = ddx.Cacher(Function()
                           Dim q As New MelreDorQuery(Of C_Vattable)(ddx)
                           ' Output types plus the Z, N and T identifications, cached per tax
                           ' system number under this key.
                           q.AddWhere("IDENTIFICATION", "O").OrValue("Z").OrValue("N").OrValue("T")
                           q.AddWhere("TAXSYSTEMNO", ts.taxsystemno)
                           q.Run()
                           Return q.List
                       End Function, "c_vattable::OutputAndExempt", ts.taxsystemno)
        Return v
    End Function

    Public Shared Function All(ddx As MelreDorContext, Optional ts As C_Tax_System = Nothing) As MelreDorBindingList(Of C_Vattable)
        If ts Is Nothing Then
            ts = C_Tax_System.Current(ddx)
        End If
        Dim q As New MelreDorQuery(Of C_Vattable)(ddx)
        q.AddWhere("TAXSYSTEMNO", ts.taxsystemno)
        q.Run()
        Return q.List
    End Function

#End Region

    Public Shared ReadOnly Property VAToutputStandard(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("O", ddx)
        End Get
    End Property
    Public Shared ReadOnly Property VAToutputCapitalServices(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("OS", ddx)
        End Get
    End Property

    Public Shared ReadOnly Property VAToutputDeemed(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("OD", ddx)
        End Get
    End Property
    Public Shared ReadOnly Property VAToutputAdj(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("OC", ddx)
        End Get
    End Property
    Public Shared ReadOnly Property VAToutputOther(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("OO", ddx)
        End Get
    End Property

    Public Shared ReadOnly Property VAToutputAccLess28(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("OEA", ddx)
        End Get
    End Property

    Public Shared ReadOnly Property VAToutputAccMore28(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("OEB", ddx)
        End Get
    End Property

    Public Shared ReadOnly Property VATbaddebt(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("B", ddx)
        End Get
    End Property
    Public Shared ReadOnly Property VATinput(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("I", ddx)
        End Get
    End Property

    Public Shared ReadOnly Property VATinputAdj(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("IA", ddx)
        End Get
    End Property

    Public Shared ReadOnly Property VATinputCapital(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("IC", ddx)
        End Get
    End Property
    Public Shared ReadOnly Property VATinputNotional2ndHandGoods(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("IN", ddx)
        End Get
    End Property
    Public Shared ReadOnly Property VATzero(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("Z", ddx)
        End Get
    End Property

    Public Shared ReadOnly Property VATzeroExportedGoods(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("ZE", ddx)
        End Get
    End Property

    Public Shared ReadOnly Property VATexempt(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("E", ddx)
        End Get
    End Property

    Public Shared ReadOnly Property VATnotapplicable(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("N", ddx)
        End Get
    End Property


    Public Shared ReadOnly Property VATimportNamibie(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("OX", ddx)
        End Get
    End Property

    Public Shared ReadOnly Property VATinputCustomsLevy(ddx As MelreDorContext) As C_Vattable
        Get
            Return LoadViaKode("ICU", ddx)
        End Get
    End Property

    Public Shared Function ForRateOutput(ddx As MelreDorContext, rate As Decimal) As Integer?
        ' Rates are compared as percentages (15, not 0.15). A rate of 0 matches the zero-rated
        ' type before any other output type.
        If VAToutputStandard(ddx).rate_per = rate Then
            Return VAToutputStandard(ddx).vatno
        End If
        If VATzero(ddx).rate_per = rate Then
            Return VATzero(ddx).vatno
        End If

        'otherwise return the first one.. or create a new one.. only if its not used on invoicelines??
        For Each vt As C_Vattable In All(ddx)
            If vt.identification = "O" And vt.rate_per = rate Then
                Return vt.vatno
            End If
        Next

        'bloody hell.. I guess we need to create one?
        Dim v As New C_Vattable
        v.description = $"Output {rate}%"
        v.identification = "O"
        v.vatkode = $"O-{rate}"
        v.rate_per = rate
        v.setTaxsystem(C_Tax_System.Current(ddx))
        ddx.Save(v)
        Return v.vatno


    End Function

    Public Shared Function ForRateInput(ddx As MelreDorContext, rate As Decimal) As Integer?
        ' Same search order as ForRateOutput, but for input types. A created type gets code
        ' I-{rate}.
        If VATinput(ddx).rate_per = rate Then
            Return VATinput(ddx).vatno
        End If
        If VATzero(ddx).rate_per = rate Then
            Return VATzero(ddx).vatno
        End If

        'otherwise return the first one.. or create a new one.. only if its not used on invoicelines??
        For Each vt As C_Vattable In All(ddx)
            If vt.identification = "I" And vt.rate_per = rate Then
                Return vt.vatno
            End If
        Next

        'bloody hell.. I guess we need to create one?
        Dim v As New C_Vattable
        v.description = $"Input {rate}%"
        v.identification = "I"
        v.vatkode = $"I-{rate}"
        v.rate_per = rate
        v.setTaxsystem(C_Tax_System.Current(ddx))
        ddx.Save(v)
        Return v.vatno


    End Function


    Public Shared Function ForAccess(ddx As MelreDorContext, accessno As Integer) As Integer?
        ' Every one of the ten codes is loaded on each call, whatever accessno is. A code missing
        ' from the current tax system maps to Nothing. An accessno outside 1 to 10
        ' returns Nothing.
        Dim d As New Dictionary(Of Integer, Integer?)
        d(1) = C_Vattable.VAToutputStandard(ddx)?.vatno
        d(2) = C_Vattable.VAToutputOther(ddx)?.vatno
        'VAToutputAdj is only used in invoices
        d(3) = C_Vattable.VATinput(ddx)?.vatno
        d(4) = C_Vattable.VATinputCapital(ddx)?.vatno
        d(5) = C_Vattable.VATinputAdj(ddx)?.vatno
        d(6) = C_Vattable.VATzero(ddx)?.vatno
        d(7) = C_Vattable.VATexempt(ddx)?.vatno
        d(8) = C_Vattable.VATnotapplicable(ddx)?.vatno
        d(9) = C_Vattable.VATbaddebt(ddx)?.vatno
        d(10) = C_Vattable.VATimportNamibie(ddx)?.vatno

        If d.ContainsKey(accessno) Then
            Return d(accessno)
        End If
        Return Nothing
    End Function
    Public Sub setParent(ob As C_Tax_System) Implements IDetailObject(Of C_Tax_System).setParent
        setTaxsystem(ob)
    End Sub

#Region "  DisplayText   "

    Private Shared _DisplayText_cache As New Dictionary(Of String, String)
    Public Shared Function DisplayText(ByVal ddx As MelreDorContext, ByVal vatno As Integer?, Optional NullText As String = "[ Select ]") As String
        If vatno Is Nothing Then
            Return NullText
        End If

        ' Descriptions are cached by database name and vatno until ClearCache empties this dictionary.
        SyncLock _lock
            Dim h = $"{ddx.Application.DatabaseName}-{vatno}"
            If _DisplayText_cache.ContainsKey(h) Then
                Return _DisplayText_cache(h)
            End If

            Dim c = ddx.Load(Of C_Vattable)(vatno)
            _DisplayText_cache(h) = c.description

            Return _DisplayText_cache(h)
        End SyncLock

    End Function

#End Region

    Public Function IsValid() As Boolean
        ' Checks stop at the first failure, so at most one column error is set per call.
        Me.ClearErrors()
        If String.IsNullOrEmpty(Me.identification) Then
            Me.SetColumnError("identification", "Class Required")
            Return False
        End If

        If String.IsNullOrEmpty(Me.vatkode) Then
            Me.SetColumnError("vatkode", "Code Required")
            Return False
        End If

        If String.IsNullOrEmpty(Me.description) Then
            Me.SetColumnError("description", "Description Required")
            Return False
        End If

        ' Z and N types must carry rate_per 0.
        If Me.identification = "Z" And rate_per <> 0 Then
            Me.SetColumnError("rate_per", "Rate should be 0/Zero for Zero/Exempt/Not Applicable")
            Return False
        ElseIf Me.identification = "N" And rate_per <> 0 Then
            Me.SetColumnError("rate_per", "Rate should be 0/Zero for Zero/Exempt/Not Applicable")
            Return False
        End If

        'Validate
        Return True

    End Function
    ''' <summary>
    ''' Clears all caches
    ''' </summary>
    Public Shared Sub ClearCache()
        SyncLock _lock
            _cache_Load.Clear()
            _cache_LoadViaKode.Clear()
            _DisplayText_cache.Clear()
        End SyncLock
    End Sub
    ''' <summary>
    ''' Clear up any cache after save!
    ''' </summary>
    Private Sub C_Vattable_ModifiedAfterSave() Handles Me.ModifiedAfterSave
        ClearCache()
    End Sub

    Private Sub C_Vattable_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        If e.PropertyName = "rate_per" Then
            ' rate is kept as the fraction of rate_per, e.g. 15 gives 0.15. amountFromExclusive
            ' and InclusiveFromExclusive read rate, so they depend on this handler having run.
            Me.rate = Me.rate_per / 100
        End If

    End Sub

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' The transport id is the vatkode, resolved within the current tax system. An unknown code
        ' gives Nothing.
        Dim vtform = LoadViaKode(id, ddx)
        If vtform Is Nothing Then
            Return Nothing
        End If
        Return vtform.vatno
    End Function

    ''' <summary>
    ''' vatkode is the key that matches a VAT type across databases.
    ''' </summary>
    Public Function TransportID() As String Implements ITransportable.TransportID
        Return Me.vatkode
    End Function
    Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary

        Dim d = DDbase.TransportDictionary(Of C_Vattable)(Me)


        ' The full tax system dictionary travels with the VAT type so the receiving side can
        ' create the tax system when it is missing locally.
        d("[taxsystem.id]") = Me.Taxsystem.TransportID()
        d("[taxsystem]") = Me.Taxsystem.GetTransportableDictionary
        Return d
    End Function

    Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        ' With property events suspended, a rate_per loaded here does not recompute rate.
        Me.SuspendPropertyChangeEvent()
        DDbase.BaseLoadFromTransportableDictionary(Of C_Vattable)(Me, d)
        With Me
            Dim j = New C_Tax_System().GetLocalIDByTransportID(Me._ddx, CStr(d("[taxsystem.id]")))
            .taxsystemno = CType(j, Nullable(Of Integer))
            ' The tax system is resolved by its transport id first. Only when no local match
            ' exists is it built from the embedded dictionary and saved before it is linked.
            If Me.taxsystemno Is Nothing Then
                Dim alittlemorething = New C_Tax_System() With {._ddx = Me._ddx}
                alittlemorething.LoadFromTransportableDictionary(CType(d("[taxsystem]"), Dictionary(Of String, Object)))
                Me._ddx.Save(alittlemorething)
                Me.setTaxsystem(alittlemorething)
            End If
        End With
        Me.ResumePropertyChangeEvent()
    End Sub


End Class
End Namespace
