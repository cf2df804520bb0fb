''' <summary>
''' Use this for column-level transport instructions that you do NOT want auto-generated
''' </summary>
''' <remarks></remarks>
Public Interface ITransportableDictionary
    ''' <summary>
    ''' The dictionary maps string keys to untyped values, so each value's type is up to the
    ''' implementer.
    ''' </summary>
    Function GetTransportableDictionary() As Dictionary(Of String, Object)
    Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object))
End Interface
