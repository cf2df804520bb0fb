''' <summary>
''' Detail object that can be linked to its master object of type Tmaster through setParent.
''' </summary>
Public Interface IDetailObject(Of Tmaster)
    Sub setParent(ob As Tmaster)
End Interface
