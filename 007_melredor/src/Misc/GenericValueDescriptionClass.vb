' Bindable value holding a value, a description and an optional second description for display.
' The setters of Value, Description and Description2 raise PropertyChanged with the property's
' name, so a bound control updates when any of them is set. Bool1 and Bool2 are plain
' auto-properties and raise nothing. Data is a free-form dictionary for extra values, and every
' constructor creates it empty.
Imports System.ComponentModel

Namespace Misc
    Public Class GenericValueDescriptionClass
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

        Private val As Object

        Public Sub New()

            Data = New Dictionary(Of String, Object)()

        End Sub
        Public Sub New(valu As Object, descr As String)

            Data = New Dictionary(Of String, Object)()
            Me.Value = valu
            Description = descr
        End Sub

        Public Sub New(valu As Object, descr As String, d2 As String)

            Data = New Dictionary(Of String, Object)()
            Me.Value = valu
            Description = descr
            Description2 = d2
        End Sub

        ''' <summary>
        ''' Public field, not a property, so replacing it raises no PropertyChanged.
        ''' </summary>
        Public Data As Dictionary(Of String, Object)

        ''' <summary>
        ''' Setting a value raises Value even when it equals the old one.
        ''' </summary>
        Public Property Value() As Object
            Get
                Return val
            End Get
            Set(value As Object)
                val = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Value"))
            End Set
        End Property

        ''' <summary>
        ''' This is usually a custom form of the value displayed.
        ''' </summary>
        Private _description As String
        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(value As String)
                _description = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Description"))
            End Set
        End Property


        Private _Description2 As String
        Public Property Description2() As String
            Get
                Return _Description2
            End Get
            Set(value As String)
                _Description2 = value
                RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Description2"))
            End Set
        End Property


        ''' <summary>
        ''' Raises no change notification, unlike Value and the descriptions.
        ''' </summary>
        Public Property Bool1 As Boolean

        Public Property Bool2 As Boolean
    End Class
End Namespace
