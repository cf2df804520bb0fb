' Extends the service's ServerDatabase type so that data binding is told when the status text,
' transaction backlog or active-user count changes. The overridden properties store their values
' in the base class and then raise PropertyChanged with the property's name.
Imports System.ComponentModel

Public Class DatabaseExt
    Inherits BackendServiceClient.ServerDatabase
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raises no PropertyChanged, so bound views don't update when only this flag changes.
    ''' </summary>
    Public Property StatusIsError As Boolean = False
    Private _status As String = ""
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Property Status() As String
        Get
            Return _status
        End Get

        Set(ByVal value As String)
            _status = value
            ' The event's name must match the property name exactly for bindings to pick up the
            ' change.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Status"))
        End Set
    End Property

    Public Overrides Property TransactionBacklog() As Integer?
        Set(ByVal value As Integer?)
            MyBase.TransactionBacklog = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("TransactionBacklog"))
        End Set

        Get
            Return MyBase.TransactionBacklog
        End Get
    End Property

    Public Overrides Property ActiveUsers() As Integer?
        Set(ByVal value As Integer?)
            MyBase.ActiveUsers = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ActiveUsers"))
        End Set

        Get
            Return MyBase.ActiveUsers
        End Get
    End Property
End Class
