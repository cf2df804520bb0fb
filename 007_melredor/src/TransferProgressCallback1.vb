''' <summary>
''' Progress callback that takes only a message string, with no percentage value.
''' </summary>
Public Delegate Sub TransferProgressCallback1(msg As String)
