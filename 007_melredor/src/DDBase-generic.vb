''' <summary>
''' DDBaseSimple gives DDbase's overridable members empty behaviour, with no key, table or key
''' column and an empty dictionary. DDBaseGeneric(Of T) gives subclasses a shared All that passes
''' the query to a MelreDorContext.
''' </summary>
Public Class DDBaseSimple

    Inherits DDbase

    ''' <summary>
    ''' The getter always returns Nothing, and assigned values are discarded.
    ''' </summary>
    Public Overrides Property __primarykey() As Object
        Get
            Return Nothing
        End Get
        Set(value As Object)

        End Set
    End Property

    Public Overrides ReadOnly Property __table() As String
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The dictionary is ignored, so sanitize has no effect.
    ''' </summary>
    Public Overrides Sub _FromDictionary(dict As Dictionary(Of String, Object), Optional sanitize As Boolean = False)

    End Sub

    ''' <summary>
    ''' Each call returns a new, empty dictionary.
    ''' </summary>
    Public Overrides Function _ToDictionary() As Dictionary(Of String, Object)
        Return New Dictionary(Of String, Object)
    End Function

    Public Overrides ReadOnly Property __pkcolname As String
        Get
            Return Nothing
        End Get
    End Property
End Class

Public MustInherit Class DDBaseGeneric(Of T As {New, DDbase})

    Inherits DDbase

    ''' <summary>
    ''' The context's All(Of T) returns the list, and a Nothing context throws
    ''' NullReferenceException.
    ''' </summary>
    Public Shared Function All(ddx As MelreDorContext) As MelreDorBindingList(Of T)
        Return ddx.All(Of T)()

    End Function

End Class
