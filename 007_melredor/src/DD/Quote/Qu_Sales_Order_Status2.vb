' Maps one row of QU_SALES_ORDER_STATUS2, keyed by status2no, with a description capped at 200
' characters and a can_complete flag. Setters go through PropertyModify and notify only on a real
' change. The dictionary and reader routines bypass the setters and write the fields directly.
Option Explicit On

Imports melredor.utils
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Collections.Concurrent
Imports Newtonsoft.Json

Namespace DD.Quote

<System.Serializable()> <DataContract()> Public Class Qu_Sales_Order_Status2 : Inherits DDbase

    Private _status2no As Integer
    Private _description As String
    Private _can_complete As Boolean

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub New()
    End Sub

#Region "Properties"

    <IgnoreDataMember> _
       Public Overrides ReadOnly Property __table() As String
        Get
            Return "QU_SALES_ORDER_STATUS2"
        End Get
    End Property
	
	''' <summary>
	''' The primary key is the status2no property, so assigning it here runs that setter's
	''' PropertyModify and change notification.
	''' </summary>
	<IgnoreDataMember> _
	Public Overrides Property __primarykey() As Object
		Get
			Return status2no
		End Get
		Set(ByVal value As Object)
			status2no = value
		End Set
	End Property
	<IgnoreDataMember> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "status2no"
		End Get
	End Property
	
	' NICE ID
    Public ReadOnly Property status2no_NiceID() As String
        Get
			Return status2no.ToString
        End Get
    End Property
    <DataMember()> Public Overridable Property status2no() As Integer
        Get
            Return _status2no
        End Get
        Set(ByVal Value As Integer)
            Dim notifychange As Boolean = False

            Value = PropertyModify("status2no", Value)

            ' Assigning the same number again leaves the field alone and raises no notification.
            If _status2no <> Value Then notifychange = True

            If notifychange Then
                _status2no = Value
                PropertyHasChanged("status2no")
            End If
        End Set
    End Property

	<DataMember()> Public Overridable Property description() As String
		Get
			Return _description
		End Get
		Set(ByVal Value As String)
			Dim notifychange As Boolean = False
			' Text over 200 characters keeps its first 200, e.g. a 250-character string loses its
			' last 50, and the truncation itself triggers a notification.
			If Value IsNot Nothing AndAlso Value.Length > 200 Then
				Value = Value.Substring(0,200)
				notifychange = True
			End If
			Value = PropertyModify("description", Value)
			If Value Is Nothing Then
				If _description IsNot Nothing Then notifychange = True
			ElseIf Not Value.Equals(_description) Then
				notifychange = True
			End If

			If notifychange Then
				_description = Value
				PropertyHasChanged("description")
			End If
		End Set
	End Property

	<DataMember()> Public Overridable Property can_complete() As Boolean
		Get
			Return _can_complete
		End Get
		Set(ByVal Value As Boolean)
			Dim notifychange As Boolean = False

			Value = PropertyModify("can_complete", Value)

			If _can_complete <> Value Then notifychange = True

			If notifychange Then
				_can_complete = Value
				PropertyHasChanged("can_complete")
			End If
		End Set
	End Property


#End Region
	

#Region "Datatable Routines"
    ''' <summary>
    ''' Column names and types for SanitizeDictionary; they match the keys that _FromDictionary and
    ''' _ToDictionary use.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(3)
        ret.Add("status2no", GetType(Integer))
        ret.Add("description", GetType(String))
        ret.Add("can_complete", GetType(Boolean))


        Return ret
    End Function
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Bypasses the setters, so long descriptions are not truncated and no change is reported;
    ''' absent keys leave their fields as they are.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim elem As Object = Nothing
        If dict.TryGetValue("status2no", elem) Then If elem Is DBNull.Value Then _status2no = 0 Else _status2no = CType(elem, Integer)
        If dict.TryGetValue("description", elem) Then If elem Is DBNull.Value Then _description = vbNullString Else _description = CType(elem, String)
        ' A DBNull flag is stored as Nothing, which is False for a Boolean.
        If dict.TryGetValue("can_complete", elem) Then If elem Is DBNull.Value Then _can_complete = Nothing Else _can_complete = CType(elem, Boolean)

    End Sub
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(3)
        ret.Add("status2no", _status2no)
        ret.Add("description", _description)
        ret.Add("can_complete", _can_complete)


        Return ret
    End Function
    ''' <summary>
    ''' Reads only the columns listed in colidx; a null key gives 0, a null description vbNullString
    ''' and a null flag False.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("status2no", i) Then If reader.IsDBNull(i) Then _status2no = 0 Else _status2no = reader.GetInt32(i)
        If colidx.TryGetValue("description", i) Then If reader.IsDBNull(i) Then _description = vbNullString Else _description = reader.GetString(i)
        If colidx.TryGetValue("can_complete", i) Then If reader.IsDBNull(i) Then _can_complete = Nothing Else _can_complete = reader.GetBoolean(i)

    End Sub
#End Region
	
End Class
End Namespace
