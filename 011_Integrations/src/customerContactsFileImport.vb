' Imports customer contacts from a file, one row at a time. The constructor maps the customer code
' column, which is required, and optional email, cell, note and name columns. The OnRow handler
' finds the row's customer through a per-instance cache. It then fills blanks on a matching
' contact or adds a new contact, saving through the row's context. Rows whose customer code is not
' found are reported in Notices and skipped.
Imports melredor.MelreDorContext
Imports melredor.DD

Public Class CustomerContactsFileImport
      Inherits FileImportBase



      ''' <summary>
      ''' Caches customer lookups by code for the life of the importer, including Nothing results,
      ''' so an unknown code is only queried once.
      ''' </summary>
      Private _dbcodecustomer_cache As New Dictionary(Of String, melredor.Customer.Dbmaster)
      Public Sub New()

            ' Registers a mapping under its key and returns it, so the caller can set flags such
            ' as Required.
            Dim mapColumn = Function(descr As String, code As String)
                                Dim mapping As New ColumnImportMapping
                                mapping.Key = code
                                mapping.Description = descr
                                ColumnMapping.Add(mapping)
                                Return mapping
                            End Function

        mapColumn("Customer Code", "dbcode").Required = True
        mapColumn("Email", "email")
        mapColumn("Cell", "cell")
        mapColumn("Note", "note")
            mapColumn("Name", "name")

        End Sub

      Private Sub CustomerContactsFileImport_OnRow(ByVal ddx As melredor.MelreDorContext, ByVal row As Dictionary(Of Integer, String)) Handles Me.OnRow


            Dim dbcode = getValue("dbcode", row)
            Dim email = getValue("email", row)
            Dim cell = getValue("cell", row)
            Dim note = getValue("note", row)
        Dim name = getValue("name", row)

        Dim dbm As melredor.Customer.Dbmaster
        ' Both found and not-found results go into the cache.
        If _dbcodecustomer_cache.ContainsKey(dbcode) Then
            dbm = _dbcodecustomer_cache(dbcode)
        Else
            dbm = melredor.Customer.Dbmaster.forDbCode(ddx, dbcode)
            _dbcodecustomer_cache(dbcode) = dbm
        End If

        If dbm Is Nothing Then
            Notices.Add($"Customer Code {dbcode} Not Found")
            Return

        End If

        If Not String.IsNullOrEmpty(email) Then email = email.ToLower.Trim
        If Not String.IsNullOrEmpty(cell) Then cell = cell.ToLower.Trim


        Dim fnd As Boolean = False

        dbm.Contacts.Load(ddx)
        For Each contact In dbm.Contacts
            ' A contact matches when a non-empty email or a non-empty cell equals its stored
            ' value, and only the first match is used.
            If (Not String.IsNullOrEmpty(email) And contact.emailaddress = email) Or
             (Not String.IsNullOrEmpty(cell) And contact.cellno = cell) Then
                fnd = True
                ' Only blank fields are filled, so existing contact data is never overwritten.
                If String.IsNullOrEmpty(contact.cellno) Then contact.cellno = cell
                If String.IsNullOrEmpty(contact.emailaddress) Then contact.emailaddress = email
                If String.IsNullOrEmpty(contact.nota) Then contact.nota = note
                If String.IsNullOrEmpty(contact.name) Then contact.name = name

                ddx.Save(contact)
                Exit For
            End If
        Next

        ' New contacts get all four permission and role flags switched on.
        If Not fnd Then
            Dim contact As New melredor.Customer.Dbcontactdetail
            contact.setCust(dbm)
            contact.cellno = cell
            contact.emailaddress = email
            contact.nota = note
            contact.allowcalls = True
            contact.allowemail = True
            contact.accounts = True
            contact.receive_quote = True
            contact.name = name
            dbm.Contacts.Add(contact)
            ddx.Save(contact)
        End If


    End Sub


End Class
