' Subscribe rows gain a Selected flag and shared finders. findByRemoteID and findByLocalID filter
' by entity number and one id column, add the supplier filter only for a positive supplier number,
' and return the first row found or Nothing. forEntity and forEntityWithLimit build a
' Core_Brisavex_SubscribeLookup and fill it through its Run. forEntity passes 0 where
' forEntityWithLimit passes the caller's limit.
Namespace App
    Public Class Core_Brisavex_Subscribe
        Inherits DD.App.Core_Brisavex_Subscribe

        ''' <summary>
        ''' Held only in this field and starts False. Setting it, even to the same value, raises the
        ''' inherited PropertyHasChanged notification for Selected.
        ''' </summary>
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


        Public Shared Function findByRemoteID(ddx As MelreDorContext, entityNo As Integer, supplierno As Integer, remoteid As String) As Core_Brisavex_Subscribe
            Dim dq As New MelreDorQuery(Of Core_Brisavex_Subscribe)(ddx)
            dq.AddWhere("entityno", entityNo)
            dq.AddWhere("remote_id", remoteid)

            ' A supplier number of 0 or below drops this filter, so a row from any supplier can be
            ' returned. For example, supplierno 0 with remote id A1 gives the first row for that
            ' entity whose remote_id is A1.
            If supplierno > 0 Then
                dq.AddWhere("supplierno", supplierno)
            End If

            dq.Run()

            If dq.List.Count > 0 Then
                Return dq.List(0)
            Else
                Return Nothing
            End If
        End Function

        Public Shared Function findByLocalID(ddx As MelreDorContext, entityNo As Integer, supplierno As Integer, locid As String) As Core_Brisavex_Subscribe
            Dim dq As New MelreDorQuery(Of Core_Brisavex_Subscribe)(ddx)
            dq.AddWhere("entityno", entityNo)
            dq.AddWhere("local_id", locid)

            If supplierno > 0 Then
                dq.AddWhere("supplierno", supplierno)
            End If

            dq.Run()

            If dq.List.Count > 0 Then
                Return dq.List(0)
            Else
                Return Nothing
            End If
        End Function

        Public Shared Function forEntity(ddx As MelreDorContext, ent As Core_Brisavex_Entitytype, supplierno As Integer) As Core_Brisavex_SubscribeLookup
            Dim lup As New Core_Brisavex_SubscribeLookup
            lup.Run(ddx, ent, supplierno, 0)
            Return lup

        End Function
        Public Shared Function forEntityWithLimit(ddx As MelreDorContext, ent As Core_Brisavex_Entitytype, supplierno As Integer, limit As Integer) As Core_Brisavex_SubscribeLookup
            Dim lup As New Core_Brisavex_SubscribeLookup
            lup.Run(ddx, ent, supplierno, limit)
            Return lup

        End Function

    End Class
End Namespace
