' Supplies a fixed set of culture name/code pairs for list binding, and reapplies a form's
' localized resources to its whole control tree. RefreshFormLanguage passes the form as both the
' resource source and the root control, and RefreshControlLanguage then recurses depth-first
' through every child control.
Imports System.ComponentModel
Imports System.Windows.Forms

Public Class Culture

    Public Property Description As String
    Public Property Code As String
    Public Sub New(ByVal descr As String, ByVal cod As String)
        Description = descr
        Code = cod
    End Sub
    ''' <summary>
    ''' Builds a new BindingList on each call, so callers can change their list without affecting
    ''' others.
    ''' </summary>
    Public Shared Function getList() As BindingList(Of Culture)
        Dim lst As New BindingList(Of Culture)
        With lst
            .Add(New Culture("English", "en"))
            .Add(New Culture("English - United Kingdom", "en-GB"))
            .Add(New Culture("English - United States", "en-US"))
            .Add(New Culture("Afrikaans", "af"))

            .Add(New Culture("German", "de"))
            .Add(New Culture("Nederlands", "nl"))
            .Add(New Culture("Greek", "el"))
            .Add(New Culture("Japanese", "ja"))
        End With

        Return lst
    End Function


    Private Shared Sub RefreshControlLanguage(ByVal frm As Form, ByVal cm As Control)
        Dim resources As New System.ComponentModel.ComponentResourceManager(frm.[GetType]())
        Try
            ' Any error here is ignored so that the walk still reaches this control's children.
            resources.ApplyResources(cm, cm.Name)
        Catch ex As Exception
        End Try

        For Each ctrl As Control In cm.Controls
            RefreshControlLanguage(frm, ctrl)
        Next
    End Sub

    Public Shared Sub RefreshFormLanguage(ByVal frm As Form)
        RefreshControlLanguage(frm, frm)
    End Sub
End Class
