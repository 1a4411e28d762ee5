' Stand-in for SpreadsheetLight (not served here), writing through DocumentFormat.OpenXml: the
' document the report code fills. It keeps sheets, cells and styles in memory; SaveAs
' (SLDocument.Save.vb) writes them all. Rows and columns count from 1.
Imports System.Globalization
Imports SpreadsheetLight.Drawing

Namespace SpreadsheetLight

    Public Class SLDocumentProperties
        Public Property Title As String
        Public Property Subject As String
        Public Property Creator As String
        Public Property Description As String
    End Class

    Friend Class SLCell
        ' A String or a Double.
        Public Value As Object
        Public Style As SLStyle
    End Class

    Friend Class SLRow
        Public ReadOnly Cells As New SortedDictionary(Of Integer, SLCell)
        Public Height As Double
        Public Style As SLStyle
        Public OutlineLevel As Integer
        Public Hidden As Boolean
        Public Collapsed As Boolean
    End Class

    Friend Class SLSheet
        Public Name As String
        Public ReadOnly Rows As New SortedDictionary(Of Integer, SLRow)
        Public ReadOnly ColumnWidths As New Dictionary(Of Integer, Double)
        Public ReadOnly ColumnStyles As New Dictionary(Of Integer, SLStyle)
        Public FrozenRows As Integer
        Public FrozenColumns As Integer
        ' Nothing, or {first row, first column, last row, last column}.
        Public Filter As Integer()
        Public ReadOnly Merges As New List(Of Integer())
        ' Cell reference -> location in the workbook.
        Public ReadOnly Hyperlinks As New Dictionary(Of String, String)
        Public ReadOnly Pictures As New List(Of SLPicture)

        Public Function GetRow(rowIndex As Integer) As SLRow
            Dim row As SLRow = Nothing
            If Not Rows.TryGetValue(rowIndex, row) Then
                row = New SLRow
                Rows.Add(rowIndex, row)
            End If
            Return row
        End Function

        ' A new cell starts with its row's style, else its column's.
        Public Function GetCell(rowIndex As Integer, columnIndex As Integer) As SLCell
            Dim row As SLRow = GetRow(rowIndex)
            Dim cell As SLCell = Nothing
            If Not row.Cells.TryGetValue(columnIndex, cell) Then
                Dim columnStyle As SLStyle = Nothing
                ColumnStyles.TryGetValue(columnIndex, columnStyle)
                cell = New SLCell With {.Style = If(row.Style, columnStyle)}
                row.Cells.Add(columnIndex, cell)
            End If
            Return cell
        End Function

        Public Function IsMerged(rowIndex As Integer, columnIndex As Integer) As Boolean
            Return Merges.Any(Function(m) rowIndex >= m(0) AndAlso rowIndex <= m(2) AndAlso columnIndex >= m(1) AndAlso columnIndex <= m(3))
        End Function
    End Class

    Partial Public Class SLDocument

        Friend Const DefaultColumnWidth As Double = 9.140625
        Private ReadOnly sheets As New List(Of SLSheet)
        Private current As SLSheet

        Public ReadOnly Property DocumentProperties As New SLDocumentProperties

        ' A new document has one sheet, "Sheet1".
        Public Sub New()
            current = New SLSheet With {.Name = "Sheet1"}
            sheets.Add(current)
        End Sub

        Private Function FindSheet(name As String) As SLSheet
            Return sheets.FirstOrDefault(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ' Adds the sheet and selects it; False if the name is taken.
        Public Function AddWorksheet(worksheetName As String) As Boolean
            If FindSheet(worksheetName) IsNot Nothing Then Return False
            current = New SLSheet With {.Name = worksheetName}
            sheets.Add(current)
            Return True
        End Function

        Public Function SelectWorksheet(worksheetName As String) As Boolean
            Dim sheet As SLSheet = FindSheet(worksheetName)
            If sheet Is Nothing Then Return False
            current = sheet
            Return True
        End Function

        Public Function RenameWorksheet(worksheetName As String, newWorksheetName As String) As Boolean
            Dim sheet As SLSheet = FindSheet(worksheetName)
            If sheet Is Nothing OrElse FindSheet(newWorksheetName) IsNot Nothing Then Return False
            sheet.Name = newWorksheetName
            Return True
        End Function

        ' Position counts from 1.
        Public Function MoveWorksheet(worksheetName As String, position As Integer) As Boolean
            Dim sheet As SLSheet = FindSheet(worksheetName)
            If sheet Is Nothing Then Return False
            sheets.Remove(sheet)
            sheets.Insert(Math.Max(0, Math.Min(position - 1, sheets.Count)), sheet)
            Return True
        End Function

        Public Function SetCellValue(rowIndex As Integer, columnIndex As Integer, data As String) As Boolean
            current.GetCell(rowIndex, columnIndex).Value = If(data, "")
            Return True
        End Function

        Public Function SetCellValue(rowIndex As Integer, columnIndex As Integer, data As Integer) As Boolean
            current.GetCell(rowIndex, columnIndex).Value = CDbl(data)
            Return True
        End Function

        ' The date is stored as its serial number and shown with the given format.
        Public Function SetCellValue(rowIndex As Integer, columnIndex As Integer, data As DateTime, format As String) As Boolean
            Dim cell As SLCell = current.GetCell(rowIndex, columnIndex)
            cell.Value = data.ToOADate()
            cell.Style = If(cell.Style, New SLStyle).MergedWith(New SLStyle With {.FormatCode = format})
            Return True
        End Function

        ' The text is stored as a number when it reads as one, else as text.
        Public Function SetCellValueNumeric(rowIndex As Integer, columnIndex As Integer, data As String) As Boolean
            Dim number As Double
            If Double.TryParse(data, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, number) Then
                current.GetCell(rowIndex, columnIndex).Value = number
            Else
                current.GetCell(rowIndex, columnIndex).Value = If(data, "")
            End If
            Return True
        End Function

        Public Function GetCellValueAsString(rowIndex As Integer, columnIndex As Integer) As String
            Dim row As SLRow = Nothing
            Dim cell As SLCell = Nothing
            If Not current.Rows.TryGetValue(rowIndex, row) OrElse Not row.Cells.TryGetValue(columnIndex, cell) Then Return ""
            Return Convert.ToString(cell.Value, CultureInfo.InvariantCulture)
        End Function

        Public Function CreateStyle() As SLStyle
            Return New SLStyle
        End Function

        ' Lays the parts set in the style over the cell's own style.
        Public Function SetCellStyle(rowIndex As Integer, columnIndex As Integer, style As SLStyle) As Boolean
            Dim cell As SLCell = current.GetCell(rowIndex, columnIndex)
            cell.Style = If(cell.Style, New SLStyle).MergedWith(style)
            Return True
        End Function

        Public Function SetCellStyle(startRowIndex As Integer, startColumnIndex As Integer, endRowIndex As Integer, endColumnIndex As Integer, style As SLStyle) As Boolean
            For row As Integer = startRowIndex To endRowIndex
                For column As Integer = startColumnIndex To endColumnIndex
                    SetCellStyle(row, column, style)
                Next
            Next
            Return True
        End Function

        ' The rows take the style, and so do the cells already in them.
        Public Function SetRowStyle(startRowIndex As Integer, endRowIndex As Integer, style As SLStyle) As Boolean
            For rowIndex As Integer = startRowIndex To endRowIndex
                Dim row As SLRow = current.GetRow(rowIndex)
                row.Style = If(row.Style, New SLStyle).MergedWith(style)
                For Each cell As SLCell In row.Cells.Values
                    cell.Style = If(cell.Style, New SLStyle).MergedWith(style)
                Next
            Next
            Return True
        End Function

        ' The columns take the style, and so do the cells already in them.
        Public Function SetColumnStyle(startColumnIndex As Integer, endColumnIndex As Integer, style As SLStyle) As Boolean
            For column As Integer = startColumnIndex To endColumnIndex
                Dim columnStyle As SLStyle = Nothing
                current.ColumnStyles.TryGetValue(column, columnStyle)
                current.ColumnStyles(column) = If(columnStyle, New SLStyle).MergedWith(style)
                For Each row As SLRow In current.Rows.Values
                    Dim cell As SLCell = Nothing
                    If row.Cells.TryGetValue(column, cell) Then cell.Style = If(cell.Style, New SLStyle).MergedWith(style)
                Next
            Next
            Return True
        End Function

        Public Function SetColumnWidth(columnIndex As Integer, columnWidth As Double) As Boolean
            current.ColumnWidths(columnIndex) = columnWidth
            Return True
        End Function

        Public Function GetColumnWidth(columnIndex As Integer) As Double
            Dim width As Double
            Return If(current.ColumnWidths.TryGetValue(columnIndex, width), width, DefaultColumnWidth)
        End Function

        Public Function SetRowHeight(rowIndex As Integer, rowHeight As Double) As Boolean
            current.GetRow(rowIndex).Height = rowHeight
            Return True
        End Function

        ' Sets each column as wide as its longest text, leaving out merged cells. An estimate from
        ' the character count, the font size and bold; columns without cells keep their width.
        Public Sub AutoFitColumn(startColumnIndex As Integer, endColumnIndex As Integer)
            For column As Integer = startColumnIndex To endColumnIndex
                Dim width As Double = 0
                For Each rowEntry In current.Rows
                    Dim cell As SLCell = Nothing
                    If Not rowEntry.Value.Cells.TryGetValue(column, cell) OrElse cell.Value Is Nothing Then Continue For
                    If current.IsMerged(rowEntry.Key, column) Then Continue For
                    Dim text As String = Convert.ToString(cell.Value, CultureInfo.CurrentCulture)
                    If TypeOf cell.Value Is Double AndAlso cell.Style IsNot Nothing AndAlso cell.Style.FormatCode IsNot Nothing Then text = cell.Style.FormatCode
                    Dim characters As Integer = text.Split(ControlChars.Lf).Max(Function(line) line.TrimEnd(ControlChars.Cr).Length)
                    Dim factor As Double = 1.15
                    If cell.Style IsNot Nothing Then
                        If cell.Style.Font.FontSize > 0 Then factor *= cell.Style.Font.FontSize / 11
                        If cell.Style.Font.Bold Then factor *= 1.1
                    End If
                    width = Math.Max(width, characters * factor + 2)
                Next
                If width > 0 Then current.ColumnWidths(column) = Math.Round(Math.Min(width, 255), 2)
            Next
        End Sub

        Public Sub FreezePanes(numberOfTopMostRows As Integer, numberOfLeftMostColumns As Integer)
            current.FrozenRows = numberOfTopMostRows
            current.FrozenColumns = numberOfLeftMostColumns
        End Sub

        ' One auto filter per sheet; a later call replaces it.
        Public Function Filter(startRowIndex As Integer, startColumnIndex As Integer, endRowIndex As Integer, endColumnIndex As Integer) As Boolean
            current.Filter = {startRowIndex, startColumnIndex, Math.Max(startRowIndex, endRowIndex), Math.Max(startColumnIndex, endColumnIndex)}
            Return True
        End Function

        ' Raises the outline level of the rows by one (Excel allows 7).
        Public Function GroupRows(startRowIndex As Integer, endRowIndex As Integer) As Boolean
            For rowIndex As Integer = startRowIndex To endRowIndex
                Dim row As SLRow = current.GetRow(rowIndex)
                row.OutlineLevel = Math.Min(row.OutlineLevel + 1, 7)
            Next
            Return True
        End Function

        ' rowIndex is the row just after the group: the group's rows are hidden and that row is
        ' marked collapsed.
        Public Function CollapseRows(rowIndex As Integer) As Boolean
            Dim above As SLRow = Nothing
            If Not current.Rows.TryGetValue(rowIndex - 1, above) OrElse above.OutlineLevel = 0 Then Return False
            Dim level As Integer = above.OutlineLevel
            Dim index As Integer = rowIndex - 1
            Dim row As SLRow = Nothing
            While current.Rows.TryGetValue(index, row) AndAlso row.OutlineLevel >= level
                row.Hidden = True
                index -= 1
            End While
            current.GetRow(rowIndex).Collapsed = True
            Return True
        End Function

        ' False when the range is one cell or overlaps a merged range.
        Public Function MergeWorksheetCells(startRowIndex As Integer, startColumnIndex As Integer, endRowIndex As Integer, endColumnIndex As Integer) As Boolean
            If endRowIndex < startRowIndex OrElse endColumnIndex < startColumnIndex Then Return False
            If startRowIndex = endRowIndex AndAlso startColumnIndex = endColumnIndex Then Return False
            If current.Merges.Any(Function(m) startRowIndex <= m(2) AndAlso endRowIndex >= m(0) AndAlso startColumnIndex <= m(3) AndAlso endColumnIndex >= m(1)) Then Return False
            current.Merges.Add({startRowIndex, startColumnIndex, endRowIndex, endColumnIndex})
            Return True
        End Function

        ' The address is a place in the workbook, such as 'Sheet Name'!A1.
        Public Function InsertHyperlink(rowIndex As Integer, columnIndex As Integer, hyperlinkType As SLHyperlinkTypeValues, address As String) As Boolean
            ' The linked cell exists in the sheet even when it has no value yet.
            current.GetCell(rowIndex, columnIndex)
            ' The hyperlinkType argument is ignored in this stub, and every address is kept as a
            ' place in the workbook, unlike SpreadsheetLight, where that argument also selects
            ' web, file and e-mail links.
            current.Hyperlinks(CellReference(rowIndex, columnIndex)) = address
            Return True
        End Function

        Public Function InsertPicture(picture As SLPicture) As Boolean
            current.Pictures.Add(picture)
            Return True
        End Function

        Friend Shared Function ColumnName(columnIndex As Integer) As String
            Dim name As String = ""
            While columnIndex > 0
                name = ChrW(65 + (columnIndex - 1) Mod 26) & name
                columnIndex = (columnIndex - 1) \ 26
            End While
            Return name
        End Function

        Friend Shared Function CellReference(rowIndex As Integer, columnIndex As Integer) As String
            Return ColumnName(columnIndex) & rowIndex.ToString(CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
