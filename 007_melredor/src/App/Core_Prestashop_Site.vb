' Extends the site entity with event handlers and a maintenance routine. After a delete, link rows
' whose webshopurl equals the site URL, lowercased and trimmed, are removed. After a load, a price
' level of 0 becomes 10. Any property change normalizes the URL by turning backslashes into
' slashes, dropping the http or https prefix and trimming one trailing slash. Maintenance assigns
' site numbers to old link rows by URL, rewrites each site's rows to its normalized URL, and
' deletes rows that still have no site.
Imports melredor.DD
Imports melredor.DD.App

Namespace App

    Public Class Core_Prestashop_Site
        Inherits melredor.DD.App.Core_Prestashop_Site

        Private Sub Core_Prestashop_Site_AfterDelete() Handles Me.AfterDelete
            If String.IsNullOrEmpty(url) = False Then
                _ddx.runSQL("delete from Core_Prestashop_Link where webshopurl = @url",
                            New With {.url = url.ToLowerInvariant.Trim})
            End If
        End Sub

        Private Sub Core_Prestashop_Site_AfterLoad() Handles Me.AfterLoad

            If pricelevel = 0 Then
                pricelevel = 10
            End If

        End Sub

        ''' <summary>
        ''' The URL is not lowercased here, which is why the delete handler and Maintenance
        ''' lowercase it before matching rows.
        ''' </summary>
        Private Sub Core_Prestashop_Site_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles Me.PropertyChanged
            If String.IsNullOrEmpty(url) = False Then
                url = url.Replace("\", "/")
                url = url.Replace("http://", "")
                url = url.Replace("https://", "")
                If url.EndsWith("/") Then
                    url = Left(url, url.Length - 1)
                End If
            End If

        End Sub

        Public Shared Sub Maintenance(ddx As MelreDorContext)
            Dim l As MelreDorBindingList(Of Core_Prestashop_Site)
            Dim urlb As String
            Dim nullsites As Integer

            nullsites = ddx.getSQLvalueInt("select count(*) from CORE_PRESTASHOP_LINK where siteno is null")

            ' Skips all work unless some link rows still lack a site number.
            If nullsites = 0 Then Exit Sub

            l = ddx.All(Of Core_Prestashop_Site)

            Try

                For Each s As Core_Prestashop_Site In l
                    ddx.BeginSave
                    If String.IsNullOrWhiteSpace(s.url) = False Then
                        urlb = s.url.ToLowerInvariant.Trim
                        ' The first statement claims unassigned rows by URL and the second sets
                        ' every row of the site to the lowercased URL, so later URL matches agree.
                        ' Each site runs in its own BeginSave/EndSave pair.
                        ddx.runSQL("UPDATE CORE_PRESTASHOP_LINK SET siteno=@siteno WHERE WEBSHOPURL=@webshopurl AND siteno is null",
                                        New With {.siteno = s.siteno, .webshopurl = urlb})
                        ddx.runSQL("UPDATE CORE_PRESTASHOP_LINK SET WEBSHOPURL=@webshopurl WHERE siteno=@siteno",
                                        New With {.siteno = s.siteno, .webshopurl = urlb})

                    End If
                    ddx.EndSave
                Next

                ddx.BeginSave

                ' Rows whose URL matched no site still have a null site number at this point and
                ' are removed.
                ddx.runSQL("DELETE FROM CORE_PRESTASHOP_LINK WHERE siteno is null")

                ddx.EndSave

            Catch ex As DatabaseException
                ddx.RollbackTransaction()
                Throw

            End Try

        End Sub

        Public Sub New()
            pricelevel = 10
            pricelist = 0
        End Sub

        Public Property ItemCount As Integer = -1
        Private _selected As Boolean = False
        Public Property Selected As Boolean
            Get
                Return _selected
            End Get
            Set(value As Boolean)
                _selected = value
                PropertyHasChanged("Selected")
            End Set
        End Property

    End Class

End Namespace
