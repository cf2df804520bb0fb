' Four classes each extend the DD.Stock base class of the same name and add a get-or-create lookup
' by description plus the ITransportable members. forName runs a case-insensitive query on the
' description column and saves a new row only when the query returns nothing. TransportID returns
' the description. GetLocalIDByTransportID passes an incoming id to TransportableHelper with the
' column name "description", so the receiving side searches that column for the value TransportID
' produced.
Namespace Stock
''' <summary>
''' The four custom list classes are identical apart from their type.
''' </summary>
Public Class Stmaster_Custom_List1
    Inherits DD.Stock.Stmaster_Custom_List1
    Implements ITransportable
    ''' <summary>
    ''' Get or create. The description is matched case-insensitively. When none matches, a new row
    ''' is saved with the description as given. When several match, the first in query order is
    ''' returned.
    ''' </summary>
    Public Shared Function forName(ddx As MelreDorContext, description As String) As Stmaster_Custom_List1

        ' The query runs against the context passed in, and a new row is saved through that same
        ' context.
        Dim q = New MelreDorQuery(Of Stmaster_Custom_List1)(ddx)
        q.addWhereStringInsensitive("description", description)
        q.Run()
        ' Checking Count first keeps List(0) from being read on an empty result.
        If q.List.Count = 0 Then
            Dim newaddress As New Stmaster_Custom_List1
            ' Only the description is set before saving, and it keeps the caller's casing;
            ' forName("Red") stores "Red", and a later forName("RED") matches that row rather than
            ' adding another.
            newaddress.description = description
            ' The row is saved before it is returned, so a later call with the same description
            ' can find it instead of inserting it again.
            ddx.Save(newaddress)
            Return newaddress
        Else
            Return q.List(0)
        End If
    End Function

    ''' <summary>
    ''' The description doubles as the transport id, so lookups on the receiving side match on the
    ''' description column.
    ''' </summary>
    Public Function TransportID() As String Implements ITransportable.TransportID
        ' Rows whose descriptions are identical produce the same transport id.
        Return description
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' The type argument picks the table, and "description" is the column matched against the
        ' id.
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Stmaster_Custom_List1)(ddx, id, "description")
    End Function
End Class

''' <summary>
''' Same behaviour as Stmaster_Custom_List1.
''' </summary>
Public Class Stmaster_Custom_List2
    Inherits DD.Stock.Stmaster_Custom_List2
    Implements ITransportable
    ''' <summary>
    ''' Same steps as Stmaster_Custom_List1.forName; only the type differs, so any change to one of
    ''' the four copies needs to be repeated in the others.
    ''' </summary>
    Public Shared Function forName(ddx As MelreDorContext, description As String) As Stmaster_Custom_List2
        Dim q = New MelreDorQuery(Of Stmaster_Custom_List2)(ddx)
        q.addWhereStringInsensitive("description", description)
        q.Run()
        If q.List.Count = 0 Then
            Dim newaddress As New Stmaster_Custom_List2
            newaddress.description = description
            ddx.Save(newaddress)
            Return newaddress
        Else
            Return q.List(0)
        End If
    End Function

    Public Function TransportID() As String Implements ITransportable.TransportID
        Return description
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' Like List1, this looks up the description column of this class's own type.
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Stmaster_Custom_List2)(ddx, id, "description")
    End Function
End Class

''' <summary>
''' Same behaviour as Stmaster_Custom_List1.
''' </summary>
Public Class Stmaster_Custom_List3
    Inherits DD.Stock.Stmaster_Custom_List3
    Implements ITransportable
    ''' <summary>
    ''' Same get-or-create steps as List1, typed for Stmaster_Custom_List3.
    ''' </summary>
    Public Shared Function forName(ddx As MelreDorContext, description As String) As Stmaster_Custom_List3
        Dim q = New MelreDorQuery(Of Stmaster_Custom_List3)(ddx)
        q.addWhereStringInsensitive("description", description)
        q.Run()
        If q.List.Count = 0 Then
            Dim newaddress As New Stmaster_Custom_List3
            newaddress.description = description
            ddx.Save(newaddress)
            Return newaddress
        Else
            Return q.List(0)
        End If
    End Function

    Public Function TransportID() As String Implements ITransportable.TransportID
        Return description
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' Matches on the description column, the same value TransportID returns.
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Stmaster_Custom_List3)(ddx, id, "description")
    End Function
End Class

''' <summary>
''' Same behaviour as Stmaster_Custom_List1.
''' </summary>
Public Class Stmaster_Custom_List4
    Inherits DD.Stock.Stmaster_Custom_List4
    Implements ITransportable
    ''' <summary>
    ''' Same get-or-create steps as List1, typed for Stmaster_Custom_List4.
    ''' </summary>
    Public Shared Function forName(ddx As MelreDorContext, description As String) As Stmaster_Custom_List4
        Dim q = New MelreDorQuery(Of Stmaster_Custom_List4)(ddx)
        q.addWhereStringInsensitive("description", description)
        q.Run()
        If q.List.Count = 0 Then
            Dim newaddress As New Stmaster_Custom_List4
            newaddress.description = description
            ddx.Save(newaddress)
            Return newaddress
        Else
            Return q.List(0)
        End If
    End Function

    Public Function TransportID() As String Implements ITransportable.TransportID
        Return description
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' The type argument is Stmaster_Custom_List4, so only rows of this type are searched.
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of Stmaster_Custom_List4)(ddx, id, "description")
    End Function
End Class
End Namespace
