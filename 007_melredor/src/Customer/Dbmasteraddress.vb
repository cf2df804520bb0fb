' Customer address entity that keeps its suburb, city, province, country and postcode consistent,
' validates that chain, renders it as text, and moves between databases by transport IDs. The
' PropertyChanged handler cascades edits down the chain: a suburb fills in its town, and a town
' fills in province and country and drops a suburb from another town. Any of these, or a PO-box
' toggle, refreshes the postcode. Init must run before LoadFromTransportableDictionary, which
' resolves IDs through the stored context. CreateOrRetrieve builds a candidate from plain strings
' and reuses any of the customer's addresses whose one-line text matches.
Imports melredor.Common
Imports System.Text

Namespace Customer
Public Class Dbmasteraddress
    Inherits DD.Customer.Dbmasteraddress
    Implements IDetailObject(Of Dbmaster)
    Implements ITransportableDictionary

    ''' <summary>
    ''' Attaching to a parent customer goes through setCust.
    ''' </summary>
    Public Overloads Sub setParent(ob As Dbmaster) Implements IDetailObject(Of Dbmaster).setParent
        Me.setCust(ob)
    End Sub

    Sub New()

    End Sub

    Private Sub Dbmasteraddress_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged

        ' A street line containing 'box' in any case marks the address as a PO box; the flag is
        ' never cleared here, so removing the word leaves it set.
        If e.PropertyName = "add1" Then
            If Not String.IsNullOrEmpty(add1) Then
                If add1.ToLowerInvariant.Contains("box") Then
                    Me.is_pobox = True
                End If
            End If
        End If

        ' When a suburb is picked, its town is copied into cityno, then the suburb's box or street
        ' postcode; a blank postcode on the suburb leaves zipcode untouched.
        If e.PropertyName = "subburbno" Then
            If Me.subburbno IsNot Nothing Then
                Me.loadSubburb(True, False)
                If Me.Subburb.townno IsNot Nothing Then
                    ' If the cityno setter raises PropertyChanged, this re-enters the cityno
                    ' branch, which keeps the suburb (same town) and writes the city's postcode;
                    ' the suburb postcode set below then wins because it comes after.
                    Me.cityno = Me.Subburb.townno '1-way link to town
                End If
                If Me.is_pobox = True Then
                    If Not String.IsNullOrWhiteSpace(Me.Subburb.zipbox) Then
                        Me.zipcode = Me.Subburb.zipbox
                    End If
                Else
                    If Not String.IsNullOrWhiteSpace(Me.Subburb.zipstreet) Then
                        Me.zipcode = Me.Subburb.zipstreet
                    End If

                End If

            End If
        End If

        ' Toggling PO box re-picks the postcode from the suburb only; without a suburb the zipcode
        ' stays as it was.
        If e.PropertyName = "is_pobox" Then
            If Me.subburbno IsNot Nothing Then
                Me.loadSubburb(True, False)
                If Me.is_pobox = True Then
                    If Not String.IsNullOrWhiteSpace(Me.Subburb.zipbox) Then
                        Me.zipcode = Me.Subburb.zipbox
                    End If
                Else
                    If Not String.IsNullOrWhiteSpace(Me.Subburb.zipstreet) Then
                        Me.zipcode = Me.Subburb.zipstreet
                    End If

                End If

            End If
        End If

        ' When a city is picked, a suburb from a different town is cleared: a suburb in town 4
        ' with cityno 9 sets subburbno to Nothing. A suburb with no town is kept.
        If e.PropertyName = "cityno" Then
            If Me.cityno IsNot Nothing Then
                Me.loadCity(True, False)
                If Me.subburbno IsNot Nothing Then
                    Me.loadSubburb(False, False)
                    If Me.Subburb.townno IsNot Nothing Then
                        If Me.Subburb.townno <> Me.cityno Then
                            Me.subburbno = Nothing
                        End If
                    End If
                End If

                ' The city's PO or street postcode then replaces zipcode, but only when it is
                ' non-blank.
                If Me.is_pobox = True Then
                    If Not String.IsNullOrWhiteSpace(Me.City.zippo) Then
                        Me.zipcode = Me.City.zippo
                    End If
                Else
                    If Not String.IsNullOrWhiteSpace(Me.City.zipstreet) Then
                        Me.zipcode = Me.City.zipstreet
                    End If

                End If
                ' Province and country follow the city only when the city has a province;
                ' otherwise the existing provinceno and countryno remain.
                If Me.City.provinceno IsNot Nothing Then
                    Me.City.loadProvince(True, False)
                    Me.countryno = Me.City.Province.countryno
                    Me.provinceno = Me.City.provinceno
                End If
            End If
        End If


    End Sub


    ''' <summary>
    ''' Stores the context used later by transport-ID lookups, starts with an empty postcode, and
    ''' defaults the country to that of the default tax system when it has one.
    ''' </summary>
    Overridable Sub Init(ddx As MelreDorContext)
        Me._ddx = ddx
        Me.zipcode = ""
        If ddx.DefaultTaxSystem.countryno IsNot Nothing Then
            Me.countryno = ddx.DefaultTaxSystem.countryno
        End If
    End Sub

    ''' <summary>
    ''' Checks run in order (type, suburb/city, city/province, province/country) and stop at the
    ''' first failure, so at most one pair of columns is flagged per call. ClearErrors first removes
    ''' flags left by earlier calls, and a missing link on either side skips that check. For
    ''' example, suburb town 5 with cityno 7 marks subburbno and cityno and returns False before the
    ''' province is looked at.
    ''' </summary>
    Public Function IsValid() As Boolean
        ClearErrors()

        If Me.addresstypeno Is Nothing Then
            Me.SetColumnError("addresstypeno", "Type Required")
            Return False
        End If

        Dim chkval As Integer?
        Dim chkval2 As Integer?

        If Me.subburbno IsNot Nothing Then
            If Me.cityno IsNot Nothing Then
                Dim subcity = Me.Subburb.townno
                If subcity IsNot Nothing AndAlso Me.cityno IsNot Nothing Then
                    If subcity <> Me.cityno Then
                        Me.SetColumnError("subburbno", "Suburb/City Not Consistent")
                        Me.SetColumnError("cityno", "Suburb/City Not Consistent")
                        Return False
                    End If
                End If
            End If
        End If
        If Me.cityno IsNot Nothing Then
            If Me.provinceno IsNot Nothing Then
                chkval = Me.City.provinceno
                chkval2 = Me.provinceno
                If chkval IsNot Nothing AndAlso chkval2 IsNot Nothing Then
                    If chkval <> chkval2 Then
                        Me.SetColumnError("cityno", "City/Province Not Consistent")
                        Me.SetColumnError("provinceno", "City/Province Not Consistent")
                        Return False
                    End If
                End If
            End If
        End If
        If Me.provinceno IsNot Nothing Then
            If Me.countryno IsNot Nothing Then
                chkval = Me.Province.countryno
                chkval2 = Me.countryno
                If chkval IsNot Nothing AndAlso chkval2 IsNot Nothing Then
                    If chkval <> chkval2 Then
                        Me.SetColumnError("provinceno", "Province/Country Not Consistent")
                        Me.SetColumnError("countryno", "Province/Country Not Consistent")
                        Return False
                    End If
                End If
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Multi-line form: one cleaned line per part from _buildList, each followed by a line break.
    ''' </summary>
    Public Overridable Function asString() As String
        Dim sb As New System.Text.StringBuilder
        Dim lines = Me._buildList
        For Each line As String In lines
            sb.AppendLine(line)
        Next
        Return sb.ToString
    End Function
#Region "TRANSPORTABLE DICTIONARY"

    ''' <summary>
    ''' Uses names rather than IDs; the province comes from the address's own provinceno, unlike
    ''' _buildList, which follows the city's province.
    ''' </summary>
    Function asDictionary() As Dictionary(Of String, Object)
        Dim d As New Dictionary(Of String, Object)
        d.Add("address1", add1)
        d.Add("address2", add2)
        d.Add("address3", add3)
        d.Add("subburb", SuburbName)
        d.Add("city", CityName)
        d.Add("province", ProvinceName)
        d.Add("postcode", zipcode)
        d.Add("country", If(Me.countryno IsNot Nothing, Me.Country.countryname, Nothing))
        Return d
    End Function
#End Region

    ''' <summary>
    ''' Collects the street lines, suburb name and town, then the city's province and that
    ''' province's country, then the postcode. Province and country appear only through the city, so
    ''' an address without cityno prints neither.
    ''' </summary>
    Private Function _buildList() As List(Of String)
        Dim lines As New List(Of String)()

        lines.Add(Me.add1)
        lines.Add(Me.add2)
        lines.Add(Me.add3)

        If Me.subburbno IsNot Nothing Then
            Me.loadSubburb(False, False)
            lines.Add(Me.Subburb.suburb)
        End If

        If Me.cityno IsNot Nothing Then
            Me.loadCity(False, False)
            lines.Add(Me.City.town)
            If Me.City.provinceno IsNot Nothing Then
                Me.City.loadProvince(False, False)
                lines.Add(Me.City.Province.province)
                If Me.City.Province.countryno IsNot Nothing Then
                    Me.City.Province.loadCountry(False, False)
                    lines.Add(Me.City.Province.Country.countryname)
                End If
            End If
        End If

        lines.Add(Me.zipcode)

        ' Null and empty entries are dropped here; the second pass below trims every remaining
        ' entry and keeps only non-blank ones. For example, add1 ' 12 Main Rd ', add2 Nothing,
        ' add3 '' and zipcode '8001' give ['12 Main Rd', '8001'].
        Dim remove As New ArrayList()

        For Each line As String In lines
            If line IsNot Nothing Then
                line = line.Trim
            End If
            If String.IsNullOrEmpty(line) Then
                remove.Add(line)
            End If
        Next

        For Each line As String In remove
            lines.Remove(line)
        Next


        Dim lines2 As New List(Of String)
        For Each line As String In lines
            line = line.Trim

            If line.Length > 0 Then
                lines2.Add(line)
            End If
        Next

        Return lines2

    End Function


    ''' <summary>
    ''' Comma-joined form, e.g. '12 Main Rd, 8001'; CreateOrRetrieve compares these strings to
    ''' detect duplicate addresses.
    ''' </summary>
    Public Overridable Function asStringLine() As String
        Dim lines = Me._buildList
        Return String.Join(", ", lines.ToArray)
    End Function

    ''' <summary>
    ''' Len treats Nothing as 0, so an address counts as empty unless add1 or zipcode has text or a
    ''' city is set; add2, add3 and suburb alone do not make it non-empty.
    ''' </summary>
    Public Function isEmpty() As Boolean
        If Len(Me.add1) <> 0 OrElse Len(Me.zipcode) <> 0 Then
            Return False
        End If

        If Me.cityno IsNot Nothing Then
            Return False
        End If

        Return True
    End Function
    Public ReadOnly Property AddressAsString As String
        Get
            Return asString()
        End Get
    End Property
    Public ReadOnly Property AdressTypeName As String
        Get
            If Me.addresstypeno IsNot Nothing Then Return Me.Addresstype.description
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property CityName As String
        Get
            If Me.cityno IsNot Nothing Then Return Me.City.town
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property ProvinceName As String
        Get
            If Me.provinceno IsNot Nothing Then Return Me.Province.province
            Return Nothing
        End Get
    End Property
    Public ReadOnly Property SuburbName As String
        Get
            If Me.subburbno IsNot Nothing Then Return Me.Subburb.suburb
            Return Nothing
        End Get
    End Property
