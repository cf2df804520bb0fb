' Represents one row of the STGROUPS_IMAGE table, linking a stock group to a document image
' through two nullable foreign keys. Each key setter treats 0 as no link, can check through the
' context that the referenced row exists, drops the cached related object and raises a change
' notification. The read-only Group and Docimg properties fetch their object lazily through
' loadGroup or loadDocimg, and setGroup and setDocimg assign an object and its key together. Rows
' are filled from a dictionary or a data reader by writing the backing fields directly, and
' _ToDictionary emits the same three columns.
Imports melredor.DD.UOM
Imports melredor.DD.Core
Imports melredor.DD.Common

Namespace DD.Stock
	<System.Serializable(),
 System.Runtime.Serialization.DataContract()>
	Public Class Stgroups_Image
		Inherits DDbase
#Region "Columns"

		''' <summary>
		''' Backing field for the primary key; a DBNull read from the database becomes 0 here.
		''' </summary>
		Private _groupimageno As Integer
		Private _groupno? As Integer
		''' <summary>
		''' Cached related group. Every real change to groupno resets it to Nothing so that it
		''' cannot refer to the previous key.
		''' </summary>
		Private _Group As Global.melredor.Stock.Stgroups = Nothing
		Private _docimgno? As Integer
		Private _Docimg As Global.melredor.Common.C_Document_Image = Nothing

		Public Sub New()
			MyBase.New()
		End Sub

		<Runtime.Serialization.IgnoreDataMember()>
		Public Overrides ReadOnly Property __table As String
			Get
				Return "STGROUPS_IMAGE"
			End Get
		End Property

		<Runtime.Serialization.IgnoreDataMember()>
		Public Overrides Property __primarykey As Object
			Get
				' Both the getter and the setter go through the groupimageno property, so setting
				' the key through the base class still passes through PropertyModify and raises
				' the change notification.
				Return groupimageno
			End Get
			Set(value As Object)
				groupimageno = value
			End Set
		End Property
		<Runtime.Serialization.IgnoreDataMember()>
		Public Overrides ReadOnly Property __pkcolname As String
			Get
				Return "groupimageno"
			End Get
		End Property
		Public ReadOnly Property groupimageno_NiceID As String
			Get
				Return groupimageno.ToString()
			End Get
		End Property

		<System.Runtime.Serialization.DataMember>
		Public Overridable Property groupimageno As Integer
			Get
				Return _groupimageno
			End Get
			Set(value As Integer)
				Dim selfUpdate As Boolean = False
				' The value returned by PropertyModify is what gets compared and stored, and only
				' a real difference updates the field and raises the notification.
				value = PropertyModify("groupimageno", value)
				If _groupimageno <> value Then
					selfUpdate = True
				End If
				If selfUpdate Then
					_groupimageno = value
					PropertyHasChanged("groupimageno")
				End If

			End Set

		End Property

		<System.Runtime.Serialization.DataMember>
		Public Overridable Property groupno As Integer?
			Get
				Return _groupno
			End Get
			Set(value? As Integer)
				' Zero means no link. For example, assigning 0 when groupno is 5 stores Nothing
				' and raises the notification.
				If (value.HasValue AndAlso value = 0) Then value = Nothing
				Dim selfUpdate As Boolean = False
				value = PropertyModify("groupno", value)
				If value Is Nothing Then
					If _groupno Is Nothing Then
					Else
						selfUpdate = True
					End If
				ElseIf Not value.Equals(_groupno) Then
					selfUpdate = True
				End If
				If selfUpdate Then
					' The check runs only when a context is attached, the new key is not Nothing,
					' the context is not loading and __checkForeignExists is set. It throws before
					' any field changes, so a failed check leaves the record untouched.
					If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Stock.Stgroups)(value) Then Throw New DatabaseNotFoundException(String.Format("STGROUPS #{0} Does Not Exist In Database [Stgroups_Image]", value))
					_Group = Nothing
					_groupno = value
					PropertyHasChanged("groupno")
				End If

			End Set

		End Property

		<Newtonsoft.Json.JsonIgnore(),
 System.ComponentModel.Browsable(True),
 System.Runtime.Serialization.IgnoreDataMember()>
		Public Overridable ReadOnly Property Group As Global.melredor.Stock.Stgroups
			Get

				' With no key there is no group, so no load is attempted.
				If _groupno Is Nothing Then Return Nothing
				If _Group Is Nothing Then
					' With __AutoLoad on, loadGroup returns quietly when no context is attached,
					' so this can still return Nothing.
					If __AutoLoad Then
						loadGroup()
					Else
						Throw New Exception("Attempted to access Group before calling loadGroup [STGROUPS]")
					End If
				End If

				Return _Group
			End Get
		End Property
		Public ReadOnly Property groupno_NiceID As String
			Get
				If groupno Is Nothing Then Return Nothing
				Return groupno.ToString()
			End Get
		End Property
		Public Function isloadedGroup() As Boolean
			If _Group Is Nothing Then
				Return False
			End If
			Return True
		End Function
		Public Sub unloadGroup()
			_Group = Nothing

		End Sub
		''' <summary>
		''' reload forces a fresh fetch even when an object is held, and cached selects LoadCached
		''' over Load.
		''' </summary>
		Public Sub loadGroup(Optional reload As Boolean = False, Optional cached As Boolean = False)
			Dim ddx As MelreDorContext = _ddx
			If ddx Is Nothing Then
				If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadGroup")
			End If
			If _groupno Is Nothing Then
				_Group = Nothing
				Exit Sub
			End If
			' A held object is kept when reload is False and its primary key equals _groupno.
			' Otherwise it is fetched again.
			If _Group IsNot Nothing Then
				If Not reload Then
					If _Group Is Nothing OrElse _Group.__primarykey <> _groupno Then
					Else
						Exit Sub
					End If
				End If
			End If

			If cached Then
				_Group = ddx.LoadCached(Of Global.melredor.Stock.Stgroups)(_groupno)

			Else
				_Group = ddx.Load(Of Global.melredor.Stock.Stgroups)(_groupno)
			End If

		End Sub

		Public Sub setGroup(ob As Global.melredor.Stock.Stgroups)
			Dim changed As Boolean
			' changed starts False only when the group already held is this exact instance.
			' Because isloadedGroup is True at that point, reading Group does not trigger a load.
			If isloadedGroup() = True Then
				If Group Is ob Then
					changed = False
				Else
					changed = True
				End If
			Else
				changed = True
			End If
			_Group = ob

			' Nothing clears the key. An object whose key equals the current one raises no
			' notification, even if it is a different instance. Otherwise the key is taken from
			' the object, so with _groupno 4 an object keyed 7 sets it to 7 and notifies. This
			' path skips PropertyModify and the existence check.
			If ob Is Nothing Then
				_groupno = Nothing
			ElseIf _groupno IsNot Nothing AndAlso _groupno = ob.__primarykey Then
				changed = False
			Else
				_groupno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
			If changed Then
				PropertyHasChanged("groupno")
			End If

		End Sub

		<System.Runtime.Serialization.DataMember>
		Public Overridable Property docimgno As Integer?
			Get
				Return _docimgno
			End Get
			Set(value? As Integer)
				' Same rule as groupno: 0 is stored as Nothing.
				If (value.HasValue AndAlso value = 0) Then value = Nothing
				Dim selfUpdate As Boolean = False
				value = PropertyModify("docimgno", value)
				If value Is Nothing Then
					If _docimgno Is Nothing Then
					Else
						selfUpdate = True
					End If
				ElseIf Not value.Equals(_docimgno) Then
					selfUpdate = True
				End If
				If selfUpdate Then
					' Same guarded existence check as groupno, against C_Document_Image.
					If _ddx IsNot Nothing AndAlso value IsNot Nothing AndAlso (Not _ddx._loading And __checkForeignExists) AndAlso Not _ddx.Exists(Of Global.melredor.Common.C_Document_Image)(value) Then Throw New DatabaseNotFoundException(String.Format("C_DOCUMENT_IMAGE #{0} Does Not Exist In Database [Stgroups_Image]", value))
					_Docimg = Nothing
					_docimgno = value
					PropertyHasChanged("docimgno")
				End If

			End Set

		End Property

		<System.Runtime.Serialization.IgnoreDataMember(),
 Newtonsoft.Json.JsonIgnore(),
 System.ComponentModel.Browsable(True)>
		Public Overridable ReadOnly Property Docimg As Global.melredor.Common.C_Document_Image
			Get

				If _docimgno Is Nothing Then Return Nothing
				If _Docimg Is Nothing Then
					If __AutoLoad Then
						loadDocimg()
					Else
						Throw New Exception("Attempted to access Docimg before calling loadDocimg [C_DOCUMENT_IMAGE]")
					End If
				End If

				Return _Docimg
			End Get
		End Property
		Public ReadOnly Property docimgno_NiceID As String
			Get
				If docimgno Is Nothing Then Return Nothing
				Return docimgno.ToString()
			End Get
		End Property
		Public Function isloadedDocimg() As Boolean
			If _Docimg Is Nothing Then
				Return False
			End If
			Return True
		End Function
		Public Sub unloadDocimg()
			_Docimg = Nothing

		End Sub
		''' <summary>
		''' Mirrors loadGroup: a missing context is silent under __AutoLoad, a missing key clears
		''' the object, and a held object with a matching key is kept unless reload is True.
		''' </summary>
		Public Sub loadDocimg(Optional reload As Boolean = False, Optional cached As Boolean = False)
			Dim ddx As MelreDorContext = _ddx
			If ddx Is Nothing Then
				If __AutoLoad Then Exit Sub Else Throw New Exception("_ddx DataContext not set - loadDocimg")
			End If
			If _docimgno Is Nothing Then
				_Docimg = Nothing
				Exit Sub
			End If
			If _Docimg IsNot Nothing Then
				If Not reload Then
					If _Docimg Is Nothing OrElse _Docimg.__primarykey <> _docimgno Then
					Else
						Exit Sub
					End If
				End If
			End If

			If cached Then
				_Docimg = ddx.LoadCached(Of Global.melredor.Common.C_Document_Image)(_docimgno)

			Else
				_Docimg = ddx.Load(Of Global.melredor.Common.C_Document_Image)(_docimgno)
			End If

		End Sub

		''' <summary>
		''' Mirrors setGroup: the key comes from ob.__primarykey, and the notification is skipped
		''' when the key already matches.
		''' </summary>
		Public Sub setDocimg(ob As Global.melredor.Common.C_Document_Image)
			Dim changed As Boolean
			If isloadedDocimg() = True Then
				If Docimg Is ob Then
					changed = False
				Else
					changed = True
				End If
			Else
				changed = True
			End If
			_Docimg = ob

			If ob Is Nothing Then
				_docimgno = Nothing
			ElseIf _docimgno IsNot Nothing AndAlso _docimgno = ob.__primarykey Then
				changed = False
			Else
				_docimgno = Convert.ToInt32(ob.__primarykey)
				changed = True
			End If
			If changed Then
				PropertyHasChanged("docimgno")
			End If

		End Sub

#End Region

		''' <summary>
		''' The name-to-type map handed to SanitizeDictionary. The navigation names Group and Docimg
		''' are listed with the nullable integer type of their keys.
		''' </summary>
		Private Shared Function _Fields() As Dictionary(Of String, System.Type)
			Dim d As New Dictionary(Of String, System.Type)(3)
			d("groupimageno") = GetType(Integer)
			d("groupno") = GetType(Integer?)
			d("Group") = GetType(Integer?)
			d("docimgno") = GetType(Integer?)
			d("Docimg") = GetType(Integer?)
			Return d
		End Function
		Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
			Return SanitizeDictionary(_Fields(), dict)
		End Function
		''' <summary>
		''' Only keys present in dict are applied, and missing keys keep their current values.
		''' DBNull becomes 0 for the primary key and Nothing for the links. Values go straight to
		''' the backing fields, so no change notification, zero-to-Nothing rule or existence check
		''' applies.
		''' </summary>
		Public Overrides Sub _FromDictionary(dict As System.Collections.Generic.Dictionary(Of String, Object), Optional sanitize As Boolean = False)
			If sanitize Then dict = _SanitizeDictionary(dict)

			Dim o As Object = Nothing
			If (dict.TryGetValue("groupimageno", o)) Then
				If o Is DBNull.Value Then
					_groupimageno = 0
				Else
					_groupimageno = CInt(o)
				End If
			End If
			If (dict.TryGetValue("groupno", o)) Then
				If o Is DBNull.Value Then
					_groupno = Nothing
				Else
					_groupno = CType(o, Integer?)
				End If
			End If
			If (dict.TryGetValue("docimgno", o)) Then
				If o Is DBNull.Value Then
					_docimgno = Nothing
				Else
					_docimgno = CType(o, Integer?)
				End If
			End If

		End Sub

		''' <summary>
		''' Nullable keys are written as they are, so an unset link appears as Nothing rather than
		''' 0.
		''' </summary>
		Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
			Dim d As New Dictionary(Of String, Object)(3)

			d("groupimageno") = _groupimageno
			d("groupno") = _groupno
			d("docimgno") = _docimgno

			Return d
		End Function

		''' <summary>
		''' colidx maps column names to reader ordinals, and columns absent from it are skipped.
		''' GetInt32 requires the columns to hold 32-bit integers. As with _FromDictionary, fields
		''' are set directly without notification.
		''' </summary>
		Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As System.Collections.Generic.Dictionary(Of String, Integer))
			Dim i As Integer = 0
			If colidx.TryGetValue("groupimageno", i) Then
				If reader.IsDBNull(i) Then
					_groupimageno = 0
				Else
					_groupimageno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("groupno", i) Then
				If reader.IsDBNull(i) Then
					_groupno = Nothing
				Else
					_groupno = reader.GetInt32(i)
				End If
			End If
			If colidx.TryGetValue("docimgno", i) Then
				If reader.IsDBNull(i) Then
					_docimgno = Nothing
				Else
					_docimgno = reader.GetInt32(i)
				End If
			End If

		End Sub

	End Class
End Namespace
