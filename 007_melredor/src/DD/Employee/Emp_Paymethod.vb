' Maps one row of the EMP_PAYMETHOD table, keyed by paymethodno, to an object that can be
' serialized as a data contract. Property setters truncate strings to their column width, pass
' each value through the base class's PropertyModify hook, and call PropertyHasChanged only when
' they mark the field dirty. Loading from a dictionary or a data reader writes the backing fields
' directly, so it skips truncation, the hook and change notification. _ToDictionary exports the
' same three fields under the same keys that _FromDictionary reads.
Imports System.Runtime.Serialization

Namespace DD.Employee
<Serializable()>
<DataContract()>
Public Class Emp_Paymethod
    Inherits DDBase

#Region " Members "

    Private _paymethodno As Integer
    Private _nota As String
    Private _paymethod As String


#End Region

#Region " Properties "

    <IgnoreDataMember> Public Overrides ReadOnly Property __table As String
        Get
            Return "EMP_PAYMETHOD"
        End Get
    End Property

    ''' <summary>
    ''' The key is stored as an Integer, so a value set here must convert to one when it is assigned
    ''' to paymethodno.
    ''' </summary>
    <IgnoreDataMember> Public Overrides Property __primarykey As Object
        Get
            Return paymethodno
        End Get
        Set(value As Object)
            paymethodno = value
        End Set
    End Property

    <IgnoreDataMember> Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "paymethodno"
        End Get
    End Property

    ''' <summary>
    ''' Gives the key as plain text, for example 7 becomes "7".
    ''' </summary>
    Public ReadOnly Property paymethodno_NiceID As String
        Get
            Return Me.paymethodno.ToString
        End Get
    End Property

    <DataMember> Public Overridable Property paymethodno As Integer
        Get
            Return _paymethodno
        End Get
        Set(value As Integer)
            Dim dirt As Boolean = False

            ' custom or generic processing in derived class
            value = CInt(Me.PropertyModify("paymethodno", value))

            ' The comparison uses the value returned by PropertyModify, so assigning the current
            ' number raises no change.
            If _paymethodno <> value Then
                dirt = True
            End If

            If dirt Then
                _paymethodno = value
                PropertyHasChanged("paymethodno")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property nota As String
        Get
            Return _nota
        End Get
        Set(value As String)
            Dim dirt As Boolean = False

            ' Longer text is cut to its first 150 characters, and the property is marked dirty
            ' even when the cut text equals the stored value. For example, a 200-character note
            ' whose first 150 characters match the current note still calls PropertyHasChanged.
            If value IsNot Nothing AndAlso value.Length > 150 Then
                value = value.Substring(0, 150)
                dirt = True
            End If

            ' custom or generic processing in derived class
            value = CStr(Me.PropertyModify("nota", value))

            ' Nothing and a string are compared separately, because calling Equals on Nothing
            ' would fail; a change from a string to Nothing, or back, counts as dirty.
            If value Is Nothing Then
                If _nota IsNot Nothing Then
                    dirt = True
                End If
            Else
                If Not value.Equals(_nota) Then
                    dirt = True
                End If
            End If

            If dirt Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property
    <DataMember> Public Overridable Property paymethod As String
        Get
            Return _paymethod
        End Get
        Set(value As String)
            Dim dirt As Boolean = False

            ' The limit is 30 characters here and follows the same rule as nota: truncation alone
            ' marks the property dirty.
            If value IsNot Nothing AndAlso value.Length > 30 Then
                value = value.Substring(0, 30)
                dirt = True
            End If

            ' custom or generic processing in derived class
            value = CStr(Me.PropertyModify("paymethod", value))

            If value Is Nothing Then
                If _paymethod IsNot Nothing Then
                    dirt = True
                End If
            Else
                If Not value.Equals(_paymethod) Then
                    dirt = True
                End If
            End If

            If dirt Then
                _paymethod = value
                PropertyHasChanged("paymethod")
            End If
        End Set
    End Property


#End Region

#Region " Serialization overrides "

    ''' <summary>
    ''' Lists each field name with its expected type so that the shared base routine can sanitize
    ''' incoming dictionaries against it.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim dict = New Dictionary(Of String, Type)(3)

        dict("paymethodno") = GetType(Integer)
        dict("nota") = GetType(String)
        dict("paymethod") = GetType(String)

        Return dict
    End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(_Fields(), dict)
    End Function

    ''' <summary>
    ''' Keys that are missing leave their fields unchanged, and DBNull becomes 0 or Nothing. Fields
    ''' are assigned directly, so loaded text is not truncated and no change is reported.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If sanitize Then dict = _SanitizeDictionary(dict)
        Dim o As Object = Nothing
        If dict.TryGetValue("paymethodno", o) Then
            If o Is DBNull.Value Then
                Me._paymethodno = 0
            Else
                Me._paymethodno = CInt(o)
            End If
        End If
        If dict.TryGetValue("nota", o) Then
            If o Is DBNull.Value Then
                Me._nota = Nothing
            Else
                Me._nota = CStr(o)
            End If
        End If
        If dict.TryGetValue("paymethod", o) Then
            If o Is DBNull.Value Then
                Me._paymethod = Nothing
            Else
                Me._paymethod = CStr(o)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Nothing stays Nothing in the result and is not turned into DBNull.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim dict = New Dictionary(Of String, Object)(3)

        dict("paymethodno") = Me._paymethodno
        dict("nota") = Me._nota
        dict("paymethod") = Me._paymethod

        Return dict
    End Function

    ''' <summary>
    ''' colidx maps column names to reader ordinals, and columns it lacks are skipped. GetInt32
    ''' expects the key column to be a 32-bit integer.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = 0
        If colidx.TryGetValue("paymethodno", idx) Then
            If reader.IsDBNull(idx) Then
                Me._paymethodno = 0
            Else
                Me._paymethodno = reader.GetInt32(idx)
            End If
        End If
        If colidx.TryGetValue("nota", idx) Then
            If reader.IsDBNull(idx) Then
                Me._nota = Nothing
            Else
                Me._nota = reader.GetString(idx)
            End If
        End If
        If colidx.TryGetValue("paymethod", idx) Then
            If reader.IsDBNull(idx) Then
                Me._paymethod = Nothing
            Else
                Me._paymethod = reader.GetString(idx)
            End If
        End If
    End Sub

#End Region

End Class
End Namespace
