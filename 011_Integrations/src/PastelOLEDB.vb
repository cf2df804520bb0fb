' Reads every row of a Pervasive table into typed objects over OLE DB, after turning a data folder
' path into a registered database name. The constructor resolves that name through a DTO session:
' it reuses a database whose data path matches the folder path, ignoring case, or registers a new
' one. ExtractObject counts the table's rows for progress text, runs the type's own select, and
' builds one new T per row with FromReader.
Imports System.Data.OleDb
Imports Integrations.PastelPartnerTableObjects

Public Class PartnerOLEDBSource

  Private dsn As String

  Public Sub New(dbpath As Object)
    dsn = CreateDBName(dbpath)
  End Sub

  ''' <summary>
  ''' cb receives one progress message per row read; when it is omitted, an empty lambda stands in
  ''' so the loop needs no Nothing check.
  ''' </summary>
  Function ExtractObject(Of T As {New, PasterPartnerTableBase})(Optional cb As Action(Of String) = Nothing) As List(Of T)
    If cb Is Nothing Then
      cb = Sub()
           End Sub
    End If
    Dim dbobject = New T
    Dim res As New List(Of T)

    Dim tablename = dbobject.TableName()

    Using db = New OleDbConnection(String.Format("Provider=PervasiveOLEDB;Data Source=""{0}""", dsn))
    db.Open()

    Dim icount = 0

    Using cm = db.CreateCommand
      ' The count only feeds the progress text, so it can differ from the rows actually read if
      ' the table changes between the two queries.
      cm.CommandText = String.Format("SELECT count(*) FROM {0}", tablename)
      icount = CInt(cm.ExecuteScalar)
    End Using


    Using cmd = db.CreateCommand
    cmd.CommandText = dbobject.SQLSelect()
    Using rdr = cmd.ExecuteReader()
    Dim total As UInteger = icount

    Dim i = 0

    While rdr.Read()

      i += 1
      cb(String.Format("Retrieve {0} - {1} of {2}", tablename, i, icount))

      Dim item = New T
      item.FromReader(rdr)

      res.Add(item)
    End While

    End Using
    End Using

    End Using

    Return res

  End Function


  Function CreateDBName(datapath As String) As String
    ' Upper-casing makes the match below ignore case, and the upper-case path is also what a new
    ' entry stores.
    datapath = datapath.ToUpperInvariant
    Dim g = New Guid("EBD17BF3-DDC0-462F-9FFA-407BD5B9BA12")
    Dim dtosession = New DTOLib2.DtoSession

    Try
      Dim result = dtosession.Connect("localhost", "", "")

      If (result <> DTOLib2.dtoResult.Dto_Success) Then
        Throw New Exception("Error connecting. Error code: " & result.ToString())
      End If

      Dim db As DTOLib2.DtoDatabase
      For Each db In dtosession.Databases
        If db.DataPath.ToUpperInvariant = datapath Then
          Return db.Name
        End If
      Next


      Dim dinfo As New System.IO.DirectoryInfo(datapath)
      Dim dbname = "SI" & dinfo.Name.Replace(" ", "") & " "
      dbname = AppCore.Utils.Name2Filename(dbname)
      dbname = dbname.Replace("(", "")

      Dim d = AppCore.Utils.SHA1string(datapath)
      If dbname.Length > 16 Then dbname = dbname.Substring(0, 16)
      ' The name is cut to at most 16 characters and then topped up from the start of the path's
      ' hash string to exactly 20, so a 7-character name takes 13 hash characters.
      dbname = dbname & d.Substring(0, 20 - dbname.Length)


      g = New Guid("ACEA9F7C-B76B-43F1-81E4-AA7059FC093E")
      Dim entry = New DTOLib2.DtoDatabase
      entry.Name = dbname
      entry.DataPath = datapath
      entry.DdfPath = datapath
      entry.Flags = DTOLib2.dtoDbFlags.dtoDbFlagNotApplicable

      result = dtosession.Databases.Add(entry, "")
      If result <> DTOLib2.dtoResult.Dto_Success Then
        Throw New Exception("Error creating DSN. Error code: " & result.ToString())
      End If
      Return entry.Name
    Finally
      ' Disconnect runs on every exit, including the early return of a matching name and both
      ' throws.
      dtosession.Disconnect()
    End Try
  End Function

End Class

Public Class PastelPartnerException
  Inherits Exception
  Public Sub New(s As String)
    MyBase.New(s)
  End Sub
End Class
