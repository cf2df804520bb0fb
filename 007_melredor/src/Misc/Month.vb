' Builds a BindingList of the twelve months, each pairing its number 1 to 12 with the name from
' DateAndTime.MonthName, which follows the current culture. The property setters assign only when
' the value differs. They raise no change notification, so bound controls see only the values
' present when the list is built.
Imports System.ComponentModel
Namespace Misc
Public Class Month
    Public Shared Function getMonths() As BindingList(Of Month)
        Dim results As New BindingList(Of Month)
        For mn As Integer = 1 To 12
            Dim m As New Month
            m.MonthNo = mn
            m.MonthName = DateAndTime.MonthName(mn)
            results.Add(m)
        Next
        Return results
    End Function
    Private _MonthName As String
    Private _MonthNo As Integer

    Public Property MonthName() As String
        Get
            Return _MonthName
        End Get
        Set(value As String)
            If _MonthName <> value Then
                'changed
                _MonthName = value
            End If
        End Set
    End Property

    Public Property MonthNo() As Integer
        Get
            Return _MonthNo
        End Get
        Set(value As Integer)
            If _MonthNo <> value Then
                'changed
                _MonthNo = value
            End If
        End Set
    End Property
End Class
End Namespace
