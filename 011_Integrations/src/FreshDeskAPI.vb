' Wraps the Freshdesk REST API (v2) so the application can read tickets, fields, groups and
' agents, create and update tickets, post replies and update contacts. Every call goes through one
' shared REST client: the API key is set on it, a URL is built from DOMAIN, JSON is sent or
' received, and the result is deserialized into the small data classes at the end of the file.
' Sales orders are linked to tickets through a Core_Brisavex subscribe map, which
' GetOrCreateSalesOrderTicket writes and GetFreshdeskTicketID and UpdateSalesOrderTicket read.
' REST failures are mostly turned into InvalidBizException by CreateException, and some callers
' swallow NotFound responses.
Imports melredor.DD
Imports melredor.App
Imports melredor.Quote
Imports melredor

Public Class FreshdeskAPI

    ''' <summary>
    ''' One REST client instance is reused by every method, so each method calls setAuth again
    ''' before its request rather than relying on earlier state.
    ''' </summary>
    Protected _rclient As New siWebRestClient
    Public Property APIKEY As String = ""
    Public Property DOMAIN As String = ""

    ''' <summary>
    ''' Leaves APIKEY and DOMAIN empty, so the caller must set both properties before any request,
    ''' or buildAPIUrl produces a URL with no host.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Reads the key and domain from configuration and fails early with InvalidBizException if
    ''' either is missing or empty, so later calls can assume both are set.
    ''' </summary>
    Public Sub New(ddx As MelreDorContext)
        Me.APIKEY = ddx.Config.getConfigStr("integrate.freshdesk.api_key", True)
        If String.IsNullOrEmpty(Me.APIKEY) Then
            Throw New InvalidBizException("Freshdesk API Key Required")
        End If

        Me.DOMAIN = ddx.Config.getConfigStr("integrate.freshdesk.domain", True)
        If String.IsNullOrEmpty(Me.DOMAIN) Then
            Throw New InvalidBizException("Freshdesk Domain Required")
        End If
    End Sub

    Public Function buildAPIUrl(ByVal endpoint As String) As String
        Return String.Format("https://{0}{1}", DOMAIN, endpoint)
    End Function

    ''' <summary>
    ''' Makes a single GET on the ticket list and deserializes the whole response; no paging
    ''' parameters are sent.
    ''' </summary>
    Public Function GetTickets() As List(Of FreshdeskTicket)
        _rclient.setAuth(Me.APIKEY, "")
        Dim url As String = buildAPIUrl("/api/v2/tickets")
        Dim jsonresult As String = _rclient.WebGetJson(url)
        Dim objresult As List(Of FreshdeskTicket) = AppCore.DataTransfer.DeSerializeJson(Of List(Of FreshdeskTicket))(jsonresult)

        Return objresult
    End Function

    Public Function GetTicketFields() As List(Of FreskdeskTicketField)
        _rclient.setAuth(Me.APIKEY, "")

        Dim url As String = buildAPIUrl("/api/v2/admin/ticket_fields")
        Dim jsonresult As String = _rclient.WebGetJson(url)
        Dim objresult As List(Of FreskdeskTicketField) = AppCore.DataTransfer.DeSerializeJson(Of List(Of FreskdeskTicketField))(jsonresult)
        Dim fulllist As New List(Of FreskdeskTicketField)

        'Freshdesk has a bug. The choices are nt included in the listing, so a get is to be done, per ticket id
        For Each tfieldlimited As FreskdeskTicketField In objresult
            ' Makes one extra GET per field, so a listing of N fields costs N+1 requests, and the
            ' returned list holds the fully loaded field objects in listing order.
            url = buildAPIUrl(String.Format("/api/v2/admin/ticket_fields/{0}", tfieldlimited.id))
            jsonresult = _rclient.WebGetJson(url)
            Dim objproperfield As FreskdeskTicketField = AppCore.DataTransfer.DeSerializeJson(Of FreskdeskTicketField)(jsonresult)
            fulllist.Add(objproperfield)
        Next

        Return fulllist
    End Function

    Public Function GetGroups() As List(Of FreskdeskGroup)
        _rclient.setAuth(Me.APIKEY, "")
        Dim url As String = buildAPIUrl("/api/v2/groups")
        Dim jsonresult As String = _rclient.WebGetJson(url)
        Return AppCore.DataTransfer.DeSerializeJson(Of List(Of FreskdeskGroup))(jsonresult)
    End Function

    ''' <summary>
    ''' A RestWebException is not caught here, so callers decide how to treat NotFound and other
    ''' statuses.
    ''' </summary>
    Public Function GetTicket(id As Long) As FreshdeskTicket
        _rclient.setAuth(Me.APIKEY, "")
        Dim url As String = buildAPIUrl(String.Format("/api/v2/tickets/{0}", id))
        Dim jsonresult As String = _rclient.WebGetJson(url)
        Return AppCore.DataTransfer.DeSerializeJson(Of FreshdeskTicket)(jsonresult)
    End Function

    ''' <summary>
    ''' Serializes the create object to JSON and POSTs it; any REST error is rethrown as the
    ''' InvalidBizException built by CreateException.
    ''' </summary>
    Public Function CreateTicket(t As FreshdeskTicketCreate) As FreshdeskTicket
        _rclient.setAuth(Me.APIKEY, "")
        Dim url As String = buildAPIUrl("/api/v2/tickets")
        Dim postjson As String = AppCore.DataTransfer.SerializeJson(t, False, False, True)
        Try
            Dim jsonresult As String = _rclient.WebPostJson(url, postjson)
            Return AppCore.DataTransfer.DeSerializeJson(Of FreshdeskTicket)(jsonresult)
        Catch ex As RestWebException
            Throw CreateException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Builds a readable message from a failed REST call; only status 400 is parsed, and all other
    ''' statuses fall back to the exception's full message.
    ''' </summary>
    Private Function CreateException(ex As RestWebException) As InvalidBizException
        If ex.statuscode = Net.HttpStatusCode.BadRequest Then
            Dim invalidRequest As FreskdeskInvalidRequest = AppCore.DataTransfer.DeSerializeJson(Of FreskdeskInvalidRequest)(ex.ResponseContent)
            Dim errlines As New List(Of String)
            errlines.Add("Bad Request")
            ' For example, two errors on "email" and "phone" give three lines: "Bad Request", then
            ' "email - <message>" and "phone - <message>". An empty errors list leaves only "Bad
            ' Request".
            For Each er As FreskdeskInvalidRequest.ErrorDetail In invalidRequest.errors
                errlines.Add(String.Format("{0} - {1}", er.field, er.message))
            Next
            Dim msg As String = String.Join(Environment.NewLine, errlines.ToArray)
            Return New InvalidBizException(msg, ex)
        End If

        Return New InvalidBizException(ex.FullMessage, ex)
    End Function

    ''' <summary>
    ''' Returns the agent that owns the API key in use.
    ''' </summary>
    Public Function CurrentlyAuthenticatedAgent() As FreshdeskAgent
        _rclient.setAuth(Me.APIKEY, "")
        Dim url As String = buildAPIUrl("/api/v2/agents/me")
        Dim jsonresult As String = _rclient.WebGetJson(url)
        Return AppCore.DataTransfer.DeSerializeJson(Of FreshdeskAgent)(jsonresult)
    End Function

    ''' <summary>
    ''' The HTML body is placed into a FreshdeskReplyCreate and POSTed to the ticket's reply
    ''' endpoint; REST errors are not wrapped here.
    ''' </summary>
    Public Function AddReply(ticketid As Long, replybodyhtml As String) As FreshdeskReply
        _rclient.setAuth(Me.APIKEY, "")
        Dim url As String = buildAPIUrl(String.Format("/api/v2/tickets/{0}/reply", ticketid))
        Dim rply As New FreshdeskReplyCreate
        rply.body = replybodyhtml
        Dim postjson As String = AppCore.DataTransfer.SerializeJson(rply, False, False, True)
        Dim jsonresult As String = _rclient.WebPostJson(url, postjson)
        Return AppCore.DataTransfer.DeSerializeJson(Of FreshdeskReply)(jsonresult)
    End Function

    ''' <summary>
    ''' Looks up the ticket id mapped to a sales order number and returns 0 when no mapping exists.
    ''' </summary>
    Public Function GetFreshdeskTicketID(ddx As MelreDorContext, salesorderno As Integer) As Long
        Dim entty As Core_Brisavex_Entitytype = Core_Brisavex_Entitytype.Freshdesk_SalesOrderTicket(ddx)
        Dim sublookup As Core_Brisavex_SubscribeLookup = Core_Brisavex_Subscribe.forEntity(ddx, entty, Nothing)
        Dim sub1 As Core_Brisavex_Subscribe = sublookup.ByLocalID(ddx, salesorderno)

        If sub1 Is Nothing Then
            Return 0
        Else
            Return sub1.remote_id
        End If
    End Function

    Public Sub UpdateSalesOrderTicket(ddx As MelreDorContext, so As Qu_Sales_Order)
        ' When the order has no link, ticid is 0 and the request below still runs; a NotFound
        ' response then makes the Catch below return quietly.
        Dim ticid As Long = GetFreshdeskTicketID(ddx, so.salesorderno)

        Try
            Dim fdticket As FreshdeskTicket = GetTicket(ticid)
            ' Resolved and closed tickets are left alone, so neither the description, the due date
            ' nor the contact is changed on them.
            If fdticket.status = FresdeskTicketStatus.Resolved Or fdticket.status = FresdeskTicketStatus.Closed Then
                'Do nothing if ticket is already closed.
                Exit Sub
            End If
            Dim upd As New FreshdeskTicketUpdate
            'Set the description to the current Status, AND list of Shipping Methods(If any)
            Dim updlines As New List(Of String)

            'Set the Status to the latest status
            If so.salesorderstatusno IsNot Nothing Then
                ' The status description and shipping lines are built the same way as in
                ' GetOrCreateSalesOrderTicket, so a change to one should be made in both.
                so.loadSalesorderstatus(False, False)
                updlines.Add(String.Format("Sales Order Status: {0}", so.Salesorderstatus.description))
            End If

            'Append all shipping Types, IF there are any.
            so.Details.Load(Nothing, False)
            For Each dlx As Qu_Sales_Order_Detail In so.Details
                If dlx.stockno IsNot Nothing Then
                    ' Only detail lines whose stock number equals the configured shipping stock
                    ' number are listed, one "Shipping:" line each.
                    If dlx.stockno.Value = ddx.Config.getConfigInt("integrate.prestashop.shipping_stockno") Then
                        updlines.Add(String.Format("Shipping: {0}", dlx.description))
                    End If
                End If
            Next

            ' The lines are joined with newlines and passed through nl2br, since the ticket
            ' description is HTML.
            Dim descr As String = AppCore.Utils.nl2br(String.Join(vbNewLine, updlines))
            upd.description = descr

            ' A follow-up date on or after the ticket's creation time becomes the new due date. An
            ' earlier one, or no date at all, resends the ticket's current due_by, because
            ' FreshdeskTicketUpdate always carries a due_by value.
            If Not so.followupdate Is Nothing Then
                If so.followupdate.Value >= fdticket.created_at Then
                    upd.due_by = so.followupdate.Value
                Else
                    upd.due_by = fdticket.due_by
                End If
            Else
                upd.due_by = fdticket.due_by
            End If


            _rclient.setAuth(Me.APIKEY, "")
            Dim url As String = buildAPIUrl(String.Format("/api/v2/tickets/{0}", ticid))
            Dim postjson As String = AppCore.DataTransfer.SerializeJson(upd, False, False, True)
            ' The PUT body holds only description and due_by, since FreshdeskTicketUpdate has no
            ' other properties.
            Dim jsonresult As String = _rclient.WebPUTJson(url, postjson)
            Dim objresult As FreshdeskTicket = AppCore.DataTransfer.DeSerializeJson(Of FreshdeskTicket)(jsonresult)

            ' The updated ticket's requester_id identifies the contact, which then gets the
            ' order's current name, phone and address.
            Dim cont As New FreskdeskContact

            cont.id = objresult.requester_id
            cont.name = so.contact_name
            cont.phone = so.contact_number
            cont.address = so.customer_address

            UpdateContact(ddx, cont)

        Catch ex As RestWebException
            ' A missing ticket is ignored. Any other REST error is wrapped by CreateException,
            ' including one raised inside UpdateContact.
            If ex.statuscode = Net.HttpStatusCode.NotFound Then
                'If ticket is not found, ignore
                Exit Sub
            Else
                Throw CreateException(ex)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns the linked ticket if it can still be fetched; otherwise creates a new one, maps it
    ''' to the order and fills in the requester contact. orderref_override, when not empty, replaces
    ''' the customer order number in both the subject and the custom field.
    ''' </summary>
    Public Function GetOrCreateSalesOrderTicket(ddx As MelreDorContext, so As Qu_Sales_Order, Optional orderref_override As String = Nothing) As FreshdeskTicket
        Dim entty As Core_Brisavex_Entitytype = Core_Brisavex_Entitytype.Freshdesk_SalesOrderTicket(ddx)
        Dim sublookup As Core_Brisavex_SubscribeLookup = Core_Brisavex_Subscribe.forEntity(ddx, entty, Nothing)
        Dim sub1 As Core_Brisavex_Subscribe = sublookup.ByLocalID(ddx, so.salesorderno)

        ' If no link exists, or the linked ticket returns NotFound, control falls through to the
        ' creation code below.
        If sub1 Is Nothing Then
            'No existing link do nothing
        Else
            'A link exists
            Try
                'Get the Freshdesk Ticket
                Dim existingticket As FreshdeskTicket = GetTicket(sub1.remote_id)
                'Return It
                Return existingticket
            Catch ex As RestWebException
                ' The bare Throw rethrows the original RestWebException unwrapped, unlike the
                ' other methods, which pass errors through CreateException.
                If ex.statuscode <> Net.HttpStatusCode.NotFound Then
                    'Throw all errors other than NOT Found
                    Throw
                End If

                'Continue with the process to Create a new one.
            End Try

        End If


        'Create a new Ticket
        Dim subject As String = GetOrderSubject(ddx, so.salesorderno, AppCore.Utils.coalesceEmpty(orderref_override, so.customer_orderno), so.contact_name)
        Dim updlines As New List(Of String)
        If so.salesorderstatusno IsNot Nothing Then
            so.loadSalesorderstatus(False, False)
            updlines.Add(String.Format("Sales Order Status: {0}", so.Salesorderstatus.description))
        End If

        'Append all shipping Types, IF there are any.
        so.Details.Load(Nothing, False)
        For Each dlx As Qu_Sales_Order_Detail In so.Details
            If dlx.stockno IsNot Nothing Then
                If dlx.stockno.Value = ddx.Config.getConfigInt("integrate.prestashop.shipping_stockno") Then
                    updlines.Add(String.Format("Shipping: {0}", dlx.description))
                End If
            End If
        Next

        Dim descr As String = AppCore.Utils.nl2br(String.Join(vbNewLine, updlines))


        ' Init must run first: it sets the default due dates and the ticket type, and the
        ' follow-up check below compares against the fr_due_by it sets.
        Dim fdticketcrx As New FreshdeskTicketCreate
        fdticketcrx.Init(ddx)
        fdticketcrx.email = so.contact_email
        fdticketcrx.subject = subject
        fdticketcrx.description = descr
        fdticketcrx.priority = FresdeskTicketPriority.Medium
        fdticketcrx.source = FresdeskTicketSource.Portal
        fdticketcrx.status = FresdeskTicketStatus.Open

        'Add Tag if exists
        Dim tagname As String = ddx.Config.getConfigStr("integrate.freshdesk.newticket.tag", True)
        If Not String.IsNullOrEmpty(tagname) Then
            fdticketcrx.tags.Add(tagname)
        End If
        ' A follow-up date earlier than the first-response due time is ignored, and the
        ' default from Init (midnight two days ahead) stays.
        If so.followupdate IsNot Nothing AndAlso so.followupdate.Value >= fdticketcrx.fr_due_by Then
            'Follow up date, If there is
            fdticketcrx.due_by = so.followupdate.Value
        End If

        'Add Group to have more control.
        Dim groupid As Long = ddx.Config.getConfigBigInt("integrate.freshdesk.newticket.group")
        ' For a Long, Nothing is 0, so this test means "a non-zero group id is configured"; a
        ' value of 0 leaves group_id null.
        If groupid <> Nothing Then
            fdticketcrx.group_id = groupid
        End If

        'Add Custom Field
        Dim customfld_customer_ordernumber As String = ddx.Config.getConfigStr("integrate.freshdesk.newticket.order_reference", True)
        ' The config value is the name of the custom field, and the order reference is stored
        ' under that key.
        If Not String.IsNullOrEmpty(customfld_customer_ordernumber) Then
            'CustomFld Value
            Dim customer_ordernumber As String = AppCore.Utils.coalesceEmpty(orderref_override, so.customer_orderno)
            fdticketcrx.custom_fields(customfld_customer_ordernumber) = customer_ordernumber
        End If


        ' If creation throws, the mapping below is never written, so a later call tries to create
        ' the ticket again.
        Dim ticket As FreshdeskTicket = CreateTicket(fdticketcrx)

        'Create Link to allow to update tickets when something happens to the SO
        sublookup.SetMap(ddx, ticket.id, so.salesorderno)

        'Update Contact - to load the Phone/Address/Etc. (for viewing, no need to load the Phone code/Tel Code at this point in time, just the number itself. to speed up the ticket creation)
        Dim cont As New FreskdeskContact

        ' The contact update runs after the mapping is saved, so a failure here still leaves the
        ' order linked to the new ticket.
        cont.id = ticket.requester_id
        cont.name = so.contact_name
        cont.phone = so.contact_number
        cont.address = so.customer_address

        UpdateContact(ddx, cont)

        Return ticket
    End Function

    ''' <summary>
    ''' Fills the configured subject template with the values named order_number, order_ref and
    ''' customer_name.
    ''' </summary>
    Private Function GetOrderSubject(ddx As MelreDorContext, order_number As Integer, order_ref As String, customer_name As String) As String
        Dim subj_template As String = ddx.Config.getConfigStr("integrate.freshdesk.newticket.subject", True)

        Dim args As New Dictionary(Of String, String)
        ' The Integer is converted to its decimal string when stored, so order 999 becomes "999".
        args("order_number") = order_number
        args("order_ref") = order_ref
        args("customer_name") = customer_name

        Return AppCore.Utils.TemplateCurlyBrackets(subj_template, args)
    End Function

    ''' <summary>
    ''' The email is URL-escaped into the query string. The first contact in the result is returned,
    ''' or Nothing when the list is empty.
    ''' </summary>
    Public Function FindContactByEmail(ddx As MelreDorContext, email As String) As FreskdeskContact
        Try
            _rclient.setAuth(Me.APIKEY, "")
            Dim url As String = buildAPIUrl(String.Format("/api/v2/contacts?email={0}", Uri.EscapeDataString(email)))
            Dim jsonresult As String = _rclient.WebGetJson(url)
            Dim objresultlist As List(Of FreskdeskContact) = AppCore.DataTransfer.DeSerializeJson(Of List(Of FreskdeskContact))(jsonresult)

            If objresultlist.Count > 0 Then
                Return objresultlist(0)
            Else
                Return Nothing
            End If
        Catch ex As RestWebException
            Throw CreateException(ex)
        End Try
    End Function

    ''' <summary>
    ''' Only name, phone and address are sent. A NotFound response returns the contact that was
    ''' passed in, unchanged, instead of failing.
    ''' </summary>
    Public Function UpdateContact(ddx As MelreDorContext, contact As FreskdeskContact) As FreskdeskContact
        Try
            _rclient.setAuth(Me.APIKEY, "")
            Dim url As String = buildAPIUrl(String.Format("/api/v2/contacts/{0}", contact.id))
            Dim contactupdate As New FreskdeskContactUpdate
            contactupdate.name = contact.name
            contactupdate.phone = contact.phone
            contactupdate.address = contact.address
            Dim postjson As String = AppCore.DataTransfer.SerializeJson(contactupdate, False, False, True)
            Dim jsonresult As String = _rclient.WebPUTJson(url, postjson)
            Return AppCore.DataTransfer.DeSerializeJson(Of FreskdeskContact)(jsonresult)
        Catch ex As RestWebException
            If ex.statuscode = Net.HttpStatusCode.NotFound Then
                'If contact is not found, Ignore
                Return contact
            Else
                Throw CreateException(ex)
            End If
        End Try

    End Function


    ''' <summary>
    ''' Exercises the main flows in order: create a ticket, reply to it using the new ticket id,
    ''' look up the requester by email, then update that contact with sample details.
    ''' </summary>
    Public Function CreateTestTicketAndReply(ddx As MelreDorContext) As FreshdeskTicket
        'TEST
        Dim testemail As String = "test@example.com"
        Dim fdticketcrx As New FreshdeskTicketCreate
        fdticketcrx.Init(ddx)
        fdticketcrx.email = testemail
        fdticketcrx.subject = String.Format("[Test] {0}", GetOrderSubject(ddx, 999, "ABC123", "Sam Sample"))
        fdticketcrx.description = String.Format("Test Ticket Description")
        fdticketcrx.priority = FresdeskTicketPriority.Medium
        fdticketcrx.source = FresdeskTicketSource.Portal
        fdticketcrx.status = FresdeskTicketStatus.Open

        'Add Tag if exists
        Dim tagname As String = ddx.Config.getConfigStr("integrate.freshdesk.newticket.tag", True)
        If Not String.IsNullOrEmpty(tagname) Then
            fdticketcrx.tags.Add(tagname)
        End If

        'Add Group to have more control.
        Dim groupid As Long = ddx.Config.getConfigBigInt("integrate.freshdesk.newticket.group")
        If groupid <> Nothing Then
            fdticketcrx.group_id = groupid
        End If

        'Add Custom Field
        Dim customfld_customer_ordernumber As String = ddx.Config.getConfigStr("integrate.freshdesk.newticket.order_reference", True)
        If Not String.IsNullOrEmpty(customfld_customer_ordernumber) Then
            'CustomFld Value
            Dim customer_ordernumber As String = "ABC123"
            fdticketcrx.custom_fields(customfld_customer_ordernumber) = customer_ordernumber
        End If


        Dim ticket As FreshdeskTicket = CreateTicket(fdticketcrx)

        AddReply(ticket.id, "a <b>test</b> reply")


        ' The lookup uses the same email the ticket was created with.
        Dim fcust As FreskdeskContact = FindContactByEmail(ddx, fdticketcrx.email)
        fcust.name = "Sam Sample"
        fcust.phone = "555 123 789"
        fcust.address = AppCore.Utils.ListToLines(New String() {"1600 Pennsylvania Avenue", "Washington, D.C", "20500", "United States Of America"})
        UpdateContact(ddx, fcust)

        Return ticket
    End Function


