' Extends the shared currency entity with lookup by ISO code, a conversion factor between two
' currencies, a transport identity keyed on the ISO code, and a Selected flag.
Namespace Common
Public Class C_Currency
    Inherits DD.Common.C_Currency
    Implements ITransportable

    Public Shared Function forISOCode(ddx As MelreDorContext, iso As String) As C_Currency
        Dim q As New MelreDorQuery(Of C_Currency)(ddx)
        q.AddWhere("iso_currency_code", iso)
        q.Run()
        ' Returns the first match when several rows share the code, and Nothing when none match.
        If (q.List.Count > 0) Then
            Return q.List(0)
        Else
            Return Nothing
        End If
    End Function

    Public Shared Function GetMulExchangeRate(ddx As MelreDorContext, fromcurrencyno As Integer, tocurrencyno As Integer) As Decimal
        Dim dl As MelreDorBindingList(Of C_Currency) = ddx.All(Of C_Currency)()
        Dim currency_temp As Decimal = 1
        Dim currency As Decimal = 1

        ' A currency number that is not found keeps its default of 1; if a number appears twice,
        ' the last row wins.
        For Each c As C_Currency In dl
            If (c.currencyno = fromcurrencyno) Then
                currency_temp = c.base_roe
            End If
            If (c.currencyno = tocurrencyno) Then
                currency = c.base_roe
            End If
        Next

        ' A zero source rate returns 1 instead of dividing by zero.
        If (currency_temp = 0) Then
            Return 1
        End If

        ' Example: a from base_roe of 2 and a to base_roe of 3 give 3 / 2 = 1.5.
        Return currency / currency_temp
    End Function

    Dim _selected As Boolean = False

    Public Function TransportID() As String Implements ITransportable.TransportID
        Return iso_currency_code
    End Function

    Public Function GetLocalIDByTransportID(ddx As MelreDorContext, id As String) As Object Implements ITransportable.GetLocalIDByTransportID
        Return TransportableHelper.GetLocalIDByTransportIDBySingleColumn(Of C_Currency)(ddx, id, "iso_currency_code")
    End Function

    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            ' Change notification fires only when the value actually differs.
            If (value <> _selected) Then
                _selected = value
                PropertyHasChanged("Selected")
            End If
        End Set
    End Property
End Class
End Namespace
