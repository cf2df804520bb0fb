' Holds one row of the C_DATABASE_INFO table on top of DDbase as two Int32 fields, with prikey as
' the key behind the generic primary-key members. The setters pass values through PropertyModify
' and call PropertyHasChanged only when the stored value changes. _FromDictionary and
' _FromSQLReader fill the backing fields directly without either hook. _ToDictionary emits the
' same two keys that _Fields declares.
Imports melredor.DD
Imports System.ComponentModel.DataAnnotations
Imports Newtonsoft.Json
Imports System.Runtime.Serialization
Imports melredor.Component
Imports System.ComponentModel
Imports melredor.utility
Imports melredor.DD.Entity
Namespace DD.Common
'// Add class C_Database_Info
<Serializable()>
<DataContract()>
Public Class C_Database_Info
    Inherits DDbase

    ''' <summary>
    ''' Kept out of data-contract serialization, as are the key and key-column members, so only
    ''' prikey and dbversion are serialized.
    ''' </summary>
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __table As String
        Get
            Return "C_DATABASE_INFO"
        End Get
    End Property

    <IgnoreDataMember()>
    Public Overrides Property __primarykey As Object
        Get
            Return prikey
        End Get
        Set(value As Object)
            ' Goes through the prikey property with a conversion from Object, so PropertyModify
            ' and change notification apply.
            prikey = value
        End Set
    End Property
    <IgnoreDataMember()>
    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return "prikey"
        End Get
    End Property

    ''' <summary>
    ''' Has no DataMember attribute, so the DataContract leaves it out. A key of 1 gives "1".
    ''' </summary>
    Public ReadOnly Property prikey_NiceID As String
        Get
            Return prikey.ToString()
        End Get
    End Property

    Private _prikey As Int32
    <DataMember()>
    Public Overridable Property prikey() As Int32
        Get
            Return _prikey
        End Get
        Set(ByVal Value As Int32)
            Dim _mod As Boolean = False
            ' The result of PropertyModify, not the caller's value, is compared and stored.
            Value = PropertyModify("prikey", Value)

            If _prikey <> Value Then _mod = True
            If _mod Then
                _prikey = Value
                PropertyHasChanged("prikey")
            End If

        End Set
    End Property
    Private _dbversion As Int32
    <DataMember()>
    Public Overridable Property dbversion() As Int32
        Get
            Return _dbversion
        End Get
        Set(ByVal Value As Int32)
            Dim _mod As Boolean = False
            Value = PropertyModify("dbversion", Value)

            If _dbversion <> Value Then _mod = True
            If _mod Then
                _dbversion = Value
                PropertyHasChanged("dbversion")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Column-to-type map for DDbase.SanitizeDictionary, rebuilt on every call and sized for its
    ''' two entries.
    ''' </summary>
    Private Shared Function _Fields() As Dictionary(Of String, Type)
        Dim d As Dictionary(Of String, Type) = New Dictionary(Of String, Type)(2)
        d("prikey") = GetType(Int32)
        d("dbversion") = GetType(Int32)
        Return d
    End Function

    Public Shared Function _SanitizeDictionary(ByVal dict As Dictionary(Of String, Object)) As Dictionary(Of String, Object)
        Return DirectCast(DDbase.SanitizeDictionary(_Fields(), dict), Dictionary(Of String, Object))
    End Function


    ''' <summary>
    ''' A key missing from dict leaves its field unchanged, and DBNull becomes 0. Neither
    ''' PropertyModify nor PropertyHasChanged runs.
    ''' </summary>
    Public Overrides Sub _FromDictionary(ByVal dict As Dictionary(Of String, Object), Optional ByVal sanitize As Boolean = False)
        If (sanitize) Then
            dict = _SanitizeDictionary(dict)
        End If
        Dim o As Object = Nothing
        If (dict.TryGetValue("prikey", o)) Then
            If (o Is DBNull.Value) Then
                _prikey = CType(0, Int32)
            Else
                _prikey = CType(o, Int32)
            End If
        End If
        If (dict.TryGetValue("dbversion", o)) Then
            If (o Is DBNull.Value) Then
                _dbversion = CType(0, Int32)
            Else
                _dbversion = CType(o, Int32)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Emits the same two keys that _FromDictionary reads, so its output can be loaded back.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Dim d As Dictionary(Of String, Object) = New Dictionary(Of String, Object)(2)
        d("prikey") = _prikey
        d("dbversion") = _dbversion
        Return d
    End Function


    ''' <summary>
    ''' Skips columns missing from colidx. Each present column must hold an integer for GetInt32.
    ''' </summary>
    Public Overrides Sub _FromSQLReader(ByVal reader As IDataReader, ByVal colidx As Dictionary(Of String, Integer))
        Dim idx As Integer = Nothing
        If (colidx.TryGetValue("prikey", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _prikey = CType(0, Int32)
            Else
                _prikey = reader.GetInt32(idx)
            End If
        End If
        If (colidx.TryGetValue("dbversion", idx)) Then
            If (reader.IsDBNull(idx)) Then
                _dbversion = CType(0, Int32)
            Else
                _dbversion = reader.GetInt32(idx)
            End If
        End If
    End Sub
End Class
End Namespace
