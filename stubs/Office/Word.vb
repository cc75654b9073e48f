' Stand-in for Microsoft Word as driven through its interop assembly
' (Microsoft.Office.Interop.Word): only the members that ExportManager calls. Tables keep the
' text put into their cells, and SaveAs writes them to a real file (see OfficeFile.vb). No Word
' is started.
Imports System.Text

Namespace Microsoft.Office.Interop.Word

    Public Enum WdAutoFitBehavior
        wdAutoFitContent
    End Enum

    Public Enum WdTableFormat
        wdTableFormatColorful2
    End Enum

    Public Enum WdSaveFormat
        wdFormatWebArchive
    End Enum

    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Documents As New Documents

        Public ReadOnly Property ActiveDocument As Document
            Get
                Return Documents.Active
            End Get
        End Property

        Public Sub Quit()
            Documents.Active = Nothing
        End Sub
    End Class

    Public Class Documents
        Friend Active As Document

        Public Function Add(ByVal ParamArray options() As Object) As Document
            Active = New Document
            Return Active
        End Function
    End Class

    Public Class Document
        Public ReadOnly Property Paragraphs As New Paragraphs
        Public ReadOnly Property Tables As New Tables

        ''' <summary>Writes every table; the second argument may ask for a web archive.</summary>
        Public Sub SaveAs(ByVal FileName As Object, ByVal ParamArray options() As Object)
            Dim html As New StringBuilder
            For Each table As Table In Tables.Items
                OfficeFile.AppendTable(html, "", table.Text)
            Next
            OfficeFile.Save(FileName, options.Length > 0 AndAlso TypeOf options(0) Is WdSaveFormat, html)
        End Sub

        Public Sub Close(ByVal ParamArray options() As Object)
        End Sub
    End Class

    Public Class Paragraphs
        Public Function Add(ByVal ParamArray options() As Object) As Paragraph
            ' The new paragraph is not kept by the document, so text set on its range never
            ' reaches the saved file, unlike Word, which adds the paragraph to the document.
            Return New Paragraph
        End Function
    End Class

    Public Class Paragraph
        Public ReadOnly Property Range As New Range
    End Class

    Public Class Range
        Public Property Text As String
    End Class

    Public Class Tables
        Friend ReadOnly Items As New List(Of Table)

        Public Function Add(ByVal Range As Range, ByVal NumRows As Integer, ByVal NumColumns As Integer, ByVal ParamArray options() As Object) As Table
            Dim table As New Table(NumRows, NumColumns)
            Items.Add(table)
            Return table
        End Function
    End Class

    Public Class Table
        Public Property AllowAutoFit As Boolean = True
        Private _cells As Cell(,)

        Friend Sub New(ByVal rows As Integer, ByVal columns As Integer)
            ReDim _cells(rows - 1, columns - 1)
            For row As Integer = 0 To rows - 1
                For column As Integer = 0 To columns - 1
                    _cells(row, column) = New Cell
                Next
            Next
        End Sub

        Public Function Cell(ByVal Row As Integer, ByVal Column As Integer) As Cell
            Return _cells(Row - 1, Column - 1)
        End Function

        ''' <summary>The table style is not kept: the saved file has no styles.</summary>
        Public Sub AutoFormat(Optional ByVal Format As Object = Nothing)
        End Sub

        Friend Function Text() As Object(,)
            Dim result(_cells.GetUpperBound(0), _cells.GetUpperBound(1)) As Object
            For row As Integer = 0 To _cells.GetUpperBound(0)
                For column As Integer = 0 To _cells.GetUpperBound(1)
                    ' Cell text comes back exactly as it was set, whereas Word's Range.Text for a
                    ' table cell ends with the end-of-cell marker characters.
                    result(row, column) = _cells(row, column).Range.Text
                Next
            Next
            Return result
        End Function
    End Class

    Public Class Cell
        Public ReadOnly Property Range As New Range
    End Class

End Namespace
