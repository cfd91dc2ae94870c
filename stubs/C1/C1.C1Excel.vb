' Stand-in for ComponentOne C1Excel (C1.C1Excel), which no registry serves: only the members that the
' data report page calls. The book is written in the Excel 97-2003 (BIFF8) format through NPOI's HSSF.
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel

Namespace C1.C1Excel
    Public Class C1XLBook
        Private ReadOnly Workbook As New HSSFWorkbook

        Public ReadOnly Property Sheets As XLSheetCollection

        ' A new book holds one empty sheet.
        Public Sub New()
            Workbook.CreateSheet("Sheet1")
            Sheets = New XLSheetCollection(Workbook)
        End Sub

        Public Sub Save(stream As Stream)
            Workbook.Write(stream)
        End Sub
    End Class

    Public Class XLSheetCollection
        Private ReadOnly Workbook As HSSFWorkbook

        Friend Sub New(workbook As HSSFWorkbook)
            Me.Workbook = workbook
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As XLSheet
            Get
                Return New XLSheet(Workbook.GetSheetAt(index))
            End Get
        End Property
    End Class

    Public Class XLSheet
        Private ReadOnly Sheet As ISheet

        Friend Sub New(sheet As ISheet)
            Me.Sheet = sheet
        End Sub

        Default Public ReadOnly Property Item(row As Integer, column As Integer) As XLCell
            Get
                Dim sheetRow As IRow = If(Sheet.GetRow(row), Sheet.CreateRow(row))
                Return New XLCell(If(sheetRow.GetCell(column), sheetRow.CreateCell(column)))
            End Get
        End Property
    End Class

    Public Class XLCell
        Private ReadOnly Cell As ICell

        Friend Sub New(cell As ICell)
            Me.Cell = cell
        End Sub

        ' Numbers are kept as numbers, other values as their text; a null leaves the cell blank.
        Public WriteOnly Property Value As Object
            Set(value As Object)
                If value Is Nothing OrElse IsDBNull(value) Then
                    Return
                ElseIf TypeOf value Is String OrElse Not IsNumeric(value) Then
                    Cell.SetCellValue(Convert.ToString(value))
                Else
                    Cell.SetCellValue(Convert.ToDouble(value))
                End If
            End Set
        End Property
    End Class
End Namespace
