' Maps each row of a Firebird query over customers, their contacts, one address per customer and
' several lookup tables onto an object with 55 named fields, plus a birthday worked out from two
' of them. Rows arrive through _FromSQLReader, which finds each column by name through colidx, or
' through _FromDictionary. _ToDictionary writes every field back out under the same keys. All
' three read and write the private backing fields, so a change to a property setter does not
' change how rows load. The field names are the shared contract: the SQL aliases, _Fields and
' every loader must use the same set.
#Region " Imports "

Imports System.Runtime.Serialization
Imports melredor.DBConstants
Imports AppCore
Imports AppCore.DBHelpers
Imports BackendServiceClient

#End Region

Namespace Queries
''' <summary>
''' One row of the customer-and-contact join: customer master, contact detail, one address, sales
''' rep and lookup descriptions. The loaders write backing fields directly, so loading from a reader
''' or a dictionary raises no PropertyHasChanged. Only property setters do.
''' </summary>
Public Class customer_contact_lookup
  Inherits DDBaseGeneric(Of customer_contact_lookup)

#Region " Schema Code "

  ''' <summary>
  ''' Birthday in the current calendar year, recomputed on every read from birthday_day and
  ''' birthday_month. For day 29, month 2 it gives 28 Feb in 2023 and 29 Feb in 2024. A birthday
  ''' already passed this year still comes back as that past date, not next year's.
  ''' </summary>
  Public ReadOnly Property birthday_thisyear As Date?
    Get
      ' Any exception from the date calls is swallowed and reported as no birthday, so callers see
      ' the same Nothing for unset and unusable parts.
      Try
        ' Returns Nothing unless both parts are present and non-zero. A zero in either part is
        ' treated the same as a missing value.
        If birthday_day.HasValue AndAlso birthday_month.HasValue Then
          ' And, not AndAlso, evaluates both tests, which does no harm here because both parts are
          ' known to hold values. Excluding zero also keeps DateSerial from reading day 0 as the
          ' last day of the previous month, or month 0 as December of the previous year. A
          ' negative day or month still passes this test and is not touched by the cap below, so
          ' DateSerial counts it back from the start of the month or year.
          If birthday_day <> 0 And birthday_month <> 0 Then
            ' The implicit narrowing from Integer? to Integer only works because HasValue was
            ' checked above. Outside that check, a missing day would throw
            ' InvalidOperationException.
            Dim day As Integer = birthday_day
            ' The day is capped at the Day of the month-end date from Utils.DateLastDayOfMonth.
            ' DateSerial does not reject an overlong day but rolls it forward: DateSerial(year, 4,
            ' 31) gives 1 May. Without the cap, a 31 April birthday would land in May instead of
            ' on 30 April.
            Dim lastmonthday = Utils.DateLastDayOfMonth(DateSerial(Date.Today.Year, birthday_month, 1))

            ' Example: day 31, month 6. The month-end date for June has Day 30, and 31 is greater,
            ' so day becomes 30 and the result is 30 June of the current year. Day 15 of June is
            ' not above 30 and passes through unchanged.
            If day > lastmonthday.Day Then
              day = lastmonthday.Day
            End If
            ' DateSerial also rolls an out-of-range month into another year, so month 13 yields a
            ' January date of next year rather than an exception reaching the Catch.
            Return DateSerial(Date.Today.Year, birthday_month, day)
          End If
        End If
      Catch ex As Exception
        ' Anything thrown by Utils.DateLastDayOfMonth or DateSerial ends here. One case is a month
        ' value so large that the rolled-forward date goes past the last year Date can represent.
        Return Nothing
      End Try
      ' Reached when either part is missing or is zero. These cases return without calling Utils
      ' or DateSerial, so they never go through the exception path.
      Return Nothing
    End Get
  End Property

