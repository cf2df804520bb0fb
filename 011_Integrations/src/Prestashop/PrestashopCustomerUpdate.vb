' Pushes each local customer's web group to PrestaShop, and creates PrestaShop customers for
' unmapped ones. Setup loads the customer mapping and takes the group mapping from the
' PrestashopCustomerGroups item, so it must run before Run. For each customer whose web group maps
' to a PrestaShop group, Run either updates the mapped remote customer when its default group
' differs, links an existing remote customer found by billing email, or creates a new remote
' customer. All writes go through AddUpdateXML together with the customer mapping.
Imports melredor.Customer
Imports melredor
Imports AppCore
Imports System.Xml.Linq

Namespace Prestashop
Partial Public Class PrestashopCustomerUpdate
    Inherits WSItemBase
    Public Sub New(main As Prestashop)
        MyBase.New(main)
        Title = "Customer Update"
    End Sub
    Public Overrides Sub Setup(ddx As MelreDorContext)
        Mapping.retrieve(ddx)
        Me.MappingWebGroup = ImporterMain.Resolve(Of PrestashopCustomerGroups).Mapping
    End Sub
    ''' <summary>
    ''' Built with the same table and resource names as the importer's mapping, keyed by local
    ''' custno.
    ''' </summary>
    Public Mapping As New melredor.App.Core_Prestashop_LinkMapper(Of Dbmaster)("Dbmaster", "customers", ImporterMain.siteno)
    Public MappingWebGroup As melredor.App.Core_Prestashop_LinkMapper(Of Db_Webgroup)

    Public Overrides Sub Run(ddx As MelreDorContext)
        Dim psconfig = ImporterMain.Resolve(Of PrestashopConfig)()


        ' The store's default customer group; it is listed as a second group both when updating
        ' and when creating.
        Dim groupid_default = psconfig.Mapping("PS_CUSTOMER_GROUP")


        ' check customers where customer group mapping has changed

        Dim custnos = ddx.getSQLScalarValuesInteger("select custno from dbmaster where WEBGROUPNO is not null", Nothing)

        For Each custno In custnos
            Dim p As Dbmaster = ddx.Load(Of Dbmaster)(custno)
            ' Customers whose web group has no PrestaShop counterpart are left alone.
            If Not Me.MappingWebGroup.ContainsKey(p.webgroupno) Then
                Continue For
            End If

            Dim gid = Me.MappingWebGroup(p.webgroupno)

            If Mapping.ContainsKey(custno) Then
                Dim apiUrl As String
                Dim psid = Mapping(custno)
                apiUrl = ImporterMain.buildAPIUrl("/customers/{0}", psid)
                Try
                    Dim xp = ImporterMain.WebGet(apiUrl, 0, 5)
                    Dim xchildren = xp.Descendants("customer")
                    Dim xcust = xchildren.First
                    Dim current_pricegroup = CStr(xcust.Element("id_default_group"))
                    ' When the group is unchanged, no update is sent.
                    If current_pricegroup = gid Then Continue For
                    ' change!
                    xcust.Element("id_default_group").SetValue(gid)
                    ' The whole groups element is replaced, so the remote customer ends up with
                    ' exactly the mapped group and the default group, and any other memberships
                    ' are dropped.
                    xcust.Element("associations").Element("groups").ReplaceWith(<groups nodeType="group" api="groups">
                                                                                    <group>
                                                                                        <id><%= gid %></id>
                                                                                    </group>
                                                                                    <group>
                                                                                        <id><%= groupid_default %></id>
                                                                                    </group>
                                                                                </groups>)

                    Dim xdoc As New XDocument(xp)
                    AddUpdateXML(Mapping, ddx, psid, custno, xdoc, "customer", "customers", False)


                Catch ex As RestWebException
                    ' When the remote customer no longer exists, the link is removed so that the
                    ' next run takes the email lookup or create path. Other errors only add a
                    ' notice.
                    If ex.statuscode = Net.HttpStatusCode.NotFound Then
                        ' delete from map as well
                        Mapping.Delete(ddx, custno)
                    Else
                        ImporterMain.Notices.Enqueue("PrestashopCustomerUpdate.Update" & ex.FullMessage)
                    End If
                End Try
                ' Mapped customers never reach the create path below.
                Continue For

            End If

            ' no map found- creating!
            If p.BillingEmailContact Is Nothing Then
                ImporterMain.Notices.Enqueue(String.Format("Customer Update: {0} Has No Billing Email", p.dbcode))
                Continue For
            End If
            ' Without a valid billing email there is no way to look up or create the remote
            ' customer, so it is skipped with a notice.
            If Not Utils.isValidEmail(p.BillingEmailContact.emailaddress) Then
                ImporterMain.Notices.Enqueue(String.Format("Customer Update: {0} Has No Valid Billing Email", p.dbcode))
                Continue For
            End If

            ' see if we can find his email address 
            Dim xEmail = ImporterMain.WebGet(ImporterMain.buildAPIUrl("/customers?display=[id,email]&filter[email]=[{0}]", p.BillingEmailContact.emailaddress), 0, 5)
            Dim customers = xEmail.Element("customers").Elements("customer").ToList
            ' An existing remote customer with the same email is only linked here; its group is
            ' brought in line on the next run, when it takes the mapped branch.
            If customers.Count > 0 Then


                ' found a user in prestshop with this email address
                Dim xUser = customers.First
                Dim PrestashopID = xUser.Element("id").Value
                Mapping.setMap(ddx, custno, PrestashopID, Nothing)
                Continue For
            End If
            ' create user
            Dim passwd As String = Utils.RandomString(16) ' Must exists


            Dim psuser = p.firstname ' psuser cannot be duplicates
            ' When there is no first name, the customer code is used instead.
            If String.IsNullOrEmpty(psuser) Then psuser = p.dbcode

            ' The full name goes into the lastname field and psuser into the firstname field, both
            ' passed through makeCustomerName.
            Dim doc =
                        New XDocument(
                            New XDeclaration("1.0", "UTF-8", Nothing),
                            <prestashop xmlns:xlink="http://www.w3.org/1999/xlink">
                                <customer>
                                    <active>1</active>
                                    <id_default_group><%= gid %></id_default_group>
                                    <firstname><%= Me.makeCustomerName(psuser) %></firstname>
                                    <lastname><%= Me.makeCustomerName(p.name) %></lastname>
                                    <email><%= p.BillingEmailContact.emailaddress %></email>
                                    <passwd><%= passwd %></passwd>
                                    <associations>
                                        <groups nodeType="group" api="groups">
                                            <group>
                                                <id><%= gid %></id>
                                            </group>
                                            <group>
                                                <id><%= groupid_default %></id>
                                            </group>
                                        </groups>
                                    </associations>
                                </customer>
                            </prestashop>
                        )
            ' No PrestaShop ID is passed here, unlike the update branch, which passes the mapped
            ' ID.
            AddUpdateXML(Mapping, ddx, Nothing, custno, doc, "customer", "customers", False)
        Next

    End Sub

    ''' <summary>
    ''' Nothing to release after a run.
    ''' </summary>
    Public Overrides Sub Cleanup(ddx As MelreDorContext)
    End Sub
End Class
End Namespace
