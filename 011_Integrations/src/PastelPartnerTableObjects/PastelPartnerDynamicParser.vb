' Base type for table row classes: each subclass names its module and table, supplies a SELECT,
' and fills its own properties from a reader positioned on one row. ReadString turns database
' nulls into Nothing.
Namespace PastelPartnerTableObjects


Public Class Ex
    Public Shared ModuleName As String = ""
    Public Shared TableName As String = ""
    Property Column As String


    Sub FromReader(reader As System.Data.IDataReader)

    End Sub

End Class


Public MustInherit Class PasterPartnerTableBase
    Public MustOverride ReadOnly Property ModuleName As String
    Public MustOverride ReadOnly Property TableName As String

    Public MustOverride ReadOnly Property SQLSelect As String
    Public MustOverride Sub FromReader(reader As System.Data.IDataReader)

    ''' <summary>
    ''' Checks IsDBNull before calling GetString, so a null text column comes back as Nothing.
    ''' </summary>
    Public Function ReadString(reader As System.Data.IDataReader, colindex As Integer) As String
        Return If(reader.IsDBNull(colindex), Nothing, reader.GetString(colindex))
    End Function
End Class

End Namespace
