' Holds one row of a customer lookup that combines master data with address, credit application
' and employer columns, and carries the SQL that produces and counts those rows. A row arrives
' from a data reader through _FromSQLReader and a column-name-to-ordinal map, or from a
' name-to-value dictionary through _FromDictionary. _ToDictionary turns the current fields back
' into such a dictionary. All three work on the same private backing fields that the public
' properties wrap, and the loaders write those fields directly instead of going through the
' setters. Each setter compares the old and new values and calls the inherited PropertyHasChanged
' only when they differ.
Namespace Queries
''' <summary>
''' Lookup record built from a four-table join, so it has no backing table and no key. A customer
''' can appear in more than one row, and no single field identifies a row.
''' </summary>
Public Class invoice_customer_lookup
  Inherits DDBaseGeneric(Of invoice_customer_lookup)

  ''' <summary>
  ''' IgnoreDataMember keeps this value out of data contract serialization. The other metadata and
  ''' SQL properties carry it too, so only the twenty DataMember properties travel with a serialized
  ''' row.
  ''' </summary>
  <System.Runtime.Serialization.IgnoreDataMember()>
  Public ReadOnly Property __qhash As String
    Get
      ' Fixed literal, the same for every instance. It is not derived from the SQL below, so
      ' editing the SQL leaves it unchanged.
      Return "ac7dc843a06b2122383d0f70f585fe028d8e14cf"
    End Get
  End Property

  <System.Runtime.Serialization.IgnoreDataMember()>
  Public Overrides ReadOnly Property __table As String
    Get
      ' No single table backs this record. The fields come from DBMASTER, DBMASTERADDRESS,
      ' DBCRAPPLICATION and DB_EMPLOYER.
      Return Nothing
    End Get
  End Property

  <System.Runtime.Serialization.IgnoreDataMember()>
  Public Overrides Property __primarykey As Object
    Get
      ' Always Nothing, and the setter discards its value, so assigning a key has no effect.
      Return Nothing
    End Get
    Set(value As Object)
    End Set
  End Property

  ''' <summary>
  ''' __pkcolname gives an empty string, while __table and __primarykey give Nothing. A test for
  ''' Nothing that catches those two does not catch this one.
  ''' </summary>
  <System.Runtime.Serialization.IgnoreDataMember()>
  Public Overrides ReadOnly Property __pkcolname As String
    Get
      Return ""
    End Get
  End Property

  ''' <summary>
  ''' Backing field shared by the setter below, both loaders and _ToDictionary. The loaders write it
  ''' directly, so a load never passes through the change test.
  ''' </summary>
  Private _custno As Nullable(Of Integer)
  ''' <summary>
  ''' DataMember puts the property into data contract serialization under the name custno.
  ''' Deserialization assigns it through the setter, so the change test below runs then.
  ''' </summary>
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property custno As Nullable(Of Integer)
    Get
      Return _custno
    End Get
    Set(value As Nullable(Of Integer))
      ' hc records whether the assignment is a real change. Nothing is written or raised until the
      ' branches below have decided.
      Dim hc As Boolean = False
      ' Nothing replacing Nothing is not a change. Nothing replacing a value is.
      If value Is Nothing Then
        ' For a Nullable, Is Nothing tests for no value. This branch catches clearing a custno
        ' that held, say, 7, and ignores clearing one that was already empty.
        If (Not _custno Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_custno)) Then
        ' Reached only when value holds a number. Nullable.Equals boxes _custno, and an empty
        ' _custno boxes to Nothing, so 5 against an empty field counts as a change while 5 against
        ' 5 does not.
        hc = True
      End If

      ' The field is updated before PropertyHasChanged runs, so anything it reads already sees the
      ' new value. Assigning an equal value raises nothing.
      If hc Then
        _custno = value
        ' The string passed matches the property name exactly. Renaming the property without
        ' updating this literal would keep reporting the old name.
        PropertyHasChanged("custno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' A plain Boolean starts as False, so a fresh instance reads as inactive until a setter or
  ''' loader writes it.
  ''' </summary>
  Private _aktief As Boolean
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property aktief As Boolean
    Get
      Return _aktief
    End Get
    Set(value As Boolean)
      Dim hc As Boolean = False
      ' A Boolean cannot be Nothing, so plain inequality covers every case.
      If _aktief <> value Then
        hc = True
      End If

      If hc Then
        _aktief = value
        PropertyHasChanged("aktief")
      End If
    End Set
  End Property

  Private _dateaccopen As Nullable(Of DateTime)
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property dateaccopen As Nullable(Of DateTime)
    Get
      Return _dateaccopen
    End Get
    Set(value As Nullable(Of DateTime))
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _dateaccopen Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_dateaccopen)) Then
        ' DateTime equality compares ticks only. Assigning the same instant with a different Kind,
        ' such as Local instead of Unspecified, raises no change and keeps the old Kind in the
        ' field.
        hc = True
      End If

      If hc Then
        _dateaccopen = value
        PropertyHasChanged("dateaccopen")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Same change test and Kind behaviour as dateaccopen. Nothing here means the loaded DATELASTBUY
  ''' column was null.
  ''' </summary>
  Private _datelastbuy As Nullable(Of DateTime)
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property datelastbuy As Nullable(Of DateTime)
    Get
      Return _datelastbuy
    End Get
    Set(value As Nullable(Of DateTime))
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _datelastbuy Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_datelastbuy)) Then
        hc = True
      End If

      If hc Then
        _datelastbuy = value
        PropertyHasChanged("datelastbuy")
      End If
    End Set
  End Property

  Private _datelastpayment As Nullable(Of DateTime)
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property datelastpayment As Nullable(Of DateTime)
    Get
      Return _datelastpayment
    End Get
    Set(value As Nullable(Of DateTime))
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _datelastpayment Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_datelastpayment)) Then
        hc = True
      End If

      If hc Then
        _datelastpayment = value
        PropertyHasChanged("datelastpayment")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Like every string field here it can hold Nothing, which is kept distinct from an empty string
  ''' by the change test and by _ToDictionary.
  ''' </summary>
  Private _dbcode As String
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property dbcode As String
    Get
      Return _dbcode
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      ' String.Equals is ordinal and case-sensitive, so "Smith" to "smith" or an added trailing
      ' space counts as a change. The same holds for every string property here.
      If value Is Nothing Then
        If (Not _dbcode Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_dbcode)) Then
        ' value is not Nothing here, and String.Equals against a Nothing field is False. Assigning
        ' an empty string to a field that holds Nothing therefore still counts as a change.
        hc = True
      End If

      If hc Then
        _dbcode = value
        PropertyHasChanged("dbcode")
      End If
    End Set
  End Property

  ''' <summary>
  ''' firstname, initial, name and nameregistered are separate DBMASTER columns kept exactly as
  ''' loaded. Nothing here combines or trims them.
  ''' </summary>
  Private _firstname As String
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property firstname As String
    Get
      Return _firstname
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _firstname Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_firstname)) Then
        hc = True
      End If

      If hc Then
        _firstname = value
        PropertyHasChanged("firstname")
      End If
    End Set
  End Property

  Private _initial As String
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property initial As String
    Get
      Return _initial
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _initial Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_initial)) Then
        hc = True
      End If

      If hc Then
        _initial = value
        PropertyHasChanged("initial")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Holds DBMASTER.NAME. The employer's name comes from the column of the same name in DB_EMPLOYER
  ''' and goes to employer_name instead.
  ''' </summary>
  Private _name As String
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property name As String
    Get
      Return _name
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _name Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_name)) Then
        hc = True
      End If

      If hc Then
        _name = value
        PropertyHasChanged("name")
      End If
    End Set
  End Property

  Private _nameregistered As String
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property nameregistered As String
    Get
      Return _nameregistered
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _nameregistered Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_nameregistered)) Then
        hc = True
      End If

      If hc Then
        _nameregistered = value
        PropertyHasChanged("nameregistered")
      End If
    End Set
  End Property

  ''' <summary>
  ''' The customer's own DBMASTER.TEL, separate from employer_foreman_telno, which comes from the
  ''' credit application.
  ''' </summary>
  Private _tel As String
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property tel As String
    Get
      Return _tel
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _tel Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_tel)) Then
        hc = True
      End If

      If hc Then
        _tel = value
        PropertyHasChanged("tel")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Stored as text, so leading zeros and separators are kept as loaded. The change test treats two
  ''' differently formatted forms of one number as different values.
  ''' </summary>
  Private _identitynumber As String
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property identitynumber As String
    Get
      Return _identitynumber
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _identitynumber Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_identitynumber)) Then
        hc = True
      End If

      If hc Then
        _identitynumber = value
        PropertyHasChanged("identitynumber")
      End If
    End Set
  End Property

  Private _loyaltycard_number As String
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property loyaltycard_number As String
    Get
      Return _loyaltycard_number
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _loyaltycard_number Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_loyaltycard_number)) Then
        hc = True
      End If

      If hc Then
        _loyaltycard_number = value
        PropertyHasChanged("loyaltycard_number")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Filled from the EMPLOYER_NAME alias in the select. It is also left Nothing when an application
  ''' exists but its EMPLOYERNO matches no DBEMPLOYERNO.
  ''' </summary>
  Private _employer_name As String
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property employer_name As String
    Get
      Return _employer_name
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _employer_name Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_employer_name)) Then
        hc = True
      End If

      If hc Then
        _employer_name = value
        PropertyHasChanged("employer_name")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Nothing either when the column is null or when no DBCRAPPLICATION row joined, and this object
  ''' cannot tell the two cases apart.
  ''' </summary>
  Private _employer_salary_payday As Nullable(Of Integer)
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property employer_salary_payday As Nullable(Of Integer)
    Get
      Return _employer_salary_payday
    End Get
    Set(value As Nullable(Of Integer))
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _employer_salary_payday Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_employer_salary_payday)) Then
        hc = True
      End If

      If hc Then
        _employer_salary_payday = value
        PropertyHasChanged("employer_salary_payday")
      End If
    End Set
  End Property

  Private _employer_foreman_name As String
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property employer_foreman_name As String
    Get
      Return _employer_foreman_name
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _employer_foreman_name Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_employer_foreman_name)) Then
        hc = True
      End If

      If hc Then
        _employer_foreman_name = value
        PropertyHasChanged("employer_foreman_name")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Text like tel and independent of it. The foreman and department fields all come from the same
  ''' joined DBCRAPPLICATION row that also supplies the employer link.
  ''' </summary>
  Private _employer_foreman_telno As String
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property employer_foreman_telno As String
    Get
      Return _employer_foreman_telno
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _employer_foreman_telno Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_employer_foreman_telno)) Then
        hc = True
      End If

      If hc Then
        _employer_foreman_telno = value
        PropertyHasChanged("employer_foreman_telno")
      End If
    End Set
  End Property

  Private _employer_department As String
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property employer_department As String
    Get
      Return _employer_department
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _employer_department Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_employer_department)) Then
        hc = True
      End If

      If hc Then
        _employer_department = value
        PropertyHasChanged("employer_department")
      End If
    End Set
  End Property

  ''' <summary>
  ''' A customer with several DBMASTERADDRESS rows gets one output row per address. The DBMASTER
  ''' fields repeat on each of them, and add1 is one of the values that differ.
  ''' </summary>
  Private _add1 As String
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property add1 As String
    Get
      Return _add1
    End Get
    Set(value As String)
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _add1 Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_add1)) Then
        hc = True
      End If

      If hc Then
        _add1 = value
        PropertyHasChanged("add1")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Read from DBMASTER, so it repeats unchanged across every joined row of one customer.
  ''' </summary>
  Private _branchno As Nullable(Of Integer)
  <System.Runtime.Serialization.DataMember()>
  Public Overridable Property branchno As Nullable(Of Integer)
    Get
      Return _branchno
    End Get
    Set(value As Nullable(Of Integer))
      Dim hc As Boolean = False
      If value Is Nothing Then
        If (Not _branchno Is Nothing) Then
          hc = True
        End If
      ElseIf (Not value.Equals(_branchno)) Then
        hc = True
      End If

      If hc Then
        _branchno = value
        PropertyHasChanged("branchno")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Builds a new dictionary on each call, so a caller that edits the result does not affect later
  ''' calls.
  ''' </summary>
  Private Overloads Shared Function _Fields() As Dictionary(Of String, Type)
    ' Capacity 20 matches the 20 entries. Names and types must stay in step with the properties,
    ' _ToDictionary, _FromDictionary, _FromSQLReader and the selected columns.
    Dim fl As New Dictionary(Of String, Type)(20)
    fl("custno") = GetType(Nullable(Of Integer))
    ' The only non-nullable type in the list, matching the plain Boolean field.
    fl("aktief") = GetType(Boolean)
    fl("dateaccopen") = GetType(Nullable(Of DateTime))
    fl("datelastbuy") = GetType(Nullable(Of DateTime))
    fl("datelastpayment") = GetType(Nullable(Of DateTime))
    fl("dbcode") = GetType(String)
    fl("firstname") = GetType(String)
    fl("initial") = GetType(String)
    fl("name") = GetType(String)
    fl("nameregistered") = GetType(String)
    fl("tel") = GetType(String)
    fl("identitynumber") = GetType(String)
    fl("loyaltycard_number") = GetType(String)
    fl("employer_name") = GetType(String)
    ' Declared as a nullable Integer to match the GetInt32 read in _FromSQLReader, not as a date.
    fl("employer_salary_payday") = GetType(Nullable(Of Integer))
    fl("employer_foreman_name") = GetType(String)
    fl("employer_foreman_telno") = GetType(String)
    fl("employer_department") = GetType(String)
    fl("add1") = GetType(String)
    fl("branchno") = GetType(Nullable(Of Integer))
    Return fl
  End Function

  ''' <summary>
  ''' If dict is Nothing, the first TryGetValue throws NullReferenceException before any field
  ''' changes.
  ''' </summary>
  Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
    ' Fields are written directly, not through the setters, so loading raises no
    ' PropertyHasChanged. A key missing from dict leaves its field unchanged.
    Dim v As Object = Nothing
    ' Keys are read in this fixed order. If a CType fails with InvalidCastException, the fields
    ' loaded before it keep their new values and the later ones keep their old values.
    If dict.TryGetValue("custno", v) Then
      ' DBNull becomes Nothing. A plain Nothing value goes through CType, which also yields
      ' Nothing for the nullable and string fields.
      If v Is System.DBNull.Value Then
        ' Gives the same result as assigning Nothing: the field ends up with no value.
        _custno = CType(Nothing, Nullable(Of Integer))
      Else
        _custno = CType(v, Nullable(Of Integer))
      End If
    End If
    If dict.TryGetValue("aktief", v) Then
      ' A DBNull AKTIEF loads as False, the same as a stored false, so null and false cannot be
      ' told apart afterwards.
      If v Is System.DBNull.Value Then
        _aktief = CType(Nothing, Boolean)
      Else
        ' A boxed True or False converts directly. Visual Basic's CType to Boolean also accepts
        ' numbers, where zero gives False and any other number gives True.
        _aktief = CType(v, Boolean)
      End If
    End If
    If dict.TryGetValue("dateaccopen", v) Then
      If v Is System.DBNull.Value Then
        _dateaccopen = CType(Nothing, Nullable(Of DateTime))
      Else
        _dateaccopen = CType(v, Nullable(Of DateTime))
      End If
    End If
    If dict.TryGetValue("datelastbuy", v) Then
      If v Is System.DBNull.Value Then
        _datelastbuy = CType(Nothing, Nullable(Of DateTime))
      Else
        _datelastbuy = CType(v, Nullable(Of DateTime))
      End If
    End If
    If dict.TryGetValue("datelastpayment", v) Then
      If v Is System.DBNull.Value Then
        _datelastpayment = CType(Nothing, Nullable(Of DateTime))
      Else
        _datelastpayment = CType(v, Nullable(Of DateTime))
      End If
    End If
    If dict.TryGetValue("dbcode", v) Then
      If v Is System.DBNull.Value Then
        _dbcode = CType(Nothing, String)
      Else
        ' CType to String turns a boxed number into its text instead of failing, so a non-text
        ' value here loads without error.
        _dbcode = CType(v, String)
      End If
    End If
    If dict.TryGetValue("firstname", v) Then
      If v Is System.DBNull.Value Then
        _firstname = CType(Nothing, String)
      Else
        _firstname = CType(v, String)
      End If
    End If
    If dict.TryGetValue("initial", v) Then
      If v Is System.DBNull.Value Then
        _initial = CType(Nothing, String)
      Else
        _initial = CType(v, String)
      End If
    End If
    If dict.TryGetValue("name", v) Then
      If v Is System.DBNull.Value Then
        _name = CType(Nothing, String)
      Else
        _name = CType(v, String)
      End If
    End If
    If dict.TryGetValue("nameregistered", v) Then
      If v Is System.DBNull.Value Then
        _nameregistered = CType(Nothing, String)
      Else
        _nameregistered = CType(v, String)
      End If
    End If
    If dict.TryGetValue("tel", v) Then
      If v Is System.DBNull.Value Then
        _tel = CType(Nothing, String)
      Else
        _tel = CType(v, String)
      End If
    End If
    If dict.TryGetValue("identitynumber", v) Then
      If v Is System.DBNull.Value Then
        _identitynumber = CType(Nothing, String)
      Else
        _identitynumber = CType(v, String)
      End If
    End If
    If dict.TryGetValue("loyaltycard_number", v) Then
      If v Is System.DBNull.Value Then
        _loyaltycard_number = CType(Nothing, String)
      Else
        _loyaltycard_number = CType(v, String)
      End If
    End If
    If dict.TryGetValue("employer_name", v) Then
      If v Is System.DBNull.Value Then
        _employer_name = CType(Nothing, String)
      Else
        _employer_name = CType(v, String)
      End If
    End If
    If dict.TryGetValue("employer_salary_payday", v) Then
      If v Is System.DBNull.Value Then
        _employer_salary_payday = CType(Nothing, Nullable(Of Integer))
      Else
        _employer_salary_payday = CType(v, Nullable(Of Integer))
      End If
    End If
    If dict.TryGetValue("employer_foreman_name", v) Then
      If v Is System.DBNull.Value Then
        _employer_foreman_name = CType(Nothing, String)
      Else
        _employer_foreman_name = CType(v, String)
      End If
    End If
    If dict.TryGetValue("employer_foreman_telno", v) Then
      If v Is System.DBNull.Value Then
        _employer_foreman_telno = CType(Nothing, String)
      Else
        _employer_foreman_telno = CType(v, String)
      End If
    End If
    If dict.TryGetValue("employer_department", v) Then
      If v Is System.DBNull.Value Then
        _employer_department = CType(Nothing, String)
      Else
        _employer_department = CType(v, String)
      End If
    End If
    If dict.TryGetValue("add1", v) Then
      If v Is System.DBNull.Value Then
        _add1 = CType(Nothing, String)
      Else
        _add1 = CType(v, String)
      End If
    End If
    ' branchno is the last key read, so a failed conversion at any key above leaves it at its
    ' previous value.
    If dict.TryGetValue("branchno", v) Then
      If v Is System.DBNull.Value Then
        _branchno = CType(Nothing, Nullable(Of Integer))
      Else
        _branchno = CType(v, Nullable(Of Integer))
      End If
    End If
  End Sub

  Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
    ' Null fields are stored as Nothing, not DBNull, and aktief is always a Boolean. Passing the
    ' result back to _FromDictionary restores the same values.
    Dim dict As New Dictionary(Of String, Object)(20)

    ' An empty Nullable boxes to Nothing, and one with a value boxes to its plain Integer or
    ' DateTime. Consumers therefore see Integer values, not Nullable(Of Integer).
    dict("custno") = _custno
    dict("aktief") = _aktief
    dict("dateaccopen") = _dateaccopen
    dict("datelastbuy") = _datelastbuy
    dict("datelastpayment") = _datelastpayment
    dict("dbcode") = _dbcode
    dict("firstname") = _firstname
    dict("initial") = _initial
    dict("name") = _name
    dict("nameregistered") = _nameregistered
    dict("tel") = _tel
    dict("identitynumber") = _identitynumber
    dict("loyaltycard_number") = _loyaltycard_number
    dict("employer_name") = _employer_name
    dict("employer_salary_payday") = _employer_salary_payday
    dict("employer_foreman_name") = _employer_foreman_name
    dict("employer_foreman_telno") = _employer_foreman_telno
    dict("employer_department") = _employer_department
    dict("add1") = _add1
    dict("branchno") = _branchno
    ' The dictionary is new on each call, so adding or changing its entries leaves the instance's
    ' fields as they were.
    Return dict
  End Function

  ''' <summary>
  ''' Reads only the reader's current row, so the caller must already have called Read and got True.
  ''' Fields are written directly, so no PropertyHasChanged is raised. A Nothing colidx makes the
  ''' first TryGetValue throw.
  ''' </summary>
  Public Overrides Sub _FromSQLReader(reader As System.Data.IDataReader, colidx As Dictionary(Of String, Integer))
    ' colidx maps a column name to its ordinal. A column missing from the result is skipped and
    ' keeps whatever the field held before, so a reused instance can keep a value from an earlier
    ' load.
    Dim idx As Integer = 0
    If colidx.TryGetValue("custno", idx) Then
      ' IsDBNull is checked first because the typed getters do not return Nothing for a null
      ' column.
      If reader.IsDBNull(idx) Then
        ' Assigning Nothing to a Nullable field clears it. For the string fields below the same
        ' statement stores a Nothing reference.
        _custno = Nothing
      Else
        ' GetInt32 is a typed read, not a conversion, so CUSTNO must come back as a 32-bit
        ' integer.
        _custno = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("aktief", idx) Then
      If reader.IsDBNull(idx) Then
        ' Assigning Nothing to a Boolean gives False, so a null AKTIEF reads as inactive.
        _aktief = Nothing
      Else
        ' Like GetInt32, GetBoolean is a typed read. A column of another type is not converted
        ' here.
        _aktief = reader.GetBoolean(idx)
      End If
    End If
    ' DATEACCOPEN, DATELASTBUY and DATELASTPAYMENT all come straight from DBMASTER, so they repeat
    ' on every joined row of the customer.
    If colidx.TryGetValue("dateaccopen", idx) Then
      If reader.IsDBNull(idx) Then
        _dateaccopen = Nothing
      Else
        _dateaccopen = reader.GetDateTime(idx)
      End If
    End If
    If colidx.TryGetValue("datelastbuy", idx) Then
      If reader.IsDBNull(idx) Then
        _datelastbuy = Nothing
      Else
        _datelastbuy = reader.GetDateTime(idx)
      End If
    End If
    If colidx.TryGetValue("datelastpayment", idx) Then
      If reader.IsDBNull(idx) Then
        _datelastpayment = Nothing
      Else
        _datelastpayment = reader.GetDateTime(idx)
      End If
    End If
    If colidx.TryGetValue("dbcode", idx) Then
      If reader.IsDBNull(idx) Then
        _dbcode = Nothing
      Else
        ' The typed getters are reached only after the IsDBNull check. A null text column
        ' therefore always loads as Nothing, never as an empty string.
        _dbcode = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("firstname", idx) Then
      If reader.IsDBNull(idx) Then
        _firstname = Nothing
      Else
        _firstname = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("initial", idx) Then
      If reader.IsDBNull(idx) Then
        _initial = Nothing
      Else
        _initial = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("name", idx) Then
      If reader.IsDBNull(idx) Then
        _name = Nothing
      Else
        _name = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("nameregistered", idx) Then
      If reader.IsDBNull(idx) Then
        _nameregistered = Nothing
      Else
        _nameregistered = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("tel", idx) Then
      If reader.IsDBNull(idx) Then
        _tel = Nothing
      Else
        _tel = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("identitynumber", idx) Then
      If reader.IsDBNull(idx) Then
        _identitynumber = Nothing
      Else
        _identitynumber = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("loyaltycard_number", idx) Then
      If reader.IsDBNull(idx) Then
        _loyaltycard_number = Nothing
      Else
        _loyaltycard_number = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("employer_name", idx) Then
      If reader.IsDBNull(idx) Then
        _employer_name = Nothing
      Else
        _employer_name = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("employer_salary_payday", idx) Then
      If reader.IsDBNull(idx) Then
        _employer_salary_payday = Nothing
      Else
        ' Read as a 32-bit integer, like custno and branchno. The column comes from
        ' DBCRAPPLICATION, so it is null whenever the customer has no application row.
        _employer_salary_payday = reader.GetInt32(idx)
      End If
    End If
    If colidx.TryGetValue("employer_foreman_name", idx) Then
      If reader.IsDBNull(idx) Then
        _employer_foreman_name = Nothing
      Else
        _employer_foreman_name = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("employer_foreman_telno", idx) Then
      If reader.IsDBNull(idx) Then
        _employer_foreman_telno = Nothing
      Else
        _employer_foreman_telno = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("employer_department", idx) Then
      If reader.IsDBNull(idx) Then
        _employer_department = Nothing
      Else
        _employer_department = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("add1", idx) Then
      If reader.IsDBNull(idx) Then
        _add1 = Nothing
      Else
        _add1 = reader.GetString(idx)
      End If
    End If
    If colidx.TryGetValue("branchno", idx) Then
      If reader.IsDBNull(idx) Then
        _branchno = Nothing
      Else
        _branchno = reader.GetInt32(idx)
      End If
    End If
  End Sub


  ''' <summary>
  ''' The statement has no WHERE or ORDER BY. It returns every DBMASTER customer, multiplied by the
  ''' joins, in an order left to the database. A field whose key finds no entry in colidx is
  ''' skipped, so renaming a column or alias here without matching the lookups leaves that field
  ''' unloaded.
  ''' </summary>
  <System.Runtime.Serialization.IgnoreDataMember()>
  Overrides ReadOnly Property __SQL_Select_All As String
    Get
      ' LEFT JOINs keep customers with no address or credit application, and those fields load as
      ' Nothing. Several matching rows multiply the output: a customer with 2 address rows and 1
      ' application row appears twice. EMPLOYER_NAME is aliased so it does not clash with
      ' DBMASTER.NAME and so it matches the employer_name key. The employer is reached only
      ' through DBCRAPPLICATION, so a customer without an application has no employer name. CDATA
      ' keeps the SQL text literal, and .Value returns it without the sql tags.
      Return _
<sql><![CDATA[SELECT
  DBMASTER.CUSTNO,
  DBMASTER.AKTIEF,
  DBMASTER.DATEACCOPEN,
  DBMASTER.DATELASTBUY,
  DBMASTER.DATELASTPAYMENT,
  DBMASTER.DBCODE,
  DBMASTER.FIRSTNAME,
  DBMASTER.INITIAL,
  DBMASTER.NAME,
  DBMASTER.NAMEREGISTERED,
  DBMASTER.TEL,
  DBMASTER.IDENTITYNUMBER,
  DBMASTER.LOYALTYCARD_NUMBER,
  DB_EMPLOYER.NAME AS EMPLOYER_NAME,
  DBCRAPPLICATION.EMPLOYER_SALARY_PAYDAY,
  DBCRAPPLICATION.EMPLOYER_FOREMAN_NAME,
  DBCRAPPLICATION.EMPLOYER_FOREMAN_TELNO,
  DBCRAPPLICATION.EMPLOYER_DEPARTMENT,
  DBMASTERADDRESS.ADD1,
  dbmaster.branchno
FROM
  DBMASTER
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN DBCRAPPLICATION ON DBCRAPPLICATION.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN DB_EMPLOYER ON DBCRAPPLICATION.EMPLOYERNO = DB_EMPLOYER.DBEMPLOYERNO]]></sql>.Value
    End Get
  End Property

  ''' <summary>
  ''' The inner text matches __SQL_Select_All and is wrapped as a derived table. The result is the
  ''' number of joined rows, not of distinct customers, and with no WHERE it always counts the whole
  ''' join.
  ''' </summary>
  <System.Runtime.Serialization.IgnoreDataMember()>
  Overrides ReadOnly Property __SQL_Count_All As String
    Get
      ' Wraps the same select, so the count includes rows duplicated by the joins, 2 for the
      ' example above. Both SQL texts must be edited together or counts will not match the rows
      ' returned.
      Return _
