' Maps one row of the EMP_EQUITYACT table onto an object that the DDbase base class can load, save
' and serialize, keyed by equityactno. Each column has a private backing field and a public
' property. The property's setter passes the incoming value through PropertyModify, stores it only
' when it differs from the current value, and then reports the column name to PropertyHasChanged.
' The base-override region supplies the column schema in _Fields, converts the row to and from a
' name/value dictionary, and fills the fields from an IDataReader. Loading from a dictionary or a
' reader writes the backing fields directly, so those paths skip PropertyModify and
' PropertyHasChanged.
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text

Namespace DD.Employee
<Serializable()>
<Runtime.Serialization.DataContract()>
Public Class Emp_Equityact
    Inherits melredor.DDbase

    ''' <summary>
    ''' Table name the base class works against. It is ignored by the data contract, so it is not
    ''' serialized with the row values.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "EMP_EQUITYACT"
        End Get
    End Property

    ''' <summary>
    ''' Routes the base class's generic key through the equityactno property, so a key assigned here
    ''' goes through the same PropertyModify call and change report as any other edit. VB converts
    ''' the Object to Int32 at run time, and a value it cannot convert throws on set.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return equityactno
        End Get
        Set(value As Object)
            equityactno = value
        End Set
    End Property

    ''' <summary>
    ''' Column name that pairs with __primarykey. It must match the key used in _Fields,
    ''' _ToDictionary and the reader column index, or lookups by key will not line up.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "equityactno"
        End Get
    End Property

    ''' <summary>
    ''' Key as text: a key of 42 gives "42". A row that was never loaded gives "0", because the
    ''' field defaults to zero.
    ''' </summary>
    Public ReadOnly Property equityactno_NiceID As String
        Get
            Return equityactno.ToString
        End Get
    End Property

    ''' <summary>
    ''' The backing fields hold the row's values, and _FromDictionary and _FromSQLReader write them
    ''' directly. Int32 fields have no null state, so a database NULL is stored here as 0 and cannot
    ''' be told apart from a real zero.
    ''' </summary>
    Private _equityactno As Int32


    Private _branchno As Int32


    Private _citizen As Int32


    Private _disabled As Int32


    Private _disableddesc As [String]


    Private _editdate As Nullable(Of DateTime)


    Private _empno As Int32


    Private _equitygroupno As Int32


    Private _occupationalcat As Int32


    Private _occupationallevel As Int32


    Private _serverno As Int32


    Private _typeemployment As Int32


    Private _useredit As Int32

    ''' <summary>
    ''' Setter pattern shared by every Int32 property below. The value returned by PropertyModify
    ''' replaces the caller's value. The field is written, and PropertyHasChanged called, only when
    ''' that result differs from the stored value, so assigning the current value again does
    ''' nothing.
    ''' </summary>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property equityactno() As Int32
        Get
            Return _equityactno
        End Get
        Set(ByVal value As Int32)
            Dim pch As Boolean = False
            value = PropertyModify("equityactno", value)
            If _equityactno <> value Then
                pch = True
            End If
            If pch Then
                _equityactno = value
                PropertyHasChanged("equityactno")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Overridable Property branchno() As Int32
        Get
            Return _branchno
        End Get
        Set(ByVal value As Int32)
            Dim pch As Boolean = False
            value = PropertyModify("branchno", value)
            If _branchno <> value Then
                pch = True
            End If
            If pch Then
                _branchno = value
                PropertyHasChanged("branchno")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Overridable Property citizen() As Int32
        Get
            Return _citizen
        End Get
        Set(ByVal value As Int32)
            Dim pch As Boolean = False
            value = PropertyModify("citizen", value)
            If _citizen <> value Then
                pch = True
            End If
            If pch Then
                _citizen = value
                PropertyHasChanged("citizen")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Overridable Property disabled() As Int32
        Get
            Return _disabled
        End Get
        Set(ByVal value As Int32)
            Dim pch As Boolean = False
            value = PropertyModify("disabled", value)
            If _disabled <> value Then
                pch = True
            End If
            If pch Then
                _disabled = value
                PropertyHasChanged("disabled")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Overridable Property disableddesc() As [String]
        Get
            Return _disableddesc
        End Get
        Set(ByVal value As [String])
            Dim pch As Boolean = False
            ' Text longer than 60 characters is cut to its first 60; a 75-character value keeps
            ' characters 1 to 60 and drops the last 15. pch is set here, so a cut value always
            ' counts as a change, even when the cut text equals what is already stored.
            If value IsNot Nothing AndAlso value.Length > 60 Then
                value = value.Substring(0, 60)
                pch = True
            End If
            ' The cut happens before PropertyModify, so PropertyModify sees the shortened text and
            ' not the caller's original.
            value = PropertyModify("disableddesc", value)
            ' Null-aware comparison. Nothing replacing text counts as a change, and so does text
            ' that differs from the stored value, including text replacing Nothing. Nothing
            ' replacing Nothing does not count.
            If (value Is Nothing AndAlso _disableddesc IsNot Nothing) OrElse (value IsNot Nothing AndAlso value.Equals(_disableddesc) = False) Then
                pch = True
            End If
            If pch Then
                _disableddesc = value
                PropertyHasChanged("disableddesc")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Overridable Property editdate() As Nullable(Of DateTime)
        Get
            Return _editdate
        End Get
        Set(ByVal value As Nullable(Of DateTime))
            Dim pch As Boolean = False
            value = PropertyModify("editdate", value)
            ' Nullable.Equals compares presence and value together. Setting a date over an empty
            ' field, clearing a set date, or moving it to another instant all count as changes;
            ' two empty values or two equal dates do not.
            If (Not value.HasValue AndAlso _editdate.HasValue) OrElse (value.HasValue AndAlso value.Equals(_editdate) = False) Then
                pch = True
            End If
            If pch Then
                _editdate = value
                PropertyHasChanged("editdate")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Overridable Property empno() As Int32
        Get
            Return _empno
        End Get
        Set(ByVal value As Int32)
            Dim pch As Boolean = False
            value = PropertyModify("empno", value)
            If _empno <> value Then
                pch = True
            End If
            If pch Then
                _empno = value
                PropertyHasChanged("empno")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Overridable Property equitygroupno() As Int32
        Get
            Return _equitygroupno
        End Get
        Set(ByVal value As Int32)
            Dim pch As Boolean = False
            value = PropertyModify("equitygroupno", value)
            If _equitygroupno <> value Then
                pch = True
            End If
            If pch Then
                _equitygroupno = value
                PropertyHasChanged("equitygroupno")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Overridable Property occupationalcat() As Int32
        Get
            Return _occupationalcat
        End Get
        Set(ByVal value As Int32)
            Dim pch As Boolean = False
            value = PropertyModify("occupationalcat", value)
            If _occupationalcat <> value Then
                pch = True
            End If
            If pch Then
                _occupationalcat = value
                PropertyHasChanged("occupationalcat")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Overridable Property occupationallevel() As Int32
        Get
            Return _occupationallevel
        End Get
        Set(ByVal value As Int32)
            Dim pch As Boolean = False
            value = PropertyModify("occupationallevel", value)
            If _occupationallevel <> value Then
                pch = True
            End If
            If pch Then
                _occupationallevel = value
                PropertyHasChanged("occupationallevel")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Overridable Property serverno() As Int32
        Get
            Return _serverno
        End Get
        Set(ByVal value As Int32)
            Dim pch As Boolean = False
            value = PropertyModify("serverno", value)
            If _serverno <> value Then
                pch = True
            End If
            If pch Then
                _serverno = value
                PropertyHasChanged("serverno")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Overridable Property typeemployment() As Int32
        Get
            Return _typeemployment
        End Get
        Set(ByVal value As Int32)
            Dim pch As Boolean = False
            value = PropertyModify("typeemployment", value)
            If _typeemployment <> value Then
                pch = True
            End If
            If pch Then
                _typeemployment = value
                PropertyHasChanged("typeemployment")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Overridable Property useredit() As Int32
        Get
            Return _useredit
        End Get
        Set(ByVal value As Int32)
            Dim pch As Boolean = False
            value = PropertyModify("useredit", value)
            If _useredit <> value Then
                pch = True
            End If
            If pch Then
                _useredit = value
                PropertyHasChanged("useredit")
            End If
        End Set
    End Property

#Region "base overrides"

    ''' <summary>
    ''' Column schema passed to SanitizeDictionary, with each column name mapped to the .NET type
    ''' expected for it. It is rebuilt on every call. Its 13 entries must stay in step with the
    ''' properties, _ToDictionary and both loaders.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(13)
        ret("equityactno") = GetType(Int32)
        ret("branchno") = GetType(Int32)
        ret("citizen") = GetType(Int32)
        ret("disabled") = GetType(Int32)
        ret("disableddesc") = GetType([String])
        ret("editdate") = GetType(Nullable(Of DateTime))
        ret("empno") = GetType(Int32)
        ret("equitygroupno") = GetType(Int32)
        ret("occupationalcat") = GetType(Int32)
        ret("occupationallevel") = GetType(Int32)
        ret("serverno") = GetType(Int32)
        ret("typeemployment") = GetType(Int32)
        ret("useredit") = GetType(Int32)
        Return ret
    End Function

    ''' <summary>
    ''' Shared and Shadows, so it hides the base member of the same name and is called through this
    ''' type. It hands this class's schema to the base routine together with the caller's
    ''' dictionary.
    ''' </summary>
    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(Emp_Equityact._Fields(), dict)
    End Function

    ''' <summary>
    ''' Only keys present in dict are applied; a missing key leaves its field unchanged, so a
    ''' partial dictionary updates part of the row. DBNull.Value clears a field, giving 0 for the
    ''' integers and Nothing for the text and the date.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then
            dict = Emp_Equityact._SanitizeDictionary(dict) 'Not sure if we really need to sanitize the dictionary...
        End If

        ' tempvar is reused for every lookup, and each TryGetValue call overwrites it.
        Dim tempvar As Object = Nothing
        If dict.TryGetValue("equityactno", tempvar) Then
            If tempvar Is DBNull.Value Then
                _equityactno = Nothing
            Else
                ' CType from Object uses VB's run-time conversion, so boxed numbers of other
                ' widths and numeric strings such as "12" convert. A value that cannot convert
                ' throws, which stops the load part-way and leaves the fields already written in
                ' place.
                _equityactno = CType(tempvar, Int32)
            End If
        End If
        If dict.TryGetValue("branchno", tempvar) Then
            If tempvar Is DBNull.Value Then
                _branchno = Nothing
            Else
                _branchno = CType(tempvar, Int32)
            End If
        End If
        If dict.TryGetValue("citizen", tempvar) Then
            If tempvar Is DBNull.Value Then
                _citizen = Nothing
            Else
                _citizen = CType(tempvar, Int32)
            End If
        End If
        If dict.TryGetValue("disabled", tempvar) Then
            If tempvar Is DBNull.Value Then
                _disabled = Nothing
            Else
                _disabled = CType(tempvar, Int32)
            End If
        End If
        If dict.TryGetValue("disableddesc", tempvar) Then
            If tempvar Is DBNull.Value Then
                _disableddesc = Nothing
            Else
                ' The 60-character limit in the disableddesc setter does not apply on this path,
                ' because the field is written directly. A Nothing entry, as distinct from DBNull,
                ' also yields Nothing.
                _disableddesc = CType(tempvar, String)
            End If
        End If
        If dict.TryGetValue("editdate", tempvar) Then
            If tempvar Is DBNull.Value Then
                _editdate = Nothing
            Else
                ' Nothing in the dictionary converts to an empty Nullable. _ToDictionary produces
                ' Nothing for an empty date, so the empty date survives a round trip.
                _editdate = CType(tempvar, Nullable(Of DateTime))
            End If
        End If
        If dict.TryGetValue("empno", tempvar) Then
            If tempvar Is DBNull.Value Then
                _empno = Nothing
            Else
                _empno = CType(tempvar, Int32)
            End If
        End If
        If dict.TryGetValue("equitygroupno", tempvar) Then
            If tempvar Is DBNull.Value Then
                _equitygroupno = Nothing
            Else
                _equitygroupno = CType(tempvar, Int32)
            End If
        End If
        If dict.TryGetValue("occupationalcat", tempvar) Then
            If tempvar Is DBNull.Value Then
                _occupationalcat = Nothing
            Else
                _occupationalcat = CType(tempvar, Int32)
            End If
        End If
        If dict.TryGetValue("occupationallevel", tempvar) Then
            If tempvar Is DBNull.Value Then
                _occupationallevel = Nothing
            Else
                _occupationallevel = CType(tempvar, Int32)
            End If
        End If
        If dict.TryGetValue("serverno", tempvar) Then
            If tempvar Is DBNull.Value Then
                _serverno = Nothing
            Else
                _serverno = CType(tempvar, Int32)
            End If
        End If
        If dict.TryGetValue("typeemployment", tempvar) Then
            If tempvar Is DBNull.Value Then
                _typeemployment = Nothing
            Else
                _typeemployment = CType(tempvar, Int32)
            End If
        End If
        If dict.TryGetValue("useredit", tempvar) Then
            If tempvar Is DBNull.Value Then
                _useredit = Nothing
            Else
                _useredit = CType(tempvar, Int32)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keys match _Fields, so the result can be fed back to _FromDictionary. The integers are boxed
    ''' copies, so later edits to this object do not change the dictionary. An empty editdate or a
    ''' Nothing disableddesc appears as Nothing, not as DBNull.Value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(13)
        ret("equityactno") = _equityactno
        ret("branchno") = _branchno
        ret("citizen") = _citizen
        ret("disabled") = _disabled
        ret("disableddesc") = _disableddesc
        ret("editdate") = _editdate
        ret("empno") = _empno
        ret("equitygroupno") = _equitygroupno
        ret("occupationalcat") = _occupationalcat
        ret("occupationallevel") = _occupationallevel
        ret("serverno") = _serverno
        ret("typeemployment") = _typeemployment
        ret("useredit") = _useredit
        Return ret
    End Function

    ''' <summary>
    ''' colidx maps column names to ordinals in the reader's current row, and the reader must
    ''' already be positioned on a row. Columns missing from colidx are skipped, so a query that
    ''' selects a subset of columns fills only those fields.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Int32))
        Dim ordinal As Int32 = 0
        If colidx.TryGetValue("equityactno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _equityactno = Nothing
            Else
                ' The typed getters do no conversion here. The column's stored type has to suit
                ' the getter: GetInt32 for the integer columns, GetString for disableddesc and
                ' GetDateTime for editdate.
                _equityactno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("branchno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _branchno = Nothing
            Else
                _branchno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("citizen", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _citizen = Nothing
            Else
                _citizen = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("disabled", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _disabled = Nothing
            Else
                _disabled = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("disableddesc", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _disableddesc = Nothing
            Else
                _disableddesc = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("editdate", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _editdate = Nothing
            Else
                ' The DateTime from the reader is wrapped into the Nullable field; a NULL column
                ' leaves the field empty instead.
                _editdate = reader.GetDateTime(ordinal)
            End If
        End If
        If colidx.TryGetValue("empno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _empno = Nothing
            Else
                _empno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("equitygroupno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _equitygroupno = Nothing
            Else
                _equitygroupno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("occupationalcat", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _occupationalcat = Nothing
            Else
                _occupationalcat = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("occupationallevel", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _occupationallevel = Nothing
            Else
                _occupationallevel = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("serverno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _serverno = Nothing
            Else
                _serverno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("typeemployment", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _typeemployment = Nothing
            Else
                _typeemployment = reader.GetInt32(ordinal)
            End If
        End If
        ' Each block looks up its own ordinal, so the order of these blocks does not depend on the
        ' column order in the query.
        If colidx.TryGetValue("useredit", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _useredit = Nothing
            Else
                _useredit = reader.GetInt32(ordinal)
            End If
        End If
    End Sub
#End Region


End Class
End Namespace
