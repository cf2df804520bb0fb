' Countries are found or created by name and looked up by two-letter ISO code, which is also their
' transport ID. Conversion to and from a transport dictionary is delegated to the shared DDbase
' helpers for the whole record.
Namespace Common
Public Class C_Country
    Inherits melredor.DD.Common.C_Country
    Implements ITransportable, ITransportableDictionary

    Shared Function forName(ddx As MelreDorContext, name As String) As C_Country
        ' The name must be non-empty before the lookup, so a blank country is never created. On a
        ' miss the new country is saved in its own bracket.
        Utils.AssertIsNotNothingOrEmptyString(name)

        Dim l As New MelreDorQuery(Of C_Country)(ddx)
        l.addWhereStringInsensitive("COUNTRYNAME", name)
        l.Run()
        If l.List.Count = 0 Then
            Dim a As New C_Country
            a.countryname = name
            ddx.BeginSave()
            ddx.Save(a)
            ddx.EndSave()
            Return a
        Else
            Return l.List.First
        End If


    End Function

    ''' <summary>
    ''' Matching ignores case. Returns Nothing on a miss, so a country stored without isocode2
    ''' cannot be found this way.
    ''' </summary>
    Shared Function findByIsoCode2(ddx As MelreDorContext, isocode2 As String) As C_Country

        Dim l As New MelreDorQuery(Of C_Country)(ddx)
        l.addWhereStringInsensitive("isocode2", isocode2)
        l.Run()
        If l.List.Count = 0 Then Return Nothing
        Return l.List(0)
    End Function


    Public Function TransportID() As String Implements ITransportable.TransportID
        ' A country without isocode2 has a null transport ID.
        Return isocode2
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Dim c = findByIsoCode2(ddx, id)
        ' Returns Nothing for an unknown code, otherwise the country number.
        If c Is Nothing Then Return c Else Return c.countryno
    End Function

    Public Function GetTransportableDictionary() As Dictionary(Of String, Object) Implements ITransportableDictionary.GetTransportableDictionary
        Return DDbase.TransportDictionary(Of C_Country)(Me)
    End Function

    Public Sub LoadFromTransportableDictionary(d As Dictionary(Of String, Object)) Implements ITransportableDictionary.LoadFromTransportableDictionary
        DDbase.BaseLoadFromTransportableDictionary(Of C_Country)(Me, d)
    End Sub

End Class
End Namespace
