' Maps one row of the C_DOCUMENT_IMAGE_UNASSOCIATED table onto an object holding an integer key,
' unassociatedimg, and an optional docimgno reference to a C_Document_Image row. Property setters
' pass each value through PropertyModify and call PropertyHasChanged only when the stored value
' actually changes. _FromDictionary and _FromSQLReader write the backing fields directly, so
' filling an object raises no notifications. The referenced C_Document_Image is kept in a cache
' field that the docimgno setter clears. Docimg fills that cache through loadDocimg, and setDocimg
' sets the object and its key together.
Namespace DD.Common
<Serializable()>
<Runtime.Serialization.DataContract()>
Public Class C_Document_Image_Unassociated : Inherits DDbase
#Region "Properties"
    <Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __table() As String
        Get
            Return "C_DOCUMENT_IMAGE_UNASSOCIATED"
        End Get
    End Property
    <Runtime.Serialization.IgnoreDataMember()>
    Public Overrides Property __primarykey() As Object
        Get
            Return unassociatedimg
        End Get
        Set(value As Object)
            ' Assigns through the property rather than the field, so a key set this way passes
            ' PropertyModify and raises PropertyHasChanged like any other edit. The Object value
            ' is converted to Integer implicitly.
            unassociatedimg = value
        End Set
    End Property
    <Runtime.Serialization.IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname() As String
        Get
            Return "unassociatedimg"
        End Get
    End Property

    ' unassociatedimg
	''' <summary>
	''' _unassociatedimg
	''' </summary>
	''' <remarks></remarks>
	Private _unassociatedimg As Integer
    ''' <summary>
    ''' Formatted TEXT ID for display purposes
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
	Public ReadOnly Property unassociatedimg_NiceID() As String
		Get
			Return unassociatedimg.ToString
		End Get
	End Property
	''' <summary>
	''' 
	''' </summary>
	''' <value></value>
	''' <returns></returns>
	''' <remarks></remarks>
	<Runtime.Serialization.DataMember()>
	Public Overridable Property unassociatedimg() As Integer
		Get
			Return _unassociatedimg
		End Get
		Set(ByVal value As Integer)
			Dim _boolchanged As Boolean = False
            ' The value returned by PropertyModify, not the one passed in, is what gets compared
            ' and stored, so an unchanged result raises no notification.
            value = PropertyModify("unassociatedimg", value)


            If _unassociatedimg <> value Then _boolchanged = True
			If _boolchanged Then
				_unassociatedimg = value
				PropertyHasChanged("unassociatedimg")
			End If
		End Set
	End Property
    ' docimgno

    ''' <summary>
    ''' _docimgno - FK
    ''' </summary>
    ''' <remarks></remarks>
    Private _docimgno As Integer?


    ''' <summary>
    ''' use for specifying document_image number...so that user can apply j2k file to database
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Runtime.Serialization.DataMember()>
    Public Overridable Property docimgno() As Integer?
		Get
			Return _docimgno
		End Get
		Set(ByVal value As Integer?)
            ' Zero is treated as no reference: setting 0 while the field holds 5 stores Nothing
            ' and counts as a change. A Nothing value compares as unknown here, which If treats as
            ' False, so it passes through as Nothing.
            If value = 0 Then value = Nothing
            Dim _boolchanged As Boolean = False
            value = PropertyModify("docimgno", value)


			If Not value.HasValue Then
				If _docimgno.HasValue Then _boolchanged = True
			ElseIf Not value.Equals(_docimgno) Then
				_boolchanged = True
			End If
			If _boolchanged Then
				' The existence check runs only when a context is attached, the new value is not
				' Nothing, the context is not loading and __checkForeignExists is set; otherwise
				' any number is accepted. A failed check throws before either the key or the
				' cached object is touched.
				If _ddx IsNot Nothing AndAlso value.HasValue Then If Not _ddx._loading And __checkForeignExists Then If Not _ddx.Exists(Of melredor.Common.C_Document_Image)(value) Then Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [C_Document_Image_Unassociated]", value))
				' Drops the cached document image so that the next Docimg read loads the row for
				' the new number instead of returning the old one.
				_Docimg = Nothing
				_docimgno = value
				PropertyHasChanged("docimgno")
			End If
		End Set
	End Property
    ''' <summary>
    ''' _Docimg - FK
    ''' </summary>
    ''' <remarks></remarks>
    Private _Docimg As melredor.Common.C_Document_Image = Nothing

    ''' <summary>
    ''' C_DOCUMENT_IMAGE
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Browsable(True)>
    <Runtime.Serialization.IgnoreDataMember()>
    <Newtonsoft.Json.JsonIgnore()> _
	Public Overridable ReadOnly Property Docimg As melredor.Common.C_Document_Image
        Get
            If Not _docimgno.HasValue Then Return Nothing ' no FK
            ' With no cached object, Docimg loads it only when __AutoLoad is on; otherwise the
            ' caller must call loadDocimg first. With autoload on but no context attached,
            ' loadDocimg returns without loading, so this can still return Nothing for a set key.
            If _Docimg Is Nothing Then
                If Me.__AutoLoad Then
                    Call loadDocimg()
                Else
                    Throw New Exception("Attempted to access Docimg before calling loadDocimg [C_DOCUMENT_IMAGE]")
                End If
            End If
            Return _Docimg
        End Get
    End Property

	Public ReadOnly Property docimgno_NiceID() As String
		Get
			If Not docimgno.HasValue Then Return Nothing
			Dim val As Integer? = docimgno
			Return val.ToString
		End Get
	End Property
