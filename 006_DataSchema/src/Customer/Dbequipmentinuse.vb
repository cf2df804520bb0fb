Namespace Customer

''' <header>
''' The history of their equipment that they pur-
''' chased from us
''' </header>
Public Class Dbequipmentinuse
    Implements IDataDictionary

    Public Function schema() As ddTable Implements IDataDictionary.schema
        schema = New ddTable("dbequipmentinuse")

        'Columns
        schema.PrimaryKey("dbeqinno", ddTypes.aInteger)
        ' Both dates are date-only columns with no time part.
        schema.Column("datebought", ddTypes.aDate)
        schema.Column("dateexpire", ddTypes.aDate)
        schema.Column("description", ddTypes.aString).Length(80)
        schema.Column("equipmentno", ddTypes.aInteger)
        schema.Column("nota", ddTypes.aString).Length(255)
        ' stockno and equipmentno are plain integers with no ForeignKey declared.
        schema.Column("stockno", ddTypes.aInteger)
    End Function
End Class
End Namespace