#Region " Schema "

  ''' <summary>
  ''' Query Hash
  ''' </summary>
  <IgnoreDataMember()>
  Public ReadOnly Property __qhash As String
    Get
      ' A fixed literal, not computed from __SQL_Select_All, so editing the SQL text leaves it
      ' unchanged.
      Return "e0fe81d28f7b098fd4ead0728eaecf6a7ffbaaf3"
    End Get
  End Property

  ''' <summary>
  ''' No table is named, and the primary key is always Nothing with its setter discarding any value.
  ''' This type has no single table or key column of its own.
  ''' </summary>
  <IgnoreDataMember()>
  Public Overrides ReadOnly Property __table As String
    Get
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' custno repeats once per contact, and contactno is null for customers without contacts, so
  ''' neither column alone identifies a row of this query.
  ''' </summary>
  <IgnoreDataMember()>
  Public Overrides Property __primarykey As Object
    Get
      Return Nothing
    End Get
    Set(ByVal value As Object)
    End Set
  End Property

  ''' <summary>
  ''' __pkcolname gives an empty string, while __table and __primarykey give Nothing. The three
  ''' members therefore express the absent table and key in two different ways.
  ''' </summary>
  <IgnoreDataMember()>
  Public Overrides ReadOnly Property __pkcolname As String
    Get
      Return ""
    End Get
  End Property

  ''' <summary>
  ''' Read from DBMASTER, the table the query starts from, so every contact row of one customer
  ''' carries the same custno. The setter below is the pattern that all Integer? and Date?
  ''' properties of the class repeat.
  ''' </summary>
  <DataMember()>
  Public Overridable Property custno As Integer?
    Get
      Return _custno
    End Get
    Set(ByVal value As Integer?)
      ' Setters raise PropertyHasChanged only on a real change, so assigning the current value
      ' again is silent. For nullable fields, both-null counts as unchanged, while null to a value
      ' or back counts as a change.
      Dim hasChanged = False
      If Not value.HasValue Then
        If _custno.HasValue Then
          hasChanged = True
        End If
      Else
        ' Nullable Equals compares the wrapped values. 5 replaced by 5 is silent; 5 replaced by 6
        ' raises the change.
        If Not value.Equals(_custno) Then
          hasChanged = True
        End If
      End If

      ' The field is assigned before PropertyHasChanged, so a handler reading the property sees
      ' the new value.
      If (hasChanged) Then
        ' The field is written only inside this If, so assigning the value already held skips both
        ' the write and the notification.
        _custno = value
        PropertyHasChanged("custno")
      End If
    End Set
  End Property
  Private _custno As Integer?

  ''' <summary>
  ''' Filled from DBCONTACTDETAIL.NAME. On the single row the LEFT JOIN produces for a customer with
  ''' no contacts, it loads as Nothing, and the customer's own name is then in customer_name, not
  ''' here. The setter below is the pattern that every String property of the class repeats.
  ''' </summary>
  <DataMember()>
  Public Overridable Property contact_name As String
    Get
      Return _contact_name
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _contact_name IsNot Nothing Then
          hasChanged = True
        End If
      Else
        ' String.Equals is ordinal and case-sensitive. "smith" replacing "Smith", or a value
        ' gaining a trailing space, counts as a change. An empty string replacing Nothing also
        ' counts, and the reverse too.
        If Not value.Equals(_contact_name) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _contact_name = value
        PropertyHasChanged("contact_name")
      End If
    End Set
  End Property
  Private _contact_name As String

  ''' <summary>
  ''' The contact's address from DBCONTACTDETAIL.EMAILADDRESS, not a customer-level one. Like the
  ''' other contact columns, it is Nothing on the row of a customer without contacts.
  ''' </summary>
  <DataMember()>
  Public Overridable Property emailaddress As String
    Get
      Return _emailaddress
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _emailaddress IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_emailaddress) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _emailaddress = value
        PropertyHasChanged("emailaddress")
      End If
    End Set
  End Property
  Private _emailaddress As String

  ''' <summary>
  ''' DBMASTER.DBCODE is a customer column, so it repeats unchanged across all of that customer's
  ''' contact rows.
  ''' </summary>
  <DataMember()>
  Public Overridable Property dbcode As String
    Get
      Return _dbcode
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _dbcode IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_dbcode) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _dbcode = value
        PropertyHasChanged("dbcode")
      End If
    End Set
  End Property
  Private _dbcode As String

  ''' <summary>
  ''' DBMASTER.NAME under the alias customer_name. The same column is the second fallback of name
  ''' and the last part of name_ext, so changing how the customer name is selected affects all three
  ''' fields.
  ''' </summary>
  <DataMember()>
  Public Overridable Property customer_name As String
    Get
      Return _customer_name
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _customer_name IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_customer_name) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _customer_name = value
        PropertyHasChanged("customer_name")
      End If
    End Set
  End Property
  Private _customer_name As String

  ''' <summary>
  ''' Coalesce picks the contact's name, then the customer's name, then the literal '[noname]'. A
  ''' contact named X gives X; no contact and customer Z gives Z; both null gives '[noname]'.
  ''' Because the last choice is a literal, a row loaded from the query never leaves this field
  ''' Nothing. Only a setter or a dictionary can set it to Nothing.
  ''' </summary>
  <DataMember()>
  Public Overridable Property name As String
    Get
      Return _name
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _name IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_name) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _name = value
        PropertyHasChanged("name")
      End If
    End Set
  End Property
  Private _name As String

  ''' <summary>
  ''' The query builds this from three parts: the contact name plus ' - ' when the trimmed contact
  ''' name is not empty, then the customer's first name plus a space when present, then
  ''' DBMASTER.NAME. Contact X, first name Y and customer Z give 'X - Y Z'; no contact gives 'Y Z';
  ''' no first name gives 'X - Z'. A contact name made only of spaces fails the trimmed length test
  ''' and gets no ' - '. Concatenating NULL in Firebird yields NULL, so a null customer NAME makes
  ''' the whole value Nothing.
  ''' </summary>
  <DataMember()>
  Public Overridable Property name_ext As String
    Get
      Return _name_ext
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _name_ext IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_name_ext) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _name_ext = value
        PropertyHasChanged("name_ext")
      End If
    End Set
  End Property
  Private _name_ext As String

  ''' <summary>
  ''' Description of the contact's job, found by matching DBCONTACTDETAIL.JOBDESCRIPTIONNO against
  ''' DBCONTACTJOBDESC.TYPENO. It is Nothing when the row has no contact or when the number matches
  ''' no job description.
  ''' </summary>
  <DataMember()>
  Public Overridable Property job As String
    Get
      Return _job
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _job IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_job) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _job = value
        PropertyHasChanged("job")
      End If
    End Set
  End Property
  Private _job As String

  ''' <summary>
  ''' Taken from DBMASTER.FIRSTNAME, so it is the first name on the customer record, not the
  ''' contact's. It also forms the middle part of name_ext.
  ''' </summary>
  <DataMember()>
  Public Overridable Property firstname As String
    Get
      Return _firstname
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _firstname IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_firstname) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _firstname = value
        PropertyHasChanged("firstname")
      End If
    End Set
  End Property
  Private _firstname As String

  ''' <summary>
  ''' DBCONTACTDETAIL.CONTACTNO. On the row built for a customer without contacts, every
  ''' DBCONTACTDETAIL column is null, so this loads as Nothing there. It is held as Integer? so that
  ''' state survives the load, unlike the contact's Boolean flags, which become False.
  ''' </summary>
  <DataMember()>
  Public Overridable Property contactno As Integer?
    Get
      Return _contactno
    End Get
    Set(ByVal value As Integer?)
      Dim hasChanged = False
      If Not value.HasValue Then
        If _contactno.HasValue Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_contactno) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _contactno = value
        PropertyHasChanged("contactno")
      End If
    End Set
  End Property
  Private _contactno As Integer?

  ''' <summary>
  ''' DBMASTER.AKTIEF, a customer flag repeated on every contact row. A null column and a stored
  ''' false both load as False, so the two cannot be told apart after loading.
  ''' </summary>
  <DataMember()>
  Public Overridable Property aktief As Boolean
    Get
      Return _aktief
    End Get
    Set(ByVal value As Boolean)
      Dim hasChanged = False
      ' Boolean fields have no null state, so only a flip between True and False raises a change.
      If Not _aktief = value Then
        hasChanged = True
      End If

      If (hasChanged) Then
        _aktief = value
        PropertyHasChanged("aktief")
      End If
    End Set
  End Property
  Private _aktief As Boolean

  ''' <summary>
  ''' Customer-level flag from DBMASTER.CASHCLIENT. It loads from null to False in the same way as
  ''' aktief.
  ''' </summary>
  <DataMember()>
  Public Overridable Property cashclient As Boolean
    Get
      Return _cashclient
    End Get
    Set(ByVal value As Boolean)
      Dim hasChanged = False
      If Not _cashclient = value Then
        hasChanged = True
      End If

      If (hasChanged) Then
        _cashclient = value
        PropertyHasChanged("cashclient")
      End If
    End Set
  End Property
  Private _cashclient As Boolean

  ''' <summary>
  ''' The customer's group number from DBMASTER. Its description arrives separately in groups
  ''' through the DBGROUPS join, so the two fields can disagree after a setter changes only one of
  ''' them.
  ''' </summary>
  <DataMember()>
  Public Overridable Property groupno As Integer?
    Get
      Return _groupno
    End Get
    Set(ByVal value As Integer?)
      Dim hasChanged = False
      If Not value.HasValue Then
        If _groupno.HasValue Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_groupno) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _groupno = value
        PropertyHasChanged("groupno")
      End If
    End Set
  End Property
  Private _groupno As Integer?

  ''' <summary>
  ''' DBMASTER.STATUSNO1, paired with status1descr from DBSTATUS1. Setting the number does not
  ''' refresh the description; only a new load does.
  ''' </summary>
  <DataMember()>
  Public Overridable Property statusno1 As Integer?
    Get
      Return _statusno1
    End Get
    Set(ByVal value As Integer?)
      Dim hasChanged = False
      If Not value.HasValue Then
        If _statusno1.HasValue Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_statusno1) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _statusno1 = value
        PropertyHasChanged("statusno1")
      End If
    End Set
  End Property
  Private _statusno1 As Integer?

  ''' <summary>
  ''' DBMASTER.STATUSNO2. Its DBSTATUS2 description is loaded twice, into both description and
  ''' status2descr.
  ''' </summary>
  <DataMember()>
  Public Overridable Property statusno2 As Integer?
    Get
      Return _statusno2
    End Get
    Set(ByVal value As Integer?)
      Dim hasChanged = False
      If Not value.HasValue Then
        If _statusno2.HasValue Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_statusno2) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _statusno2 = value
        PropertyHasChanged("statusno2")
      End If
    End Set
  End Property
  Private _statusno2 As Integer?

  ''' <summary>
  ''' DBCONTACTJOBDESC.TYPENO is also the join key. Whenever a job description was matched, it
  ''' equals the contact's JOBDESCRIPTIONNO. It is Nothing when the match failed or the contact is
  ''' missing.
  ''' </summary>
  <DataMember()>
  Public Overridable Property jobtypeno As Integer?
    Get
      Return _jobtypeno
    End Get
    Set(ByVal value As Integer?)
      Dim hasChanged = False
      If Not value.HasValue Then
        If _jobtypeno.HasValue Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_jobtypeno) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _jobtypeno = value
        PropertyHasChanged("jobtypeno")
      End If
    End Set
  End Property
  Private _jobtypeno As Integer?

  ''' <summary>
  ''' The query supplies a constant 0, cast to boolean_D, for this column, so no stored value is
  ''' ever read into it. Every row starts with the same value. Only the setter, or a dictionary that
  ''' carries the key, changes it afterwards.
  ''' </summary>
  <DataMember()>
  Public Overridable Property selected As Boolean
    Get
      Return _selected
    End Get
    Set(ByVal value As Boolean)
      Dim hasChanged = False
      If Not _selected = value Then
        hasChanged = True
      End If

      If (hasChanged) Then
        _selected = value
        PropertyHasChanged("selected")
      End If
    End Set
  End Property
  Private _selected As Boolean

  ''' <summary>
  ''' Contact-level permission from DBCONTACTDETAIL.ALLOWCALLS. On the row of a customer without
  ''' contacts it is null and loads as False, the same as for a contact who has calls turned off.
  ''' </summary>
  <DataMember()>
  Public Overridable Property allowcalls As Boolean
    Get
      Return _allowcalls
    End Get
    Set(ByVal value As Boolean)
      Dim hasChanged = False
      If Not _allowcalls = value Then
        hasChanged = True
      End If

      If (hasChanged) Then
        _allowcalls = value
        PropertyHasChanged("allowcalls")
      End If
    End Set
  End Property
  Private _allowcalls As Boolean

  ''' <summary>
  ''' Contact-level, from DBCONTACTDETAIL.ALLOWEMAIL, with the same null-to-False load as
  ''' allowcalls.
  ''' </summary>
  <DataMember()>
  Public Overridable Property allowemail As Boolean
    Get
      Return _allowemail
    End Get
    Set(ByVal value As Boolean)
      Dim hasChanged = False
      If Not _allowemail = value Then
        hasChanged = True
      End If

      If (hasChanged) Then
        _allowemail = value
        PropertyHasChanged("allowemail")
      End If
    End Set
  End Property
  Private _allowemail As Boolean

  ''' <summary>
  ''' The contact's cell number. No customer-level cell number is selected by the query, so a row
  ''' without a contact has none.
  ''' </summary>
  <DataMember()>
  Public Overridable Property cellno As String
    Get
      Return _cellno
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _cellno IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_cellno) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _cellno = value
        PropertyHasChanged("cellno")
      End If
    End Set
  End Property
  Private _cellno As String

  ''' <summary>
  ''' DBMASTER.LEADSTATUSNO, with its description in leadstatusdescr from DBLEADSTATUS. Setting one
  ''' does not change the other.
  ''' </summary>
  <DataMember()>
  Public Overridable Property leadstatusno As Integer?
    Get
      Return _leadstatusno
    End Get
    Set(ByVal value As Integer?)
      Dim hasChanged = False
      If Not value.HasValue Then
        If _leadstatusno.HasValue Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_leadstatusno) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _leadstatusno = value
        PropertyHasChanged("leadstatusno")
      End If
    End Set
  End Property
  Private _leadstatusno As Integer?

  ''' <summary>
  ''' DBMASTER.LEADRATINGNO, described by leadratingdescr through DBLEADRATING.
  ''' </summary>
  <DataMember()>
  Public Overridable Property leadratingno As Integer?
    Get
      Return _leadratingno
    End Get
    Set(ByVal value As Integer?)
      Dim hasChanged = False
      If Not value.HasValue Then
        If _leadratingno.HasValue Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_leadratingno) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _leadratingno = value
        PropertyHasChanged("leadratingno")
      End If
    End Set
  End Property
  Private _leadratingno As Integer?

  ''' <summary>
  ''' All address columns come from the one DBMASTERADDRESS row the subquery picks. When the
  ''' customer has no address of type 1 or 4, these fields are Nothing, and so are the suburb, town,
  ''' province and country names joined from that address.
  ''' </summary>
  <DataMember()>
  Public Overridable Property add1 As String
    Get
      Return _add1
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _add1 IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_add1) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _add1 = value
        PropertyHasChanged("add1")
      End If
    End Set
  End Property
  Private _add1 As String

  ''' <summary>
  ''' Second line of the same chosen address row. Because all lines come from one joined row, they
  ''' are never mixed between two addresses.
  ''' </summary>
  <DataMember()>
  Public Overridable Property add2 As String
    Get
      Return _add2
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _add2 IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_add2) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _add2 = value
        PropertyHasChanged("add2")
      End If
    End Set
  End Property
  Private _add2 As String

  <DataMember()>
  Public Overridable Property add3 As String
    Get
      Return _add3
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _add3 IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_add3) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _add3 = value
        PropertyHasChanged("add3")
      End If
    End Set
  End Property
  Private _add3 As String

  ''' <summary>
  ''' Looked up in C_SUBURB through the chosen address's SUBBURB column, spelled that way in the
  ''' query. It is Nothing when there is no qualifying address or the number has no C_SUBURB row.
  ''' </summary>
  <DataMember()>
  Public Overridable Property suburb As String
    Get
      Return _suburb
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _suburb IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_suburb) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _suburb = value
        PropertyHasChanged("suburb")
      End If
    End Set
  End Property
  Private _suburb As String

  ''' <summary>
  ''' Town name from C_TOWN, found by matching the address's CITY column against TOWNNO.
  ''' </summary>
  <DataMember()>
  Public Overridable Property town As String
    Get
      Return _town
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _town IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_town) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _town = value
        PropertyHasChanged("town")
      End If
    End Set
  End Property
  Private _town As String

  ''' <summary>
  ''' Province name from C_PROVINCE, matched on the address's PROVINCENO. The same C_PROVINCE row
  ''' also supplies the fallback country used for countryname.
  ''' </summary>
  <DataMember()>
  Public Overridable Property province As String
    Get
      Return _province
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _province IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_province) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _province = value
        PropertyHasChanged("province")
      End If
    End Set
  End Property
  Private _province As String

  ''' <summary>
  ''' The country comes from the address's own countryno when that is set, otherwise from the
  ''' province's countryno. For example, an address with no country but a province whose countryno
  ''' is set still yields that country's name. With neither set, this field is Nothing.
  ''' </summary>
  <DataMember()>
  Public Overridable Property countryname As String
    Get
      Return _countryname
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _countryname IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_countryname) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _countryname = value
        PropertyHasChanged("countryname")
      End If
    End Set
  End Property
  Private _countryname As String

  ''' <summary>
  ''' ZIPCODE of the same chosen address. It is read as text, so leading zeros are kept.
  ''' </summary>
  <DataMember()>
  Public Overridable Property zipcode As String
    Get
      Return _zipcode
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _zipcode IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_zipcode) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _zipcode = value
        PropertyHasChanged("zipcode")
      End If
    End Set
  End Property
  Private _zipcode As String

  ''' <summary>
  ''' DBCONTACTDETAIL.ACCOUNTS is a contact flag, even though it sits among the address and rep
  ''' columns. Null loads as False.
  ''' </summary>
  <DataMember()>
  Public Overridable Property accounts As Boolean
    Get
      Return _accounts
    End Get
    Set(ByVal value As Boolean)
      Dim hasChanged = False
      If Not _accounts = value Then
        hasChanged = True
      End If

      If (hasChanged) Then
        _accounts = value
        PropertyHasChanged("accounts")
      End If
    End Set
  End Property
  Private _accounts As Boolean

  ''' <summary>
  ''' EMPLOYEES.EMPCODE of the customer's sales rep, joined on rep_empno. It is Nothing when the
  ''' customer has no rep or the number matches no employee.
  ''' </summary>
  <DataMember()>
  Public Overridable Property empcode As String
    Get
      Return _empcode
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _empcode IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_empcode) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _empcode = value
        PropertyHasChanged("empcode")
      End If
    End Set
  End Property
  Private _empcode As String

  ''' <summary>
  ''' DBMASTER.REP_EMPNO. Changing it through the setter does not reload empcode.
  ''' </summary>
  <DataMember()>
  Public Overridable Property rep_empno As Integer?
    Get
      Return _rep_empno
    End Get
    Set(ByVal value As Integer?)
      Dim hasChanged = False
      If Not value.HasValue Then
        If _rep_empno.HasValue Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_rep_empno) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _rep_empno = value
        PropertyHasChanged("rep_empno")
      End If
    End Set
  End Property
  Private _rep_empno As Integer?

  ''' <summary>
  ''' Unaliased DBSTATUS2.DESCRIPTION, so on every loaded row it holds the same text as
  ''' status2descr. It is not a description of the contact or the customer.
  ''' </summary>
  <DataMember()>
  Public Overridable Property description As String
    Get
      Return _description
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _description IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_description) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _description = value
        PropertyHasChanged("description")
      End If
    End Set
  End Property
  Private _description As String

  ''' <summary>
  ''' DBGROUPS.description for groupno, aliased as groups. It is Nothing when the customer has no
  ''' group or the number matches no group row.
  ''' </summary>
  <DataMember()>
  Public Overridable Property groups As String
    Get
      Return _groups
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _groups IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_groups) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _groups = value
        PropertyHasChanged("groups")
      End If
    End Set
  End Property
  Private _groups As String

  ''' <summary>
  ''' DBCONTACTDETAIL.RECEIVE_QUOTE, a contact-level flag that is False on a row without a contact.
  ''' </summary>
  <DataMember()>
  Public Overridable Property receive_quote As Boolean
    Get
      Return _receive_quote
    End Get
    Set(ByVal value As Boolean)
      Dim hasChanged = False
      If Not _receive_quote = value Then
        hasChanged = True
      End If

      If (hasChanged) Then
        _receive_quote = value
        PropertyHasChanged("receive_quote")
      End If
    End Set
  End Property
  Private _receive_quote As Boolean

  ''' <summary>
  ''' DBLEADSTATUS.DESCRIPTION for leadstatusno. It is Nothing when the number is null or unmatched.
  ''' </summary>
  <DataMember()>
  Public Overridable Property leadstatusdescr As String
    Get
      Return _leadstatusdescr
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _leadstatusdescr IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_leadstatusdescr) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _leadstatusdescr = value
        PropertyHasChanged("leadstatusdescr")
      End If
    End Set
  End Property
  Private _leadstatusdescr As String

  ''' <summary>
  ''' DBLEADRATING.DESCRIPTION for leadratingno, under the alias leadratingdescr.
  ''' </summary>
  <DataMember()>
  Public Overridable Property leadratingdescr As String
    Get
      Return _leadratingdescr
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _leadratingdescr IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_leadratingdescr) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _leadratingdescr = value
        PropertyHasChanged("leadratingdescr")
      End If
    End Set
  End Property
  Private _leadratingdescr As String

  ''' <summary>
  ''' DBSTATUS1.DESCRIPTION for statusno1, under the alias status1descr.
  ''' </summary>
  <DataMember()>
  Public Overridable Property status1descr As String
    Get
      Return _status1descr
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _status1descr IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_status1descr) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _status1descr = value
        PropertyHasChanged("status1descr")
      End If
    End Set
  End Property
  Private _status1descr As String

  ''' <summary>
  ''' DBSTATUS2.DESCRIPTION under its own alias. The same text also fills description.
  ''' </summary>
  <DataMember()>
  Public Overridable Property status2descr As String
    Get
      Return _status2descr
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _status2descr IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_status2descr) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _status2descr = value
        PropertyHasChanged("status2descr")
      End If
    End Set
  End Property
  Private _status2descr As String

  ''' <summary>
  ''' Despite the name, this holds the C_LANGUAGES.CULTURENAME text found through DBMASTER.LANGUAGE.
  ''' The language number itself is not returned by the query.
  ''' </summary>
  <DataMember()>
  Public Overridable Property language As String
    Get
      Return _language
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _language IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_language) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _language = value
        PropertyHasChanged("language")
      End If
    End Set
  End Property
  Private _language As String

  ''' <summary>
  ''' DBMASTER.PRICELEVEL, a customer value repeated across contact rows. It is Nothing when the
  ''' column is null.
  ''' </summary>
  <DataMember()>
  Public Overridable Property pricelevel As Integer?
    Get
      Return _pricelevel
    End Get
    Set(ByVal value As Integer?)
      Dim hasChanged = False
      If Not value.HasValue Then
        If _pricelevel.HasValue Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_pricelevel) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _pricelevel = value
        PropertyHasChanged("pricelevel")
      End If
    End Set
  End Property
  Private _pricelevel As Integer?

  ''' <summary>
  ''' birthday_day and birthday_month feed birthday_thisyear, but their setters raise
  ''' PropertyHasChanged only under their own names. Nothing is raised for birthday_thisyear.
  ''' </summary>
  <DataMember()>
  Public Overridable Property birthday_day As Integer?
    Get
      Return _birthday_day
    End Get
    Set(ByVal value As Integer?)
      Dim hasChanged = False
      If Not value.HasValue Then
        If _birthday_day.HasValue Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_birthday_day) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _birthday_day = value
        PropertyHasChanged("birthday_day")
      End If
    End Set
  End Property
  Private _birthday_day As Integer?

  ''' <summary>
  ''' Neither birthday setter checks ranges. A month of 13 or a day of 40 is stored as given, and
  ''' only birthday_thisyear adjusts such values, at the time it is read.
  ''' </summary>
  <DataMember()>
  Public Overridable Property birthday_month As Integer?
    Get
      Return _birthday_month
    End Get
    Set(ByVal value As Integer?)
      Dim hasChanged = False
      If Not value.HasValue Then
        If _birthday_month.HasValue Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_birthday_month) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _birthday_month = value
        PropertyHasChanged("birthday_month")
      End If
    End Set
  End Property
  Private _birthday_month As Integer?

  ''' <summary>
  ''' DBMASTER.DATELASTBUY as stored. The derived dayssincebought is computed from it in the query,
  ''' not in this class.
  ''' </summary>
  <DataMember()>
  Public Overridable Property datelastbuy As Date?
    Get
      Return _datelastbuy
    End Get
    Set(ByVal value As Date?)
      Dim hasChanged = False
      If Not value.HasValue Then
        If _datelastbuy.HasValue Then
          hasChanged = True
        End If
      Else
        ' Date equality compares ticks only. A value differing just in DateTimeKind counts as
        ' unchanged and the old Kind is kept.
        If Not value.Equals(_datelastbuy) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _datelastbuy = value
        PropertyHasChanged("datelastbuy")
      End If
    End Set
  End Property
  Private _datelastbuy As Date?

  ''' <summary>
  ''' DBMASTER.DATEACCOPEN, a customer date repeated on each contact row.
  ''' </summary>
  <DataMember()>
  Public Overridable Property dateaccopen As Date?
    Get
      Return _dateaccopen
    End Get
    Set(ByVal value As Date?)
      Dim hasChanged = False
      If Not value.HasValue Then
        If _dateaccopen.HasValue Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_dateaccopen) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _dateaccopen = value
        PropertyHasChanged("dateaccopen")
      End If
    End Set
  End Property
  Private _dateaccopen As Date?

  ''' <summary>
  ''' Example: with a last purchase ten days before the server's current date, the query yields 10.
  ''' A DATELASTBUY in year 1 yields Nothing, and so does a null one: Extract on null makes the test
  ''' null, iif then takes the second branch, and subtracting null gives null.
  ''' </summary>
  <DataMember()>
  Public Overridable Property dayssincebought As Integer?
    Get
      Return _dayssincebought
    End Get
    Set(ByVal value As Integer?)
      Dim hasChanged = False
      If Not value.HasValue Then
        If _dayssincebought.HasValue Then
          hasChanged = True
        End If
      Else
        ' Setting dayssincebought stores the number as given; it is not recomputed from
        ' datelastbuy. Only the query computes it.
        If Not value.Equals(_dayssincebought) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _dayssincebought = value
        PropertyHasChanged("dayssincebought")
      End If
    End Set
  End Property
  Private _dayssincebought As Integer?

  ''' <summary>
  ''' Name from c_jobfunction, matched on the contact's jobfunction number. That number itself is
  ''' not loaded.
  ''' </summary>
  <DataMember()>
  Public Overridable Property jobfunction As String
    Get
      Return _jobfunction
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _jobfunction IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_jobfunction) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _jobfunction = value
        PropertyHasChanged("jobfunction")
      End If
    End Set
  End Property
  Private _jobfunction As String

  ''' <summary>
  ''' Title text from c_title, matched on the contact's title number.
  ''' </summary>
  <DataMember()>
  Public Overridable Property title As String
    Get
      Return _title
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _title IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_title) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _title = value
        PropertyHasChanged("title")
      End If
    End Set
  End Property
  Private _title As String

  ''' <summary>
  ''' Read from a second join of DBCONTACTJOBDESC, aliased contact_type, on the same TYPENO as the
  ''' first join. Where TYPENO is unique, that is the same row, and this field holds the same text
  ''' as job.
  ''' </summary>
  <DataMember()>
  Public Overridable Property contact_type_description As String
    Get
      Return _contact_type_description
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _contact_type_description IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_contact_type_description) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _contact_type_description = value
        PropertyHasChanged("contact_type_description")
      End If
    End Set
  End Property
  Private _contact_type_description As String

  ''' <summary>
  ''' Designation text from c_designation, matched on the contact's designation number.
  ''' </summary>
  <DataMember()>
  Public Overridable Property designation As String
    Get
      Return _designation
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _designation IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_designation) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _designation = value
        PropertyHasChanged("designation")
      End If
    End Set
  End Property
  Private _designation As String

  ''' <summary>
  ''' Loaded from the contact's nota column under the alias contact_note. It is Nothing on a row
  ''' without a contact.
  ''' </summary>
  <DataMember()>
  Public Overridable Property contact_note As String
    Get
      Return _contact_note
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _contact_note IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_contact_note) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _contact_note = value
        PropertyHasChanged("contact_note")
      End If
    End Set
  End Property
  Private _contact_note As String

  ''' <summary>
  ''' Customer-level card balance. Unlike the Integer? fields, it is declared as a plain Decimal, so
  ''' it has no way to hold a missing value.
  ''' </summary>
  <DataMember()>
  Public Overridable Property loyaltycard_points As Decimal
    Get
      Return _loyaltycard_points
    End Get
    Set(ByVal value As Decimal)
      Dim hasChanged = False
      ' Decimal equality ignores scale. 10.00 replacing 10.0 raises no change, and the stored
      ' value keeps the old scale.
      If Not _loyaltycard_points = value Then
        hasChanged = True
      End If

      If (hasChanged) Then
        _loyaltycard_points = value
        PropertyHasChanged("loyaltycard_points")
      End If
    End Set
  End Property
  Private _loyaltycard_points As Decimal

  ''' <summary>
  ''' DBMASTER.LOYALTYCARD_EXPIRY, kept as Date? so that a customer without an expiry stays Nothing.
  ''' </summary>
  <DataMember()>
  Public Overridable Property loyaltycard_expiry As Date?
    Get
      Return _loyaltycard_expiry
    End Get
    Set(ByVal value As Date?)
      Dim hasChanged = False
      If Not value.HasValue Then
        If _loyaltycard_expiry.HasValue Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_loyaltycard_expiry) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _loyaltycard_expiry = value
        PropertyHasChanged("loyaltycard_expiry")
      End If
    End Set
  End Property
  Private _loyaltycard_expiry As Date?

  ''' <summary>
  ''' CARDNAME of the customer's card type from DB_LOYALTYCARD_TYPE. It is Nothing when no card type
  ''' matches.
  ''' </summary>
  <DataMember()>
  Public Overridable Property loyaltycard_name As String
    Get
      Return _loyaltycard_name
    End Get
    Set(ByVal value As String)
      Dim hasChanged = False
      If value Is Nothing Then
        If _loyaltycard_name IsNot Nothing Then
          hasChanged = True
        End If
      Else
        If Not value.Equals(_loyaltycard_name) Then
          hasChanged = True
        End If
      End If

      If (hasChanged) Then
        _loyaltycard_name = value
        PropertyHasChanged("loyaltycard_name")
      End If
    End Set
  End Property
  Private _loyaltycard_name As String


  ''' <summary>
  ''' Maps field names to CLR types for all 55 columns. The keys must match the property names and
  ''' the keys in _FromDictionary, _ToDictionary and _FromSQLReader. A new column needs an entry in
  ''' each, plus the two SQL texts. Boolean and Decimal columns are registered as non-nullable
  ''' types. 55 is only an initial capacity; more entries still fit.
  ''' </summary>
  Private Shared Function _Fields() As Dictionary(Of String, Type)
    ' Each call builds a new dictionary, so a caller may change the result without affecting later
    ' calls. Entries follow the same order in which the properties and loaders list the fields.
    Dim outp As New Dictionary(Of String, Type)(55)
    outp("custno") = GetType(Integer?)
    outp("contact_name") = GetType(String)
    outp("emailaddress") = GetType(String)
    outp("dbcode") = GetType(String)
    outp("customer_name") = GetType(String)
    outp("name") = GetType(String)
    outp("name_ext") = GetType(String)
    outp("job") = GetType(String)
    outp("firstname") = GetType(String)
    outp("contactno") = GetType(Integer?)
    outp("aktief") = GetType(Boolean)
    outp("cashclient") = GetType(Boolean)
    outp("groupno") = GetType(Integer?)
    outp("statusno1") = GetType(Integer?)
    outp("statusno2") = GetType(Integer?)
    outp("jobtypeno") = GetType(Integer?)
    outp("selected") = GetType(Boolean)
    outp("allowcalls") = GetType(Boolean)
    outp("allowemail") = GetType(Boolean)
    outp("cellno") = GetType(String)
    outp("leadstatusno") = GetType(Integer?)
    outp("leadratingno") = GetType(Integer?)
    outp("add1") = GetType(String)
    outp("add2") = GetType(String)
    outp("add3") = GetType(String)
    outp("suburb") = GetType(String)
    outp("town") = GetType(String)
    outp("province") = GetType(String)
    outp("countryname") = GetType(String)
    outp("zipcode") = GetType(String)
    outp("accounts") = GetType(Boolean)
    outp("empcode") = GetType(String)
    outp("rep_empno") = GetType(Integer?)
    outp("description") = GetType(String)
    outp("groups") = GetType(String)
    outp("receive_quote") = GetType(Boolean)
    outp("leadstatusdescr") = GetType(String)
    outp("leadratingdescr") = GetType(String)
    outp("status1descr") = GetType(String)
    outp("status2descr") = GetType(String)
    outp("language") = GetType(String)
    outp("pricelevel") = GetType(Integer?)
    outp("birthday_day") = GetType(Integer?)
    outp("birthday_month") = GetType(Integer?)
    outp("datelastbuy") = GetType(Date?)
    outp("dateaccopen") = GetType(Date?)
    outp("dayssincebought") = GetType(Integer?)
    outp("jobfunction") = GetType(String)
    outp("title") = GetType(String)
    outp("contact_type_description") = GetType(String)
    outp("designation") = GetType(String)
    outp("contact_note") = GetType(String)
    outp("loyaltycard_points") = GetType(Decimal)
    outp("loyaltycard_expiry") = GetType(Date?)
    outp("loyaltycard_name") = GetType(String)
    Return outp
  End Function

  ''' <summary>
  ''' A key missing from dict leaves that field at its current value, so a partial dictionary
  ''' updates only the keys it carries. Both DBNull.Value and Nothing load as null. The property
  ''' setters are bypassed here, so no change notification follows a load.
  ''' </summary>
  Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    ' val is reused for every lookup and read only after TryGetValue returns True, so a value from
    ' an earlier key never leaks into a later field.
    Dim val As Object = Nothing

    ' dict must not be Nothing, or this first TryGetValue throws NullReferenceException before any
    ' field is written. Lookups use dict's own comparer. With the default one, a key CUSTNO does
    ' not match custno, and the field stays as it was.
    If dict.TryGetValue("custno", val) Then
      If val Is DBNull.Value Then
        _custno = Nothing
      Else
        ' DirectCast needs the boxed value to be exactly an Integer, or Nothing. A boxed Long,
        ' Short or Decimal throws InvalidCastException instead of being converted.
        _custno = DirectCast(val, Integer?)
      End If
    End If
    If dict.TryGetValue("contact_name", val) Then
      If val Is DBNull.Value Then
        _contact_name = Nothing
      Else
        ' Assigning an Object to a String field goes through late-bound conversion, so a
        ' non-string value such as a number is stored as its text rather than rejected.
        _contact_name = val
      End If
    End If
    If dict.TryGetValue("emailaddress", val) Then
      If val Is DBNull.Value Then
        _emailaddress = Nothing
      Else
        _emailaddress = val
      End If
    End If
    If dict.TryGetValue("dbcode", val) Then
      If val Is DBNull.Value Then
        _dbcode = Nothing
      Else
        _dbcode = val
      End If
    End If
    If dict.TryGetValue("customer_name", val) Then
      If val Is DBNull.Value Then
        _customer_name = Nothing
      Else
        _customer_name = val
      End If
    End If
    If dict.TryGetValue("name", val) Then
      If val Is DBNull.Value Then
        _name = Nothing
      Else
        _name = val
      End If
    End If
    If dict.TryGetValue("name_ext", val) Then
      If val Is DBNull.Value Then
        _name_ext = Nothing
      Else
        _name_ext = val
      End If
    End If
    If dict.TryGetValue("job", val) Then
      If val Is DBNull.Value Then
        _job = Nothing
      Else
        _job = val
      End If
    End If
    If dict.TryGetValue("firstname", val) Then
      If val Is DBNull.Value Then
        _firstname = Nothing
      Else
        _firstname = val
      End If
    End If
    If dict.TryGetValue("contactno", val) Then
      If val Is DBNull.Value Then
        _contactno = Nothing
      Else
        _contactno = DirectCast(val, Integer?)
      End If
    End If
    If dict.TryGetValue("aktief", val) Then
      If val Is DBNull.Value Then
        ' Nothing for a Boolean is False, so a DBNull flag loads as False. Other values are
        ' converted with VB rules: 0 gives False and any non-zero number gives True.
        _aktief = Nothing
      Else
        ' A String converts as well: 'True' or 'False' by name, and numeric text by its value. Any
        ' other text throws InvalidCastException.
        _aktief = val
      End If
    End If
    If dict.TryGetValue("cashclient", val) Then
      If val Is DBNull.Value Then
        _cashclient = Nothing
      Else
        _cashclient = val
      End If
    End If
    If dict.TryGetValue("groupno", val) Then
      If val Is DBNull.Value Then
        _groupno = Nothing
      Else
        ' If a DirectCast throws, for example on a boxed Long, every field read before this key
        ' has already been replaced and every later one is untouched. The object then holds values
        ' from two sources.
        _groupno = DirectCast(val, Integer?)
      End If
    End If
    If dict.TryGetValue("statusno1", val) Then
      If val Is DBNull.Value Then
        _statusno1 = Nothing
      Else
        _statusno1 = DirectCast(val, Integer?)
      End If
    End If
    If dict.TryGetValue("statusno2", val) Then
      If val Is DBNull.Value Then
        _statusno2 = Nothing
      Else
        _statusno2 = DirectCast(val, Integer?)
      End If
    End If
    If dict.TryGetValue("jobtypeno", val) Then
      If val Is DBNull.Value Then
        _jobtypeno = Nothing
      Else
        _jobtypeno = DirectCast(val, Integer?)
      End If
    End If
    If dict.TryGetValue("selected", val) Then
      If val Is DBNull.Value Then
        _selected = Nothing
      Else
        ' A dictionary can set selected to True, which the query never supplies. _ToDictionary
        ' output carries the current flag, so a round trip keeps a selection made through the
        ' setter.
        _selected = val
      End If
    End If
    If dict.TryGetValue("allowcalls", val) Then
      If val Is DBNull.Value Then
        _allowcalls = Nothing
      Else
        _allowcalls = val
      End If
    End If
    If dict.TryGetValue("allowemail", val) Then
      If val Is DBNull.Value Then
        _allowemail = Nothing
      Else
        _allowemail = val
      End If
    End If
    If dict.TryGetValue("cellno", val) Then
      If val Is DBNull.Value Then
        _cellno = Nothing
      Else
        _cellno = val
      End If
    End If
    If dict.TryGetValue("leadstatusno", val) Then
      If val Is DBNull.Value Then
        _leadstatusno = Nothing
      Else
        _leadstatusno = DirectCast(val, Integer?)
      End If
    End If
    If dict.TryGetValue("leadratingno", val) Then
      If val Is DBNull.Value Then
        _leadratingno = Nothing
      Else
        _leadratingno = DirectCast(val, Integer?)
      End If
    End If
    If dict.TryGetValue("add1", val) Then
      If val Is DBNull.Value Then
        _add1 = Nothing
      Else
        _add1 = val
      End If
    End If
    If dict.TryGetValue("add2", val) Then
      If val Is DBNull.Value Then
        _add2 = Nothing
      Else
        _add2 = val
      End If
    End If
    If dict.TryGetValue("add3", val) Then
      If val Is DBNull.Value Then
        _add3 = Nothing
      Else
        _add3 = val
      End If
    End If
    If dict.TryGetValue("suburb", val) Then
      If val Is DBNull.Value Then
        _suburb = Nothing
      Else
        _suburb = val
      End If
    End If
    If dict.TryGetValue("town", val) Then
      If val Is DBNull.Value Then
        _town = Nothing
      Else
        _town = val
      End If
    End If
    If dict.TryGetValue("province", val) Then
      If val Is DBNull.Value Then
        _province = Nothing
      Else
        _province = val
      End If
    End If
    If dict.TryGetValue("countryname", val) Then
      If val Is DBNull.Value Then
        _countryname = Nothing
      Else
        _countryname = val
      End If
    End If
    If dict.TryGetValue("zipcode", val) Then
      If val Is DBNull.Value Then
        _zipcode = Nothing
      Else
        _zipcode = val
      End If
    End If
    If dict.TryGetValue("accounts", val) Then
      If val Is DBNull.Value Then
        _accounts = Nothing
      Else
        _accounts = val
      End If
    End If
    If dict.TryGetValue("empcode", val) Then
      If val Is DBNull.Value Then
        _empcode = Nothing
      Else
        _empcode = val
      End If
    End If
    If dict.TryGetValue("rep_empno", val) Then
      If val Is DBNull.Value Then
        _rep_empno = Nothing
      Else
        _rep_empno = DirectCast(val, Integer?)
      End If
    End If
    If dict.TryGetValue("description", val) Then
      If val Is DBNull.Value Then
        _description = Nothing
      Else
        _description = val
      End If
    End If
    If dict.TryGetValue("groups", val) Then
      If val Is DBNull.Value Then
        _groups = Nothing
      Else
        _groups = val
      End If
    End If
    If dict.TryGetValue("receive_quote", val) Then
      If val Is DBNull.Value Then
        _receive_quote = Nothing
      Else
        _receive_quote = val
      End If
    End If
    If dict.TryGetValue("leadstatusdescr", val) Then
      If val Is DBNull.Value Then
        _leadstatusdescr = Nothing
      Else
        _leadstatusdescr = val
      End If
    End If
    If dict.TryGetValue("leadratingdescr", val) Then
      If val Is DBNull.Value Then
        _leadratingdescr = Nothing
      Else
        _leadratingdescr = val
      End If
    End If
    If dict.TryGetValue("status1descr", val) Then
      If val Is DBNull.Value Then
        _status1descr = Nothing
      Else
        _status1descr = val
      End If
    End If
    If dict.TryGetValue("status2descr", val) Then
      If val Is DBNull.Value Then
        _status2descr = Nothing
      Else
        _status2descr = val
      End If
    End If
    If dict.TryGetValue("language", val) Then
      If val Is DBNull.Value Then
        _language = Nothing
      Else
        _language = val
      End If
    End If
    If dict.TryGetValue("pricelevel", val) Then
      If val Is DBNull.Value Then
        _pricelevel = Nothing
      Else
        _pricelevel = DirectCast(val, Integer?)
      End If
    End If
    If dict.TryGetValue("birthday_day", val) Then
      If val Is DBNull.Value Then
        _birthday_day = Nothing
      Else
        _birthday_day = DirectCast(val, Integer?)
      End If
    End If
    If dict.TryGetValue("birthday_month", val) Then
      If val Is DBNull.Value Then
        _birthday_month = Nothing
      Else
        _birthday_month = DirectCast(val, Integer?)
      End If
    End If
    If dict.TryGetValue("datelastbuy", val) Then
      If val Is DBNull.Value Then
        _datelastbuy = Nothing
      Else
        ' Same exact-type rule as the Integer? fields: the boxed value must be a Date, or Nothing.
        _datelastbuy = DirectCast(val, Date?)
      End If
    End If
    If dict.TryGetValue("dateaccopen", val) Then
      If val Is DBNull.Value Then
        _dateaccopen = Nothing
      Else
        _dateaccopen = DirectCast(val, Date?)
      End If
    End If
    If dict.TryGetValue("dayssincebought", val) Then
      If val Is DBNull.Value Then
        _dayssincebought = Nothing
      Else
        ' The count is taken as given, so a dictionary can pair it with a datelastbuy it does not
        ' match.
        _dayssincebought = DirectCast(val, Integer?)
      End If
    End If
    If dict.TryGetValue("jobfunction", val) Then
      If val Is DBNull.Value Then
        _jobfunction = Nothing
      Else
        _jobfunction = val
      End If
    End If
    If dict.TryGetValue("title", val) Then
      If val Is DBNull.Value Then
        _title = Nothing
      Else
        _title = val
      End If
    End If
    If dict.TryGetValue("contact_type_description", val) Then
      If val Is DBNull.Value Then
        _contact_type_description = Nothing
      Else
        _contact_type_description = val
      End If
    End If
    If dict.TryGetValue("designation", val) Then
      If val Is DBNull.Value Then
        _designation = Nothing
      Else
        _designation = val
      End If
    End If
    If dict.TryGetValue("contact_note", val) Then
      If val Is DBNull.Value Then
        _contact_note = Nothing
      Else
        _contact_note = val
      End If
    End If
    If dict.TryGetValue("loyaltycard_points", val) Then
      If val Is DBNull.Value Then
        ' Nothing for a Decimal is 0, so a null points value loads as 0 and cannot be told apart
        ' from a real zero.
        _loyaltycard_points = Nothing
      Else
        ' Numbers of other types are converted to Decimal and numeric text is parsed. Non-numeric
        ' text throws InvalidCastException.
        _loyaltycard_points = val
      End If
    End If
    If dict.TryGetValue("loyaltycard_expiry", val) Then
      If val Is DBNull.Value Then
        _loyaltycard_expiry = Nothing
      Else
        ' DirectCast to Date? does not parse. A date held as a String throws InvalidCastException
        ' rather than being read.
        _loyaltycard_expiry = DirectCast(val, Date?)
      End If
    End If
    If dict.TryGetValue("loyaltycard_name", val) Then
      If val Is DBNull.Value Then
        _loyaltycard_name = Nothing
      Else
        _loyaltycard_name = val
      End If
    End If

  End Sub

  ''' <summary>
  ''' Every field is written, including nulls, so the dictionary always holds all 55 keys. A
  ''' Nullable is boxed as its inner value or as Nothing, never as DBNull. _FromDictionary accepts
  ''' both forms, so this output loads back through it.
  ''' </summary>
  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    ' A new dictionary is built on each call with the default case-sensitive comparer. Changing it
    ' later does not touch the fields.
    Dim dict As New Dictionary(Of String, Object)(55)
    dict("custno") = _custno
    dict("contact_name") = _contact_name
    dict("emailaddress") = _emailaddress
    dict("dbcode") = _dbcode
    dict("customer_name") = _customer_name
    dict("name") = _name
    dict("name_ext") = _name_ext
    dict("job") = _job
    dict("firstname") = _firstname
    dict("contactno") = _contactno
    ' Boolean flags are always written as True or False. A flag loaded from a null column
    ' therefore comes out as False, not as Nothing.
    dict("aktief") = _aktief
    dict("cashclient") = _cashclient
    dict("groupno") = _groupno
    dict("statusno1") = _statusno1
    dict("statusno2") = _statusno2
    dict("jobtypeno") = _jobtypeno
    dict("selected") = _selected
    dict("allowcalls") = _allowcalls
    dict("allowemail") = _allowemail
    dict("cellno") = _cellno
    dict("leadstatusno") = _leadstatusno
    dict("leadratingno") = _leadratingno
    dict("add1") = _add1
    dict("add2") = _add2
    dict("add3") = _add3
    dict("suburb") = _suburb
    dict("town") = _town
    dict("province") = _province
    dict("countryname") = _countryname
    dict("zipcode") = _zipcode
    dict("accounts") = _accounts
    dict("empcode") = _empcode
    dict("rep_empno") = _rep_empno
    dict("description") = _description
    dict("groups") = _groups
    dict("receive_quote") = _receive_quote
    dict("leadstatusdescr") = _leadstatusdescr
    dict("leadratingdescr") = _leadratingdescr
    dict("status1descr") = _status1descr
    dict("status2descr") = _status2descr
    dict("language") = _language
    dict("pricelevel") = _pricelevel
    dict("birthday_day") = _birthday_day
    dict("birthday_month") = _birthday_month
    dict("datelastbuy") = _datelastbuy
    dict("dateaccopen") = _dateaccopen
    dict("dayssincebought") = _dayssincebought
    dict("jobfunction") = _jobfunction
    dict("title") = _title
    dict("contact_type_description") = _contact_type_description
    dict("designation") = _designation
    dict("contact_note") = _contact_note
    ' Written as a Decimal. A 0 here can stand for a null column, because both loaders map null
    ' points to 0.
    dict("loyaltycard_points") = _loyaltycard_points
    dict("loyaltycard_expiry") = _loyaltycard_expiry
    dict("loyaltycard_name") = _loyaltycard_name

    ' Strings go into the dictionary by reference. .NET strings are immutable, so a later setter
    ' call replaces the field and never alters a value already in the returned dictionary.
    Return dict
  End Function

  ''' <summary>
  ''' colidx maps column names to ordinals in reader. A name absent from colidx leaves that field
  ''' unchanged, so a query returning fewer columns still loads the rest.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
    ' The reader must already be on a row, after Read has returned True. Values are taken from
    ' that current row only, and this method never advances the reader.
    Dim i As Integer = 0

    If colidx.TryGetValue("custno", i) Then
      ' IsDBNull is asked first, so the typed getter is only called on a column that holds a
      ' value, and a null maps to Nothing without reaching GetInt32.
      If reader.IsDBNull(i) Then
        _custno = Nothing
      Else
        ' GetInt32 expects a column the provider can read as a 32-bit integer. Whether a wider
        ' numeric type is accepted depends on the provider.
        _custno = New Integer?(reader.GetInt32(i))
      End If
    End If
    If colidx.TryGetValue("contact_name", i) Then
      If reader.IsDBNull(i) Then
        _contact_name = Nothing
      Else
        ' A failure in any getter stops the load at that column. Fields read earlier keep their
        ' new values and later ones keep their old values.
        _contact_name = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("emailaddress", i) Then
      If reader.IsDBNull(i) Then
        _emailaddress = Nothing
      Else
        _emailaddress = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("dbcode", i) Then
      If reader.IsDBNull(i) Then
        _dbcode = Nothing
      Else
        _dbcode = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("customer_name", i) Then
      If reader.IsDBNull(i) Then
        _customer_name = Nothing
      Else
        _customer_name = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("name", i) Then
      If reader.IsDBNull(i) Then
        _name = Nothing
      Else
        _name = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("name_ext", i) Then
      If reader.IsDBNull(i) Then
        _name_ext = Nothing
      Else
        _name_ext = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("job", i) Then
      If reader.IsDBNull(i) Then
        _job = Nothing
      Else
        _job = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("firstname", i) Then
      If reader.IsDBNull(i) Then
        _firstname = Nothing
      Else
        _firstname = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("contactno", i) Then
      If reader.IsDBNull(i) Then
        _contactno = Nothing
      Else
        _contactno = New Integer?(reader.GetInt32(i))
      End If
    End If
    If colidx.TryGetValue("aktief", i) Then
      If reader.IsDBNull(i) Then
        ' A null flag loads as False, the same as a stored false.
        _aktief = False
      Else
        _aktief = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("cashclient", i) Then
      If reader.IsDBNull(i) Then
        _cashclient = False
      Else
        _cashclient = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("groupno", i) Then
      If reader.IsDBNull(i) Then
        _groupno = Nothing
      Else
        _groupno = New Integer?(reader.GetInt32(i))
      End If
    End If
    If colidx.TryGetValue("statusno1", i) Then
      If reader.IsDBNull(i) Then
        _statusno1 = Nothing
      Else
        _statusno1 = New Integer?(reader.GetInt32(i))
      End If
    End If
    If colidx.TryGetValue("statusno2", i) Then
      If reader.IsDBNull(i) Then
        _statusno2 = Nothing
      Else
        _statusno2 = New Integer?(reader.GetInt32(i))
      End If
    End If
    If colidx.TryGetValue("jobtypeno", i) Then
      If reader.IsDBNull(i) Then
        _jobtypeno = Nothing
      Else
        _jobtypeno = New Integer?(reader.GetInt32(i))
      End If
    End If
    If colidx.TryGetValue("selected", i) Then
      If reader.IsDBNull(i) Then
        ' The query supplies a non-null constant for selected, so when loading from
        ' __SQL_Select_All only the GetBoolean branch runs.
        _selected = False
      Else
        _selected = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("allowcalls", i) Then
      If reader.IsDBNull(i) Then
        ' On the row of a customer without contacts, ALLOWCALLS, ALLOWEMAIL, ACCOUNTS and
        ' RECEIVE_QUOTE are all null and load as False, the same as for a contact who opted out.
        _allowcalls = False
      Else
        _allowcalls = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("allowemail", i) Then
      If reader.IsDBNull(i) Then
        _allowemail = False
      Else
        _allowemail = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("cellno", i) Then
      If reader.IsDBNull(i) Then
        _cellno = Nothing
      Else
        _cellno = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("leadstatusno", i) Then
      If reader.IsDBNull(i) Then
        _leadstatusno = Nothing
      Else
        _leadstatusno = New Integer?(reader.GetInt32(i))
      End If
    End If
    If colidx.TryGetValue("leadratingno", i) Then
      If reader.IsDBNull(i) Then
        _leadratingno = Nothing
      Else
        _leadratingno = New Integer?(reader.GetInt32(i))
      End If
    End If
    If colidx.TryGetValue("add1", i) Then
      If reader.IsDBNull(i) Then
        _add1 = Nothing
      Else
        ' All address columns are read from the same reader row. For a customer with no qualifying
        ' address, they all take the IsDBNull branch together.
        _add1 = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("add2", i) Then
      If reader.IsDBNull(i) Then
        _add2 = Nothing
      Else
        _add2 = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("add3", i) Then
      If reader.IsDBNull(i) Then
        _add3 = Nothing
      Else
        _add3 = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("suburb", i) Then
      If reader.IsDBNull(i) Then
        _suburb = Nothing
      Else
        _suburb = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("town", i) Then
      If reader.IsDBNull(i) Then
        _town = Nothing
      Else
        _town = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("province", i) Then
      If reader.IsDBNull(i) Then
        _province = Nothing
      Else
        _province = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("countryname", i) Then
      If reader.IsDBNull(i) Then
        _countryname = Nothing
      Else
        _countryname = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("zipcode", i) Then
      If reader.IsDBNull(i) Then
        _zipcode = Nothing
      Else
        _zipcode = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("accounts", i) Then
      If reader.IsDBNull(i) Then
        _accounts = False
      Else
        _accounts = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("empcode", i) Then
      If reader.IsDBNull(i) Then
        _empcode = Nothing
      Else
        _empcode = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("rep_empno", i) Then
      If reader.IsDBNull(i) Then
        _rep_empno = Nothing
      Else
        _rep_empno = New Integer?(reader.GetInt32(i))
      End If
    End If
    If colidx.TryGetValue("description", i) Then
      If reader.IsDBNull(i) Then
        _description = Nothing
      Else
        ' DESCRIPTION arrives unaliased from DBSTATUS2 and, in the same row, again as
        ' status2descr, so both keys read identical text.
        _description = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("groups", i) Then
      If reader.IsDBNull(i) Then
        _groups = Nothing
      Else
        _groups = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("receive_quote", i) Then
      If reader.IsDBNull(i) Then
        _receive_quote = False
      Else
        _receive_quote = reader.GetBoolean(i)
      End If
    End If
    If colidx.TryGetValue("leadstatusdescr", i) Then
      If reader.IsDBNull(i) Then
        _leadstatusdescr = Nothing
      Else
        _leadstatusdescr = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("leadratingdescr", i) Then
      If reader.IsDBNull(i) Then
        _leadratingdescr = Nothing
      Else
        _leadratingdescr = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("status1descr", i) Then
      If reader.IsDBNull(i) Then
        _status1descr = Nothing
      Else
        _status1descr = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("status2descr", i) Then
      If reader.IsDBNull(i) Then
        _status2descr = Nothing
      Else
        _status2descr = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("language", i) Then
      If reader.IsDBNull(i) Then
        _language = Nothing
      Else
        ' The column gets the name LANGUAGE from its alias and holds culture-name text, so it is
        ' read with GetString rather than an integer getter.
        _language = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("pricelevel", i) Then
      If reader.IsDBNull(i) Then
        _pricelevel = Nothing
      Else
        _pricelevel = New Integer?(reader.GetInt32(i))
      End If
    End If
    If colidx.TryGetValue("birthday_day", i) Then
      If reader.IsDBNull(i) Then
        _birthday_day = Nothing
      Else
        _birthday_day = New Integer?(reader.GetInt32(i))
      End If
    End If
    If colidx.TryGetValue("birthday_month", i) Then
      If reader.IsDBNull(i) Then
        _birthday_month = Nothing
      Else
        _birthday_month = New Integer?(reader.GetInt32(i))
      End If
    End If
    If colidx.TryGetValue("datelastbuy", i) Then
      If reader.IsDBNull(i) Then
        _datelastbuy = Nothing
      Else
        ' The value is stored with whatever DateTimeKind the provider returns.
        _datelastbuy = New Date?(reader.GetDateTime(i))
      End If
    End If
    If colidx.TryGetValue("dateaccopen", i) Then
      If reader.IsDBNull(i) Then
        _dateaccopen = Nothing
      Else
        _dateaccopen = New Date?(reader.GetDateTime(i))
      End If
    End If
    If colidx.TryGetValue("dayssincebought", i) Then
      If reader.IsDBNull(i) Then
        _dayssincebought = Nothing
      Else
        _dayssincebought = New Integer?(reader.GetInt32(i))
      End If
    End If
    If colidx.TryGetValue("jobfunction", i) Then
      If reader.IsDBNull(i) Then
        _jobfunction = Nothing
      Else
        _jobfunction = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("title", i) Then
      If reader.IsDBNull(i) Then
        _title = Nothing
      Else
        _title = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("contact_type_description", i) Then
      If reader.IsDBNull(i) Then
        _contact_type_description = Nothing
      Else
        _contact_type_description = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("designation", i) Then
      If reader.IsDBNull(i) Then
        _designation = Nothing
      Else
        _designation = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("contact_note", i) Then
      If reader.IsDBNull(i) Then
        _contact_note = Nothing
      Else
        _contact_note = reader.GetString(i)
      End If
    End If
    If colidx.TryGetValue("loyaltycard_points", i) Then
      If reader.IsDBNull(i) Then
        ' A null points column loads as 0, the Decimal default.
        _loyaltycard_points = Nothing
      Else
        _loyaltycard_points = reader.GetDecimal(i)
      End If
    End If
    If colidx.TryGetValue("loyaltycard_expiry", i) Then
      If reader.IsDBNull(i) Then
        _loyaltycard_expiry = Nothing
      Else
        _loyaltycard_expiry = New Date?(reader.GetDateTime(i))
      End If
    End If
    If colidx.TryGetValue("loyaltycard_name", i) Then
      If reader.IsDBNull(i) Then
        _loyaltycard_name = Nothing
      Else
        _loyaltycard_name = reader.GetString(i)
      End If
    End If

  End Sub



  ''' <summary>
  ''' The LEFT JOIN to DBCONTACTDETAIL gives one row per contact. A customer with three contacts
  ''' appears three times, and a customer with none appears once with null contact columns. The
  ''' address subquery takes at most one row per customer with ADDRESSTYPENO 1 or 4, so addresses do
  ''' not multiply the contact rows. It has no ORDER BY, so when a customer has more than one
  ''' qualifying address, Firebird decides which one is taken.
  ''' </summary>
  <IgnoreDataMember()>
  Public Overrides ReadOnly Property __SQL_Select_All As String
    Get
      ' Firebird upper-cases unquoted aliases, so columns come back as DAYSSINCEBOUGHT, LANGUAGE,
      ' LOYALTYCARD_NAME and so on. The lowercase keys in _FromSQLReader only match if colidx is
      ' keyed case-insensitively or in lower case. The CDATA section lets the SQL keep raw
      ' characters such as the > in the name_ext test without XML escaping. .Value returns only
      ' the text between the tags.
      Return <sql><![CDATA[SELECT
  DBMASTER.CUSTNO,
  DBCONTACTDETAIL.NAME AS contact_name,
  DBCONTACTDETAIL.EMAILADDRESS,
  DBMASTER.DBCODE,
  DBMASTER.NAME AS customer_name,
  coalesce(cast(DBCONTACTDETAIL.NAME as type of column DBCONTACTDETAIL.NAME), cast(DBMASTER.NAME as varchar(255)), cast('[noname]' as varchar(255))) AS name,
  iif(
  Char_Length(coalesce(Trim(cast(DBCONTACTDETAIL.NAME as varchar(255))), cast('' as varchar(255)))) > 0,
  coalesce(cast(DBCONTACTDETAIL.NAME as varchar(255)), cast('' as varchar(255)) ) || cast(' - ' as varchar(255)), cast('' as varchar(255))) || coalesce(cast(DBMASTER.FIRSTNAME as varchar(250)) || cast(' ' as varchar(255)), cast('' as varchar(255))) || DBMASTER.NAME AS name_ext,
  DBCONTACTJOBDESC.DESCRIPTION AS job,
  DBMASTER.FIRSTNAME,
  DBCONTACTDETAIL.CONTACTNO,
  DBMASTER.AKTIEF,            
  DBMASTER.CASHCLIENT,
  DBMASTER.GROUPNO,
  DBMASTER.STATUSNO1,
  DBMASTER.STATUSNO2,
  DBCONTACTJOBDESC.TYPENO AS jobtypeno,
  CAST(0 AS boolean_D) AS selected,
  DBCONTACTDETAIL.ALLOWCALLS,
  DBCONTACTDETAIL.ALLOWEMAIL,
  DBCONTACTDETAIL.CELLNO,
  DBMASTER.LEADSTATUSNO,
  DBMASTER.LEADRATINGNO,
  DBMASTERADDRESS.ADD1,
  DBMASTERADDRESS.ADD2,
  DBMASTERADDRESS.ADD3,   
  C_SUBURB.suburb,
  C_TOWN.TOWN,
  C_PROVINCE.PROVINCE,
  c_country.COUNTRYNAME,    
  DBMASTERADDRESS.ZIPCODE,
  DBCONTACTDETAIL.ACCOUNTS,
  EMPLOYEES.EMPCODE,
  DBMASTER.REP_EMPNO,
  DBSTATUS2.DESCRIPTION,
  DBgroups.description as groups,
  DBCONTACTDETAIL.RECEIVE_QUOTE,
  DBLEADSTATUS.DESCRIPTION AS leadstatusdescr,
  DBLEADRATING.DESCRIPTION AS leadratingdescr,
  DBSTATUS1.DESCRIPTION AS status1descr,
  DBSTATUS2.DESCRIPTION AS status2descr,  
  C_LANGUAGES.CULTURENAME as LANGUAGE,
  DBMASTER.PRICELEVEL,  
  DBMASTER.BIRTHDAY_DAY,
  DBMASTER.BIRTHDAY_MONTH,      
DBMASTER.DATELASTBUY,
DBMASTER.DATEACCOPEN,
iif(Extract(YEAR FROM DBMASTER.DATELASTBUY) = 1, NULL, (CAST('TODAY' AS DATE) - DBMASTER.DATELASTBUY)) AS DaysSinceBought,
c_jobfunction.jobfunction,
c_title.title,
contact_type.DESCRIPTION as contact_type_description,
c_designation.designation,
DBCONTACTDETAIL.nota as contact_note,
DBMASTER.LOYALTYCARD_POINTS,
DBMASTER.LOYALTYCARD_EXPIRY,
DB_LOYALTYCARD_TYPE.CARDNAME as LOYALTYCARD_NAME
  
FROM
  DBMASTER
  LEFT JOIN DBCONTACTDETAIL ON DBCONTACTDETAIL.CUSTNO = DBMASTER.CUSTNO
  LEFT OUTER JOIN DBCONTACTJOBDESC ON DBCONTACTDETAIL.JOBDESCRIPTIONNO = DBCONTACTJOBDESC.TYPENO
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.addressno = (select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO IN (1, 4) rows 1)
  left outer join DBGROUPS on dbmaster.groupno = dbgroups.groupno
  LEFT JOIN EMPLOYEES ON DBMASTER.REP_EMPNO = EMPLOYEES.EMPNO
  LEFT JOIN DBSTATUS2 ON DBMASTER.STATUSNO2 = DBSTATUS2.STATUSNO
  LEFT JOIN DBLEADSTATUS ON DBMASTER.LEADSTATUSNO = DBLEADSTATUS.LEADSTATUSNO
  LEFT JOIN DBLEADRATING ON DBMASTER.LEADRATINGNO = DBLEADRATING.LEADRATINGNO
  LEFT JOIN DBSTATUS1 ON DBMASTER.STATUSNO1 = DBSTATUS1.STATUSNO
  LEFT JOIN C_LANGUAGES ON dbmaster.language = C_LANGUAGES.languageno
  LEFT JOIN C_TOWN ON DBMASTERADDRESS.CITY = C_TOWN.TOWNNO
  LEFT JOIN C_SUBURB ON DBMASTERADDRESS.SUBBURB = C_SUBURB.SUBURBNO
  LEFT JOIN C_PROVINCE ON C_PROVINCE.PROVINCENO = DBMASTERADDRESS.PROVINCENO
  LEFT JOIN c_country on c_country.countryno = coalesce(DBMASTERADDRESS.countryno,C_PROVINCE.countryno)
  left join c_jobfunction on c_jobfunction.JOBFUNCTIONNO = dbcontactdetail.jobfunction
  left join c_title on c_title.titleno = dbcontactdetail.title
  left join dbcontactjobdesc as contact_type ON contact_type.typeno = DBCONTACTJOBDESC.TYPENO
  left join c_designation on DBCONTACTDETAIL.designation = c_designation.DESIGNATIONNO
  left join DB_LOYALTYCARD_TYPE on DB_LOYALTYCARD_TYPE.LOYALTYCARD_TYPENO = dbmaster.LOYALTYCARD_TYPENO  ]]></sql>.Value
    End Get
  End Property

  ''' <summary>
  ''' Counts over the same SELECT as __SQL_Select_All, wrapped as a derived table, so the count
  ''' equals the number of rows that query returns, one per contact. Any change to the columns or
  ''' joins of one query has to be made in the other as well, or paging and totals drift apart.
  ''' </summary>
  <IgnoreDataMember()>
  Public Overrides ReadOnly Property __SQL_Count_All As String
    Get
      ' count(*) counts rows of the inner query, not customers. Two customers, one with three
      ' contacts and one with none, give 4.
      Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  DBMASTER.CUSTNO,
  DBCONTACTDETAIL.NAME AS contact_name,
  DBCONTACTDETAIL.EMAILADDRESS,
  DBMASTER.DBCODE,
  DBMASTER.NAME AS customer_name,
  coalesce(cast(DBCONTACTDETAIL.NAME as type of column DBCONTACTDETAIL.NAME), cast(DBMASTER.NAME as varchar(255)), cast('[noname]' as varchar(255))) AS name,
  iif(
  Char_Length(coalesce(Trim(cast(DBCONTACTDETAIL.NAME as varchar(255))), cast('' as varchar(255)))) > 0,
  coalesce(cast(DBCONTACTDETAIL.NAME as varchar(255)), cast('' as varchar(255)) ) || cast(' - ' as varchar(255)), cast('' as varchar(255))) || coalesce(cast(DBMASTER.FIRSTNAME as varchar(250)) || cast(' ' as varchar(255)), cast('' as varchar(255))) || DBMASTER.NAME AS name_ext,
  DBCONTACTJOBDESC.DESCRIPTION AS job,
  DBMASTER.FIRSTNAME,
  DBCONTACTDETAIL.CONTACTNO,
  DBMASTER.AKTIEF,            
  DBMASTER.CASHCLIENT,
  DBMASTER.GROUPNO,
  DBMASTER.STATUSNO1,
  DBMASTER.STATUSNO2,
  DBCONTACTJOBDESC.TYPENO AS jobtypeno,
  CAST(0 AS boolean_D) AS selected,
  DBCONTACTDETAIL.ALLOWCALLS,
  DBCONTACTDETAIL.ALLOWEMAIL,
  DBCONTACTDETAIL.CELLNO,
  DBMASTER.LEADSTATUSNO,
  DBMASTER.LEADRATINGNO,
  DBMASTERADDRESS.ADD1,
  DBMASTERADDRESS.ADD2,
  DBMASTERADDRESS.ADD3,   
  C_SUBURB.suburb,
  C_TOWN.TOWN,
  C_PROVINCE.PROVINCE,
  c_country.COUNTRYNAME,    
  DBMASTERADDRESS.ZIPCODE,
  DBCONTACTDETAIL.ACCOUNTS,
  EMPLOYEES.EMPCODE,
  DBMASTER.REP_EMPNO,
  DBSTATUS2.DESCRIPTION,
  DBgroups.description as groups,
  DBCONTACTDETAIL.RECEIVE_QUOTE,
  DBLEADSTATUS.DESCRIPTION AS leadstatusdescr,
  DBLEADRATING.DESCRIPTION AS leadratingdescr,
  DBSTATUS1.DESCRIPTION AS status1descr,
  DBSTATUS2.DESCRIPTION AS status2descr,  
  C_LANGUAGES.CULTURENAME as LANGUAGE,
  DBMASTER.PRICELEVEL,  
  DBMASTER.BIRTHDAY_DAY,
  DBMASTER.BIRTHDAY_MONTH,      
DBMASTER.DATELASTBUY,
DBMASTER.DATEACCOPEN,
iif(Extract(YEAR FROM DBMASTER.DATELASTBUY) = 1, NULL, (CAST('TODAY' AS DATE) - DBMASTER.DATELASTBUY)) AS DaysSinceBought,
c_jobfunction.jobfunction,
c_title.title,
contact_type.DESCRIPTION as contact_type_description,
c_designation.designation,
DBCONTACTDETAIL.nota as contact_note,
DBMASTER.LOYALTYCARD_POINTS,
DBMASTER.LOYALTYCARD_EXPIRY,
DB_LOYALTYCARD_TYPE.CARDNAME as LOYALTYCARD_NAME
  
FROM
  DBMASTER
  LEFT JOIN DBCONTACTDETAIL ON DBCONTACTDETAIL.CUSTNO = DBMASTER.CUSTNO
  LEFT OUTER JOIN DBCONTACTJOBDESC ON DBCONTACTDETAIL.JOBDESCRIPTIONNO = DBCONTACTJOBDESC.TYPENO
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.addressno = (select addressno from DBMASTERADDRESS where DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO AND ADDRESSTYPENO IN (1, 4) rows 1)
  left outer join DBGROUPS on dbmaster.groupno = dbgroups.groupno
  LEFT JOIN EMPLOYEES ON DBMASTER.REP_EMPNO = EMPLOYEES.EMPNO
  LEFT JOIN DBSTATUS2 ON DBMASTER.STATUSNO2 = DBSTATUS2.STATUSNO
  LEFT JOIN DBLEADSTATUS ON DBMASTER.LEADSTATUSNO = DBLEADSTATUS.LEADSTATUSNO
  LEFT JOIN DBLEADRATING ON DBMASTER.LEADRATINGNO = DBLEADRATING.LEADRATINGNO
  LEFT JOIN DBSTATUS1 ON DBMASTER.STATUSNO1 = DBSTATUS1.STATUSNO
  LEFT JOIN C_LANGUAGES ON dbmaster.language = C_LANGUAGES.languageno
  LEFT JOIN C_TOWN ON DBMASTERADDRESS.CITY = C_TOWN.TOWNNO
  LEFT JOIN C_SUBURB ON DBMASTERADDRESS.SUBBURB = C_SUBURB.SUBURBNO
  LEFT JOIN C_PROVINCE ON C_PROVINCE.PROVINCENO = DBMASTERADDRESS.PROVINCENO
  LEFT JOIN c_country on c_country.countryno = coalesce(DBMASTERADDRESS.countryno,C_PROVINCE.countryno)
  left join c_jobfunction on c_jobfunction.JOBFUNCTIONNO = dbcontactdetail.jobfunction
  left join c_title on c_title.titleno = dbcontactdetail.title
  left join dbcontactjobdesc as contact_type ON contact_type.typeno = DBCONTACTJOBDESC.TYPENO
  left join c_designation on DBCONTACTDETAIL.designation = c_designation.DESIGNATIONNO
  left join DB_LOYALTYCARD_TYPE on DB_LOYALTYCARD_TYPE.LOYALTYCARD_TYPENO = dbmaster.LOYALTYCARD_TYPENO  )]]></sql>.Value
    End Get
  End Property


#End Region

#End Region

End Class

End Namespace
