' Stand-in for the spreadsheet control and its workbook, worksheets, ranges and cells, with only
' the members that DocumentTextExtractor calls. NPOI reads the .xls and .xlsx files.
Imports NPOI.SS.UserModel

Namespace DevExpress.XtraSpreadsheet

    Public Class SpreadsheetControl
        Inherits System.Windows.Forms.Control

        Public Property Document As Spreadsheet.Workbook

        Public Sub LoadDocument(path As String)
            Document = New Spreadsheet.Workbook(path)
        End Sub
    End Class

End Namespace

Namespace DevExpress.Spreadsheet

    Public Class Workbook
        Public ReadOnly Property Worksheets As New List(Of Worksheet)

        Friend Sub New(path As String)
            Using file = IO.File.OpenRead(path)
                Dim book = WorkbookFactory.Create(file)
                For i = 0 To book.NumberOfSheets - 1
                    Worksheets.Add(New Worksheet(book.GetSheetAt(i)))
                Next
            End Using
        End Sub
    End Class

    Public Class Worksheet
        Private ReadOnly _Sheet As ISheet
        Private ReadOnly _Formatter As New DataFormatter
        Private ReadOnly _Evaluator As IFormulaEvaluator

        Friend Sub New(sheet As ISheet)
            _Sheet = sheet
            _Evaluator = sheet.Workbook.GetCreationHelper.CreateFormulaEvaluator
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _Sheet.SheetName
            End Get
        End Property

        ''' <summary>
        ''' The rows and columns that hold cells; a sheet with none gives the single cell A1.
        ''' </summary>
        Public Function GetUsedRange() As Range
            Dim rows = _Sheet.Cast(Of IRow).Where(Function(r) r.FirstCellNum >= 0).ToList
            If rows.Count = 0 Then Return New Range(Me, 0, 0, 0, 0)
            Return New Range(Me, rows.Min(Function(r) r.RowNum), rows.Max(Function(r) r.RowNum),
                             rows.Min(Function(r) CInt(r.FirstCellNum)), rows.Max(Function(r) r.LastCellNum - 1))
        End Function

        ''' <summary>
        ''' The cells whose shown text holds the text, ignoring case.
        ''' </summary>
        Public Function Search(text As String) As IEnumerable(Of Cell)
            Return From row As IRow In _Sheet, found In row.Cells
                   Let hit = New Cell(Shown(found))
                   Where hit.DisplayText.IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0
                   Select hit
        End Function

        Friend Function CellAt(row As Integer, column As Integer) As Cell
            Return New Cell(Shown(_Sheet.GetRow(row)?.GetCell(column)))
        End Function

        ''' <summary>
        ''' The text a reader sees in the cell: formatted, formulas as their values.
        ''' </summary>
        Private Function Shown(found As ICell) As String
            Return If(found Is Nothing, "", _Formatter.FormatCellValue(found, _Evaluator))
        End Function
    End Class

    Public Class Range
        Private ReadOnly _Sheet As Worksheet

        Public ReadOnly Property TopRowIndex As Integer
        Public ReadOnly Property BottomRowIndex As Integer
        Public ReadOnly Property LeftColumnIndex As Integer
        Public ReadOnly Property RightColumnIndex As Integer

        Friend Sub New(sheet As Worksheet, top As Integer, bottom As Integer, left As Integer, right As Integer)
            _Sheet = sheet
            TopRowIndex = top
            BottomRowIndex = bottom
            LeftColumnIndex = left
            RightColumnIndex = right
        End Sub

        ''' <summary>
        ''' Takes zero-based row and column offsets from the range's top-left cell.
        ''' </summary>
        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                Return _Sheet.CellAt(TopRowIndex + row, LeftColumnIndex + column)
            End Get
        End Property
    End Class

    Public Class Cell
        Public ReadOnly Property DisplayText As String

        Friend Sub New(shown As String)
            DisplayText = shown
        End Sub
    End Class

End Namespace
