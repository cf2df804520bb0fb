' Maps one row of the EMP_EQUITYGROUP table onto a DDbase object keyed by equitygroupno, with the
' same shape as Emp_Equityact. Property setters pass values through PropertyModify and report real
' changes to PropertyHasChanged. The dictionary and data-reader loaders write the backing fields
' directly. The key column name equitygroupno also appears as a column of Emp_Equityact.
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text

Namespace DD.Employee
<Serializable()>
<Runtime.Serialization.DataContract()>
Public Class Emp_Equitygroup
    Inherits melredor.DDbase

    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "EMP_EQUITYGROUP"
        End Get
    End Property

    ''' <summary>
    ''' The key is set through the equitygroupno property, so it goes through PropertyModify and the
    ''' change check. VB converts the Object to Int32 and throws if it cannot.
    ''' </summary>
    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides Property __primarykey As Object
        Get
            Return equitygroupno
        End Get
        Set(value As Object)
            equitygroupno = value
        End Set
    End Property

    <Runtime.Serialization.IgnoreDataMember>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "equitygroupno"
        End Get
    End Property

    ''' <summary>
    ''' Key as text: key 7 gives "7", and a row that was never loaded gives "0".
    ''' </summary>
    Public ReadOnly Property equitygroupno_NiceID As String
        Get
            Return equitygroupno.ToString
        End Get
    End Property

    ''' <summary>
    ''' A key that was never loaded, or a NULL key, reads as 0, because Int32 has no null state.
    ''' </summary>
    Private _equitygroupno As Int32


    Private _description As [String]


    Private _nota As [String]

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
    Public Overridable Property description() As [String]
        Get
            Return _description
        End Get
        Set(ByVal value As [String])
            Dim pch As Boolean = False
            ' Cut to 80 characters: a 100-character description keeps its first 80. The cut alone
            ' marks the property changed, even when the result matches the stored text.
            If value IsNot Nothing AndAlso value.Length > 80 Then
                value = value.Substring(0, 80)
                pch = True
            End If
            value = PropertyModify("description", value)
            ' Nothing replacing Nothing is not a change. Nothing replacing text, or text that
            ' differs from the stored value, is a change.
            If (value Is Nothing AndAlso _description IsNot Nothing) OrElse (value IsNot Nothing AndAlso value.Equals(_description) = False) Then
                pch = True
            End If
            If pch Then
                _description = value
                PropertyHasChanged("description")
            End If
        End Set
    End Property

    <Runtime.Serialization.DataMember()>
    Public Overridable Property nota() As [String]
        Get
            Return _nota
        End Get
        Set(ByVal value As [String])
            Dim pch As Boolean = False
            ' Same rule as description, with a limit of 255 characters for nota.
            If value IsNot Nothing AndAlso value.Length > 255 Then
                value = value.Substring(0, 255)
                pch = True
            End If
            value = PropertyModify("nota", value)
            If (value Is Nothing AndAlso _nota IsNot Nothing) OrElse (value IsNot Nothing AndAlso value.Equals(_nota) = False) Then
                pch = True
            End If
            If pch Then
                _nota = value
                PropertyHasChanged("nota")
            End If
        End Set
    End Property

#Region "base overrides"

    ''' <summary>
    ''' Three-entry schema passed to SanitizeDictionary. It must list the same names and types as
    ''' _ToDictionary and both loaders.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim ret As New Dictionary(Of String, Type)(3)
        ret("equitygroupno") = GetType(Int32)
        ret("description") = GetType([String])
        ret("nota") = GetType([String])
        Return ret
    End Function

    Public Shared Shadows Function _SanitizeDictionary(dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DDbase.SanitizeDictionary(Emp_Equitygroup._Fields(), dict)
    End Function

    ''' <summary>
    ''' Missing keys leave their fields as they are, and DBNull.Value clears them. The 80- and
    ''' 255-character limits are not applied here, because the setters are bypassed.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)
        If sanitize Then
            dict = Emp_Equitygroup._SanitizeDictionary(dict) 'Not sure if we really need to sanitize the dictionary...
        End If

        Dim tempvar As Object = Nothing
        If dict.TryGetValue("equitygroupno", tempvar) Then
            If tempvar Is DBNull.Value Then
                _equitygroupno = Nothing
            Else
                _equitygroupno = CType(tempvar, Int32)
            End If
        End If
        If dict.TryGetValue("description", tempvar) Then
            If tempvar Is DBNull.Value Then
                _description = Nothing
            Else
                _description = CType(tempvar, String)
            End If
        End If
        If dict.TryGetValue("nota", tempvar) Then
            If tempvar Is DBNull.Value Then
                _nota = Nothing
            Else
                _nota = CType(tempvar, String)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keys match _Fields. Nothing strings appear as Nothing, not as DBNull.Value.
    ''' </summary>
    Public Overrides Function _ToDictionary() As System.Collections.Generic.Dictionary(Of String, Object)
        Dim ret As New Dictionary(Of String, Object)(3)
        ret("equitygroupno") = _equitygroupno
        ret("description") = _description
        ret("nota") = _nota
        Return ret
    End Function

    ''' <summary>
    ''' Only columns present in colidx are read, from the reader's current row. GetInt32 and
    ''' GetString do no conversion, so the key column must hold an integer and the other two must
    ''' hold text.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(reader As IDataReader, colidx As Dictionary(Of String, Int32))
        Dim ordinal As Int32 = 0
        If colidx.TryGetValue("equitygroupno", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _equitygroupno = Nothing
            Else
                _equitygroupno = reader.GetInt32(ordinal)
            End If
        End If
        If colidx.TryGetValue("description", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _description = Nothing
            Else
                _description = reader.GetString(ordinal)
            End If
        End If
        If colidx.TryGetValue("nota", ordinal) Then
            If reader.IsDBNull(ordinal) Then
                _nota = Nothing
            Else
                _nota = reader.GetString(ordinal)
            End If
        End If
    End Sub
#End Region


End Class
End Namespace
