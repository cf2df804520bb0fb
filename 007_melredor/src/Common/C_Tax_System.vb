' Models a tax system and its detail list of VAT rates. It covers lookups by code, validation,
' creation of a default rate set, and the transport ID and dictionary used to move systems between
' databases. The Taxes list is filled after load, or reset by Init for a new system, and most
' scans reload it through the stored context first. TaxViaKode queries the database directly and
' caches hits per instance; the named accessors such as NormalOutput go through it.
' VATChangeTranslate uses FindOrCreate to map rates on earlier-dated documents to 14% rates.
Imports System.ComponentModel

Namespace Common
Public Class C_Tax_System
    Inherits melredor.DD.Common.C_Tax_System
    Implements ITransportable
    Implements ITransportableDictionary


    ''' <summary>
    ''' Runs each time the master loads, so callers can scan Taxes without loading it themselves.
    ''' </summary>
    Private Sub C_Tax_System_AfterLoad() Handles Me.AfterLoad
        ' Setting Up Master Detail
        Taxes.Load(_ddx)
    End Sub

    ''' <summary>
    ''' Detail list of this system's rates, joined on taxsystemno.
    ''' </summary>
    Public WithEvents Taxes As MelreDorDetailBindingList(Of C_Tax_System, C_Vattable) = New MelreDorDetailBindingList(Of C_Tax_System, C_Vattable)(
              "taxsystemno",
               Me, "description")


    ''' <summary>
    ''' Prepares a new, unsaved system by storing the context and resetting the detail list for a
    ''' new master. Create calls it before adding rates.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx

        Taxes.NewMaster()
    End Sub
    Public Shared Function Current(ddx As MelreDorContext) As C_Tax_System
        Return ddx.DefaultTaxSystem
    End Function
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of C_Tax_System)
        Return ddx.All(Of C_Tax_System)()
    End Function

    ''' <summary>
    ''' Returns the first rate whose code is ident followed by rate, or whose name, identification
    ''' and percentage all match; otherwise it creates and saves a new rate. For example, ident O
    ''' with rate 14 gives the key O14.
    ''' </summary>
    Public Function FindOrCreate(ddx As MelreDorContext, name As String, ident As String, rate As Decimal) As C_Vattable
        Taxes.Load()
        Dim key As String = String.Format("{0}{1}", ident, rate)

        For Each vat In Taxes
            If vat.vatkode = key Then Return vat
            If vat.description = name And vat.identification = ident And vat.rate_per = rate Then Return vat
        Next
        Dim r As New C_Vattable()
        r.description = name
        r.identification = ident
        r.vatkode = String.Format("{0}{1}", ident, rate)
        r.rate_per = rate
        r.setTaxsystem(Me)
        ddx.Save(r)
        Return r
    End Function


    ''' <summary>
    ''' Builds and saves a new system with five fixed rates: output, input, not applicable, zero
    ''' rated and exempt. Exempt shares identification Z with zero rated but has its own code E, so
    ''' lookups by code still tell the two apart.
    ''' </summary>
    Public Shared Function Create(ddx As MelreDorContext) As C_Tax_System
        Dim r As New C_Tax_System()
        r.Init(ddx)
        Dim x As C_Vattable
        x = New C_Vattable()
        x._ddx = ddx
        x.identification = "O"
        x.description = "Output"
        x.vatkode = "O"
        x.fixed = True
        r.Taxes.Add(x)

        x = New C_Vattable()
        x._ddx = ddx
        x.identification = "I"
        x.description = "Input"
        x.vatkode = "I"
        x.fixed = True
        r.Taxes.Add(x)

        x = New C_Vattable()
        x._ddx = ddx
        x.identification = "N"
        x.description = "Not Applicable"
        x.vatkode = "N"
        x.fixed = True
        r.Taxes.Add(x)

        x = New C_Vattable()
        x._ddx = ddx
        x.identification = "Z"
        x.description = "Zero Rated"
        x.vatkode = "Z"
        x.fixed = True
        r.Taxes.Add(x)

        x = New C_Vattable()
        x._ddx = ddx
        x.identification = "Z"
        x.description = "Exempt"
        x.vatkode = "E"
        x.fixed = True
        r.Taxes.Add(x)


        ' The master and then its detail rates are saved inside one BeginSave and EndSave pair.
        ddx.BeginSave()
        ddx.Save(r)
        r.Taxes.Save(ddx)
        ddx.EndSave()
        Return r
    End Function
    ''' <summary>
    ''' Stops at the first failure and marks the offending column. A failing rate's message is
    ''' copied to this system's error.
    ''' </summary>
    Public Function IsValid() As Boolean
        Me.ClearErrors()

        If String.IsNullOrEmpty(description) Then
            SetColumnError("description", "Description Required")
            Return False
        End If

        If String.IsNullOrEmpty(name_long) Then
            SetColumnError("name_long", "Name Long Required")
            Return False
        End If

        If String.IsNullOrEmpty(name_short) Then
            SetColumnError("name_short", "Name Short Required")
            Return False
        End If

        If countryno Is Nothing Then
            SetColumnError("countryno", "Country Required")
            Return False
        End If

        For Each vat As C_Vattable In Taxes
            If vat.IsValid() = False Then
                _error = vat.Error
                Return False
            End If
        Next

        ' Compares every pair of rates, skipping a rate against itself. Descriptions and codes
        ' must be unique ignoring case and surrounding spaces, and both rates in a clash are
        ' marked.
        For Each vat As C_Vattable In Taxes
            For Each vat2 As C_Vattable In Taxes
                If vat.description.ToLowerInvariant.Trim = vat2.description.ToLowerInvariant.Trim And vat IsNot vat2 Then
                    _error = "Duplicate Description"
                    vat.SetColumnError("description", "Duplicate Description")
                    vat2.SetColumnError("description", "Duplicate Description")
                    Return False
                End If
                If vat.vatkode.ToLowerInvariant.Trim = vat2.vatkode.ToLowerInvariant.Trim And vat IsNot vat2 Then
                    _error = "Duplicate Code"
                    vat.SetColumnError("vatkode", "Duplicate Code")
                    vat2.SetColumnError("vatkode", "Duplicate Code")
                    Return False
                End If
            Next
        Next

        Return True
    End Function

    ''' <summary>
    ''' Outside South Africa, or for dates on or after the cutover in the Case below, the number is
    ''' returned unchanged.
    ''' </summary>
    Public Function VATChangeTranslate(vatno As Integer, datum As Date) As Integer
        If Not Me.IsSouthAfrica Then Return vatno

        Select Case datum
            Case Is >= New Date(2018, 04, 01)
                Return vatno
            Case Else
                Dim no_vat As C_Vattable = NormalOutput()
                Dim new_output As C_Vattable = FindOrCreate(_ddx, String.Format("Output {0}%", 14), "O", 14)
                Dim new_input As C_Vattable = FindOrCreate(_ddx, String.Format("Input {0}%", 14), "I", 14)
                If vatno = no_vat.vatno Then
                    Return new_output.vatno
                End If

                ' The rate is loaded by number from the context, so it need not belong to this
                ' system.
                Dim current_vat As C_Vattable = _ddx.Load(Of C_Vattable)(vatno)
                If current_vat.identification = "I" Then
                    Return new_input.vatno
                End If
                If current_vat.identification = "O" Then
                    Return new_output.vatno
                End If
                Return vatno
        End Select
    End Function

    ''' <summary>
    ''' Per-instance cache keyed by code. Only hits are stored, so a missing code is queried again
    ''' on every call.
    ''' </summary>
    Private _cache_LoadViaKode As New Dictionary(Of String, C_Vattable)
    ' returns nothing if not found
    Public Function TaxViaKode(k As String) As C_Vattable
        Dim key As String = String.Format("{0}", k)
        If _cache_LoadViaKode.ContainsKey(key) Then Return _cache_LoadViaKode.Item(key)
        Dim q As MelreDorQuery(Of C_Vattable) = New MelreDorQuery(Of C_Vattable)(Me._ddx)
        q.AddWhere("vatkode", k)
        ' Restricted to this system's rates; if a code repeats, the first row wins.
        q.AddWhere("TAXSYSTEMNO", Me.taxsystemno)
        q.Run()
        Dim vList As BindingList(Of C_Vattable) = q.List
        If vList.Count = 0 Then
            Return Nothing
        Else
            _cache_LoadViaKode.Item(key) = vList(0)
            Return vList(0)
        End If
    End Function


    ''' <summary>
    ''' Named accessors over TaxViaKode. Create sets up O, I, E, Z and N, but not B or IC, so those
    ''' two return Nothing unless such rates were added.
    ''' </summary>
    Public Function NormalOutput() As C_Vattable
        Return TaxViaKode("O")
    End Function

    Public Function NormalInput() As C_Vattable
        Return TaxViaKode("I")
    End Function

    Public Function Exempt() As C_Vattable
        Return TaxViaKode("E")
    End Function
    Public Function ZeroRated() As C_Vattable
        Return TaxViaKode("Z")
    End Function
    Public Function NotApplicable() As C_Vattable
        Return TaxViaKode("N")
    End Function
    Public Function BadDebt() As C_Vattable
        Return TaxViaKode("B")
    End Function
    Public Function InputCapital() As C_Vattable
        Return TaxViaKode("IC")
    End Function

    Public Function Contains(vatno As Integer) As Boolean
        Taxes.Load(_ddx)
        For Each tb As C_Vattable In Taxes
            If tb.vatno = vatno Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns Nothing when no rate of this system has that number.
    ''' </summary>
    Public Function GetOb(vatno As Integer) As C_Vattable
        Taxes.Load(_ddx)
        Dim found As C_Vattable = Nothing
        For Each tb As C_Vattable In Taxes
            If tb.vatno = vatno Then
                found = tb
                Exit For
            End If
        Next
        Return found
    End Function

    Public Function Similar(vatno As Integer) As Integer
        Dim vat As C_Vattable = _ddx.Load(Of C_Vattable)(vatno)
        Return Similar(vat)
    End Function

    ''' <summary>
    ''' Finds this system's rate with the same code and identification, ignoring case. If none
    ''' matches, it falls back to the given rate's own number.
    ''' </summary>
    Public Function Similar(vat As C_Vattable) As Integer
        Taxes.Load(_ddx)
        For Each tx As C_Vattable In Taxes
            If tx.vatkode.ToLowerInvariant = vat.vatkode.ToLowerInvariant And tx.identification.ToLowerInvariant = vat.identification.ToLowerInvariant Then
                Return tx.vatno
            End If
        Next
        Return vat.vatno
    End Function
    ''' <summary>
    ''' South Africa is recognised by the country's two-letter code compared in upper case; a system
    ''' with no country gives False.
    ''' </summary>
    Public Function IsSouthAfrica() As Boolean
        If Me.countryno IsNot Nothing Then
            Me.loadCountry()
            If Me.Country.isocode2.ToUpperInvariant = "ZA" Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' A system is identified across databases by its country's two-letter code plus its short
    ''' name.
    ''' </summary>
    Public Function TransportID() As String Implements ITransportable.TransportID
        Return TransportableHelper.CompoundIDBuild(Country.isocode2, name_short)
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Dim bits As List(Of String) = TransportableHelper.CompoundIDParse(id)
        Dim iso2 As String = bits(0)
        Dim short_name As String = bits(1)
        Dim country As C_Country = C_Country.findByIsoCode2(ddx, iso2)
        Dim q As New MelreDorQuery(Of C_Tax_System)(ddx)
        q.AddWhere("countryno", country.countryno)
        q.AddWhere("name_short", short_name)
        q.Run()
        ' Returns Nothing when no system with that short name exists for the country.
        If q.List.Count = 0 Then Return Nothing
        Return q.List(0).taxsystemno
    End Function

    ' dict - start
    Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        ' Adds the country's transport ID and its full dictionary, so the receiving side can
        ' rebuild the country if it is missing.
        Dim d As Dictionary(Of String, Object) = TransportDictionary(Me)
        d.Item("[country.id]") = Country.TransportID
        d.Item("[country]") = Country.GetTransportableDictionary
        Return d
    End Function

    Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        BaseLoadFromTransportableDictionary(Of C_Tax_System)(Me, d)
        ' The country is first resolved by its ID; only when that fails is it rebuilt from the
        ' nested dictionary, saved and attached.
        countryno = (New C_Country()).GetLocalIDByTransportID(_ddx, d.Item("[country.id]"))
        If countryno Is Nothing Then
            Dim cnt = New C_Country()
            cnt._ddx = _ddx
            cnt.LoadFromTransportableDictionary(d.Item("[country]"))
            _ddx.Save(cnt)
            setCountry(cnt)
        End If
    End Sub

    ' dict - end


End Class
End Namespace