#Region "TransportableDictionary"
    ''' <summary>
    ''' Adds the town and address type as transport IDs alongside the base fields, with '[city]' set
    ''' to Nothing when no city is set; LoadFromTransportableDictionary reads the same two keys.
    ''' </summary>
    Public Function GetTransportableDictionary() As System.Collections.Generic.Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        Dim d = TransportDictionary(Of Dbmasteraddress)(Me)
        d("[city]") = Nothing
        If Me.cityno IsNot Nothing Then
            d("[city]") = Me.City.TransportID()
        End If

        d("[adrtype]") = Me.Addresstype.TransportID()

        Return d
    End Function

    ''' <summary>
    ''' Maps the transport IDs back to local IDs through _ddx, so Init must have set the context
    ''' first. A null '[city]' leaves cityno as the base load set it.
    ''' </summary>
    Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary

        BaseLoadFromTransportableDictionary(Of Dbmasteraddress)(Me, d)

        If d("[city]") IsNot Nothing Then
            Me.cityno = CType(New Common.C_Town().GetLocalIDByTransportID(_ddx, CStr(d("[city]"))), Integer?)
        End If
        Me.addresstypeno = CType(New Common.C_Addresstype().GetLocalIDByTransportID(_ddx, CStr(d("[adrtype]"))), Integer?)

    End Sub

