' Row classes for two serial-number tables, built on PasterPartnerTableBase. Each returns a fixed
' SELECT, and FromReader reads that query's columns back by position from a reader positioned on
' one row. Text columns go through ReadString, so nulls become Nothing. Byte, short, integer and
' date columns use typed getters with no null check, so they expect a value in every row.
Namespace PastelPartnerTableObjects


''' <summary>
''' One row of SerialMaster in module AccMasSN, where the serial is held together with its item,
''' store, status and user, plus the previous store, status and user.
''' </summary>
Public Class SerialMaster
    Inherits PasterPartnerTableBase

    Public Overrides ReadOnly Property ModuleName As String
        Get
            Return "AccMasSN"
        End Get
    End Property


    Public Overrides ReadOnly Property TableName As String
        Get
            Return "SerialMaster"
        End Get
    End Property


    Public Property SerialNumber As String
    Public Property ItemCode As String
    Public Property StoreCode As String
    Public Property Status As Byte
    Public Property UserID As Byte
    Public Property PrevStoreCode As String
    Public Property PrevStatus As Byte
    Public Property PrevUserID As Byte
    Public Property ParentSerialNumber As String
    Public Property ParentItemCode As String

    ''' <summary>
    ''' The column order here fixes the ordinals FromReader uses: SerialNumber is 0 and
    ''' ParentItemCode is 9. Reordering or inserting a column means renumbering FromReader.
    ''' </summary>
    Public Overrides ReadOnly Property SQLSelect As String
        Get
            Return "SELECT SerialNumber,ItemCode,StoreCode,Status,UserID,PrevStoreCode,PrevStatus,PrevUserID,ParentSerialNumber,ParentItemCode FROM SerialMaster"
        End Get
    End Property

    ''' <summary>
    ''' Ordinals 3, 4, 6 and 7 are the byte columns (Status, UserID, PrevStatus, PrevUserID). The
    ''' rest are text read through ReadString.
    ''' </summary>
    Public Overrides Sub FromReader(reader As System.Data.IDataReader)

        SerialNumber = ReadString(reader, 0)
        ItemCode = ReadString(reader, 1)
        StoreCode = ReadString(reader, 2)
        Status = reader.GetByte(3)
        UserID = reader.GetByte(4)
        PrevStoreCode = ReadString(reader, 5)
        PrevStatus = reader.GetByte(6)
        PrevUserID = reader.GetByte(7)
        ParentSerialNumber = ReadString(reader, 8)
        ParentItemCode = ReadString(reader, 9)


    End Sub
End Class

''' <summary>
''' One row of SerialTransaction in module ACCTRNSN, linking a serial to a document line, period and
''' date, along with its export fields.
''' </summary>
Public Class SerialTransaction
    Inherits PasterPartnerTableBase

    Public Overrides ReadOnly Property ModuleName As String
        Get
            Return "ACCTRNSN"
        End Get
    End Property


    Public Overrides ReadOnly Property TableName As String
        Get
            Return "SerialTransaction"
        End Get
    End Property


    Public Property SerialNumber As String
    Public Property ItemCode As String
    Public Property StoreCode As String
    Public Property DocumentType As Short
    Public Property DocumentNumber As String
    Public Property LineNo As Integer
    Public Property CostCode As String
    Public Property PPeriod As Short
    Public Property dDate As Date
    Public Property Status As Byte
    Public Property UserID As Byte
    Public Property IncCount As Integer
    Public Property IsTransfer As Byte
    Public Property Exported As String
    Public Property ExportRef As String
    Public Property ExportNum As Integer

    ''' <summary>
    ''' The sixteen columns map to ordinals 0 to 15 in FromReader, so both lists must be kept in the
    ''' same order.
    ''' </summary>
    Public Overrides ReadOnly Property SQLSelect As String
        Get
            Return "SELECT SerialNumber,ItemCode,StoreCode,DocumentType,DocumentNumber,LineNo,CostCode,PPeriod,dDate,Status,UserID,IncCount,IsTransfer,Exported,ExportRef,ExportNum FROM SerialTransaction"
        End Get
    End Property

    ''' <summary>
    ''' Each getter matches its property's type: GetInt16 for DocumentType and PPeriod, and GetInt32
    ''' for LineNo, IncCount and ExportNum. If a column's type changes, the getter and the property
    ''' must change with it.
    ''' </summary>
    Public Overrides Sub FromReader(reader As System.Data.IDataReader)


        SerialNumber = ReadString(reader, 0)
        ItemCode = ReadString(reader, 1)
        StoreCode = ReadString(reader, 2)
        DocumentType = reader.GetInt16(3)
        DocumentNumber = ReadString(reader, 4)
        LineNo = reader.GetInt32(5)
        CostCode = ReadString(reader, 6)
        PPeriod = reader.GetInt16(7)
        dDate = reader.GetDateTime(8)
        Status = reader.GetByte(9)
        UserID = reader.GetByte(10)
        IncCount = reader.GetInt32(11)
        IsTransfer = reader.GetByte(12)
        Exported = ReadString(reader, 13)
        ExportRef = ReadString(reader, 14)
        ExportNum = reader.GetInt32(15)


    End Sub
End Class

End Namespace
