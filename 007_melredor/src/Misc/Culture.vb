' Builds a fixed list of display-name and culture-code pairs, such as "English - United Kingdom"
' with "en-GB", in a BindingList that list controls can bind to. Each call to getList creates a
' new list, so changes to one list do not affect later calls.
Imports System.ComponentModel
Namespace Misc
Public Class Culture
    Public Property Description As String
    Public Property Code As String

    Public Sub New(descr As String, cod As String)
        Me.Description = descr
        Me.Code = cod
    End Sub
    Public Shared Function getList() As BindingList(Of Culture)
        Dim results As New BindingList(Of Culture)
        With results
            .Add(New Culture("English", "en"))
            .Add(New Culture("English - United Kingdom", "en-GB"))
            .Add(New Culture("English - United States", "en-US"))
            .Add(New Culture("Afrikaans", "af"))
            .Add(New Culture("German", "de"))
            .Add(New Culture("Nederlands", "nl"))
            .Add(New Culture("Greek", "el"))
            .Add(New Culture("Japanese", "ja"))
            .Add(New Culture("Arabic", "ar"))

        End With
        Return results
    End Function
End Class
End Namespace
