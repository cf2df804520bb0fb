' Keeps a customer's license rows in step with the license web server and maps rows to and from
' application license objects. SyncCustomerANA makes two exchanges. It first fetches the server's
' licenses, folds their serveruid and active flag into matching rows, and saves server-only active
' licenses locally. It then posts every active license with the customer's details and applies the
' reply's uids and flags. GetAppLicense and FromAppLicense convert between a row and a license
' object.
Imports AppCore
Imports melredor.DD

Namespace App
Public Class Si_License
    Inherits melredor.DD.App.Si_License

    Shared Sub SyncCustomerANA(ddx As MelreDorContext, customerno As Integer)
        Dim url As String = String.Format("{0}/license/sync_customer/{1}", LicenseInternet.serverurl, customerno)
        ' Sync customer - at webserver
        ServiceStack.Text.JsConfig.DateHandler = ServiceStack.Text.DateHandler.ISO8601
        Dim outboundser As New ServiceStack.Text.JsonSerializer(Of SyncCustomerPayload)()
        Dim inboundser As New ServiceStack.Text.JsonSerializer(Of SyncCustomerResult)()
        Dim dbm = ddx.Load(Of Customer.Dbmaster)(customerno)
        Dim q As New MelreDorQuery(Of Si_License)(ddx)
        q.AddWhere("customerno", customerno)
        q.Run()
        Dim mylicenses As MelreDorBindingList(Of Si_License) = q.List

        Dim payload As New SyncCustomerPayload
        payload.customerno = customerno
        payload.is_suspended = dbm.is_suspended
        payload.customername = dbm.name
        payload.customercode = dbm.dbcode
        payload.clientid = dbm.LicenseClientID
        ' The first request only fetches the server's current list; the payload built above is not
        ' sent until the post below.
        Dim resultstring As String = Utils.GetWebPageAsString(url)
        Dim result As melredor.App.Si_License.SyncCustomerResult = inboundser.DeserializeFromString(resultstring)
        'NEED to save the new licences as they have been saved on the server, and assign the correct license uid to the corresponding client in SI serve RDB

        For Each dict In result.licenses
            Dim newone As New Si_License
            newone._FromDictionary(dict, True)
            For Each oldone In mylicenses
                If oldone.licenseno = newone.licenseno Then
                    ' A serveruid already stored locally is kept in this pass, but the active flag
                    ' always follows the server.
                    If Not String.IsNullOrEmpty(newone.serveruid) AndAlso String.IsNullOrEmpty(oldone.serveruid) Then
                        oldone.serveruid = newone.serveruid
                    End If
                    oldone.is_active = newone.is_active
                    ddx.Save(oldone)
                End If
            Next
            ' A license the server reports with licenseno 0 has no local row; only active ones are
            ' copied, read again from the dictionary with False.
            If newone.licenseno = 0 And newone.is_active Then
                'This is a new active license on the server
                'We know it is a serverUPDATE as the server record (if existing) will be processed later by the for each loop below
                Dim newone2 As New Si_License
                newone2._FromDictionary(dict, False)
                ' If another row already holds this serveruid, the note of the lowest-numbered
                ' such row is appended after the server's note, so server note "A" and stored note
                ' "B" give "A B".
                Dim notes = ddx.getSQLvalues("select nota from SI_LICENSE where SERVERUID = @uid order by LICENSENO asc rows 1 ", New With {.uid = newone2.serveruid})
                If notes.Count = 1 Then
                    Dim s As String = CStr(notes(0)("nota"))
                    newone2.nota = String.Format("{0} {1}", newone2.nota, s)
                End If
                ddx.Save(newone2)
                'Add to mylicenses collection as the following code adds active licenses outstanding on the server
                mylicenses.Add(newone2)
            End If
        Next
        ' Only active licenses go into the payload, including any just created from the server.
        For Each lic In mylicenses
            If lic.is_active Then
                payload.licenses.Add(lic._ToDictionary)
            End If
        Next

        ' In this second exchange the reply's serveruid replaces the local one for each matching
        ' licenseno, with no empty check as in the first pass.
        resultstring = Utils.WebPost(url, outboundser.SerializeToString(payload))
        result = inboundser.DeserializeFromString(resultstring)
        For Each dict In result.licenses
            Dim newone As New Si_License
            newone._FromDictionary(dict, True)
            For Each oldone In mylicenses
                If oldone.licenseno = newone.licenseno Then
                    oldone.serveruid = newone.serveruid
                    oldone.is_active = newone.is_active
                    ddx.Save(oldone)
                End If
            Next
        Next
    End Sub

    Class SyncCustomerPayload
        Public Property licenses As New List(Of Dictionary(Of String, Object))
        Public Property customerno As Integer
        Public Property is_suspended As Boolean
        Public Property customername As String
        Public Property customercode As String
        Public Property clientid As String
    End Class

    Class SyncCustomerResult
        Public Property licenses As New List(Of Dictionary(Of String, Object))
        Public Property result As String
    End Class

    ''' <summary>
    ''' A stored license file wins; the key is used only when the file text is null or empty.
    ''' </summary>
    Public Function GetAppLicense() As AppCore.License
        If Not String.IsNullOrEmpty(licensefile) Then
            Return License.ForLicenseFile(licensefile)
        End If
        Return License.ForLicenseKey(licensekey)
    End Function

    Sub FromAppLicense(ddx As MelreDorContext, custno As Integer, applicense As AppCore.License)
        ' The number fed to key generation is the current highest licenseno, or 1 when the table
        ' has none.
        Dim newlicenseno = Utils.coalesce(ddx.getSQLvalueInt("select max(licenseno) from SI_LICENSE"), 1)
        applicense.license_code = applicense.GenerateLicenseKeyVersionAuto(newlicenseno)
        Me.customerno = custno
        Me.expirydate = applicense.ExpiryDate
        Me.editionstr = applicense.ProgramVariantString
        Me.companycount = applicense.CompanyCount
        Me.computercount = applicense.ComputerCount
        Me.date_license_issued = Date.Today
        Me.licensekey = applicense.license_code
        Me.is_active = True

        Me.licensefile = LicenseFileV1.LicenseFileString(applicense)

    End Sub

    ReadOnly Property EmployeeCode As String
        Get
            ' Without an employee number no employee is loaded and the code is Nothing.
            If employeeno.HasValue Then
                Me.loadEmployee()
                Return Me.Employee.empcode
            End If
            Return Nothing
        End Get
    End Property
End Class
End Namespace
