Public Class ddColumn
    Public _colname As String
    Public _type As ddTypes
    Public _primarykey As Boolean
    Public _length As Integer
    Public _precision As Integer
    Public _scale As Integer
    Public NotNull As Boolean
    Public isForeignKey As Boolean
    Public ForeignKeyTableString As String
    Public ForeignKey_OnDelete As ForeignKey_Delete_Action
    Public ForeignKey_OnUpdate As ForeignKey_Update_Action
    ''' <summary>
    ''' Generator giving the key of a new row; set on integer primary keys only.
    ''' </summary>
    Public generatorName As String

    Public Sub New(name As String, type As ddTypes)
        _colname = name
        _type = type
    End Sub

    Public Function Length(n As Integer) As ddColumn
        _length = n
        Return Me
    End Function

    Public Function Precision(p As Integer, s As Integer) As ddColumn
        _precision = p
        _scale = s
        Return Me
    End Function

    Public Function ForeignKey(table As String, Optional onDelete As ForeignKey_Delete_Action = ForeignKey_Delete_Action.Normal, Optional onUpdate As ForeignKey_Update_Action = ForeignKey_Update_Action.Update) As ddColumn
        isForeignKey = True
        ForeignKeyTableString = table
        ForeignKey_OnDelete = onDelete
        ForeignKey_OnUpdate = onUpdate
        Return Me
    End Function

    ''' <summary>
    ''' Firebird type of the column as written in CREATE TABLE / ALTER TABLE ADD.
    ''' </summary>
    Public Function SQLType() As String
        Select Case _type
            Case ddTypes.aInteger
                Return "INTEGER"
            Case ddTypes.aSmallInt, ddTypes.aBoolean
                Return "SMALLINT"
            Case ddTypes.LongInteger
                Return "BIGINT"
            Case ddTypes.aString
                Return String.Format("VARCHAR({0})", If(_length > 0, _length, 50))
            Case ddTypes.aDecimal
                If _precision > 0 Then Return String.Format("NUMERIC({0},{1})", _precision, _scale)
                Return "NUMERIC(12,2)"
            Case ddTypes.aMoney
                Return "NUMERIC(12,2)"
            Case ddTypes.aMoneyDetail
                Return "MONEYDETAIL_D"
            Case ddTypes.aDate
                Return "DATE"
            Case ddTypes.aDateTime
                Return "TIMESTAMP"
            Case ddTypes.aTime
                Return "TIME"
            Case ddTypes.aText
                Return "BLOB SUB_TYPE 1"
            Case ddTypes.aByte
                Return "BLOB SUB_TYPE 0"
            Case ddTypes.aDouble
                Return "DOUBLE PRECISION"
        End Select
        Throw New NotSupportedException("Unknown column type " & _type.ToString)
    End Function
End Class
