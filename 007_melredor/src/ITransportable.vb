Public Interface ITransportable
    'This should return a identity key unique to your DB, generally, the primary key column.
    Function TransportID() As String
    ''' <summary>
    ''' Returns Object, so the local key's type is left to each implementer.
    ''' </summary>
    Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object
End Interface
