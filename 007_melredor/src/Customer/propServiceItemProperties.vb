' Holds a service item's property values as a detail list. Load adds a placeholder row for each
' defined property that has no stored value, so every property appears. Save writes the non-blank
' values, deletes the blank ones and adds placeholders again. GetValue returns a value cast by its
' property definition.
Namespace Customer
Public Class propServiceItemProperties
    Inherits MelreDorDetailBindingList(Of Db_Serviceitems, Db_Serviceitem_Propertyvalue)

    Public Sub New(m As Db_Serviceitems)
        MyBase.New("serviceitemno", m)
    End Sub

    Public Overrides Sub Load(Optional ddx As MelreDorContext = Nothing, Optional reload As Boolean = False)
        MyBase.Load(ddx, reload)

        ' Loads each row's property definition, then clears the cached definitions on reload
        ' before adding placeholders.
        For Each sipv In Me
            sipv.loadProperty_(False)
        Next
        If reload Then _allprops = Nothing
        AddPlaceholders(ddx)
    End Sub

    Private _allprops As MelreDorBindingList(Of Db_Serviceitem_Property) = Nothing

    ''' <summary>
    ''' Falls back to the master's context and caches all the definitions. For example, 3
    ''' definitions with 1 stored value add 2 placeholders.
    ''' </summary>
    Private Sub AddPlaceholders(ddx As MelreDorContext)
        If ddx Is Nothing Then ddx = _master._ddx
        If _allprops Is Nothing Then
            _allprops = ddx.All(Of Db_Serviceitem_Property)
        End If

        Dim isfound As Boolean = False
        For Each dp In _allprops
            isfound = False
            For Each sipv In Me
                If sipv.propertyno = dp.db_serviceitem_propertyno Then
                    isfound = True
                End If
            Next
            If Not isfound Then
                Dim sipv As New Db_Serviceitem_Propertyvalue
                sipv.setProperty_(dp)
                Me.Add(sipv)
            End If
        Next

    End Sub

    Public Overrides Sub Save(ddx As MelreDorContext)
        ' Does nothing for a list that was never loaded.
        If Not _loaded Then Exit Sub

        Dim toDelete As New List(Of Db_Serviceitem_Propertyvalue)
        For Each sipv In Me
            ' Blank or whitespace rows are collected and deleted after the loop, so the list is
            ' not changed while it is being enumerated.
            If String.IsNullOrWhiteSpace(sipv.propvalue) Then
                toDelete.Add(sipv)
            Else
                sipv._ddx = ddx
                sipv.setParent(_master)
                ddx.Save(sipv)
            End If
        Next

        For Each delitem In toDelete
            DeleteItem(ddx, delitem)
        Next
        ' Re-adds placeholders for the properties whose rows were just deleted.
        AddPlaceholders(ddx)
    End Sub

    ''' <summary>
    ''' Matches rows by property number; when no row matches, the value is cast from Nothing.
    ''' </summary>
    Public Function GetValue(prop As Db_Serviceitem_Property) As Object
        For Each ipv In Me
            If ipv.propertyno = prop.db_serviceitem_propertyno Then
                Return prop.CastValue(ipv.propvalue)
            End If
        Next
        Return prop.CastValue(Nothing)
    End Function

End Class
End Namespace
