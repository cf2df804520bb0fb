' Publish rows gain a Selected flag and a send time that is stamped before each save of a modified
' row. forEntity loads every publish row for one entity into a Core_Brisavex_PublishLookup. That
' lookup's LocalExists and ByLocalID then scan the loaded list in memory. Run must come first,
' because until then _list is Nothing and For Each over it throws.
Imports melredor.App.Core_Brisavex_Publish

Namespace App
    Public Class Core_Brisavex_Publish
        Inherits DD.App.Core_Brisavex_Publish

        Private _selected As Boolean = False
        Public Property Selected() As Boolean
            Get
                Return _selected
            End Get
            Set(ByVal value As Boolean)
                _selected = value
                Me.PropertyHasChanged("Selected")
            End Set
        End Property


        ''' <summary>
        ''' Overwrites sent_datetime with the local Date.Now on every ModifiedBeforeSave, replacing
        ''' any value the caller set.
        ''' </summary>
        Private Sub Core_Brisavex_Publish_ModifiedBeforeSave() Handles MyBase.ModifiedBeforeSave
            sent_datetime = Date.Now
        End Sub


        'LOcal
        Public Shared Function forEntity(ddx As MelreDorContext, ent As App.Core_Brisavex_Entitytype) As App.Core_Brisavex_PublishLookup
            Dim lup As New App.Core_Brisavex_PublishLookup
            lup.Run(ddx, ent)
            Return lup

        End Function


    End Class

    Public Class Core_Brisavex_PublishLookup
        Private _list As MelreDorBindingList(Of Core_Brisavex_Publish)

        Public Sub Run(ddx As MelreDorContext, ent As Core_Brisavex_Entitytype)

            Dim dq As New MelreDorQuery(Of Core_Brisavex_Publish)(ddx)
            dq.AddWhere("entityno", ent.entityno)
            dq.Run()

            _list = dq.List

        End Sub

        Public Function LocalExists(localid As Integer) As Boolean
            For Each c In _list
                If c.local_id = localid Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Same scan as LocalExists, but returns the first row with this local_id, or Nothing when
        ''' none matches.
        ''' </summary>
        Public Function ByLocalID(ddx As MelreDorContext, localid As Integer) As Core_Brisavex_Publish
            For Each c In _list
                If c.local_id = localid Then Return c
            Next
            Return Nothing
        End Function

    End Class
End Namespace
