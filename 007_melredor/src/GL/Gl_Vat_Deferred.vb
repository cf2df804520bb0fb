' Adds UI state to a deferred VAT row. Selected is an in-memory flag that raises change
' notification. GLDate is loaded on first read as the earliest GL detail date sharing this row's
' audit number, then cached.
Namespace GL
Public Class Gl_Vat_Deferred
    Inherits DD.GL.Gl_Vat_Deferred

    Private _selected As Boolean = False

    Private _gldate As Date? = Nothing

    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            _selected = value
            PropertyHasChanged("Selected")
        End Set
    End Property

    ''' <summary>
    ''' Returns MinValue when there is no context. When no GL rows match, MinValue is cached, so the
    ''' query is not repeated.
    ''' </summary>
    Public ReadOnly Property GLDate As Date
        Get
            If _ddx Is Nothing Then Return Date.MinValue
            If _gldate.HasValue Then Return _gldate.Value

            _gldate = _ddx.getSQLvalueDate("select min(gldate) from GLDETAIL where auditno = @auditno", New With {.auditno = auditno}).GetValueOrDefault(Date.MinValue)
            Return _gldate
        End Get
    End Property
End Class
End Namespace
