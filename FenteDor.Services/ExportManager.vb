' Exports a DataSet as Excel worksheets, Excel pivot tables, Word tables, delimited text, XML or
' HTML, either as a file on disk or as a string returned to the caller. Most paths first pass the
' data through CreateFlatDataSet, which uses CreateFlatDatatable to turn each parent-child
' relation into one denormalized table, or copies the tables as they are when there are no
' relations. The Excel paths drive a new Excel instance through COM, switch the thread culture to
' en-US while cells are filled, restore it in Finally, and quit Excel on failure before
' rethrowing. The Download variants save to a web archive under a temporary name, read it back as
' text and delete the files. XML and printable HTML work on the DataSet as given, and the Word
' exports put only the first flat table into the document.
Imports System
Imports System.Collections.Specialized
Imports System.Data
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Windows.Forms
Imports System.Text
Imports System.Web

Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' Every public member is Shared, so callers use the class without an instance. No member writes
''' state that outlives a call, apart from the thread culture that the Excel exports switch and then
''' restore.
''' </summary>
Public Class ExportManager
    Private response As HttpResponse
    Private appType As String
    ''' <summary>
    ''' The shared constructor runs once, before the class is first used. When both UtilityManager
    ''' flags are true it shows a dialog, and execution continues after the dialog closes. Nothing
    ''' here stops an export from running.
    ''' </summary>
    Shared Sub New()
        If UtilityManager.IsEvaluation Then
            If UtilityManager.HasExpired Then
                MessageBox.Show( _
                "The evaluation copy of FenteDor has expired. Please contact the vendor.", _
                    "FenteDor")
            Else

            End If
        End If

    End Sub

    'main routine that generates a flat dataset
    Private Shared Function CreateFlatDataSet(ByVal DataSource As DataSet) As DataSet
        ' Every table in the result is a copy owned by this DataSet. The export methods iterate
        ' over it and write one sheet, section or block per table.
        Dim flatDataSet As DataSet = New DataSet

        'the data source cannot be null
        If ((DataSource Is Nothing) OrElse (DataSource.Tables.Count = 0)) Then
            Throw New ApplicationException("Data source cannot be empty or null")
        End If

        ' Once any relation exists, tables reach the output only through their child relations.
        ' For example, a set with Orders→Lines and an unrelated Customers table gives one flat
        ' table for Orders→Lines and no Customers table. Child tables appear only merged into
        ' their parents.
        If DataSource.Relations.Count > 0 Then
            'iterate through each table and relation
            For Each sourceTable As DataTable In DataSource.Tables
                If sourceTable.ChildRelations.Count > 0 Then
                    ' A parent with two child relations gives two flat tables, one per relation,
                    ' each named after its relation. Relation names are unique within a DataSet,
                    ' so the flat table names do not collide. Copy is needed because the returned
                    ' table still belongs to the DataSet that CreateFlatDatatable built, and a
                    ' DataTable can belong to only one DataSet.
                    For Each sourceRelation As DataRelation In sourceTable.ChildRelations
                        'generate the flat table
                        'add the newly generated data table to the dataset
                        flatDataSet.Tables.Add(CreateFlatDatatable(sourceTable, sourceRelation).Copy)
                    Next sourceRelation
                End If
            Next sourceTable
        Else

            For Each Table As DataTable In DataSource.Tables
                ' Copy is needed because the source table already belongs to DataSource. The copy
                ' carries the same name, schema and rows.
                flatDataSet.Tables.Add(Table.Copy)
            Next Table

        End If
        Return flatDataSet

    End Function

    ''' <summary>
    ''' Builds a data sheet and a pivot table for one flat table in the workbook that is already
    ''' active. Every column in PageFields becomes a page field, and every other column becomes a
    ''' row field. PageFields must not be Nothing, and each of its names must be a column of
    ''' TableSource.
    ''' </summary>
    Private Shared Sub CreateXLPivotTableInternal(ByVal TableSource As DataTable, ByVal ExcelApp As Excel.Application, ByVal PivotTableName As String, ByVal PageFields As StringCollection)

        Dim row, column As Integer
        Dim pageFieldPosition, rowFieldPosition As Integer
        Dim First, Last As Object
        Dim dataSheet As Excel.Worksheet
        'Build the data range that will be the source for the Pivot Table
        'Add new worksheet to hold Pivot Table
        dataSheet = CType(ExcelApp.ActiveWorkbook.Worksheets.Add( _
        Reflection.Missing.Value, Reflection.Missing.Value, _
        Reflection.Missing.Value, Reflection.Missing.Value), Excel.Worksheet)

        ' For a table named OrdersLines the sheets become OrdersLinesData and
        ' OrdersLinesPivotTable. Excel rejects sheet names longer than 31 characters, so long
        ' table names make this assignment fail.
        dataSheet.Name = PivotTableName & "Data"
        For column = 0 To TableSource.Columns.Count - 1
            ' ExcelApp.Cells refers to the active sheet. Worksheets.Add has just activated the new
            ' data sheet, so the writes land there.
            ExcelApp.Cells(1, column + 1).Value = _
            TableSource.Columns(column).ColumnName.ToString()
        Next

        For row = 0 To TableSource.Rows.Count - 1
            For column = 0 To TableSource.Columns.Count - 1
                ExcelApp.Cells(row + 2, column + 1).Value = _
                TableSource.Rows(row).ItemArray(column).ToString()
            Next
        Next

        ' First and Last are cell objects taken from the active data sheet. They mark the corners
        ' of the header-plus-data block that is selected below.
        First = ExcelApp.Cells(1, 1)
        ' A VB For loop leaves its counter one past the upper bound, so here row equals Rows.Count
        ' and column equals Columns.Count. With 5 rows and 3 columns, Last is Cells(6,3). With no
        ' rows, row is 0 and column keeps its value from the header loop.
        Last = ExcelApp.Cells(row + 1, column)

        ' The same block as an R1C1 reference, for example "OrdersLinesData!R1C1:R6C3" for 5 rows
        ' and 3 columns. The pivot cache is built from this text reference, not from the
        ' selection.
        Dim PivotSource As String = dataSheet.Name + "!R1C1:R" + _
        CStr(row + 1) + "C" + CStr(column)

        'Select the range that makes up the source data
        dataSheet.Range(First, Last).Select()

        'Create the cache that holds the data for the pivot table
        ExcelApp.ActiveWorkbook.PivotCaches.Add(Excel.XlPivotTableSourceType.xlDatabase, _
        PivotSource).CreatePivotTable("", PivotTableName)

        'Name the pivot table sheet
        ExcelApp.ActiveSheet.Name = PivotTableName & "PivotTable"

        ExcelApp.ActiveSheet.PivotTableWizard(TableDestination:=ExcelApp.ActiveSheet.Cells(3, 1))

        ' Select the first cell in the pivot table
        ExcelApp.ActiveSheet.Cells(3, 1).Select()
        'Show icon to display Pivot Table Field List
        ExcelApp.ActiveWorkbook.ShowPivotTableFieldList = True

        'Turn off grand total rows
        ExcelApp.ActiveSheet.PivotTables(PivotTableName).RowGrand = False

        'Some details on the page field please
        ' Eliminate extraneous + signs that aren’t required
        ExcelApp.ActiveSheet.PivotTables(PivotTableName).SubtotalHiddenPageItems = False
        'Eliminate (all) from the pagefield
        Dim page As String
        ' Page fields get positions 1, 2, 3 in the order of the collection. The counter is local,
        ' so it starts at 0 for every table.
        For Each page In PageFields
            With ExcelApp.ActiveSheet.PivotTables(PivotTableName).PivotFields(page)
                .Orientation = Excel.XlPivotFieldOrientation.xlPageField
                pageFieldPosition = pageFieldPosition + 1
                .Position = pageFieldPosition
            End With
        Next

        'Show row and column fields
        For Each cell As DataColumn In TableSource.Columns
            ' Columns are visited in table order, so row-field positions follow column order.
            ' Contains compares with exact case, so a column counts as a page field only when its
            ' name is spelled identically in PageFields.
            With ExcelApp.ActiveSheet.PivotTables(PivotTableName).PivotFields(cell.ColumnName)
                If Not PageFields.Contains(cell.ColumnName) Then
                    ' Subtotals(1) is Excel's automatic subtotal. Switching it off leaves one line
                    ' per item with no subtotal rows.
                    .Subtotals(1) = False
                    .Orientation = Excel.XlPivotFieldOrientation.xlRowField
                    rowFieldPosition = rowFieldPosition + 1
                    .Position = rowFieldPosition
                End If
            End With
        Next

    End Sub


    'generates flat DT based on relation passed
    Private Shared Function CreateFlatDatatable(ByVal ParentTable As DataTable, ByVal Relation As DataRelation) As DataTable
        ' Denormalizes one relation into a single table named after the relation. Each child row
        ' gives one output row: the parent's values come first, then the child's values. Parent
        ' rows without children give no output row.
        Dim sourceTable As DataTable
        Dim flatDataSet As DataSet
        Dim childRows As DataRow()
        Dim sourceColumn As DataColumn
        Dim destinationColumn As DataColumn
        Dim parentRowIndex As Integer
        Dim sourceRowIndex As Integer
        Dim destinationRow As DataRow

        flatDataSet = Nothing
        sourceTable = Nothing
        flatDataSet = New DataSet
        'First clone the structure from the parent table and add it to the dataset
        flatDataSet.Tables.Add(Relation.RelationName)

        'generate parent columns
        For Each sourceColumn In ParentTable.Columns
            ' Only the name and data type are carried over. Keys, defaults, expressions and
            ' constraints of the source columns are not.
            destinationColumn = New DataColumn
            destinationColumn.ColumnName = sourceColumn.ColumnName
            destinationColumn.DataType = sourceColumn.DataType
            flatDataSet.Tables(Relation.RelationName).Columns.Add(destinationColumn)
        Next sourceColumn

        'get sample child table
        For Each sourceRow As DataRow In ParentTable.Rows
            childRows = sourceRow.GetChildRows(Relation)
            If ((Not (childRows) Is Nothing) AndAlso (childRows.Length > 0)) Then
                ' The child schema is taken from the first parent row that has children. If no
                ' parent row has any, the flat table has only parent columns and no rows.
                sourceTable = childRows(0).Table
                'generate the child columsn
                For Each sourceColumn In sourceTable.Columns
                    ' A child column whose name is already present gets the child table name
                    ' appended. For example, ID in table Lines becomes IDLines. If that combined
                    ' name also exists, Columns.Add throws DuplicateNameException.
                    destinationColumn = New DataColumn
                    'added to handle duplicate column names
                    If Not flatDataSet.Tables(Relation.RelationName).Columns.Contains(sourceColumn.ColumnName) Then
                        destinationColumn.ColumnName = sourceColumn.ColumnName
                    Else
                        destinationColumn.ColumnName = sourceColumn.ColumnName & sourceTable.TableName
                    End If
                    destinationColumn.DataType = sourceColumn.DataType
                    flatDataSet.Tables(Relation.RelationName).Columns.Add(destinationColumn)
                Next sourceColumn
                ' The child columns are added only once, from the first matching parent row.
                Exit For
            End If
        Next sourceRow

        'Implement the Flattening Strategy
        'now that the schema is complete, denormalize
        For Each sourceRow As DataRow In ParentTable.Rows
            ' The array is sized to the full flat schema, parent columns plus child columns. For
            ' example, 3 + 4 gives indexes 0 to 6.
            Dim parentRecord(flatDataSet.Tables(Relation.RelationName).Columns.Count - 1) As Object
            childRows = sourceRow.GetChildRows(Relation)

            'for each child row, denormalize
            For Each sourceChildRow As DataRow In childRows
                destinationRow = flatDataSet.Tables(Relation.RelationName).NewRow

                'Bring in the parent row values
                For parentRowIndex = 0 To ParentTable.Columns.Count - 1
                    ' Values are copied by position, so parent column i goes to flat column i.
                    ' After this loop parentRowIndex equals ParentTable.Columns.Count, which the
                    ' child loop uses as its offset.
                    parentRecord(parentRowIndex) = sourceRow(parentRowIndex)
                Next parentRowIndex

                Dim childRow As Object()

                childRow = sourceChildRow.ItemArray

                ' With 3 parent columns, child column 0 lands at index 3 and child column 3 at
                ' index 6. The offset relies on parentRowIndex keeping its value after the loop
                ' above.
                For sourceRowIndex = 0 To childRow.Length - 1
                    'this is denormalization code
                    parentRecord(sourceRowIndex + parentRowIndex) = childRow(sourceRowIndex)
                Next sourceRowIndex
                ' Setting ItemArray stores the values in the row. The same array is refilled for
                ' the next child row of this parent, and every slot is overwritten each time.
                destinationRow.ItemArray = parentRecord

                flatDataSet.Tables(Relation.RelationName).Rows.Add(destinationRow)
            Next sourceChildRow
        Next sourceRow
        ' Tables(0) is the single table added above. CreateFlatDataSet copies it because it still
        ' belongs to this local DataSet.
        Return flatDataSet.Tables(0)
    End Function

    ''' <summary>
    ''' Writes every flat table to its own worksheet, saves the workbook to FileName, and either
    ''' leaves Excel open and visible or quits it. Row 1 holds the column names, and the data starts
    ''' at row 2.
    ''' </summary>
    Public Shared Sub CreateXLTable(ByVal DataSource As DataSet, ByVal FileName As String, ByVal visible As Boolean)
        Dim sourceTable As DataTable
        Dim flatDataSet As DataSet
        Dim excelApplication As Excel.Application
        flatDataSet = Nothing
        sourceTable = Nothing
        Dim workSheet As Excel.Worksheet
        Dim row As Integer
        Dim column As Integer

        'the data source cannot be null
        If ((DataSource Is Nothing) OrElse (DataSource.Tables.Count = 0)) Then
            Throw New ApplicationException("Data source cannot be empty or null")
        End If
        ' Flattening happens before Excel starts. A schema error, such as a duplicate column name,
        ' therefore fails before any Excel process exists.
        flatDataSet = CreateFlatDataSet(DataSource)
        ' Every call starts its own Excel instance. The Catch and the Quit calls below end that
        ' instance.
        excelApplication = New Excel.ApplicationClass
        ' The culture change is made on the calling thread and is restored when the export ends.
        ' Until then, every ToString and CStr on this thread formats as en-US.
        Dim previousCulture As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Try
            excelApplication.Workbooks.Add(System.Reflection.Missing.Value)

            For Each sourceTable In flatDataSet.Tables
                'add a worksheet and set the name
                With excelApplication
                    ' With no Before or After argument, Excel inserts the sheet before the active
                    ' sheet and activates it. The flat tables therefore appear in reverse order,
                    ' ahead of the workbook's default sheets.
                    workSheet = CType(.ActiveWorkbook.Worksheets.Add( _
                    System.Reflection.Missing.Value, _
                    System.Reflection.Missing.Value, _
                    System.Reflection.Missing.Value, _
                    System.Reflection.Missing.Value), Excel.Worksheet)
                    workSheet.Name = sourceTable.TableName

                    'generate the column headers
                    For column = 0 To sourceTable.Columns.Count - 1
                        ' .Cells is the application's active sheet, which is the sheet just added.
                        ' The header and data writes rely on that.
                        .Cells(1, column + 1).Value = _
                        sourceTable.Columns(column).ColumnName.ToString()
                    Next column

                    For row = 0 To sourceTable.Rows.Count - 1
                        For column = 0 To sourceTable.Columns.Count - 1
                            ' Every value is sent as text produced by ToString under the en-US
                            ' culture set above. DBNull becomes an empty string.
                            .Cells(row + 2, column + 1).Value = _
                            sourceTable.Rows(row).ItemArray(column).ToString()
                        Next column
                    Next row
                End With
            Next sourceTable

            'save the excel workbook
            excelApplication.ActiveWorkbook.SaveAs(FileName, _
            System.Reflection.Missing.Value, System.Reflection.Missing.Value, _
            System.Reflection.Missing.Value, System.Reflection.Missing.Value, _
            System.Reflection.Missing.Value, Excel.XlSaveAsAccessMode.xlNoChange, _
            System.Reflection.Missing.Value, System.Reflection.Missing.Value, _
            System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            ' Visibility is set after SaveAs, so a shown instance displays the finished, saved
            ' workbook.
            excelApplication.Visible = visible
            ' This releases only the local reference. A shown Excel instance is not quit and keeps the
            ' saved workbook open.
            If Not visible Then excelApplication.Quit()
            excelApplication = Nothing
        Catch
            ' Turning alerts off lets Quit discard the unsaved workbook without a prompt. The
            ' Finally restores the culture before the exception reaches the caller.
            excelApplication.DisplayAlerts = False
            excelApplication.Quit()
            Throw
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = previousCulture
        End Try

    End Sub
    'to create a flat file
    Public Shared Sub CreateTextFile(ByVal DataSource As DataSet, _
    ByVal Format As TextExportFormat, ByVal FileName As String, _
    ByVal Visible As Boolean)
        ' Writes every flat table to FileName, replacing any existing file. Each table gives a
        ' header line followed by one line per row. Tables follow one another with no blank line
        ' between them.
        Dim flatDataSet As DataSet = New DataSet
        Dim streamWriter As StreamWriter
        Dim sourceTable As DataTable
        Dim column As Integer
        Dim row As Integer
        Dim columnCount As Integer

        'generate the flat dataset
        If DataSource.Tables.Count = 0 Then
            Throw New Exception("Data source is empty")
        End If
        flatDataSet = CreateFlatDataSet(DataSource)
        'create the stream writer
        streamWriter = New StreamWriter(FileName, False)

        'Iterate through the table and create the text file as a collection of rows
        For Each sourceTable In flatDataSet.Tables
            'create header columns
            columnCount = sourceTable.Columns.Count
            For column = 0 To columnCount - 1
                ' The header text is the DataColumn's ToString, which is the column name for a
                ' column without an expression.
                streamWriter.Write(sourceTable.Columns(column))
                If (column < (columnCount - 1)) Then
                    If (Format = TextExportFormat.COMMA) Then
                        streamWriter.Write(",")
                    Else
                        streamWriter.Write(vbTab)
                    End If
                End If
            Next column

            streamWriter.Write(streamWriter.NewLine)

            'now stream each row from the datatable to the output file
            For Each sourceRow As DataRow In sourceTable.Rows
                For column = 0 To columnCount - 1
                    ' A DBNull leaves the field empty but keeps its delimiter. In COMMA format the
                    ' values a, b,c and DBNull give the line a,"b,c", with a trailing comma.
                    If (Not Convert.IsDBNull(sourceRow(column))) Then
                        streamWriter.Write(QuoteField(sourceRow(column).ToString, Format))
                    End If

                    If (column < (columnCount - 1)) Then
                        If (Format = TextExportFormat.COMMA) Then
                            streamWriter.Write(",")
                        Else
                            streamWriter.Write(vbTab)
                        End If
                    End If
                Next column

                streamWriter.Write(streamWriter.NewLine)
            Next sourceRow
        Next sourceTable

        'close the stream writer
        streamWriter.Close()

        'open the text file only if requested
        If (Visible = True) Then
            ' The shell opens the file with the program associated with its extension. The method
            ' returns without waiting for that program.
            Dim process As Process = New Process

            process.StartInfo.FileName = FileName
            process.StartInfo.Verb = "Open"
            process.Start()
        End If
    End Sub

    ''' <summary>
    ''' Gives each flat table its own data sheet and pivot sheet in one workbook, then saves it to
    ''' FileName. The same PageFields are applied to every table, so each name must be a column of
    ''' every flat table.
    ''' </summary>
    Public Shared Sub CreateXLPivotTable(ByVal DataSource As DataSet, ByVal PageFields As StringCollection, ByVal FileName As String, ByVal Visible As Boolean)

        Dim sourceTable As DataTable
        Dim flatDataSet As DataSet
        Dim excelApplication As Excel.Application
        flatDataSet = Nothing
        sourceTable = Nothing
        'the data source cannot be null
        If ((DataSource Is Nothing) OrElse (DataSource.Tables.Count = 0)) Then
            Throw New ApplicationException("Data source cannot be empty or null")
        End If
        flatDataSet = CreateFlatDataSet(DataSource)
        excelApplication = New Excel.ApplicationClass
        Dim previousCulture As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Try
            excelApplication.Workbooks.Add(System.Reflection.Missing.Value)

            For Each sourceTable In flatDataSet.Tables
                CreateXLPivotTableInternal(sourceTable, excelApplication, sourceTable.TableName, PageFields)
            Next sourceTable

            excelApplication.ActiveWorkbook.SaveAs(FileName, _
            System.Reflection.Missing.Value, System.Reflection.Missing.Value, _
            System.Reflection.Missing.Value, System.Reflection.Missing.Value, _
            System.Reflection.Missing.Value, Excel.XlSaveAsAccessMode.xlNoChange, _
            System.Reflection.Missing.Value, System.Reflection.Missing.Value, _
            System.Reflection.Missing.Value, System.Reflection.Missing.Value, System.Reflection.Missing.Value)
            ' Visibility follows the argument. Excel is quit when it is not shown.
            excelApplication.Visible = Visible
            If Not Visible Then excelApplication.Quit()
            excelApplication = Nothing
        Catch
            excelApplication.DisplayAlerts = False
            excelApplication.Quit()
            Throw
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = previousCulture
        End Try
    End Sub

    ''' <summary>
    ''' Builds one Word document holding a table with a header row and the data rows, styled with a
    ''' built-in format, and saves it to FileName. The thread culture is not switched here, so
    ''' values are converted under the caller's culture.
    ''' </summary>
    Public Shared Sub CreateWordTable(ByVal DataSource As DataSet, ByVal FileName As String, ByVal Visible As Boolean)
        Dim flatDataSet As DataSet = New DataSet
        Dim numTables As Integer
        Dim table As DataTable
        Dim row As Integer
        Dim column As Integer
        Dim numRows As Integer
        Dim numColumns As Integer
        Dim paragraph As Microsoft.Office.Interop.Word.Paragraph
        Dim range As Microsoft.Office.Interop.Word.Range
        Dim newTable As Microsoft.Office.Interop.Word.Table
        Dim document As Microsoft.Office.Interop.Word.Document

        'generate the flat dataset
        If DataSource.Tables.Count = 0 Then
            Throw New Exception("Data source is empty")
        End If

        flatDataSet = CreateFlatDataSet(DataSource)
        Dim app As Microsoft.Office.Interop.Word.Application = New Microsoft.Office.Interop.Word.Application
        document = app.Documents.Add()

        numTables = 0
        For Each table In flatDataSet.Tables
            numTables = numTables + 1
            ' The extra row is for the column names. For example, 4 data rows give a 5-row Word
            ' table, and data row 0 goes to Word row 2.
            numRows = table.Rows.Count + 1
            numColumns = table.Columns.Count

            'create a new paragraph and insert the paragraph range
            paragraph = document.Paragraphs.Add
            range = paragraph.Range

            'now add the table
            newTable = document.Tables.Add(range, numRows, numColumns, _
            Microsoft.Office.Interop.Word.WdAutoFitBehavior.wdAutoFitContent)
            newTable.AllowAutoFit = False

            'construct the columns headers
            For column = 0 To numColumns - 1
                newTable.Cell(1, column + 1).Range.Text = _
                table.Columns(column).ColumnName
            Next column

            'construct the rows
            For row = 0 To numRows - 2
                For column = 0 To numColumns - 1
                    If (table.Rows(row).Item(column) Is DBNull.Value = False) Then
                        ' Word rows and columns are 1-based. The Object value is converted to
                        ' String implicitly when it is assigned to Text, and DBNull cells are left
                        ' empty.
                        newTable.Cell(row + 2, column + 1).Range.Text = table.Rows(row).Item(column)
                    End If
                Next column
            Next row

            newTable.AutoFormat(format:=Microsoft.Office.Interop.Word.WdTableFormat.wdTableFormatColorful2)
            ' The loop ends after the first flat table, so the document holds only that table and
            ' numTables reaches at most 1.
            Exit For
        Next table

        'and save the word table
        app.ActiveDocument.SaveAs(FileName)
        ' Word is quit when it is not shown; a shown instance stays open with the saved document.
        app.Visible = Visible
        If Not Visible Then app.Quit()

        'clear out local variables
        app = Nothing
    End Sub

    ''' <summary>
    ''' Unlike the other file exports, this one writes the DataSet as given, without flattening.
    ''' WriteXml(String) writes the data without a schema and replaces any existing file.
    ''' </summary>
    Public Shared Sub CreateXml(ByVal DataSource As DataSet, ByVal FileName As String, ByVal Visible As Boolean)
        If DataSource.Tables.Count = 0 Then
            Throw New Exception("Data source is empty")
        End If
        DataSource.WriteXml(FileName)
        If Visible Then
            Dim process As Process = New Process
            process.StartInfo.FileName = FileName
            process.StartInfo.Verb = "Open"
            process.Start()
        End If
    End Sub

    ''' <summary>
    ''' Produces the same sheets as CreateXLTable but returns them as the text of an Excel web
    ''' archive. Nothing is left on disk.
    ''' </summary>
    Public Shared Function DownloadAsExcelTable(ByVal DataSource As DataSet) As String
        Dim flatDataSet As DataSet = Nothing
        Dim sourceTable As DataTable = Nothing
        Dim fileStream As FileStream
        Dim tempFileName As String
        Dim streamReader As StreamReader

        'The data source cannot be null
        If (DataSource Is Nothing) OrElse (DataSource.Tables.Count = 0) Then
            Throw New ApplicationException("Data source cannot be empty or null")
        End If

        Dim workSheet As Excel.Worksheet
        Dim row As Integer
        Dim column As Integer

        flatDataSet = CreateFlatDataSet(DataSource)

        Dim excelApplication As Excel.Application = New Excel.ApplicationClass()
        Dim previousCulture As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")

        Try
            excelApplication.Workbooks.Add()

            For Each sourceTable In flatDataSet.Tables
                'Construct the excel schema
                With excelApplication
                    'Add a worksheet and set the name
                    workSheet = CType(.ActiveWorkbook.Worksheets.Add( _
                    Reflection.Missing.Value, _
                    Reflection.Missing.Value, _
                    Reflection.Missing.Value, _
                    Reflection.Missing.Value), Excel.Worksheet)
                    workSheet.Name = sourceTable.TableName

                    'generate the column headers
                    For column = 0 To sourceTable.Columns.Count - 1
                        .Cells(1, column + 1).Value = _
                        sourceTable.Columns(column).ColumnName.ToString()
                    Next column

                    'add rows
                    For row = 0 To sourceTable.Rows.Count - 1
                        For column = 0 To sourceTable.Columns.Count - 1
                            .Cells(row + 2, column + 1).Value = _
                            sourceTable.Rows(row).ItemArray(column).ToString()
                        Next column
                    Next row
                End With
            Next sourceTable

            'save the spreadsheet in a temporary file.
            tempFileName = System.IO.Path.GetTempFileName()
            ' GetTempFileName creates an empty file at the returned path, and the archive is saved
            ' beside it with .mht appended. Both files are deleted in the Finally below. The sixth
            ' argument turns off the backup copy.
            excelApplication.ActiveWorkbook.SaveAs(tempFileName & ".mht", Excel.XlFileFormat.xlWebArchive, _
                Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value, _
                False, Excel.XlSaveAsAccessMode.xlNoChange, Reflection.Missing.Value, _
                Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value)

            'free up excel
            excelApplication.ActiveWorkbook.Close(Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value)
            ' The workbook was saved just before it was closed, so closing it does not prompt.
            ' Quit then ends the instance this method started.
            excelApplication.Quit()
        Catch
            excelApplication.DisplayAlerts = False
            excelApplication.Quit()
            Throw
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = previousCulture
        End Try

        'Clear out the local variables and return the xls file as a string
        excelApplication = Nothing
        ' Reading starts after the culture has been restored. This does not matter, because the
        ' archive is already text.
        fileStream = New FileStream(tempFileName & ".mht", FileMode.Open, FileAccess.Read)
        streamReader = New StreamReader(fileStream)

        With streamReader
            Try
                ' The Finally block runs after ReadToEnd has produced the result. The reader is
                ' closed and the files deleted before the caller gets the string. An IOException
                ' while reading is passed on to the caller.
                Return .ReadToEnd
            Finally
                .Close()
                If File.Exists(tempFileName & ".mht") Then
                    File.Delete(tempFileName & ".mht")
                End If
                File.Delete(tempFileName)
            End Try
        End With

        Return Nothing
    End Function


    ''' <summary>
    ''' Produces the same data and pivot sheets as CreateXLPivotTable but returns the text of an
    ''' Excel web archive. PageFields must name columns of every flat table.
    ''' </summary>
    Public Shared Function DownloadAsXLPivotTable(ByVal DataSource As DataSet, ByVal PageFields As StringCollection) As String
        Dim sourceTable As DataTable = Nothing
        Dim flatDataSet As DataSet = Nothing
        Dim fileStream As FileStream
        Dim tempFileName As String
        Dim streamReader As StreamReader

        'The data source cannot be null
        If (DataSource Is Nothing) OrElse (DataSource.Tables.Count = 0) Then
            Throw New ApplicationException("Data source cannot be empty or null")
        End If


        'Generate the flat dataset
        flatDataSet = CreateFlatDataSet(DataSource)
        Dim excelApplication As Excel.Application = New Excel.ApplicationClass()
        Dim previousCulture As CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
        ' If we don’t do this we get dates like 10/01/2000 instead of 01/10/2000
        System.Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.CreateSpecificCulture("en-US")
        Try
            excelApplication.Workbooks.Add()

            For Each sourceTable In flatDataSet.Tables
                CreateXLPivotTableInternal(sourceTable, excelApplication, sourceTable.TableName, PageFields)
            Next sourceTable

            'save the spreadsheet in a temporary file.
            tempFileName = System.IO.Path.GetTempFileName()
            excelApplication.ActiveWorkbook.SaveAs(tempFileName & ".mht", Excel.XlFileFormat.xlWebArchive, _
                Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value, _
                False, Excel.XlSaveAsAccessMode.xlNoChange, Reflection.Missing.Value, _
                Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value)

            'free up excel
            excelApplication.ActiveWorkbook.Close(Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value)
            excelApplication.Quit()
        Catch
            excelApplication.DisplayAlerts = False
            excelApplication.Quit()
            Throw
        Finally
            System.Threading.Thread.CurrentThread.CurrentCulture = previousCulture
        End Try

        'clear out the local variables and return the xls file as a string
        excelApplication = Nothing
        ' The temporary files are handled the same way as in DownloadAsExcelTable: the read result
        ' is returned, and the Finally deletes both the archive and the empty file from
        ' GetTempFileName.
        fileStream = New FileStream(tempFileName & ".mht", FileMode.Open, FileAccess.Read)
        streamReader = New StreamReader(fileStream)

        With streamReader
            Try
                Return .ReadToEnd
            Finally
                .Close()
                If File.Exists(tempFileName & ".mht") Then
                    File.Delete(tempFileName & ".mht")
                End If
                File.Delete(tempFileName)
            End Try
        End With

        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the same delimited layout as CreateTextFile in memory and returns it, with
    ''' Environment.NewLine after the header and after each row.
    ''' </summary>
    Public Shared Function DownloadAsText(ByVal DataSource As DataSet, ByVal Format As TextExportFormat) As String
        Dim flatDataSet As DataSet = New DataSet
        Dim columnCount As Integer
        Dim row As Integer
        Dim column As Integer

        'generate the flat dataset
        If DataSource.Tables.Count = 0 Then
            Throw New Exception("Data source is empty")
        End If
        flatDataSet = CreateFlatDataSet(DataSource)
        Dim detailTable As DataTable
        detailTable = DataSource.Tables(0)
        Dim stringBuilder As StringBuilder = New StringBuilder()

        ' The loop reassigns detailTable, so the flat tables are used, not DataSource.Tables(0).
        For Each detailTable In flatDataSet.Tables
            'create header columns
            columnCount = detailTable.Columns.Count
            For column = 0 To columnCount - 1
                stringBuilder.Append(detailTable.Columns(column))
                If (column < (columnCount - 1)) Then
                    If (Format = TextExportFormat.COMMA) Then
                        stringBuilder.Append(",")
                    Else
                        stringBuilder.Append(vbTab)
                    End If
                End If
            Next column

            stringBuilder.Append(Environment.NewLine)

            'now write the text content
            For Each detailrow As DataRow In detailTable.Rows
                For column = 0 To columnCount - 1
                    If (Not Convert.IsDBNull(detailrow(column))) Then
                        stringBuilder.Append(QuoteField(detailrow(column).ToString, Format))
                    End If

                    If (column < (columnCount - 1)) Then
                        If (Format = TextExportFormat.COMMA) Then
                            stringBuilder.Append(",")
                        Else
                            stringBuilder.Append(vbTab)
                        End If
                    End If
                Next column

                stringBuilder.Append(Environment.NewLine)
            Next detailrow
        Next detailTable
        Return stringBuilder.ToString()
    End Function

    ''' <summary>
    ''' Builds the same single-table Word document as CreateWordTable, saves it as a Word web
    ''' archive in the temp folder, and returns the archive text. Values are converted under the
    ''' caller's culture.
    ''' </summary>
    Public Shared Function DownloadAsWordTable(ByVal DataSource As DataSet) As String
        Dim fileStream As FileStream
        Dim tempFileName As String

        Dim flatDataSet As DataSet = New DataSet
        Dim numTables As Integer
        Dim App As Microsoft.Office.Interop.Word.Application
        Dim oDoc As Microsoft.Office.Interop.Word.Document
        Dim table As DataTable
        Dim row As Integer
        Dim column As Integer
        Dim numRows As Integer
        Dim numColumns As Integer
        Dim newParagraph As Microsoft.Office.Interop.Word.Paragraph
        Dim newRange As Microsoft.Office.Interop.Word.Range
        Dim newTable As Microsoft.Office.Interop.Word.Table
        Dim streamReader As StreamReader

        'generate the flat dataset
        If DataSource.Tables.Count = 0 Then
            Throw New Exception("Data source is empty")
        End If

        flatDataSet = CreateFlatDataSet(DataSource)

        App = New Microsoft.Office.Interop.Word.Application
        oDoc = App.Documents.Add()
        numTables = 0

        For Each table In flatDataSet.Tables
            numTables = numTables + 1
            numRows = table.Rows.Count + 1
            numColumns = table.Columns.Count

            'Create a new paragraph and insert the paragraph range
            newParagraph = oDoc.Paragraphs.Add
            newRange = newParagraph.Range

            'now add the table
            newTable = oDoc.Tables.Add(newRange, numRows, numColumns, _
            Microsoft.Office.Interop.Word.WdAutoFitBehavior.wdAutoFitContent)
            newTable.AllowAutoFit = False

            'construct the columns headers
            For column = 0 To numColumns - 1
                newTable.Cell(1, column + 1).Range.Text = _
                table.Columns(column).ColumnName
            Next column

            'construct the rows
            For row = 0 To numRows - 2
                For column = 0 To numColumns - 1
                    If (table.Rows(row).Item(column) Is DBNull.Value = False) Then
                        newTable.Cell(row + 2, column + 1).Range.Text = table.Rows(row).Item(column)
                    End If
                Next column
            Next row

            newTable.AutoFormat(format:=Microsoft.Office.Interop.Word.WdTableFormat.wdTableFormatColorful2)
            Exit For
        Next table

        'and save the word table
        tempFileName = System.IO.Path.GetTempFileName()
        ' The .mht path sits beside the empty file that GetTempFileName created. Both are removed
        ' after reading.
        App.ActiveDocument.SaveAs(tempFileName & ".mht", Microsoft.Office.Interop.Word.WdSaveFormat.wdFormatWebArchive, _
            Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value, _
            Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value, _
            Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value, _
            Reflection.Missing.Value, Reflection.Missing.Value)

        'this code closes the document and frees up resources
        App.ActiveDocument.Close(Reflection.Missing.Value, Reflection.Missing.Value, Reflection.Missing.Value)
        App.Quit()

        'clear out local variables and convert the DOC file generated to a string to return
        App = Nothing
        fileStream = New FileStream(tempFileName & ".mht", FileMode.Open, FileAccess.Read)
        ' A stream just opened with FileAccess.Read can read, so the body runs once and returns
        ' from inside the Try. The Finally closes the reader and deletes both files before the
        ' caller gets the string.
        While (fileStream.CanRead)
            streamReader = New StreamReader(fileStream)

            With streamReader
                Try
                    Return .ReadToEnd
                Finally
                    .Close()
                    If File.Exists(tempFileName & ".mht") Then
                        File.Delete(tempFileName & ".mht")
                    End If
                    File.Delete(tempFileName)
                End Try
            End With
            Exit While
        End While

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the DataSet's own XML as a string, not flattened and without a schema.
    ''' </summary>
    Public Shared Function DownloadAsXml(ByVal DataSource As DataSet) As String
        If DataSource.Tables.Count = 0 Then
            Throw New Exception("Data source is empty")
        End If
        Return DataSource.GetXml()
    End Function

    'This method creates a printable version of the document
    Public Shared Function CreatePrintableVersion(ByVal DataSource As DataSet)
        ' Renders the DataSet as HTML tables and returns the markup. The function is declared
        ' without a return type, so callers receive the string typed as Object. Header labels come
        ' from UtilityManager.SplitCamelCaseWord applied to each column name, and every label and
        ' value goes through EncodeHtml.
        Dim column As DataColumn
        Dim detailRow As DataRow

        Dim buffer As New StringBuilder

        If DataSource.Tables.Count = 0 Then
            Throw New Exception("Data source is empty")
        End If

        'Iterate through the relations and construct printable versions of each table
        If DataSource.Relations.Count = 0 Then
            If DataSource.Tables.Count = 1 Then
                ' For a single unrelated table, the layout depends on its row count. Two or more
                ' rows give a grid with a header row, one row gives a label and value form, and
                ' zero rows add nothing, so the result is an empty string.
                If DataSource.Tables(0).Rows.Count > 1 Then
                    'Open a table and place the parent column headers
                    buffer.Append("<table style=""background-color  #F7F7DE;color: #000066;width: 100%"" border='1'>")
                    buffer.Append("<tr style=""background-color : #6B696B;color: white"">")
                    For Each column In DataSource.Tables(0).Columns
                        buffer.Append("<th>" & EncodeHtml(UtilityManager.SplitCamelCaseWord(column.ColumnName)) & "</th>")
                    Next column
                    buffer.Append("</tr>")

                    'Place the parent row values
                    For Each detailRow In DataSource.Tables(0).Rows
                        buffer.Append("<tr>")
                        For Each column In DataSource.Tables(0).Columns
                            buffer.Append("<td>" & EncodeHtml(detailRow(column.ColumnName)) & "</td>")
                        Next column
                        buffer.Append("</tr>")
                    Next detailRow
                    buffer.Append("</table>")
                ElseIf DataSource.Tables(0).Rows.Count = 1 Then
                    ' Each column becomes its own table row, with the label in the left cell and
                    ' the value in a read-only input on the right. For example, a 5-column row
                    ' gives 5 table rows.
                    buffer.Append("<table style=""background-color  #F7F7DE;color: #000066;width: 100%"" border='0'>")
                    'Place the parent row values
                    For Each detailRow In DataSource.Tables(0).Rows
                        For Each column In DataSource.Tables(0).Columns
                            buffer.Append("<tr>")
                            buffer.Append("<td>" & EncodeHtml(UtilityManager.SplitCamelCaseWord(column.ColumnName)) & "</td>")
                            ' ControlChars.Quote closes the Value attribute. HtmlEncode turns double quotes
                            ' in the value into entities, so the value cannot end the attribute
                            ' early.
                            buffer.Append("<td><INPUT Type="" Text="" Readonly=""readOnly"" Value=""" & EncodeHtml(detailRow(column.ColumnName)) & ControlChars.Quote & "/></td>")
                            buffer.Append("</tr>")
                        Next column
                    Next detailRow
                    buffer.Append("</table>")
                End If
            Else
                'write out each table in turn
                For Each parentTable As DataTable In DataSource.Tables
                    'Open a table and place the parent column headers
                    buffer.Append("<table style=""background-color  #F7F7DE;color: #000066;width: 100%"" border='1'>")
                    ' With several unrelated tables, each table gets a grid, including its header
                    ' row, even when it has no rows.
                    buffer.Append("<tr style=""background-color : #6B696B;color: white"">")
                    For Each column In parentTable.Columns
                        buffer.Append("<th>" & EncodeHtml(UtilityManager.SplitCamelCaseWord(column.ColumnName)) & "</th>")
                    Next column
                    buffer.Append("</tr>")

                    'Place the parent row values
                    For Each detailRow In parentTable.Rows
                        buffer.Append("<tr>")
                        For Each column In parentTable.Columns
                            buffer.Append("<td>" & EncodeHtml(detailRow(column.ColumnName)) & "</td>")
                        Next column
                        buffer.Append("</tr>")
                    Next detailRow
                    buffer.Append("</table>")
                Next parentTable
            End If
        Else
            'The data set is hierarchical
            For Each parentTable As DataTable In DataSource.Tables
                ' Only tables that have child relations are rendered. Child tables appear beneath
                ' each parent row, and a table with no relations at all is not rendered when the
                ' set has any relation.
                If parentTable.ChildRelations.Count > 0 Then
                    For Each detailRow In parentTable.Rows
                        ' Each parent row gets its own borderless block of label and read-only
                        ' input pairs, followed by one grid per child relation.
                        buffer.Append("<table style=""background-color  #F7F7DE;color: #000066;width: 100%"" border='0'>")
                        For Each parentcolumn As DataColumn In parentTable.Columns
                            buffer.Append("<tr>")
                            buffer.Append("<td>" & EncodeHtml(UtilityManager.SplitCamelCaseWord(parentcolumn.ColumnName)) & "</td>")
                            buffer.Append("<td><INPUT Type="" Text="" Readonly=""readOnly"" Value=""" & EncodeHtml(detailRow(parentcolumn.ColumnName)) & ControlChars.Quote & "/></td>")
                            buffer.Append("</tr>")
                        Next parentcolumn
                        buffer.Append("</table>")

                        'Render each child table in a similar fashion
                        For Each relation As DataRelation In parentTable.ChildRelations
                            Dim childRows As DataRow() = Nothing
                            childRows = detailRow.GetChildRows(relation)
                            ' A relation with no children for this row adds nothing. Otherwise the
                            ' grid header is taken from the table of the first child row.
                            If (childRows.Length > 0) Then
                                Dim childTable As DataTable = childRows(0).Table
                                buffer.Append("<table style=""background-color  #F7F7DE;color: #000066;width: 100%"" border='1'>")
                                buffer.Append("<tr style=""background-color : #6B696B;color: white"">")
                                For Each childcolumn As DataColumn In childTable.Columns
                                    buffer.Append("<th>" & EncodeHtml(UtilityManager.SplitCamelCaseWord(childcolumn.ColumnName)) & "</th>")
                                Next childcolumn
                                buffer.Append("</tr>")

                                Dim childrow As DataRow
                                For Each childrow In childRows
                                    buffer.Append("<tr>")
                                    For Each childcolumn As DataColumn In childTable.Columns
                                        buffer.Append("<td>" & EncodeHtml(childrow(childcolumn.ColumnName)) & "</td>")
                                    Next childcolumn
                                    buffer.Append("</tr>")
                                Next childrow
                                buffer.Append("</table>")
                            End If
                        Next relation
                    Next detailRow
                End If
            Next parentTable
        End If

        Return buffer.ToString
    End Function

    ''' <summary>
    ''' Prepares one field for delimited output. The value is returned unchanged unless it contains
    ''' the active delimiter, a double quote, a carriage return or a line feed; in that case it is
    ''' wrapped in quotes and each inner quote is doubled.
    ''' </summary>
    Private Shared Function QuoteField(ByVal value As String, ByVal Format As TextExportFormat) As String
        Dim delimiter As Char = ControlChars.Tab
        If (Format = TextExportFormat.COMMA) Then delimiter = ","c
        ' In TAB format a comma does not force quoting: a,b stays as it is, but in COMMA format it
        ' becomes "a,b".
        If value.IndexOfAny(New Char() {delimiter, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then
            Return value
        End If
        ' For example, He said "hi" becomes "He said ""hi""", with the outer quotes added and each
        ' inner quote doubled.
        Return """" & value.Replace("""", """""") & """"
    End Function

    Private Shared Function EncodeHtml(ByVal value As Object) As String
        ' Nothing and DBNull both render as empty text. CStr converts using the current culture.
        ' WebUtility encodes as HttpUtility does; on Mono the first HttpUtility call makes
        ' System.Web take over the configuration, and the FenteDor/ExceptionLog section could no
        ' longer be read.
        If value Is Nothing OrElse Convert.IsDBNull(value) Then
            Return String.Empty
        End If
        ' For example, A & B becomes A &amp; B, and <b> becomes &lt;b&gt;.
        Return Net.WebUtility.HtmlEncode(CStr(value))
    End Function

    ''' <summary>
    ''' COMMA is 1, so the default value 0 is not COMMA and is exported as tab-separated text.
    ''' The other names are those the callers use for the same two formats.
    ''' </summary>
    Public Enum TextExportFormat
        COMMA = 1
        TAB = 2
        ''' <summary>
        ''' The aliases share their values with COMMA and TAB. Every check in the class compares
        ''' only against COMMA, so TAB, its aliases and any other number, such as 7, all give
        ''' tab-separated output.
        ''' </summary>
        CSV = COMMA : CommaDelimited = COMMA : CommaSeparated = COMMA : TextFileCommaDelimited = COMMA
        TabDelimited = TAB : TextFileTabDelimited = TAB
    End Enum

End Class
