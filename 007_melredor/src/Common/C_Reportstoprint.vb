' Grid report presets that can be found or created by form name, exported to a JSON .sie file, and
' imported back from one. Export tags the dictionary with a type name and strips identity,
' ownership, preset and schedule fields; ImportFromSIE accepts only that type, rebuilds the object
' from the JSON and gives it a new preset hash. The imported object is returned unsaved.
Imports melredor.DD.Common

Namespace Common
Public Class C_Reportstoprint
    Inherits melredor.DD.Common.C_Reportstoprint

    Public Sub Init()
        ' Each call gives the preset a new unique hash.
        preset_hash = AppCore.Utils.UUID()
    End Sub

    Public Shared Function OneForName(ddx As MelreDorContext, n As String) As C_Reportstoprint
        Dim qry = New MelreDorQuery(Of C_Reportstoprint)(ddx)
        qry.AddWhere("FORMNAME", n)
        qry.Run()
        ' When several rows share the form name, the first is returned.
        If qry.List.Count > 0 Then Return qry.List(0)

        Dim a As New C_Reportstoprint
        a.formname = n
        ' No row exists, so a new one holding only the form name is saved and returned.
        ddx.Save(a)
        Return a
    End Function

    Public Function Export(foldername As String) As String
        Dim dic = _ToDictionary()
        ' This type tag is the same string that ImportFromSIE requires.
        dic("__type") = "C_Reportstoprint"
        ' we do not need these fields
        dic.Remove("reportno")
        dic.Remove("empno")
        dic.Remove("is_preset")
        dic.Remove("preset_hash")
        dic.Remove("reportcode")
        dic.Remove("reporttype")
        dic.Remove("whendaily")
        dic.Remove("whenmonthly")
        dic.Remove("whenweekly")
        dic.Remove("whenyearly")
        Dim js = AppCore.DataTransfer.SerializeJson(dic, False, False, True)

        ' Name2Filename is applied to the whole name, including the report number and description.
        Dim fn = IO.Path.Combine(foldername, AppCore.Utils.Name2Filename($"GRIDREPORT_{Me.reportno}_{Me.description}.sie"))

        Dim f = System.IO.File.CreateText(fn)
        f.Write(js)
        f.Close()

        Return fn
    End Function

    Public Shared Function ImportFromSIE(ddx As MelreDorContext, fn As String) As C_Reportstoprint
        Dim js As String = Nothing
        Dim dic As Dictionary(Of String, Object) = Nothing

        Dim sietype = Utils.GetSIEType(fn)

        Select Case sietype
            Case "C_Reportstoprint"
                js = IO.File.ReadAllText(fn)
            Case Else
                ' Every other type is refused.
                Throw New InvalidBizException($"Do not know how to import file type ('{sietype}')")
        End Select

        Dim r As New C_Reportstoprint
        dic = AppCore.DataTransfer.DeSerializeJson(Of Dictionary(Of String, Object))(js)

        ' Predefined transport code, inserted into each class that supports it
        r.__LoadingMode = True
        r._FromDictionary(dic, False)
        r.__LoadingMode = False

        ' get a fresh hash, ensure that it is set
        r.preset_hash = AppCore.Utils.UUID
        Return r
    End Function
End Class
End Namespace