#End Region

    ''' <summary>
    ''' Builds an unsaved candidate from text fields, trimming the three street lines. A province is
    ''' looked up only when a country is given, and only within that country.
    ''' </summary>
    Public Shared Function CreateOrRetrieve(ddx As MelreDorContext, custno As Integer, addresstype As Integer, _
                               adr1 As String, adr2 As String, adr3 As String, suburb As String, city As String, _
                               province As String, postcode As String, country As String) As Dbmasteraddress

        Dim ob As New Dbmasteraddress
        ob.Init(ddx)
        ob.custno = custno
        ob.addresstypeno = addresstype
        ob.add1 = adr1
        ob.add2 = adr2
        ob.add3 = adr3

        If ob.add1 IsNot Nothing Then
            ob.add1 = ob.add1.Trim
        End If

        If ob.add2 IsNot Nothing Then
            ob.add2 = ob.add2.Trim
        End If

        If ob.add3 IsNot Nothing Then
            ob.add3 = ob.add3.Trim
        End If


        If Not String.IsNullOrEmpty(country) Then
            ob.countryno = C_Country.forName(ddx, country).countryno
            If Not String.IsNullOrEmpty(province) Then
                ob.provinceno = C_Province.forNameCountry(ddx, province, ob.countryno).provinceno
            End If
        End If
        ' The city lookup needs both a city name and a postcode; any exception from it is
        ' swallowed and leaves cityno Nothing, which also skips the suburb lookup.
        If Not String.IsNullOrEmpty(postcode) Then
            ob.zipcode = postcode
            If Not String.IsNullOrEmpty(city) Then
                Try
                    ob.cityno = C_Town.CityFromNameZip(city, postcode, ddx).townno
                Catch ex As Exception
                End Try
            End If
        End If

        If ob.cityno IsNot Nothing Then
            If Not String.IsNullOrEmpty(suburb) Then
                ob.subburbno = C_Suburb.fromNameCity(ddx, suburb, ob.cityno, postcode).suburbno
            End If
        End If

        ' Setting cityno or subburbno may let the PropertyChanged handler replace zipcode with the
        ' city or suburb postcode, so the given postcode is written back afterwards.
        If Not String.IsNullOrEmpty(postcode) Then
            ob.zipcode = postcode
        End If

        ' Any existing address of this customer whose comma-joined text matches, ignoring case, is
        ' returned instead, without saving; the address type is not part of that comparison. Only
        ' an unmatched candidate is saved.
        Dim addresses = ddx.AllWhereProp(Of Dbmasteraddress)("custno", custno)

        For Each Addr In addresses
            If String.Equals(Addr.asStringLine, ob.asStringLine, StringComparison.InvariantCultureIgnoreCase) Then
                Return Addr
            End If
        Next


        ddx.Save(ob)

        Return ob


    End Function
End Class

End Namespace
