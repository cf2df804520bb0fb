' Imports rows from a CSV or Excel file into business records by matching the file's header names
' to a list of known column mappings and then streaming each data row to subclass handlers.
' InspectFileHeader picks a file provider from the file extension, turns the headers into
' FileColumns and fuzzy-matches them onto ColumnMapping. Run relies on the provider that
' InspectFileHeader creates, so FileName (and StartRow for Excel) must be set and
' InspectFileHeader called before Run. Run checks the required mappings, raises Pre, saves each
' parsed row through OnRow in its own save, and then raises After. Subclasses register their
' mappings with addMap in their constructors and handle the three events.
Imports melredor
Imports System.IO
Imports System.Xml.Serialization
Imports FuzzyStrings

Imports System.ComponentModel

Public MustInherit Class FileImportBase : Inherits ColumnBasedImportStore

    Public Sub New()
        MyBase.New()

        ' The list starts empty so that subclass constructors can call addMap right after
        ' MyBase.New().
        ColumnMapping = New BindingList(Of ColumnImportMapping)

    End Sub
    Private _filename As String
    ''' <summary>
    ''' Only the Excel provider receives this value; the CSV path ignores it.
    ''' </summary>
    Private _startrow As Integer = 1
    Public Property FileName As String
        Get
            Return (_filename)
        End Get
        Set(value As String)
            If _filename <> value Then
                _filename = value
            End If
            ' A change notification is raised on every set, even when the value is the same.
            MyBase.PropertyHasChanged("FileName")
        End Set
    End Property

    Public Property StartRow As Integer
        Get
            Return (_startrow)
        End Get
        Set(value As Integer)
            _startrow = value
            MyBase.PropertyHasChanged("StartRow")
        End Set
    End Property

    Public Sub InspectFileHeader()
        Dim fi As FileInfo = New FileInfo(FileName)

        ' Only the .csv and .xlsx extensions are handled, and anything else throws, so the
        ' provider is replaced on each call.
        If fi.Extension = ".csv" Then
            Me.provider = New TableFileImport_CSVProvider()

        ElseIf fi.Extension = ".xlsx" Then
            Me.provider = New TableFileImport_ExcelProvider
            Dim xls As TableFileImport_ExcelProvider = Me.provider
            xls.RowStart = StartRow
        Else
            Throw New InvalidBizException("File Extension Not Supported")
        End If

        ' Pre runs on the file before Headers is read below, so the header list reflects this
        ' file.
        Me.provider.Pre(FileName, True)

        Dim cols As New BindingList(Of ColumnImportMapping)

        For Each h As TableFileImport_FileProvider.HeaderEntry In Me.provider.Headers

            ' Each file column becomes a mapping with no Key: its Description is the header text
            ' and its ColumnIndex is the header position.
            Dim col As New ColumnImportMapping

            col.Description = h.Name
            col.ColumnIndex = h.Position
            cols.Add(col)

        Next


        FileColumns = cols
        PropertyHasChanged("FileColumns")


        '***
        '*** Do the match up
        '***

        Dim bestPercentage As Double
        Dim bestCmap As ColumnImportMapping = Nothing
        ' For each header, the mapping whose Description or Key scores highest is kept. Because
        ' the test is strict, a tie keeps the earlier mapping. For example, header "Order Qty"
        ' against the mapping "Order Qty"/"qty" scores above 90 and maps "qty" to that header's
        ' position. Mappings that no header matches keep whatever ColumnIndex they already had. If
        ' two headers both match one mapping, the later header wins.
        For Each fcol As ColumnImportMapping In FileColumns

            bestCmap = Nothing
            bestPercentage = 0

            For Each cmap As ColumnImportMapping In ColumnMapping
                If fcol.Description.MatchPercentage(cmap.Description, False, 0, Nothing) > bestPercentage Or fcol.Description.MatchPercentage(cmap.Key, False, 0, Nothing) > bestPercentage Then
                    bestCmap = cmap
                    bestPercentage = Math.Max(fcol.Description.MatchPercentage(cmap.Description, False, 0, Nothing), fcol.Description.MatchPercentage(cmap.Key, False, 0, Nothing))
                End If
            Next

            ' A match is only applied when it scores above 90; weaker matches are left for the
            ' user to map by hand.
            If bestCmap IsNot Nothing AndAlso bestPercentage > 90 Then
                Me.setMap(bestCmap.Key, fcol.ColumnIndex, False)
            End If

        Next


    End Sub

    Public Delegate Sub PreEventHandler(ddx As MelreDorContext)
    Public Delegate Sub OnRowEventHandler(ddx As MelreDorContext, row As Dictionary(Of Integer, String))
    Public Delegate Sub AfterEventHandler(ddx As MelreDorContext)

    ''' <summary>
    ''' Subclasses hook these with Handles MyBase; OnRow receives the row as column index to cell
    ''' text.
    ''' </summary>
    Public Event OnRow As OnRowEventHandler
    Public Event Pre As PreEventHandler
    Public Event After As AfterEventHandler


    Public Overrides Sub Run(ddx As MelreDorContext)

        ' Both lists are per-run results, so earlier runs are cleared first.
        Notices.Clear()
        Exceptions.Clear()

        Dim rcnt As Integer = 0
        Dim requiredColumns As New List(Of ColumnImportMapping)

        For Each m As ColumnImportMapping In Me.ColumnMapping
            ' The run fails before any row is read if a required mapping has not been given a
            ' column.
            If m.Required = True And Not m.ColumnIndex.HasValue Then
                Throw New InvalidBizException(String.Format("{0} Required", m.Description))
            End If

            If m.Required = True Then
                requiredColumns.Add(m)
            End If
        Next

        ' A Pre handler that throws stops the run before the file is parsed.
        RaiseEvent Pre(ddx)

        Dim rowHandler As Action(Of Dictionary(Of Integer, String)) = Sub(row As Dictionary(Of Integer, String))

                                     ' rcnt counts every row seen, including rows skipped below,
                                     ' so notice numbers follow file order. For example, a third
                                     ' row with a blank qty gives "Row #3 missing required value
                                     ' for Order Qty".
                                     rcnt += 1
                                     ReportTaskProgressNonPerc(provider.RowCount, rcnt, "")

                                     Try
                                         'CHECK if required coloumns missing
                                         'if missing DONT save the row
                                         For Each m As ColumnImportMapping In requiredColumns
                                             Dim pass As String = getValue(m.Key, row)
                                             If String.IsNullOrWhiteSpace(pass) Then
                                                 Notices.Add(String.Format("Row #{1} missing required value for {0}", m.Description, rcnt))
                                                 ' Exit Sub leaves only this lambda, so the row is
                                                 ' skipped without opening a save and the next row
                                                 ' still runs.
                                                 Exit Sub

                                             End If
                                         Next

                                         ' Each row is wrapped in its own save. A failure rolls
                                         ' back only that row and is recorded, and parsing
                                         ' continues with the next row.
                                         ddx.BeginSave(False, False, Nothing, Nothing)
                                         RaiseEvent OnRow(ddx, row)
                                         ddx.EndSave(False)
                                     Catch ex As Exception
                                         ddx.RollbackTransaction()
                                         Notices.Add(ex.Message)
                                         Exceptions.Add(ex)
                                     End Try
                                 End Sub

        ' The same delegate instance is used for AddHandler and RemoveHandler, so the Finally
        ' block detaches it and repeated runs do not stack handlers.
        AddHandler provider.Row, AddressOf rowHandler.Invoke

        Try
            provider.Parse(FileName, True)
        Finally
            RemoveHandler provider.Row, AddressOf rowHandler.Invoke
        End Try

        ' After is raised only when parsing returns normally; an exception from Parse propagates
        ' past it.
        RaiseEvent After(ddx)

    End Sub


    ''' <summary>
    ''' Duplicate keys are not checked. getMap returns the first mapping with a key, while setMap
    ''' updates every mapping with that key.
    ''' </summary>
    Public Function addMap(descr As String, code As String) As ColumnImportMapping

        Dim m As New ColumnImportMapping
        m.Key = code
        m.Description = descr
        ColumnMapping.Add(m)

        Return m
    End Function

End Class
