''' <summary>
''' A table definition: each implementing class describes one table of the company database.
''' ddSync finds every implementation in this assembly by reflection.
''' </summary>
Public Interface IDataDictionary
    Function schema() As ddTable
End Interface
