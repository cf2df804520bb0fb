' Gathers the four address pick lists in one call. Countries are always read in full, while
' provinces, towns and suburbs are each narrowed by their parent number only when that number is
' given, so a Nothing argument yields the whole table. Each list comes from its own query against
' the same context.
Namespace Common
Public Class AddressLookupData

    Public Property Countries As MelreDorBindingList(Of C_Country)
    Public Property Provinces As MelreDorBindingList(Of C_Province)
    Public Property Cities As MelreDorBindingList(Of C_Town)
    Public Property Suburbs As MelreDorBindingList(Of C_Suburb)

    Public Shared Function Retrieve(ddx As MelreDorContext, countryno As Integer?, provinceno As Integer?, cityno As Integer?) As AddressLookupData
        Dim rVal As New AddressLookupData

        Dim c As MelreDorQuery(Of C_Country)
        c = New MelreDorQuery(Of C_Country)(ddx)
        c.Run()
        rVal.Countries = c.List
        Dim prov As MelreDorQuery(Of C_Province)
        prov = New MelreDorQuery(Of C_Province)(ddx)
        If countryno.HasValue Then
            prov.AddWhere("countryno", countryno.Value)
        End If
        prov.Run()
        rVal.Provinces = prov.List

        Dim city As MelreDorQuery(Of C_Town) = New MelreDorQuery(Of C_Town)(ddx)
        If provinceno.HasValue Then
            city.AddWhere("provinceno", provinceno.Value)
        End If
        city.Run()
        rVal.Cities = city.List

        Dim suburb As MelreDorQuery(Of C_Suburb) = New MelreDorQuery(Of C_Suburb)(ddx)
        If cityno.HasValue Then
            ' The suburb filter column is townno, so the cityno argument is matched against the
            ' suburb's town.
            suburb.AddWhere("townno", cityno.Value)
        End If
        suburb.Run()
        rVal.Suburbs = suburb.List

        Return rVal
    End Function

End Class
End Namespace
