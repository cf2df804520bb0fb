''' <summary>
''' One archiver's share of an archive run. MakeNewWorkingDb runs each phase for every archiver
''' before the next phase starts: Before (snapshot and balance rows), Archive (delete old rows),
''' After (save the balance rows), Verify (compare with the snapshot).
''' </summary>
Public Interface IArchiver
    Property Name As String
    Property ArchiveDate As Date
    Sub Before(ddx As melredor.MelreDorContext)
    Sub Archive(ddx As melredor.MelreDorContext)
    Sub After(ddx As melredor.MelreDorContext)
    Sub Verify(ddx As melredor.MelreDorContext)
End Interface