End Class

''' <summary>
''' Request body for ticket creation, and the base class for FreshdeskTicket. custom_fields and tags
''' start as empty collections, so callers can add to them directly.
''' </summary>
Public Class FreshdeskTicketCreate
    Public Property name As String
    Public Property email As String
    Public Property phone As String
    Public Property subject As String
    Public Property type As String
    Public Property status As FresdeskTicketStatus
    Public Property priority As FresdeskTicketPriority
    Public Property description As String
    Public Property custom_fields As New Dictionary(Of String, String)
    Public Property source As FresdeskTicketSource
    Public Property tags As New List(Of String)
    Public Property due_by As DateTime
    Public Property fr_due_by As DateTime
    Public Property group_id As Long? = Nothing

    ''' <summary>
    ''' Sets the default due dates and reads the ticket type from configuration.
    ''' </summary>
    Public Sub Init(ddx As MelreDorContext)

        ' For example, Init at 15:30 sets fr_due_by to 16:30 the same day and due_by to midnight
        ' at the start of the day two days later.
        Me.fr_due_by = DateTime.Now.AddHours(1)
        Me.due_by = DateTime.Today.AddDays(2)
        Me.type = ddx.Config.getConfigStr("integrate.freshdesk.newticket.type", True)

        ' An empty configured type is replaced with Nothing instead of being kept as an empty
        ' string.
        If String.IsNullOrEmpty(Me.type) Then
            Me.type = Nothing
        End If
    End Sub

End Class

''' <summary>
''' Adds the server-assigned id, requester_id and created_at to the creation fields, so one class
''' can hold tickets that are read back.
''' </summary>
Public Class FreshdeskTicket
    Inherits FreshdeskTicketCreate
    Public Property id As Long
    Public Property requester_id As Long
    Public Property created_at As DateTime
End Class

''' <summary>
''' Holds only the two fields that UpdateSalesOrderTicket changes through PUT.
''' </summary>
Public Class FreshdeskTicketUpdate
    Public Property description As String
    Public Property due_by As DateTime

