Imports System.IO
Imports System.Xml.Linq

''' <summary>
''' Per-machine settings kept as XML, one file per application name under the user's local
''' application data, in the shape app / section / key = value.
''' </summary>
Public Class CSettings

    Private Shared ReadOnly _filelock As New Object

    Private Shared Function FileFor(app As String) As String
        Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "sibackend", "settings")
        Directory.CreateDirectory(folder)
        Return Path.Combine(folder, Utils.Name2Filename(app) & ".xml")
    End Function

    Private Shared Function Load(fn As String) As XDocument
        If File.Exists(fn) Then Return XDocument.Load(fn)
        Return New XDocument(New XElement("settings"))
    End Function

    Private Shared Function Find(doc As XDocument, section As String, key As String, create As Boolean) As XElement
        Dim sec = doc.Root.Elements("section").FirstOrDefault(Function(e) e.@name = section)
        If sec Is Nothing Then
            If Not create Then Return Nothing
            sec = New XElement("section", New XAttribute("name", section))
            doc.Root.Add(sec)
        End If
        Dim k = sec.Elements("key").FirstOrDefault(Function(e) e.@name = key)
        If k Is Nothing AndAlso create Then
            k = New XElement("key", New XAttribute("name", key))
            sec.Add(k)
        End If
        Return k
    End Function

    Public Function GetSetting(app As String, section As String, key As String, Optional [default] As String = "") As String
        SyncLock _filelock
            Dim k = Find(Load(FileFor(app)), section, key, False)
            If k Is Nothing Then Return [default]
            Return k.Value
        End SyncLock
    End Function

    Public Sub SaveSetting(app As String, section As String, key As String, value As String)
        SyncLock _filelock
            Dim fn = FileFor(app)
            Dim doc = Load(fn)
            Find(doc, section, key, True).Value = If(value, "")
            doc.Save(fn)
        End SyncLock
    End Sub

End Class
