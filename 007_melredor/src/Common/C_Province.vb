' Province lookup by name within a country, creating and saving the province when none matches. A
' province's transport ID combines its name with its country's transport ID, and
' GetLocalIDByTransportID reverses this by resolving the country first, then the province.
Namespace Common
Public Class C_Province
    Inherits melredor.DD.Common.C_Province
    Implements ITransportable

    Public Shared Function forNameCountry(ddx As MelreDorContext, name As String, countryno As Integer) As C_Province
        Utils.AssertIsNotNothingOrEmptyString(name)

        Dim qry As New MelreDorQuery(Of C_Province)(ddx)
        ' Name matching ignores case, so a differently cased name finds the existing row.
        qry.addWhereStringInsensitive("PROVINCE", name)
        qry.AddWhere("COUNTRYNO", countryno)
        qry.Run()

        If qry.List.Count = 0 Then
            ' no such province, create a new one
            Dim pv As New C_Province
            pv.province = name
            pv.countryno = countryno
            ' The new province is saved at once, so the number returned to callers exists in the
            ' database.
            ddx.BeginSave(False, False, Nothing, Nothing)
            ddx.Save(pv)
            ddx.EndSave(False)
            Return pv
        Else
            ' When several rows match, the first one returned by the query is used.
            Return qry.List.First()
        End If
    End Function

#Region "Transport Mixin"
    Public Function TransportID() As String Implements ITransportable.TransportID
        ' Name first, then country ID; GetLocalIDByTransportID reads the parts in this order.
        Dim results = New String() {province, Country.TransportID()}
        Return TransportableHelper.CompoundIDBuild(results)
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Dim idparts = TransportableHelper.CompoundIDParse(id)
        Dim provstr As String = idparts(0)
        Dim countrystr As String = idparts(1)

        ' Get the country foreign key for this name
        Dim c As New C_Country
        Dim cno As Object = c.GetLocalIDByTransportID(ddx, countrystr)
        If cno Is Nothing Then
            ' An unknown country gives Nothing, and no province is created.
            Return Nothing
        Else
            ' This can insert a new province when the name is not yet stored for that country.
            Return forNameCountry(ddx, provstr, CInt(cno)).provinceno
        End If
    End Function
#End Region
End Class
End Namespace
