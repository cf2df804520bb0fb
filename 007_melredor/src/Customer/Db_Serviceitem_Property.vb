' Converts stored text according to proptype. BOOLEAN gives False for blank text and CBool
' otherwise, which throws on unparseable text. NUMBER gives Nothing for blank text and otherwise a
' decimal via ExtractIntegerAsDecimal. Any other type returns the text unchanged.
Imports AppCore

Namespace Customer
Public Class Db_Serviceitem_Property : Inherits DD.Customer.Db_Serviceitem_Property
    Class PropTypes
        Public Shared BOOLEAN_ As String = "BOOLEAN"
        Public Shared Number As String = "NUMBER"
    End Class


    Public Function CastValue(val As String)
        If Me.proptype = PropTypes.BOOLEAN_ Then
            If String.IsNullOrWhiteSpace(val) Then Return False
            Return CBool(val)
        ElseIf Me.proptype = PropTypes.Number Then
            If String.IsNullOrWhiteSpace(val) Then Return Nothing
            Return Utils.ExtractIntegerAsDecimal(val)
        Else
            Return val
        End If
    End Function


End Class
End Namespace