End Class

Public Class FreshdeskAgent
    Public Property id As Long
    Public Property available As Boolean
End Class

''' <summary>
''' The reply's HTML body, as posted by AddReply; FreshdeskReply adds the id returned by the server.
''' </summary>
Public Class FreshdeskReplyCreate
    Public Property body As String
End Class
Public Class FreshdeskReply
    Inherits FreshdeskReplyCreate
    Public Property id As Long
End Class

Public Class FreskdeskTicketFieldChoice
    Public Property id As Long
    Public Property value As String
End Class

''' <summary>
''' Field definition. choices starts as an empty list, so a response without choices still gives a
''' usable list.
''' </summary>
Public Class FreskdeskTicketField
    Public Property id As Long
    Public Property name As String
    Public Property label As String
    Public Property choices As New List(Of FreskdeskTicketFieldChoice)

End Class

Public Class FreskdeskGroup
    Public Property id As Long
    Public Property name As String
End Class

''' <summary>
''' Shape of a 400 response body, which CreateException reads to build its per-field messages.
''' </summary>
Public Class FreskdeskInvalidRequest
    Public Property description As String
    Public Property errors As New List(Of ErrorDetail)
    Public Class ErrorDetail
        Public Property field As String
        Public Property message As String
        Public Property code As String
    End Class
End Class
