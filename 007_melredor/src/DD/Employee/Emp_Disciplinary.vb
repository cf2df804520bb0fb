' Maps one row of the EMP_DISCIPLINARY table onto a DDbase record with an integer key and two text
' columns. Property setters pass values through PropertyModify, truncate text to its column width
' and raise PropertyHasChanged only on a real change. _FromDictionary and _FromSQLReader fill the
' backing fields directly, without any of that. _ToDictionary writes the fields back out under the
' same names, and _Fields gives SanitizeDictionary the name-to-type map.
Namespace DD.Employee
<Serializable> _
<System.Runtime.Serialization.DataContract()> _
Public Class Emp_Disciplinary
   Inherits DDbase

   <System.Runtime.Serialization.IgnoreDataMember()> _
   Public Overrides ReadOnly Property __table() As String
      Get
         Return "EMP_DISCIPLINARY"
      End Get
   End Property

   ''' <summary>
   ''' Reads and writes through disciplinaryno, so assigning the key goes through PropertyModify and
   ''' change tracking; CInt throws on values it cannot convert.
   ''' </summary>
   <System.Runtime.Serialization.IgnoreDataMember()> _
   Public Overrides Property __primarykey() As Object
      Get
         Return disciplinaryno
      End Get
      Set(ByVal value As Object)
         disciplinaryno = CInt(value)
      End Set
   End Property

   <System.Runtime.Serialization.IgnoreDataMember()> _
   Public Overrides ReadOnly Property __pkcolname() As String
      Get
         Return "disciplinaryno"
      End Get
   End Property

   ''' <summary>
   ''' Key as text, left out of the data contract because it carries no DataMember attribute.
   ''' </summary>
   Public ReadOnly Property disciplinaryno_NiceID() As String
      Get
         Return disciplinaryno.ToString
      End Get
   End Property
#Region " Properties and Methods"

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property disciplinaryno() As Integer
      Get
         Return _disciplinaryno
      End Get
      Set(ByVal Value As Integer)
         Dim changed As Boolean = False

         Value = CInt(PropertyModify("disciplinaryno", Value))

         If _disciplinaryno <> Value Then
            changed = True
         End If
         If changed Then
            _disciplinaryno = Value
            PropertyHasChanged("disciplinaryno")
         End If
      End Set
   End Property

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property disciplinaryaction() As String
      Get
         Return _disciplinaryaction
      End Get
      Set(ByVal Value As String)
         Dim changed As Boolean = False
         ' Text longer than 80 characters keeps its first 80 and is marked changed before
         ' PropertyModify runs. Such an assignment always stores the result and raises
         ' PropertyHasChanged, even when the cut text matches what is stored.
         If Value IsNot Nothing Then
            If Value.Length > 80 Then
               Value = Value.Substring(0, 80)
               changed = True
            End If
         End If

         Value = CStr(PropertyModify("disciplinaryaction", Value))

         If Value Is Nothing Then
            If _disciplinaryaction IsNot Nothing Then
               changed = True
            End If
         Else
            If Not Value.Equals(_disciplinaryaction) Then
               changed = True
            End If
         End If
         If changed Then
            _disciplinaryaction = Value
            PropertyHasChanged("disciplinaryaction")
         End If
      End Set
   End Property

   <System.Runtime.Serialization.DataMember()> _
   Public Overridable Property nota() As String
      Get
         Return _nota
      End Get
      Set(ByVal Value As String)
         Dim changed As Boolean = False
         ' Same rule with a 255-character limit, so a 260-character note keeps characters 0
         ' through 254.
         If Value IsNot Nothing Then
            If Value.Length > 255 Then
               Value = Value.Substring(0, 255)
               changed = True
            End If
         End If

         Value = CStr(PropertyModify("nota", Value))

         If Value Is Nothing Then
            If _nota IsNot Nothing Then
               changed = True
            End If
         Else
            If Not Value.Equals(_nota) Then
               changed = True
            End If
         End If
         If changed Then
            _nota = Value
            PropertyHasChanged("nota")
         End If
      End Set
   End Property


#End Region ' Properties and Methods

#Region " Data "


   ''' <summary>
   ''' Backing fields, which the loaders below write directly without truncation.
   ''' </summary>
   Dim _disciplinaryno As Integer
   Dim _disciplinaryaction As String
   Dim _nota As String


#End Region ' Data

#Region "Methods for converting Objects to and from Dictionaries and DataReaders"

   ''' <summary>
   ''' Builds a fresh map of the three columns and their types on each call, for SanitizeDictionary.
   ''' </summary>
   Private Shared Function _Fields() As Dictionary(Of String, Type)
      Dim dict As New Dictionary(Of String, Type)(3)
      dict("disciplinaryno") = GetType(Integer)
      dict("disciplinaryaction") = GetType(String)
      dict("nota") = GetType(String)
      Return dict
   End Function

   Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
      Return SanitizeDictionary(_Fields, dict)
   End Function

   ''' <summary>
   ''' Missing keys leave fields unchanged, and DBNull gives 0 for the key and Nothing for the
   ''' texts. Text is stored as given, so a string longer than the column width is not cut here.
   ''' </summary>
   Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
      If sanitize Then dict = _SanitizeDictionary(dict)
      Dim value As Object = Nothing
      If dict.TryGetValue("disciplinaryno", value) Then
        If value Is DBNull.Value Then
          Me._disciplinaryno = 0
        Else
          Me._disciplinaryno = CInt(value)
        End If
      End If
      If dict.TryGetValue("disciplinaryaction", value) Then
        If value Is DBNull.Value Then
          Me._disciplinaryaction = Nothing
        Else
          Me._disciplinaryaction = CStr(value)
        End If
      End If
      If dict.TryGetValue("nota", value) Then
        If value Is DBNull.Value Then
          Me._nota = Nothing
        Else
          Me._nota = CStr(value)
        End If
      End If
    End Sub

   ''' <summary>
   ''' Empty texts are written as Nothing, which _FromDictionary turns back into Nothing through
   ''' CStr.
   ''' </summary>
   Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
      Dim dict As New Dictionary(Of String, Object)(3)
      dict("disciplinaryno") = Me._disciplinaryno
      dict("disciplinaryaction") = Me._disciplinaryaction
      dict("nota") = Me._nota
      Return dict
   End Function

   ''' <summary>
   ''' Reads the current row through the ordinals in colidx, and names absent from it are skipped.
   ''' GetInt32 and GetString expect columns of matching type.
   ''' </summary>
   Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
      Dim i As Integer = 0
      If colidx.TryGetValue("disciplinaryno", i) Then
        If reader.IsDBNull(i) Then
          Me._disciplinaryno = 0
        Else
          Me._disciplinaryno = reader.GetInt32(i)
        End If
      End If
      If colidx.TryGetValue("disciplinaryaction", i) Then
        If reader.IsDBNull(i) Then
          Me._disciplinaryaction = Nothing
        Else
          Me._disciplinaryaction = reader.GetString(i)
        End If
      End If
      If colidx.TryGetValue("nota", i) Then
        If reader.IsDBNull(i) Then
          Me._nota = Nothing
        Else
          Me._nota = reader.GetString(i)
        End If
      End If
    End Sub

#End Region ' Methods for converting Objects to and from Dictionaries and DataReaders


End Class
End Namespace
