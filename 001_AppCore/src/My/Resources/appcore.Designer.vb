Namespace My.Resources

    '''<summary>
    '''  Translations of AppCore's texts (Utils.TR); a missing entry leaves the text as it is.
    '''</summary>
    Friend Module appcore

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("AppCore.appcore", GetType(appcore).Assembly)
                End If
                Return resourceMan
            End Get
        End Property
    End Module
End Namespace
