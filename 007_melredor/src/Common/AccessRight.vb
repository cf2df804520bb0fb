' Defines a named, described permission flag that raises PropertyChanged when its grant changes,
' and a shared registry that maps a data type's full name to the rights that type offers. Rights
' are registered once per type through register, and retrieve hands back fresh copies so callers
' can set Granted per security group without touching the registered defaults. The copies carry
' Key, Description and Granted but not the SecAccExtra link.
Imports System.ComponentModel

Namespace Common
Public Class AccessRight
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Link to the stored row that holds this right's grant for one access record; the copy
    ''' constructor leaves it Nothing.
    ''' </summary>
    Public Property SecAccExtra As C_Security_Access_Extra = Nothing

    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Dim _granted As Boolean = False
    Public Property Granted As Boolean
        Get
            Return _granted
        End Get
        Set(value As Boolean)
            _granted = value
            ' The event reports the property name "Granted".
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Granted"))
        End Set
    End Property
    Dim _key As String
    Public ReadOnly Property Key As String
        Get
            Return _key
        End Get
    End Property
    Dim _description As String
    Public ReadOnly Property Description As String
        Get
            Return _description
        End Get
    End Property
    ''' <summary>
    ''' Assigns the field directly, so constructing never raises PropertyChanged.
    ''' </summary>
    Public Sub New(k As String, d As String, defgrant As Boolean)
        _key = k
        _description = d
        _granted = defgrant
    End Sub
    Public Sub New(ar As AccessRight)
        Me.New(ar.Key, ar.Description, ar.Granted)
    End Sub
End Class


'simple registry
Public Class AccessRightRegistry

    'outer key is the fullname of the data object. 
    Private Shared Registry As New Dictionary(Of String, List(Of AccessRight))

    Public Shared Sub register(Of T)(ar As AccessRight)
        Dim obtype As Type = GetType(T)
        register(obtype, ar)
    End Sub
    Public Shared Sub register(obtype As Type, ar As AccessRight)
        Dim sig As String = obtype.FullName
        If Not Registry.ContainsKey(sig) Then Registry(sig) = New List(Of AccessRight)
        ' Contains compares by reference because Equals is not overridden here, so a second
        ' instance with the same Key is still added.
        If Registry(sig).Contains(ar) Then Return
        Registry(sig).Add(ar)
    End Sub

    Public Shared Function retrieve(Of T)() As List(Of AccessRight)
        Dim obtype As Type = GetType(T)
        Dim sig As String = obtype.FullName
        Return retrieve(sig)
    End Function
    ''' <summary>
    ''' An unknown signature yields a new empty list, never Nothing.
    ''' </summary>
    Public Shared Function retrieve(obsig As String) As List(Of AccessRight)

        If Registry.ContainsKey(obsig) Then
            Dim ret As List(Of AccessRight) = New List(Of AccessRight)
            For Each ar In Registry(obsig)
                ret.Add(New AccessRight(ar))
            Next
            Return ret
        End If
        Return New List(Of AccessRight)
    End Function

End Class

End Namespace