<sql><![CDATA[SELECT count(*) FROM (SELECT
  DBMASTER.CUSTNO,
  DBMASTER.AKTIEF,
  DBMASTER.DATEACCOPEN,
  DBMASTER.DATELASTBUY,
  DBMASTER.DATELASTPAYMENT,
  DBMASTER.DBCODE,
  DBMASTER.FIRSTNAME,
  DBMASTER.INITIAL,
  DBMASTER.NAME,
  DBMASTER.NAMEREGISTERED,
  DBMASTER.TEL,
  DBMASTER.IDENTITYNUMBER,
  DBMASTER.LOYALTYCARD_NUMBER,
  DB_EMPLOYER.NAME AS EMPLOYER_NAME,
  DBCRAPPLICATION.EMPLOYER_SALARY_PAYDAY,
  DBCRAPPLICATION.EMPLOYER_FOREMAN_NAME,
  DBCRAPPLICATION.EMPLOYER_FOREMAN_TELNO,
  DBCRAPPLICATION.EMPLOYER_DEPARTMENT,
  DBMASTERADDRESS.ADD1,
  dbmaster.branchno
FROM
  DBMASTER
  LEFT JOIN DBMASTERADDRESS ON DBMASTERADDRESS.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN DBCRAPPLICATION ON DBCRAPPLICATION.CUSTNO = DBMASTER.CUSTNO
  LEFT JOIN DB_EMPLOYER ON DBCRAPPLICATION.EMPLOYERNO = DB_EMPLOYER.DBEMPLOYERNO)]]></sql>.Value
    End Get
  End Property

End Class
End Namespace
