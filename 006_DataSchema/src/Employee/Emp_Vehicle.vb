' Describes emp_vehicle, keyed by vehicleno, with empno and four dates: acquisitiondate,
' issuedate, returndate and replacementdate. It has decimal odometerstart, odometerreturn,
' vehvalue and resaleval, strings such as vehiclemake, vehiclemodel, registration, insuranceref
' and leaseref, and integer leaseorpurchase and yearmodel.
Namespace Employee
Public Class Emp_Vehicle
    Implements IDataDictionary
    Public Function schema() As ddTable Implements IDataDictionary.schema
        Dim tbl As New ddTable("emp_vehicle")
        With tbl
            .PrimaryKey("vehicleno", ddTypes.aInteger)
            .Column("acquisitiondate", ddTypes.aDate)
            .Column("branchno", ddTypes.aInteger)
            .Column("editdate", ddTypes.aDateTime)
            ' empfuelno and maintno are 40-length strings despite the no suffix, so they are not
            ' integer columns like empno.
            .Column("empfuelno", ddTypes.aString).Length(40)
            .Column("empno", ddTypes.aInteger)
            .Column("insurancefund", ddTypes.aString).Length(60)
            .Column("insuranceref", ddTypes.aString).Length(60)
            .Column("issuedate", ddTypes.aDate)
            .Column("leaseorpurchase", ddTypes.aInteger)
            .Column("leaseref", ddTypes.aString).Length(60)
            .Column("maintno", ddTypes.aString).Length(40)
            .Column("nota", ddTypes.aString).Length(80)
            ' Odometer readings use precision 11, scale 2, allowing values up to 999,999,999.99
            ' with two decimal places.
            .Column("odometerreturn", ddTypes.aDecimal).Precision(11, 2)
            .Column("odometerstart", ddTypes.aDecimal).Precision(11, 2)
            .Column("registration", ddTypes.aString).Length(30)
            .Column("replacementdate", ddTypes.aDate)
            .Column("resaleval", ddTypes.aDecimal).Precision(11, 2)
            .Column("returndate", ddTypes.aDate)
            .Column("serverno", ddTypes.aInteger)
            .Column("useredit", ddTypes.aInteger)
            .Column("vehiclegrade", ddTypes.aString).Length(30)
            .Column("vehiclemake", ddTypes.aString).Length(30)
            .Column("vehiclemodel", ddTypes.aString).Length(60)
            .Column("vehvalue", ddTypes.aDecimal).Precision(11, 2)
            .Column("yearmodel", ddTypes.aInteger)
        End With
        Return tbl
    End Function
End Class
End Namespace