#End Region

#Region "LoadFK"
    ''' <summary>
    ''' True if C_Document_Image is Loaded
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function isloadedDocimg() As Boolean
        If _Docimg Is Nothing Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Unload C_Document_Image
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub unloadDocimg()
        _Docimg = Nothing
    End Sub
    ''' <summary>
    ''' Load C_Document_Image [_ddx]
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub loadDocimg(Optional reload As Boolean = False, Optional cached As Boolean = False)
        Dim _ddx As MelreDorContext = Me._ddx
        If _ddx Is Nothing Then
            ' Under autoload a missing context is not an error: the call returns quietly and the
            ' cache stays as it was.
            If Me.__AutoLoad Then Exit Sub
            Throw New Exception("_ddx DataContext not set - loadDocimg")
        End If
		If Not _docimgno.HasValue Then
            ' RELARE THE OBJECT
            _Docimg = Nothing
        Else
            If Not _Docimg Is Nothing Then
				' An already loaded object whose primary key still equals docimgno is kept unless
				' reload is True. A mismatched key or reload forces a fresh load.
				If Not reload Then If Not _Docimg Is Nothing AndAlso Not _Docimg.__primarykey <> _docimgno Then Exit Sub
			End If
			' cached selects the context's LoadCached over Load; both take the stored number as
			' the key.
			If cached Then
                _Docimg = _ddx.LoadCached(Of melredor.Common.C_Document_Image)(_docimgno)
            Else
                _Docimg = _ddx.Load(Of melredor.Common.C_Document_Image)(_docimgno)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Set C_Document_Image to Class without saving
    ''' </summary>
    ''' <param name="ob">C_Document_Image Class</param>
    ''' <remarks></remarks>
    Public Sub setDocimg(ob As melredor.Common.C_Document_Image)
        ' setDocimg writes the backing fields directly, so unlike the docimgno setter it skips
        ' PropertyModify, the zero-to-Nothing rule and the existence check.
        Dim _boolchanged As Boolean
        If Me.isloadedDocimg Then
            _boolchanged = (Not (Me.Docimg Is ob))
        Else
            _boolchanged = True
        End If
		_Docimg = ob
		If ob Is Nothing Then
			_docimgno = Nothing
		ElseIf _docimgno.HasValue AndAlso _docimgno = ob.__primarykey Then
			_boolchanged = False
		Else
			' The key is taken from the new object's __primarykey; an object whose key is Nothing
			' gives 0 here through Convert.ToInt32.
			_docimgno = Convert.ToInt32(ob.__primarykey)
			_boolchanged = True
		End If
		If _boolchanged Then
			PropertyHasChanged("docimgno")
		End If
	End Sub
    ''' <summary>
    ''' Lists the accepted dictionary keys with their expected types for SanitizeDictionary. The
    ''' navigation name Docimg is listed with the key's type, Integer?.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict As New Dictionary(Of String, Type)(2)
        dict.Add("unassociatedimg", GetType(Integer))
        dict.Add("docimgno", GetType(Integer?))
        dict.Add("Docimg", GetType(Integer?))
        Return dict
    End Function
    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields, dict)
    End Function
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        ' Each key present in dict overwrites its field directly, with no PropertyModify,
        ' notification, zero-to-Nothing rule or existence check. Absent keys leave their fields as
        ' they were, and DBNull becomes 0 for unassociatedimg and Nothing for docimgno.
        If dict.TryGetValue("unassociatedimg", o) Then
            If o Is DBNull.Value Then
                _unassociatedimg = DirectCast(Nothing, Integer)
            Else
                _unassociatedimg = o
            End If
        End If
        If dict.TryGetValue("docimgno", o) Then
            If o Is DBNull.Value Then
                _docimgno = DirectCast(Nothing, Integer?)
            Else
                _docimgno = o
            End If
        End If
    End Sub
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        ' Only the two column fields are written out; the loaded Docimg object is not included,
        ' and an empty docimgno is stored as Nothing.
        Dim dict As New Dictionary(Of String, Object)(2)
        dict.Add("unassociatedimg", _unassociatedimg)
        dict.Add("docimgno", _docimgno)
        Return dict
    End Function
#End Region
#Region "SQLProcedures"
    Public Overrides Sub _FromSQLReader(ByVal reader As System.Data.IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        ' colidx maps column names to reader ordinals. A column missing from the result set is
        ' skipped and its field keeps its current value, so partial selects still load.
        If colidx.TryGetValue("unassociatedimg", i) Then
            If reader.IsDBNull(i) Then
                _unassociatedimg = DirectCast(Nothing, Integer)
            Else
                _unassociatedimg = reader.GetInt32(i)
            End If
        End If
        If colidx.TryGetValue("docimgno", i) Then
            If reader.IsDBNull(i) Then
                _docimgno = DirectCast(Nothing, Integer?)
            Else
                _docimgno = reader.GetInt32(i)
            End If
        End If
    End Sub
#End Region
End Class
End Namespace
