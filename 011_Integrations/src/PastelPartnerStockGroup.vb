Imports melredor

Public Class PastelPartnerStockGroup
    Inherits PastelPartnerBase

#Region "Public Properties"

    Public Overrides Property Name As String = "Stock Group"

#End Region

#Region "Private Methods"


    Public Sub ImportCat(ddx As MelreDorContext, ByRef bits As String())
        Dim item As New ACCICAT
        PastelPartner.FillStruct(bits, item)

        ' The "C" and "G" prefixes keep category code 5 and group number 5 as separate mapping
        ' keys. A row whose key is already mapped is skipped, so a rerun adds nothing.
        If hasLocalID(Of Stock.Stgroups)("" & "C" & item.Code) Then
            Exit Sub
        End If

        Dim obj = Stock.Stgroups.forName(ddx, item.Description)
        ddx.Save(obj)
        setMapping(Of Stock.Stgroups)("" & "C" & item.Code, obj.groupno)
    End Sub


    Public Sub ImportGrp(ddx As MelreDorContext, ByRef bits As String())
        Dim item As New ACCGRP
        PastelPartner.FillStruct(bits, item)

        If hasLocalID(Of Stock.Stgroups)("" & "G" & item.Number) Then
            Exit Sub
        End If

        Dim obj = Stock.Stgroups.forName(ddx, item.Desc)
        ddx.Save(obj)
        setMapping(Of Stock.Stgroups)("" & "G" & item.Number, obj.groupno)
    End Sub

#End Region

#Region "Partner Implementation"

    Public Overrides Sub Run(ddx As MelreDorContext)

        DeliverP(ddx, "ACCICAT", AddressOf ImportCat, True, False)
        DeliverP(ddx, "ACCGRP", AddressOf ImportGrp, True, False)

    End Sub

#End Region

#Region "Partner Class"

    Private NotInheritable Class ACCICAT
        Public Code As String
        Public Description As String
    End Class

    Private NotInheritable Class ACCGRP
        Public Number As String
        Public Desc As String
    End Class

#End Region

End Class
