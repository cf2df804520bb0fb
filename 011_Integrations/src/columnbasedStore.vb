' Holds the column mappings that link a stable key to a file column, plus the shared lookups that
' subclasses use to read cells by key. A file provider raises rows as index-to-text dictionaries.
' setMap records which index feeds a key, and getValue, getValueDecimal, getValueOrDefault and
' getValues read a row through those indexes. Property changes are announced through
' INotifyPropertyChanged.
Imports melredor



Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Public Class ColumnImportMapping

    Property Description As String
    Property Key As String


    ''' <summary>
    ''' Nothing means the mapping is not linked to any file column.
    ''' </summary>
    Property ColumnIndex As Integer?
    Property Update As Boolean 'If are updating or inserting
    Property Required As Boolean

End Class


''' <summary>
''' This mechanism will allow you to import a 
''' generic set of data. It will split the row
''' into coloumns. 
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ColumnBasedImportStore
    Inherits DataTaskBase
    Implements ComponentModel.INotifyPropertyChanged


    Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' The name is lower-cased before raising, so listeners receive "filename" for "FileName"; the
    ''' default name is "[notset]".
    ''' </summary>
    Protected Friend Sub PropertyHasChanged(Optional propName As String = "[notset]")
        propName = propName.ToLowerInvariant

        Dim e As New PropertyChangedEventArgs(propName)

        RaiseEvent PropertyChanged(Me, e)
    End Sub

    Property ColumnMapping As BindingList(Of ColumnImportMapping)

    Property FileColumns As New BindingList(Of ColumnImportMapping)


    Protected WithEvents provider As TableFileImport_FileProvider


    ''' <summary>
    ''' No setup work is done here.
    ''' </summary>
    Public Overrides Sub Setup(dtc As DataTaskController)
    End Sub

    ''' <summary>
    ''' Keys are compared case-sensitively, and every mapping with the key is updated. An unknown
    ''' code changes nothing.
    ''' </summary>
    Public Sub setMap(code As String, colno As Integer, update As Boolean)

        For Each cmap As ColumnImportMapping In ColumnMapping
            If cmap.Key = code Then
                cmap.ColumnIndex = colno
                cmap.Update = update
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the first mapping with the key, or Nothing if there is none.
    ''' </summary>
    Public Function getMap(code As String) As ColumnImportMapping
        For Each m As ColumnImportMapping In ColumnMapping
            If m.Key = code Then
                Return m
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' An unknown key throws and an unmapped key returns Nothing. If the row has no entry for a
    ''' mapped index, the dictionary lookup throws KeyNotFoundException.
    ''' </summary>
    Public Function getValue(code As String, row As Dictionary(Of Integer, String)) As String
        Dim m As ColumnImportMapping = getMap(code)
        If m Is Nothing Then Throw New InvalidBizException("Mapping Code Not Found")

        If m.ColumnIndex Is Nothing Then Return Nothing

        Dim val As String
        val = row.Item(m.ColumnIndex)

        Return val
    End Function

    Public Function getValueOrDefault(Of T)(code As String, row As Dictionary(Of Integer, String), defval As T) As T
        Dim m As ColumnImportMapping = getMap(code)
        If m Is Nothing Then Throw New InvalidBizException("Mapping Code Not Found")

        ' An unmapped key returns Nothing, which is the default of T rather than defval; defval is
        ' used only when the cell itself is Nothing.
        If m.ColumnIndex Is Nothing Then Return Nothing

        Dim val As String
        val = row.Item(m.ColumnIndex)
        If val Is Nothing Then Return defval


        'Also try to convert it to the value. Dates, Times, Numbers.

        Dim nv As T
        ' Convert.ChangeType uses the current culture and throws when the text cannot convert to
        ' T.
        nv = Convert.ChangeType(val, GetType(T))

        Return nv
    End Function


    ''' <summary>
    ''' Returns zero when the key is unmapped, the cell is Nothing, or the text does not parse;
    ''' TryParse leaves ret at zero on failure. For example, "12.5" gives 12.5 and "abc" gives 0.
    ''' </summary>
    Public Function getValueDecimal(code As String, row As Dictionary(Of Integer, String)) As Decimal
        Dim m As ColumnImportMapping = getMap(code)
        If m Is Nothing Then Throw New InvalidBizException("Mapping Code Not Found")

        If m.ColumnIndex Is Nothing Then Return Nothing

        Dim val As String
        val = row.Item(m.ColumnIndex)
        Dim ret As Decimal = Nothing
        If val Is Nothing Then Return ret ' will return zero

        If Decimal.TryParse(val, ret) Then

            Return ret
        Else

            Return ret

        End If
    End Function

    ''' <summary>
    ''' Every mapping key appears in the result, with Nothing for unmapped keys. When keys are
    ''' duplicated, the last mapping's value is kept.
    ''' </summary>
    Public Function getValues(row As Dictionary(Of Integer, String)) As Dictionary(Of String, Object)
        Dim vls As New Dictionary(Of String, Object)
        For Each cmap As ColumnImportMapping In ColumnMapping
            If cmap.ColumnIndex IsNot Nothing Then
                vls(cmap.Key) = row.Item(cmap.ColumnIndex)
            Else
                vls(cmap.Key) = Nothing
            End If
        Next

        Return vls
    End Function


End Class
