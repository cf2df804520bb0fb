' Finds or creates towns and converts them to and from dotted transport IDs in the form
' country.province.town. GetLocalIDByTransportID resolves each level in turn through forName,
' forNameCountry and forNameProvince, so an unseen town is created under the resolved province.
Namespace Common
Public Class C_Town
    Inherits melredor.DD.Common.C_Town
    Implements ITransportable

    ''' <summary>
    ''' Matches the trimmed name ignoring case in any province. A given zip code overwrites both
    ''' codes of an existing town, while an empty one leaves them unchanged.
    ''' </summary>
    Public Shared Function CityFromNameZip(cityname As String, zipcode As String, ddx As MelreDorContext) As C_Town
        AssertIsNotNothingOrEmptyString(cityname)
        cityname = cityname.Trim()
        Dim ob As C_Town
        Dim q = New MelreDorQuery(Of C_Town)(ddx)
        q.addWhereStringInsensitive("town", cityname)
        q.Run()
        If q.List.Count = 0 Then
            ob = New C_Town()
            ob._ddx = ddx
            ob.town = cityname
            ob.zippo = zipcode
            ob.zipstreet = zipcode
            ddx.BeginSave()
            ddx.Save(ob)
            ddx.EndSave()
        Else
            ob = q.List.Item(0)
            If Not String.IsNullOrEmpty(zipcode) Then
                ob.zippo = zipcode
                ob.zipstreet = zipcode
                ddx.BeginSave()
                ddx.Save(ob)
                ddx.EndSave()
            End If
        End If
        Return ob
    End Function

    Public Shared Function forNameProvince(ddx As MelreDorContext, name As String, provinceno As Integer) As C_Town
        Dim q As New MelreDorQuery(Of C_Town)(ddx)
        q.addWhereStringInsensitive("town", name)
        q.AddWhere("provinceno", provinceno)
        q.Run()
        ' A missing town is created in the given province and saved right away.
        If q.List.Count = 0 Then
            Dim city = New C_Town()
            city.town = name
            city.provinceno = provinceno
            ddx.Save(city)
            Return city
        End If
        Return q.List(0)
    End Function
    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        ' Splits on every dot, so a name that itself contains a dot shifts the country, province
        ' and town parts.
        Dim bits As String() = Split(id, ".")
        Dim country_name As String = bits(0)
        Dim province_name As String = bits(1)
        Dim city_name As String = bits(2)

        Dim country As C_Country = C_Country.forName(ddx, country_name)
        Dim province As C_Province = C_Province.forNameCountry(ddx, province_name, country.countryno)
        Dim city As C_Town = forNameProvince(ddx, city_name, province.provinceno)
        Return city.townno
    End Function

    Public Function TransportID() As String Implements ITransportable.TransportID
        If provinceno IsNot Nothing Then
            Return String.Format("{2}.{1}.{0}", town, Province.province, Province.Country.countryname)
        Else
            ' A town with no province is written under an Unknown province of South Africa, the
            ' same fallback that suburb resolution uses.
            Return String.Format("{2}.{1}.{0}", town, "Unknown", "South Africa")
        End If
    End Function
End Class
End Namespace
