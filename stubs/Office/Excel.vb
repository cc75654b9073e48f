' Stand-in for Microsoft Excel as driven through its interop assembly
' (Microsoft.Office.Interop.Excel): only the members that ExportManager calls. Cells keep the
' values put into them, a pivot table keeps its source columns and where its fields were placed,
' and SaveAs writes every sheet to a real file (see OfficeFile.vb). No Excel is started.
Imports System.Text

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlPivotTableSourceType
        xlDatabase
    End Enum

    Public Enum XlPivotFieldOrientation
        xlRowField
        xlPageField
    End Enum

    Public Enum XlSaveAsAccessMode
        xlNoChange
    End Enum

    Public Enum XlFileFormat
        xlWebArchive
    End Enum

    Public Class Application
        Public Property Visible As Boolean
        Public Property DisplayAlerts As Boolean = True
        Public ReadOnly Property Workbooks As New Workbooks

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.Active
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return ActiveWorkbook.ActiveSheet
            End Get
        End Property

        Public ReadOnly Property Cells(ByVal row As Object, ByVal column As Object) As Range
            Get
                Return ActiveWorkbook.ActiveSheet.Cells(row, column)
            End Get
        End Property

        Public Sub Quit()
            Workbooks.Active = Nothing
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Friend Active As Workbook

        Public Function Add(ByVal ParamArray template() As Object) As Workbook
            Active = New Workbook
            Return Active
        End Function
    End Class

    Public Class Workbook
        Friend ActiveSheet As Worksheet
        Public ReadOnly Property Worksheets As Sheets
        Public Property ShowPivotTableFieldList As Boolean

        Public Sub New()
            Worksheets = New Sheets(Me)
            CType(Worksheets.Add(), Worksheet).Name = "Sheet1"
        End Sub

        Public Function PivotCaches() As PivotCaches
            Return New PivotCaches(Me)
        End Function

        ''' <summary>Writes every sheet; the second argument may ask for a web archive.</summary>
        Public Sub SaveAs(ByVal Filename As Object, ByVal ParamArray options() As Object)
            Dim html As New StringBuilder
            For Each sheet As Worksheet In Worksheets.Items
                sheet.AppendTo(html)
            Next
            OfficeFile.Save(Filename, options.Length > 0 AndAlso TypeOf options(0) Is XlFileFormat, html)
        End Sub

        ''' <summary>
        ''' Nothing happens on Close in this stub: the workbook stays active and any SaveChanges
        ''' argument is ignored, whereas Excel removes the workbook from its Workbooks collection.
        ''' </summary>
        Public Sub Close(ByVal ParamArray options() As Object)
        End Sub
    End Class

    Public Class Sheets
        Private _workbook As Workbook
        Friend ReadOnly Items As New List(Of Worksheet)

        Friend Sub New(ByVal workbook As Workbook)
            _workbook = workbook
        End Sub

        ''' <summary>The new sheet goes before the active sheet and becomes active.</summary>
        Public Function Add(ByVal ParamArray options() As Object) As Object
            ' The new sheet is left without a name here, unlike Excel, which gives each added
            ' sheet a default name such as Sheet2.
            Dim sheet As New Worksheet
            Items.Insert(Math.Max(0, Items.IndexOf(_workbook.ActiveSheet)), sheet)
            _workbook.ActiveSheet = sheet
            Return sheet
        End Function

        Friend Function Item(ByVal name As String) As Worksheet
            Return Items.Find(Function(sheet) sheet.Name = name)
        End Function
    End Class

    Public Class Worksheet
        Public Property Name As String
        Friend ReadOnly Values As New Dictionary(Of Tuple(Of Integer, Integer), Object)
        Friend ReadOnly Pivots As New List(Of PivotTable)

        Public ReadOnly Property Cells(ByVal row As Object, ByVal column As Object) As Range
            Get
                Return New Range(Me, CInt(row), CInt(column))
            End Get
        End Property

        Public Function Range(ByVal Cell1 As Object, ByVal Cell2 As Object) As Range
            ' Cell2 is ignored and the result is just Cell1, unlike Excel, where Range(Cell1,
            ' Cell2) is the whole rectangle between the two cells.
            Return CType(Cell1, Range)
        End Function

        ''' <summary>Places the sheet's last pivot table at the given cell.</summary>
        Public Sub PivotTableWizard(Optional ByVal TableDestination As Object = Nothing)
            Pivots(Pivots.Count - 1).Destination = CType(TableDestination, Range)
        End Sub

        Public Function PivotTables(ByVal Index As Object) As PivotTable
            ' Only a name is matched, and an unknown one gives Nothing in this stub, whereas Excel
            ' also takes a 1-based number and raises an error when no pivot table matches.
            Return Pivots.Find(Function(pivot) pivot.Name = CStr(Index))
        End Function

        Friend Sub AppendTo(ByVal html As StringBuilder)
            Dim rows, columns As Integer
            For Each key As Tuple(Of Integer, Integer) In Values.Keys
                rows = Math.Max(rows, key.Item1)
                columns = Math.Max(columns, key.Item2)
            Next
            Dim cells(rows - 1, columns - 1) As Object
            For Each pair As KeyValuePair(Of Tuple(Of Integer, Integer), Object) In Values
                cells(pair.Key.Item1 - 1, pair.Key.Item2 - 1) = pair.Value
            Next
            OfficeFile.AppendTable(html, Name, cells)
            For Each pivot As PivotTable In Pivots
                pivot.AppendTo(html)
            Next
        End Sub
    End Class

    Public Class Range
        Private _sheet As Worksheet
        Private _key As Tuple(Of Integer, Integer)

        Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal column As Integer)
            _sheet = sheet
            _key = Tuple.Create(row, column)
        End Sub

        Public Property Value As Object
            Get
                Dim result As Object = Nothing
                _sheet.Values.TryGetValue(_key, result)
                Return result
            End Get
            Set(ByVal value As Object)
                _sheet.Values(_key) = value
            End Set
        End Property

        ''' <summary>The selection is not kept: nothing reads it.</summary>
        Public Sub [Select]()
        End Sub
    End Class

    Public Class PivotCaches
        Private _workbook As Workbook

        Friend Sub New(ByVal workbook As Workbook)
            _workbook = workbook
        End Sub

        Public Function Add(ByVal SourceType As XlPivotTableSourceType, ByVal SourceData As Object) As PivotCache
            Return New PivotCache(_workbook, CStr(SourceData))
        End Function
    End Class

    Public Class PivotCache
        Private _workbook As Workbook
        Private _source As String

        Friend Sub New(ByVal workbook As Workbook, ByVal source As String)
            _workbook = workbook
            _source = source
        End Sub

        ''' <summary>
        ''' Puts the table on a new active sheet. Its fields are the header cells of the source,
        ''' given as "Sheet!R1C1:RnCm".
        ''' </summary>
        Public Function CreatePivotTable(ByVal TableDestination As Object, ByVal TableName As Object) As PivotTable
            Dim sourceSheet As Worksheet = _workbook.Worksheets.Item(_source.Substring(0, _source.LastIndexOf("!"c)))
            Dim pivot As New PivotTable With {.Name = CStr(TableName)}
            For column As Integer = 1 To CInt(_source.Substring(_source.LastIndexOf("C"c) + 1))
                pivot.Fields.Add(New PivotField With {.Name = CStr(sourceSheet.Cells(1, column).Value)})
            Next
            ' TableDestination is ignored and the table always goes on a newly added sheet, while
            ' Excel places it at TableDestination; here only a later PivotTableWizard call records
            ' a destination.
            CType(_workbook.Worksheets.Add(), Worksheet).Pivots.Add(pivot)
            Return pivot
        End Function
    End Class

    Public Class PivotTable
        Public Property Name As String
        Public Property RowGrand As Boolean = True
        Public Property SubtotalHiddenPageItems As Boolean
        Friend Destination As Range
        Friend ReadOnly Fields As New List(Of PivotField)

        Public Function PivotFields(ByVal Index As Object) As PivotField
            Dim field As PivotField = Fields.Find(Function(f) f.Name = CStr(Index))
            If field Is Nothing Then Throw New ArgumentException("No pivot field " & CStr(Index))
            Return field
        End Function

        Friend Sub AppendTo(ByVal html As StringBuilder)
            Dim placed As List(Of PivotField) = Fields.FindAll(Function(f) f.Orientation IsNot Nothing)
            Dim cells(placed.Count, 2) As Object
            cells(0, 0) = "Field" : cells(0, 1) = "Orientation" : cells(0, 2) = "Position"
            For i As Integer = 0 To placed.Count - 1
                cells(i + 1, 0) = placed(i).Name
                cells(i + 1, 1) = placed(i).Orientation.ToString
                cells(i + 1, 2) = placed(i).Position
            Next
            OfficeFile.AppendTable(html, Name, cells)
        End Sub
    End Class

    Public Class PivotField
        Public Property Name As String
        Public Property Orientation As Object
        Public Property Position As Object
        Private _subtotals(12) As Object

        Public Property Subtotals(ByVal Index As Object) As Object
            Get
                Return _subtotals(CInt(Index))
            End Get
            Set(ByVal value As Object)
                _subtotals(CInt(Index)) = value
            End Set
        End Property
    End Class

End Namespace
