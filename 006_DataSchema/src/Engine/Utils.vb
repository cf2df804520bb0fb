Friend Module Utils
    ''' <summary>
    ''' Column kind for a .NET type read from a query result.
    ''' </summary>
    Public Function TypeMapDataTypeToDDtype(t As Type) As ddTypes
        Select Case t
            Case GetType(Integer) : Return ddTypes.aInteger
            Case GetType(Short) : Return ddTypes.aSmallInt
            Case GetType(Long) : Return ddTypes.LongInteger
            Case GetType(Decimal) : Return ddTypes.aDecimal
            Case GetType(Double), GetType(Single) : Return ddTypes.aDouble
            Case GetType(Date) : Return ddTypes.aDateTime
            Case GetType(Boolean) : Return ddTypes.aBoolean
            Case GetType(Byte()) : Return ddTypes.aByte
            Case GetType(TimeSpan) : Return ddTypes.aTime
        End Select
        Return ddTypes.aString
    End Function
End Module
