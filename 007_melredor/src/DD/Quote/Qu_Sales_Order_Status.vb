' Maps one row of the QU_SALES_ORDER_STATUS table to an object with an integer key, a description
' of up to 200 characters and a can_complete flag. Setters pass values through PropertyModify and
' raise PropertyHasChanged only on a real change. The dictionary and data-reader routines copy
' values straight into the backing fields.
Option Explicit On

Imports melredor.utils
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Collections.Concurrent
Imports Newtonsoft.Json

Namespace DD.Quote

<System.Serializable()> <DataContract()> Public Class Qu_Sales_Order_Status : Inherits DDbase

    Private _salesorderstatusno As Integer
    Private _description As String
    Private _can_complete As Boolean

    <System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Sub New()
    End Sub

#Region "Properties"

    <IgnoreDataMember> _
       Public Overrides ReadOnly Property __table() As String
        Get
            Return "QU_SALES_ORDER_STATUS"
        End Get
    End Property
	
	''' <summary>
	''' Reads and writes go through salesorderstatusno, so setting the key as an Object converts it
	''' to Integer and notifies just like a direct assignment.
	''' </summary>
	<IgnoreDataMember> _
	Public Overrides Property __primarykey() As Object
		Get
			Return salesorderstatusno
		End Get
		Set(ByVal value As Object)
			salesorderstatusno = value
		End Set
	End Property
	<IgnoreDataMember> _
	Public Overrides ReadOnly Property __pkcolname() As String
		Get
			Return "salesorderstatusno"
		End Get
	End Property
	
	' NICE ID
    Public ReadOnly Property salesorderstatusno_NiceID() As String
        Get
			Return salesorderstatusno.ToString
        End Get
    End Property
    <DataMember()> Public Overridable Property salesorderstatusno() As Integer
        Get
            Return _salesorderstatusno
        End Get
        Set(ByVal Value As Integer)
            Dim notifychange As Boolean = False

            Value = PropertyModify("salesorderstatusno", Value)

            If _salesorderstatusno <> Value Then notifychange = True

            If notifychange Then
                _salesorderstatusno = Value
                PropertyHasChanged("salesorderstatusno")
            End If
        End Set
    End Property

	<DataMember()> Public Overridable Property description() As String
		Get
			Return _description
		End Get
		Set(ByVal Value As String)
			Dim notifychange As Boolean = False
			' Longer descriptions are cut to 200 characters, and the cut alone marks a change, so
			' a notification fires even if the result equals the stored text.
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

			' The flag notifies only when the result of PropertyModify differs from the current
			' value.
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
    ''' Names and types of the three columns, which _SanitizeDictionary hands to SanitizeDictionary.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(3)
        ret.Add("salesorderstatusno", GetType(Integer))
        ret.Add("description", GetType(String))
        ret.Add("can_complete", GetType(Boolean))


        Return ret
    End Function
    Public Shared Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return SanitizeDictionary(_Fields(), dict)
    End Function
    ''' <summary>
    ''' Fills the backing fields directly, skipping truncation and notifications; keys missing from
    ''' dict leave their fields unchanged.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim elem As Object = Nothing
        If dict.TryGetValue("salesorderstatusno", elem) Then If elem Is DBNull.Value Then _salesorderstatusno = 0 Else _salesorderstatusno = CType(elem, Integer)
        If dict.TryGetValue("description", elem) Then If elem Is DBNull.Value Then _description = vbNullString Else _description = CType(elem, String)
        ' DBNull stores Nothing, which for a Boolean is False, so a null flag reads as False.
        If dict.TryGetValue("can_complete", elem) Then If elem Is DBNull.Value Then _can_complete = Nothing Else _can_complete = CType(elem, Boolean)

    End Sub
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(3)
        ret.Add("salesorderstatusno", _salesorderstatusno)
        ret.Add("description", _description)
        ret.Add("can_complete", _can_complete)


        Return ret
    End Function
    ''' <summary>
    ''' Only columns present in colidx are read; a null key gives 0, a null description vbNullString
    ''' and a null can_complete False.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Integer))
        Dim i As Integer = 0
        If colidx.TryGetValue("salesorderstatusno", i) Then If reader.IsDBNull(i) Then _salesorderstatusno = 0 Else _salesorderstatusno = reader.GetInt32(i)
        If colidx.TryGetValue("description", i) Then If reader.IsDBNull(i) Then _description = vbNullString Else _description = reader.GetString(i)
        If colidx.TryGetValue("can_complete", i) Then If reader.IsDBNull(i) Then _can_complete = Nothing Else _can_complete = reader.GetBoolean(i)

    End Sub
#End Region
	
End Class
End Namespace
