' Finds or creates suburbs by name within a town, and builds and resolves the compound transport
' IDs that match suburbs across databases. TransportID nests the town's own transport ID.
' GetLocalIDByTransportID resolves that town first and then calls fromNameCity, so resolving an ID
' can create missing town and suburb rows.
Namespace Common
Public Class C_Suburb
    Inherits melredor.DD.Common.C_Suburb
    Implements ITransportable

    Public Shared Function fromNameCity(ddx As MelreDorContext, name As String, cityno As Integer, postcode As String) As C_Suburb
        AssertIsNotNothingOrEmptyString(name)
        name = name.Trim()
        Dim ob As C_Suburb
        Dim q As MelreDorQuery(Of C_Suburb) = New MelreDorQuery(Of C_Suburb)(ddx)
        ' Matching ignores case on the trimmed name and is limited to the given town, and the
        ' first match wins.
        q.addWhereStringInsensitive("suburb", name)
        q.AddWhere("townno", cityno)
        q.Run()
        If q.List.Count = 0 Then
            ' A new suburb gets the postcode as both its box code and its street code.
            ob = New C_Suburb()
            ob._ddx = ddx
            ob.suburb = name
            ob.townno = cityno
            ob.zipbox = postcode
            ob.zipstreet = postcode
            ddx.BeginSave()
            ddx.Save(ob)
            ddx.EndSave()
        Else
            ob = q.List(0)
            ' An existing suburb keeps any codes it already has. The postcode fills only an empty
            ' box or street code, and each filled code is saved in its own save batch.
            If String.IsNullOrEmpty(ob.zipbox) AndAlso Not String.IsNullOrEmpty(postcode) Then
                ob.zipbox = postcode
                ddx.BeginSave()
                ddx.Save(ob)
                ddx.EndSave()
            End If
            If String.IsNullOrEmpty(ob.zipstreet) AndAlso Not String.IsNullOrEmpty(postcode) Then
                ob.zipstreet = postcode
                ddx.BeginSave()
                ddx.Save(ob)
                ddx.EndSave()
            End If
        End If
        Return ob
    End Function

    Public Function TransportID() As String Implements ITransportable.TransportID
        If townno IsNot Nothing Then
            Return TransportableHelper.CompoundIDBuild(suburb, AppCore.Utils.coalesceEmpty(zipbox, zipstreet), Town.TransportID())
        End If
        Return TransportableHelper.CompoundIDBuild(suburb, AppCore.Utils.coalesceEmpty(zipbox, zipstreet), Nothing)
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Dim bits As List(Of String) = TransportableHelper.CompoundIDParse(id)
        ' The parts come back in the order TransportID builds them: suburb name, postcode, then
        ' the town's transport ID.
        Dim cityname As String = bits(0)
        Dim zipcode As String = bits(1)
        Dim city As Integer?
        Dim cid As String = bits(2)
        ' A missing town part, as built for a suburb without a town, resolves to an Unknown town
        ' under an Unknown province of South Africa.
        If cid Is Nothing Then
            Dim country As Integer = C_Country.forName(ddx, "South Africa").countryno
            Dim provinceno As Integer = C_Province.forNameCountry(ddx, "Unknown", country).provinceno
            city = C_Town.forNameProvince(ddx, "Unknown", provinceno).townno
        Else
            Dim cor As Object = (New C_Town()).GetLocalIDByTransportID(ddx, cid)
            city = cor
            ' If the town ID cannot be resolved, no suburb is looked up or created.
            If city Is Nothing Then
                Return Nothing
            End If
        End If

        Dim suburb As C_Suburb = fromNameCity(ddx, cityname, CInt(city), zipcode)

        Return suburb.suburbno
    End Function

    Public ReadOnly Property ProvinceName As String
        Get
            ' A suburb with no context, no town or no province gives Nothing, and so does any
            ' failure while loading the town or province.
            Try
                If _ddx Is Nothing Then Return Nothing
                If townno IsNot Nothing Then
                    loadTown()
                    If Town.provinceno IsNot Nothing Then
                        Town.loadProvince()

                        Return Town.Province.province
                    End If
                End If
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Get
    End Property
End Class
End Namespace
