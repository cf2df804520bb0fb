''' <summary>
''' Column kinds of the table definitions.
''' </summary>
Public Enum ddTypes
    aInteger
    aSmallInt
    ''' <summary>BIGINT.</summary>
    LongInteger
    ''' <summary>VARCHAR(Length).</summary>
    aString
    ''' <summary>NUMERIC(Precision).</summary>
    aDecimal
    ''' <summary>NUMERIC(12,2).</summary>
    aMoney
    ''' <summary>Domain MONEYDETAIL_D.</summary>
    aMoneyDetail
    aDate
    aDateTime
    ''' <summary>TIME (a time of day, read as TimeSpan).</summary>
    aTime
    ''' <summary>Text blob.</summary>
    aText
    ''' <summary>Binary blob.</summary>
    aByte
    ''' <summary>SMALLINT holding 0 or 1.</summary>
    aBoolean
    aDouble
End Enum

Public Enum ForeignKey_Delete_Action
    Normal
    CASCADE
    SetNull
End Enum

Public Enum ForeignKey_Update_Action
    Normal
    Update
End Enum
