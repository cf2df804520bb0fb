' Imports PrestaShop customers into local Dbmaster records. The Pre handler loads every local
' contact email (active customers first), refreshes the Dbmaster-to-PrestaShop mapping and narrows
' the list URL to IDs near the highest one already mapped. The Process handler then handles each
' customer element in turn: it skips customers already mapped, links one whose email matches a
' local contact, and otherwise creates a customer, contact and billing addresses before mapping
' it. Pre must run before Process because it fills _allcontacts; ImportByID does this itself for a
' single customer.
Imports Integrations.Prestashop
Imports melredor
Imports melredor.Customer
Imports melredor.Common
Imports AppCore
Imports System.Xml.Linq

Namespace Prestashop
Partial Public Class PrestashopCustomer
    Inherits ImportOnlyItem(Of Dbmaster)

    ''' <summary>
    ''' Filled by Pre from local contact rows; the order of the query is kept, so active customers
    ''' come first.
    ''' </summary>
    Dim _allcontacts As List(Of Contact)
    Public Mapping As New melredor.App.Core_Prestashop_LinkMapper(Of Dbmaster)("Dbmaster", "customers", ImporterMain.siteno)

    Private Class Contact
        Public Property email As String
        Public Property custno As Integer
    End Class

    Public Sub New(main As Prestashop)
        MyBase.New(main)
        ' Default listing without an ID filter; Pre replaces it before each run.
        URL_list = "/customers?display=full"
        XML_list_elm = "customer"
        Title = "Customer"
    End Sub

    Public Overrides Sub Setup(ddx As MelreDorContext)
        Mapping.retrieve(ddx)
    End Sub

    Private Sub PrestashopCustomer_Pre(ByVal ddx As MelreDorContext) Handles Me.Pre
        ' The inner join keeps only contact rows whose customer exists, and the descending active
        ' flag puts active customers first so the email match in Process prefers them.
        Dim res = ddx.getSQLvalues(<sql>select Dbcontactdetail.custno,emailaddress,dbmaster.AKTIEF from Dbcontactdetail 
inner join dbmaster on (Dbcontactdetail.CUSTNO = dbmaster.CUSTNO)
where EMAILADDRESS is not null 
order by dbmaster.AKTIEF desc</sql>.Value)
        _allcontacts = New List(Of Contact)
        For Each item In res
            Dim c As New Contact
            c.email = item("emailaddress")
            c.custno = item("custno")
            _allcontacts.Add(c)
        Next
        Mapping.retrieve(ddx)

        Dim psconfig = ImporterMain.Resolve(Of PrestashopConfig)()

        ' Floors the start at 1. With a highest mapped ID of 250, the 1.6+ filter asks for IDs 249
        ' to 350 and the older form asks for IDs above 249.
        Dim prestashopID = Math.Max(Mapping.HighestPrestashopID(), 1)

        If psconfig.PSVersion >= New Version(1, 6, 0) Then ' filter not available in 1.5
            URL_list = String.Format("/customers?display=full&sort=[id_ASC]&filter[id]=[{0},{1}]", prestashopID - 1, prestashopID + 100)
        Else
            URL_list = String.Format("/customers?display=full&sort=[id_ASC]&filter[id]=>[{0}]", prestashopID - 1)


        End If



    End Sub
    Public Sub ImportByID(ByVal ddx As MelreDorContext, psID As String)
        ' Pre is rerun so the contact list and mapping are current before the single customer is
        ' processed.
        PrestashopCustomer_Pre(ddx)
        Dim apipath = ImporterMain.buildAPIUrl("/customers/{0}", psID)
        Dim xdoc = ImporterMain.WebGet(apipath, 0, 5)
        ' The single-customer response is scanned for the same element name as the list, so it
        ' goes through the normal Process path.
        For Each xmlitem In xdoc.Descendants(XML_list_elm)
            PrestashopCustomer_Process(ddx, xmlitem)
        Next


    End Sub

    Private Sub PrestashopCustomer_Process(ddx As MelreDorContext, xml As XElement) Handles Me.Process
        Dim psID = CStr(xml.Element("id"))

        Dim fname As String = CStr(xml.Element("firstname"))
        Dim lname As String = CStr(xml.Element("lastname"))
        Dim company As String = CStr(xml.Element("company"))
        Dim email As String = CStr(xml.Element("email"))
        Dim cust As Dbmaster = Nothing

        ' The highest mapped ID sits inside the window built by Pre, so it comes back each run and
        ' stops here.
        If Mapping.ContainsPrestashopID(psID) Then Exit Sub

        For Each c In _allcontacts
            ' The comparison ignores case and surrounding spaces; the first match wins, so an
            ' active customer is linked before an inactive one with the same email.
            If Not String.IsNullOrEmpty(c.email) AndAlso c.email.ToLower.Trim = email.ToLower.Trim Then
                'exists! assign customer nr to map
                Mapping.setMap(ddx, c.custno, psID, Nothing)
                Exit Sub

            End If
        Next

        cust = New Dbmaster
        cust.webshop_customer_id = psID
        ' Init runs before the fields are filled so that these assignments are not overwritten by
        ' defaults.
        cust.Init(ddx)
        cust._ddx = ddx
        cust.aktief = True
        cust.name = fname & " " & lname
        cust.genDbCode("web-")
        cust.nameregistered = cust.name
        cust.firstname = fname
        cust.leadsourceno = Dbleadsource.forName(ddx, ImporterMain.store_domain).leadsourceno
        ' Only positive config values are applied; zero or below leaves the defaults from Init.
        If ddx.Config.getConfigInt("integrate.prestashop.customer.default.rep") > 0 Then
            cust.rep_empno = ddx.Config.getConfigInt("integrate.prestashop.customer.default.rep")
        End If
        If ddx.Config.getConfigInt("integrate.prestashop.customer.default.status2") > 0 Then
            cust.statusno2 = ddx.Config.getConfigInt("integrate.prestashop.customer.default.status2")
        End If

        Try
            ddx.Save(cust)
        Catch ex As DatabaseConstraintException
            ddx.RollbackTransaction()
            If ex.ConstraintName = "U_DBCODE_DBMASTER" Then
                cust.dbcode = AppCore.Utils.UUID
                ddx.Save(cust)
            Else
                Throw
            End If
        End Try

        Dim c0 = cust.Contacts.AddNew
        c0.Init()
        c0.name = cust.name
        c0.emailaddress = email
        c0.allowemail = True
        c0.accounts = True
        ' The customer must be saved first so the contact can be stored against it.
        cust.Contacts.Save(ddx)


        ' find primary address (biling)

        Dim addr_url As String
        addr_url = ImporterMain.buildAPIUrl("/addresses?display=full&filter[deleted]=[0]&filter[id_customer]=[{0}]", psID)

        Try
            Dim xaddr = ImporterMain.WebGet(addr_url, 0, 5)
            For Each xml_address In xaddr.Descendants("address")
                Dim address1 As String = CStr(xml_address.Element("address1"))
                Dim address2 As String = CStr(xml_address.Element("address2"))
                Dim zipcode = CStr(xml_address.Element("postcode"))
                Dim city = CStr(xml_address.Element("city"))
                Dim fnam = CStr(xml_address.Element("firstname"))
                Dim lnam = CStr(xml_address.Element("lastname"))

                Dim stateno = CStr(xml_address.Element("id_state"))
                Dim countryno = CStr(xml_address.Element("id_country"))

                Dim stateName = ""
                Dim CountryName = ""

                Dim phone = CStr(xml_address.Element("phone"))
                Dim phone_mobile = CStr(xml_address.Element("phone_mobile"))
                Dim vatnr = CStr(xml_address.Element("vat_number"))

                ' The VAT number is taken from the first address that has one and is never
                ' overwritten afterwards.
                If String.IsNullOrEmpty(cust.vatregistration) AndAlso Not String.IsNullOrEmpty(vatnr) Then
                    ' We say that the first address is the most updated registration
                    cust.vatregistration = vatnr
                    ddx.Save(cust)
                End If


                If stateno <> 0 Then
                    Dim st As XElement = Nothing
                    ' The state name is fetched by following the link attribute on the id element,
                    ' and the text of the name's language element is used.
                    Dim u2 = CStr(xml_address.Element("id_state").Attribute("{http://www.w3.org/1999/xlink}href"))
                    st = ImporterMain.WebGet(u2, 0, 5)
                    st = st.Element("state")
                    stateName = st.Element("name").Element("language")

                End If
                If countryno <> 0 Then
                    Dim c As XElement = Nothing
                    Dim u1 = CStr(xml_address.Element("id_country").Attribute("{http://www.w3.org/1999/xlink}href"))
                    c = ImporterMain.WebGet(u1, 0, 5)
                    c = c.Element("country")
                    CountryName = c.Element("name").Element("language")

                End If

                Dim adtype = C_Addresstype.Billing(ddx).addresstypeno
                ' Every address is stored as a billing address, and CreateOrRetrieve is used so
                ' that repeated addresses are not added twice.
                Dim addrbill = Dbmasteraddress.CreateOrRetrieve(ddx, cust.custno, adtype,
                                                 address1, address2, Nothing, Nothing, city, stateName, zipcode, CountryName)


                ' We only save details to contact person1 if the details exists on the master but not on the contact
                If Not String.IsNullOrEmpty(phone_mobile) AndAlso String.IsNullOrEmpty(c0.cellno) Then
                    c0.cellno = phone_mobile
                    cust.Contacts.Save(ddx)
                End If

                ' Tel takes the landline first; the mobile fills it only when no landline has been
                ' stored.
                If Not String.IsNullOrEmpty(phone) And String.IsNullOrEmpty(cust.tel) Then
                    cust.tel = phone
                    ddx.Save(cust)
                End If

                If String.IsNullOrEmpty(cust.tel) AndAlso Not String.IsNullOrEmpty(phone_mobile) Then
                    cust.tel = phone_mobile
                    ddx.Save(cust)

                End If


            Next
        Catch ex As RestWebException
            ' A missing address list is reported as a notice and the customer is still mapped
            ' below; any other web error stops before mapping.
            If ex.statuscode = Net.HttpStatusCode.NotFound Then
                ' no addres found
                ImporterMain.Notices.Enqueue(String.Format("Customer import: no addres found for {0}", cust.name))
            Else
                Throw
            End If
        End Try

        ' Recording the link makes later runs skip this customer through the ContainsPrestashopID
        ' check.
        Mapping.setMap(ddx, cust.custno, psID, Nothing)
    End Sub

    ''' <summary>
    ''' Nothing to release; Pre rebuilds the contact list on each run.
    ''' </summary>
    Public Overrides Sub Cleanup(ddx As MelreDorContext)
    End Sub

End Class
End Namespace
