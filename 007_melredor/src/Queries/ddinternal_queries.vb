' Defines a row type for document images that have no association, filled from a join of
' C_DOCUMENT_IMAGE_UNASSOCIATED with C_DOCUMENT_IMAGE, and a query class that lists every
' creditnote_lookup row. Row data comes in through _FromSQLReader, using a map from column name to
' reader ordinal, or through _FromDictionary. It goes out through _ToDictionary. Both loaders
' write the backing fields directly. The public setters raise PropertyHasChanged only when the new
' value differs from the stored one. The row type reports no primary key and no table, and exposes
' only select and count SQL.
Option Strict On
Option Explicit On
Option Infer Off

Imports FirebirdSql.Data.FirebirdClient
Imports System.Data
Imports melredor.common
Imports System.Runtime.Serialization

Namespace Queries

#Region "Generics"

  ''' <summary>
  ''' One result row of the unassociated-image join, holding the four columns named in
  ''' __SQL_Select_All.
  ''' </summary>
  Public Class common_unassoc_images
    Inherits DDBaseGeneric(Of common_unassoc_images)

#Region "INTERFACE"

    ''' <summary>
    ''' The loaders assign these fields directly and bypass the setters, so loading raises no
    ''' PropertyHasChanged.
    ''' </summary>
    Private _unassociatedimg As System.Nullable(Of Int32)
    Private _name As System.String
    Private _description As System.String
    Private _docimgno As System.Nullable(Of Int32)

    <DataMember>
    Public Overridable Property unassociatedimg As System.Nullable(Of Int32)
      Get
        Return _unassociatedimg
      End Get
      Set(value As System.Nullable(Of Int32))
        ' Going from Nothing to 5 counts as a change because 5 does not equal an empty value.
        ' Setting 5 when 5 is stored does not, and Nothing over Nothing does not.
        Dim changed As Boolean = False
        If Not value.HasValue Then
          If _unassociatedimg.HasValue Then
            changed = True
          End If
        ElseIf Not value.Equals(_unassociatedimg) Then
          changed = True
        End If
        If changed Then
          _unassociatedimg = value
          PropertyHasChanged("unassociatedimg")
        End If
      End Set
    End Property

    ''' <summary>C_DOCUMENT_IMAGE.NAME</summary>
    <DataMember>
    Public Overridable Property name As System.String
      Get
        Return _name
      End Get
      Set(value As System.String)
        Dim changed As Boolean = False
        ' String.Equals is ordinal and case-sensitive, so changing "abc" to "ABC" raises
        ' PropertyHasChanged.
        If value Is Nothing Then
          If _name IsNot Nothing Then
            changed = True
          End If
        ElseIf Not value.Equals(_name) Then
          changed = True
        End If
        If changed Then
          _name = value
          PropertyHasChanged("name")
        End If
      End Set
    End Property

    ''' <summary>C_DOCUMENT_IMAGE.DESCRIPTION</summary>
    <DataMember>
    Public Overridable Property description As System.String
      Get
        Return _description
      End Get
      Set(value As System.String)
        Dim changed As Boolean = False
        If value Is Nothing Then
          If _description IsNot Nothing Then
            changed = True
          End If
        ElseIf Not value.Equals(_description) Then
          changed = True
        End If
        If changed Then
          _description = value
          PropertyHasChanged("description")
        End If
      End Set
    End Property

    ''' <summary>Database Foreign Key field</summary>
    <DataMember>
    Public Overridable Property docimgno As System.Nullable(Of Int32)
      Get
        Return _docimgno
      End Get
      Set(value As System.Nullable(Of Int32))
        Dim changed As Boolean = False
        If Not value.HasValue Then
          If _docimgno.HasValue Then
            changed = True
          End If
        ElseIf Not value.Equals(_docimgno) Then
          changed = True
        End If
        If changed Then
          _docimgno = value
          PropertyHasChanged("docimgno")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Holds the same four keys as the dictionary methods, each mapped to its field type.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, System.Type)
      _Fields = New Dictionary(Of String, System.Type)(4)
      _Fields.Item("unassociatedimg") = GetType(System.Nullable(Of Int32))
      _Fields.Item("name") = GetType(System.String)
      _Fields.Item("description") = GetType(System.String)
      _Fields.Item("docimgno") = GetType(System.Nullable(Of Int32))
    End Function

    ''' <summary>
    ''' A key missing from dict leaves its field unchanged, so a partial dictionary updates only the
    ''' fields it names. A present value must convert to the field type through CType, or the cast
    ''' throws.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As System.Collections.Generic.Dictionary(Of System.String, System.Object), Optional ByVal sanitize As System.Boolean = False)
      Dim tempval As Object = Nothing
      Dim dummy_sni As New System.Nullable(Of Int32)
      If dict.TryGetValue("unassociatedimg", tempval) Then
        ' DBNull cannot be cast to Nullable(Of Int32), so it is checked first and stored as an
        ' empty value.
        If tempval Is DBNull.Value Then
          _unassociatedimg = CType(Nothing, System.Nullable(Of Int32))
        Else
          _unassociatedimg = CType(tempval, System.Nullable(Of Int32))
        End If
      End If

      If dict.TryGetValue("name", tempval) Then
        If tempval Is DBNull.Value Then
          _name = Nothing
        Else
          _name = CType(tempval, System.String)
        End If
      End If

      If dict.TryGetValue("description", tempval) Then
        If tempval Is DBNull.Value Then
          _description = Nothing
        Else
          _description = CType(tempval, System.String)
        End If
      End If

      If dict.TryGetValue("docimgno", tempval) Then
        If tempval Is DBNull.Value Then
          _docimgno = CType(Nothing, System.Nullable(Of Int32))
        Else
          _docimgno = CType(tempval, System.Nullable(Of Int32))
        End If
      End If

    End Sub

    ''' <summary>
    ''' Empty fields are stored as Nothing, not DBNull. CType turns Nothing back into an empty
    ''' value, so _FromDictionary reads this output back to the same state.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of System.String, System.Object)
      _ToDictionary = New System.Collections.Generic.Dictionary(Of String, Object)(4)
      _ToDictionary.Item("unassociatedimg") = _unassociatedimg
      _ToDictionary.Item("name") = _name
      _ToDictionary.Item("description") = _description
      _ToDictionary.Item("docimgno") = _docimgno
    End Function

    ''' <summary>
    ''' colidx maps lowercase field names to reader ordinals, and columns it lacks are skipped. The
    ''' integer fields use GetInt32, so the mapped column must be a 32-bit integer column.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As System.Collections.Generic.Dictionary(Of System.String, System.Int32))
      Dim every As Int32 = 0
      If colidx.TryGetValue("unassociatedimg", every) Then
        If reader.IsDBNull(every) Then
          _unassociatedimg = CType(Nothing, System.Nullable(Of Int32))
        Else
          _unassociatedimg = CType(reader.GetInt32(every), System.Nullable(Of Int32))
        End If
      End If

      If colidx.TryGetValue("name", every) Then
        If reader.IsDBNull(every) Then
          _name = Nothing
        Else
          _name = reader.GetString(every)
        End If
      End If

      If colidx.TryGetValue("description", every) Then
        If reader.IsDBNull(every) Then
          _description = Nothing
        Else
          _description = reader.GetString(every)
        End If
      End If

      If colidx.TryGetValue("docimgno", every) Then
        If reader.IsDBNull(every) Then
          _docimgno = CType(Nothing, System.Nullable(Of Int32))
        Else
          _docimgno = CType(reader.GetInt32(every), System.Nullable(Of Int32))
        End If
      End If

    End Sub
#End Region

#Region "CRUD"

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Select_All As String
      Get
        ' The INNER JOIN drops any C_DOCUMENT_IMAGE_UNASSOCIATED row whose DOCIMGNO has no
        ' matching C_DOCUMENT_IMAGE row.
        Return <sql><![CDATA[SELECT
  C_DOCUMENT_IMAGE_UNASSOCIATED.UNASSOCIATEDIMG,
  C_DOCUMENT_IMAGE.NAME,
  C_DOCUMENT_IMAGE.DESCRIPTION,
  C_DOCUMENT_IMAGE_UNASSOCIATED.DOCIMGNO
FROM
  C_DOCUMENT_IMAGE_UNASSOCIATED
  INNER JOIN C_DOCUMENT_IMAGE ON C_DOCUMENT_IMAGE_UNASSOCIATED.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO]]></sql>.Value
      End Get
    End Property

    ''' <summary>
    ''' The join has no single key, so this getter returns Nothing, __pkcolname is empty and __table
    ''' is Nothing.
    ''' </summary>
    <IgnoreDataMember>
    Public Overrides Property __primarykey As Object
      Get
        Return Nothing
      End Get
      Set(value As Object)
      End Set
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
      Get
        Return ""
      End Get
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
      Get
        Return Nothing
      End Get
    End Property

    ''' <summary>
    ''' Declared without Overrides, unlike the members around it, so it can only be reached through
    ''' this class type.
    ''' </summary>
    <IgnoreDataMember>
    Public ReadOnly Property __qhash As String
      Get
        Return "be9646fb6d40bfde39ac833ac2be89f94dd80131"
      End Get
    End Property

    <IgnoreDataMember>
    Public Overrides ReadOnly Property __SQL_Count_All As String
      Get
        ' The select is repeated here as a derived table, so a change to __SQL_Select_All must be
        ' copied here or the count will disagree with the rows.
        Return <sql><![CDATA[SELECT count(*) FROM (SELECT
  C_DOCUMENT_IMAGE_UNASSOCIATED.UNASSOCIATEDIMG,
  C_DOCUMENT_IMAGE.NAME,
  C_DOCUMENT_IMAGE.DESCRIPTION,
  C_DOCUMENT_IMAGE_UNASSOCIATED.DOCIMGNO
FROM
  C_DOCUMENT_IMAGE_UNASSOCIATED
  INNER JOIN C_DOCUMENT_IMAGE ON C_DOCUMENT_IMAGE_UNASSOCIATED.DOCIMGNO = C_DOCUMENT_IMAGE.DOCIMGNO)]]></sql>.Value
      End Get
    End Property
#End Region
  End Class

#End Region

#Region "Queries"

  ''' <summary>
  ''' Query over creditnote_lookup rows that runs through the base query's Run and List.
  ''' </summary>
  Public Class creditnote_lookup_qry
    Inherits MelreDorQuery(Of creditnote_lookup)

    Sub New(ddx As MelreDorContext)
      MyBase.New(ddx)
      ' Each instance, including those built by All, runs with _readonly_fast_mode set.
      _readonly_fast_mode = True
    End Sub

    ''' <summary>
    ''' Builds a query, runs it and returns its List. Run must come first, because List is read only
    ''' after Run completes.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of creditnote_lookup)
      Dim qry As New creditnote_lookup_qry(ddx)
      qry.Run()
      Return qry.List
    End Function

  End Class

#End Region


End Namespace
