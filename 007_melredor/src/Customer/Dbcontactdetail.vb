' Holds a contact person's details under a Dbmaster customer. Init sets the permission defaults,
' and every property change re-runs isValid, which checks only the email format.
' LogEmailConversation records an email as a conversation on the owning customer. FindByEmail
' looks contacts up case-insensitively, and the transport methods convert the row to and from a
' dictionary through shared helpers.
Imports ServiceStack.Text
Namespace Customer
Public Class Dbcontactdetail
    Inherits DD.Customer.Dbcontactdetail
    Implements IDetailObject(Of Dbmaster)
    Implements ITransportableDictionary


#Region "==================================================================== detail stuff"

    Public Sub setParent(ob As Dbmaster) Implements IDetailObject(Of Dbmaster).setParent
        setCust(ob)
    End Sub
#End Region

#Region "init and default values"
    ''' <summary>
    ''' New contacts allow email and calls by default, but are not accounts contacts and do not
    ''' receive quotes.
    ''' </summary>
    Public Overridable Sub Init()
        Me.allowemail = True
        Me.allowcalls = True
        Me.accounts = False
        Me.receive_quote = False
    End Sub

#End Region

#Region "========================================================= Validation related"

    ''' <summary>
    ''' True only when the cell number, email and name are all empty; all other fields are ignored.
    ''' </summary>
    Public ReadOnly Property IsEmpty As Boolean
        Get
            If String.IsNullOrEmpty(cellno) And String.IsNullOrEmpty(emailaddress) And String.IsNullOrEmpty(name) Then
                Return True
            End If
            Return False
        End Get
    End Property

    Public Overloads Function isValid() As Boolean
        Me.ClearErrors()

        ' Email is optional: Nothing or an empty string skips the format check entirely.
        If Not String.IsNullOrEmpty(Me.emailaddress) Then
            If Not AppCore.Utils.isValidEmail(Me.emailaddress) Then
                Me.SetColumnError("emailaddress", "Invalid Email Address")
                Return False
            End If
        End If

        Return True
    End Function


    ''' <summary>
    ''' Revalidates on every change so the email error appears while editing.
    ''' </summary>
    Private Sub Dbcontactdetail_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
        Me.isValid()
    End Sub
#End Region


    ''' <summary>
    ''' Needs _ddx to be set. The new conversation takes the current user and time from Init.
    ''' </summary>
    Public Sub LogEmailConversation(subject As String, body As String)
        Dim cconv As New Dbconversations
        cconv.Init(_ddx)

        ' The subject and body are joined with a CRLF into the note text.
        cconv.nota = subject & vbCrLf & body
        cconv.typeno = Dbconvtype.Email
        ' The customer and its conversation list are loaded before the Add, so the list Save
        ' includes the existing rows as well as the new one.
        Me.loadCust()
        Me.Cust.Conversations.Load()
        Me.Cust.Conversations.Add(cconv)

        _ddx.BeginSave()
        Me.Cust.Conversations.Save(_ddx)
        _ddx.EndSave()
    End Sub

    ''' <summary>
    ''' Locate all records for given email address
    ''' </summary>
    ''' <param name="ddx">Db Context</param>
    ''' <param name="email">Email</param>
    ''' <returns>Data as efficient melredor list</returns>
    ''' <remarks></remarks>
    Public Shared Function FindByEmail(ddx As MelreDorContext, email As String) As MelreDorBindingList(Of Dbcontactdetail)
        ' Trim throws on a Nothing email. The match is case-insensitive and can return several
        ' contacts.
        email = email.Trim()
        Dim qry As New MelreDorQuery(Of Dbcontactdetail)(ddx)
        qry.addWhereStringInsensitive("emailaddress", email)
        qry.Run()
        Return qry.List
    End Function

    Public Function GetTransportableDictionary() As Generic.Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        Return TransportDictionary(Of Dbcontactdetail)(Me)
    End Function

    Public Sub LoadFromTransportableDictionary(d As System.Collections.Generic.Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        BaseLoadFromTransportableDictionary(Of Dbcontactdetail)(Me, d)
    End Sub
End Class
End Namespace
