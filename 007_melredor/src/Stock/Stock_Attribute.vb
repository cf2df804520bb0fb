' Adds to a stock attribute record its list of stored values and a separate set of selected value
' strings. Values is a detail list of Stock_Attribute_Value rows keyed by STOCK_ATTRIBUTE_NO and
' ordered by orderer. ItemValues is filled from pipe-separated text through ValuesCSL and matched
' against Values by GetSelectedValues. forName and getValue look up normalized, case-insensitive
' text and create and save rows that are missing.
Imports System.ComponentModel

Namespace Stock
Public Class Stock_Attribute
    Inherits melredor.DD.Stock.Stock_Attribute

    Public WithEvents Values As MelreDorDetailBindingList(Of Stock_Attribute, Stock_Attribute_Value)
    Public ItemValues As List(Of String)

    Public Sub New()
        MyBase.New()
        Values = New MelreDorDetailBindingList(Of Stock_Attribute, Stock_Attribute_Value)("STOCK_ATTRIBUTE_NO", Me, "orderer")
        ItemValues = New List(Of String)
    End Sub

    ''' <summary>
    ''' Joins each value's atr_value with '|', the separator ValuesCSL also uses, so the values Red
    ''' and Blue give 'Red|Blue'.
    ''' </summary>
    Function AllValuesCSL() As String
        Dim vals As New List(Of String)
        For Each t In Values
            vals.Add(t.atr_value)
        Next
        Return String.Join("|", vals.ToArray())
    End Function

    Public Property ValuesCSL As String
        Get
            Return String.Join("|", ItemValues.ToArray())
        End Get
        Set(value As String)
            ItemValues.Clear()
            For Each s As String In value.Split("|"c)
                ' Empty pieces are still added, so 'a||b' gives three entries and an empty string
                ' gives one empty entry; non-empty pieces are trimmed.
                If Not String.IsNullOrEmpty(s) Then s = s.Trim()
                ItemValues.Add(s)
            Next
        End Set
    End Property

    Public ReadOnly Property SelectedValues As List(Of Stock_Attribute_Value)
        Get
            Return GetSelectedValues()
        End Get
    End Property

    ''' <summary>
    ''' The result follows ItemValues order and matches atr_value exactly, including case. A
    ''' selection with no match is dropped, and duplicate atr_values give repeated entries.
    ''' </summary>
    Public Function GetSelectedValues() As List(Of Stock_Attribute_Value)
        Dim result As New List(Of Stock_Attribute_Value)
        For Each iv In ItemValues
            For Each v In Values
                If v.atr_value = iv Then
                    result.Add(v)
                End If
            Next
        Next
        Return result
    End Function

    Public Property SelectedValueNo As Integer?

    Public Function IsColour() As Boolean
        ' This is a substring match, so a name such as 'Colour Family' also counts.
        If name.ToLower().Trim().Contains("color") Or name.ToLower().Trim().Contains("colour") Then
            Return True
        End If
        Return False
    End Function

    Public Sub Init(ddx As MelreDorContext)
        _ddx = ddx
        Me.type = "list"
        Values.NewMaster()
    End Sub

    Public Shared Function forName(ddx As MelreDorContext, name As String) As Stock_Attribute
        ' The normalized name is used both for the case-insensitive lookup and as the name saved
        ' when nothing matches, so a repeat call finds the saved row.
        name = AppCore.Utils.Normalize(name)
        Dim q As New MelreDorQuery(Of Stock_Attribute)(ddx)
        q.addWhereStringInsensitive("name", name)
        q.Run()
        If q.List.Count = 0 Then
            Dim sa As New Stock_Attribute()
            sa.name = name
            ddx.Save(sa)
            Return sa
        End If
        ' When several rows match case-insensitively, the first row the query returns is used.
        Return q.List(0)
    End Function

    Public Function getValue(ddx As MelreDorContext, name As String) As Stock_Attribute_Value
        name = AppCore.Utils.Normalize(name)
        Values.Load(ddx, False)
        Dim found As Stock_Attribute_Value = Nothing
        For Each v In Values
            ' Both sides are normalized and lowercased, and with several matches the last one in
            ' the list is kept.
            If AppCore.Utils.Normalize(v.atr_value).ToLowerInvariant() = name.ToLowerInvariant() Then
                found = v
            End If
        Next
        ' A missing value is created under this attribute and saved at once, so callers get a
        ' stored row either way.
        If found Is Nothing Then
            found = New Stock_Attribute_Value()
            found.setStock_Attribute_(Me)
            found.atr_value = name
            Values.Add(found)
            Values.Save(ddx)
        End If
        Return found
    End Function

    ''' <summary>
    ''' On item edits, each value still at orderer 0 gets its one-based list position, so the third
    ''' item gets 3. Change events are suspended so the assignment does not raise this handler
    ''' again.
    ''' </summary>
    Private Sub Values_ListChanged(sender As Object, e As ListChangedEventArgs) Handles Values.ListChanged
        If e.ListChangedType = ListChangedType.ItemChanged Then
            For Each v In New List(Of Stock_Attribute_Value)(Values)
                If v.orderer = 0 Then
                    v.SuspendPropertyChangeEvent()
                    v.orderer = Values.IndexOf(v) + 1
                    v.ResumePropertyChangeEvent()
                End If
            Next
        End If
    End Sub

    Public Shared Sub RemovedUnused(ddx As MelreDorContext)
        ' Deletes each attribute that neither STOCK_ATTRIBUTE_LINK nor STOCK_COMBINATION_ATTRIBUTE
        ' references.
        ddx.runSQL("DELETE from STOCK_ATTRIBUTE where not exists (select stock_attribute_no from STOCK_ATTRIBUTE_LINK WHERE STOCK_ATTRIBUTE_LINK.STOCK_ATTRIBUTE_NO = STOCK_ATTRIBUTE.stock_attribute_no UNION select stock_attribute_no from STOCK_COMBINATION_ATTRIBUTE WHERE STOCK_COMBINATION_ATTRIBUTE.STOCK_ATTRIBUTE_NO = STOCK_ATTRIBUTE.stock_attribute_no)")
    End Sub
End Class
End Namespace
