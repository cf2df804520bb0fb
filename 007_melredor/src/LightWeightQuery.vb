' Maps the rows returned by ddx.getSQLvalues onto new T instances, matching each column name to a
' property name, and returns them in row order.
Imports AppCore

Public Class LightWeightQuery(Of T As New)


    ''' <summary>
    ''' Every property is scanned for each column of each row. A column matches only when it equals
    ''' the property name lowered: column empno fills property EmpNo, while a column named EmpNo
    ''' matches nothing. Unmatched columns are ignored, and an empty result gives an empty list.
    ''' </summary>
    Public Shared Function Run(ddx As MelreDorContext, sql As String) As List(Of T)
        Dim L As New List(Of T)
        Dim list As List(Of Dictionary(Of String, Object)) = ddx.getSQLvalues(sql)
        Dim tb As Type = GetType(T)

        For Each row In list
            Dim rec As T = Activator.CreateInstance(Of T)()
            For Each cn In row.Keys
                Dim v As Object = row(cn)
                For Each pinfo In tb.GetProperties()
                    If pinfo.Name.ToLowerInvariant() = cn Then
                        ' A Boolean property takes the column as an integer passed through
                        ' utils.Int2Bool.
                        If pinfo.PropertyType Is GetType(Boolean) Then v = utils.Int2Bool(CInt(v))
                        ' A value of another type is converted to the property type. An empty value
                        ' that cannot be assigned is skipped and the property keeps its default.
                        Try
                            pinfo.SetValue(rec, v, Nothing)
                        Catch ex As ArgumentException When v IsNot Nothing AndAlso Not IsDBNull(v)
                            Dim pt As Type = If(Nullable.GetUnderlyingType(pinfo.PropertyType), pinfo.PropertyType)
                            pinfo.SetValue(rec, Convert.ChangeType(v, pt, Globalization.CultureInfo.InvariantCulture), Nothing)
                        Catch ex As Exception
                        End Try
                        ' set value
                    End If
                Next
            Next
            ' Rows are added even when no column matched, leaving all properties at their
            ' defaults.
            L.Add(rec)
        Next

        Return L
    End Function

End Class
