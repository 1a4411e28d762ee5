' Stand-in for SpreadsheetLight (not served here), writing through DocumentFormat.OpenXml:
' SaveAs writes the in-memory sheets, styles and pictures as a real .xlsx package.
Imports System.Globalization
Imports System.IO
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports SpreadsheetLight.Drawing
Imports A = DocumentFormat.OpenXml.Drawing
Imports Xdr = DocumentFormat.OpenXml.Drawing.Spreadsheet

Namespace SpreadsheetLight

    Partial Public Class SLDocument

        Public Sub SaveAs(fileName As String)
            Using package As SpreadsheetDocument = SpreadsheetDocument.Create(fileName, SpreadsheetDocumentType.Workbook)
                Dim workbookPart As WorkbookPart = package.AddWorkbookPart()
                Dim styles As New SLStyleTable
                Dim strings As New SLStringTable
                Dim sheetList As New Sheets
                Dim definedNames As New DefinedNames

                For index As Integer = 0 To sheets.Count - 1
                    Dim sheet As SLSheet = sheets(index)
                    Dim worksheetPart As WorksheetPart = workbookPart.AddNewPart(Of WorksheetPart)()
                    worksheetPart.Worksheet = BuildWorksheet(sheet, sheet Is current, worksheetPart, styles, strings)
                    sheetList.Append(New Sheet With {.Name = sheet.Name, .SheetId = CUInt(index + 1), .Id = workbookPart.GetIdOfPart(worksheetPart)})
                    If sheet.Filter IsNot Nothing Then
                        Dim range As String = "'" & sheet.Name.Replace("'", "''") & "'!" & AbsoluteReference(sheet.Filter(0), sheet.Filter(1)) & ":" & AbsoluteReference(sheet.Filter(2), sheet.Filter(3))
                        definedNames.Append(New DefinedName(range) With {.Name = "_xlnm._FilterDatabase", .LocalSheetId = CUInt(index), .Hidden = True})
                    End If
                Next

                workbookPart.Workbook = New Workbook(New BookViews(New WorkbookView With {.ActiveTab = CUInt(sheets.IndexOf(current))}), sheetList)
                If definedNames.HasChildren Then workbookPart.Workbook.Append(definedNames)

                workbookPart.AddNewPart(Of SharedStringTablePart)().SharedStringTable = strings.ToSharedStringTable()
                workbookPart.AddNewPart(Of WorkbookStylesPart)().Stylesheet = styles.ToStylesheet()

                package.PackageProperties.Title = DocumentProperties.Title
                package.PackageProperties.Subject = DocumentProperties.Subject
                package.PackageProperties.Creator = DocumentProperties.Creator
                package.PackageProperties.Description = DocumentProperties.Description
                package.PackageProperties.Created = DateTime.Now
            End Using
        End Sub

        Private Shared Function AbsoluteReference(rowIndex As Integer, columnIndex As Integer) As String
            Return "$" & ColumnName(columnIndex) & "$" & rowIndex.ToString(CultureInfo.InvariantCulture)
        End Function

        Private Shared Function BuildWorksheet(sheet As SLSheet, selected As Boolean, worksheetPart As WorksheetPart, styles As SLStyleTable, strings As SLStringTable) As Worksheet
            Dim worksheet As New Worksheet

            Dim view As New SheetView With {.WorkbookViewId = 0UI}
            If selected Then view.TabSelected = True
            If sheet.FrozenRows > 0 OrElse sheet.FrozenColumns > 0 Then
                Dim pane As New Pane With {.TopLeftCell = CellReference(sheet.FrozenRows + 1, sheet.FrozenColumns + 1), .State = PaneStateValues.Frozen}
                If sheet.FrozenColumns > 0 Then pane.HorizontalSplit = sheet.FrozenColumns
                If sheet.FrozenRows > 0 Then pane.VerticalSplit = sheet.FrozenRows
                If sheet.FrozenRows > 0 AndAlso sheet.FrozenColumns > 0 Then
                    pane.ActivePane = PaneValues.BottomRight
                ElseIf sheet.FrozenRows > 0 Then
                    pane.ActivePane = PaneValues.BottomLeft
                Else
                    pane.ActivePane = PaneValues.TopRight
                End If
                view.Append(pane, New Selection With {.Pane = pane.ActivePane.Value})
            End If
            worksheet.Append(New SheetViews(view))

            Dim formatProperties As New SheetFormatProperties With {.DefaultRowHeight = 15}
            Dim outlineLevel As Integer = If(sheet.Rows.Count = 0, 0, sheet.Rows.Values.Max(Function(r) r.OutlineLevel))
            If outlineLevel > 0 Then formatProperties.OutlineLevelRow = CByte(outlineLevel)
            worksheet.Append(formatProperties)

            Dim columnIndexes As List(Of Integer) = sheet.ColumnWidths.Keys.Union(sheet.ColumnStyles.Keys).OrderBy(Function(c) c).ToList()
            If columnIndexes.Count > 0 Then
                Dim columns As New Columns
                For Each columnIndex As Integer In columnIndexes
                    Dim width As Double
                    Dim column As New Column With {.Min = CUInt(columnIndex), .Max = CUInt(columnIndex)}
                    If sheet.ColumnWidths.TryGetValue(columnIndex, width) Then
                        column.Width = width
                        column.CustomWidth = True
                    Else
                        column.Width = DefaultColumnWidth
                    End If
                    Dim style As SLStyle = Nothing
                    If sheet.ColumnStyles.TryGetValue(columnIndex, style) Then column.Style = styles.IndexOf(style)
                    columns.Append(column)
                Next
                worksheet.Append(columns)
            End If

            Dim sheetData As New SheetData
            For Each rowEntry In sheet.Rows
                Dim source As SLRow = rowEntry.Value
                Dim row As New Row With {.RowIndex = CUInt(rowEntry.Key)}
                If source.Height > 0 Then
                    row.Height = source.Height
                    row.CustomHeight = True
                End If
                If source.Style IsNot Nothing Then
                    row.StyleIndex = styles.IndexOf(source.Style)
                    row.CustomFormat = True
                End If
                If source.OutlineLevel > 0 Then row.OutlineLevel = CByte(source.OutlineLevel)
                If source.Hidden Then row.Hidden = True
                If source.Collapsed Then row.Collapsed = True
                For Each cellEntry In source.Cells
                    Dim cell As New Cell With {.CellReference = CellReference(rowEntry.Key, cellEntry.Key)}
                    If cellEntry.Value.Style IsNot Nothing Then cell.StyleIndex = styles.IndexOf(cellEntry.Value.Style)
                    ' A cell value is written only for strings (as a shared-string index) and
                    ' doubles; any other type, such as a Boolean, leaves the cell with no value in
                    ' this stub, unlike SpreadsheetLight, which also writes Boolean cells.
                    If TypeOf cellEntry.Value.Value Is String Then
                        cell.DataType = CellValues.SharedString
                        cell.CellValue = New CellValue(strings.IndexOf(CStr(cellEntry.Value.Value)).ToString(CultureInfo.InvariantCulture))
                    ElseIf TypeOf cellEntry.Value.Value Is Double Then
                        cell.CellValue = New CellValue(CDbl(cellEntry.Value.Value).ToString("R", CultureInfo.InvariantCulture))
                    End If
                    row.Append(cell)
                Next
                sheetData.Append(row)
            Next
            worksheet.Append(sheetData)

            If sheet.Filter IsNot Nothing Then
                worksheet.Append(New AutoFilter With {.Reference = CellReference(sheet.Filter(0), sheet.Filter(1)) & ":" & CellReference(sheet.Filter(2), sheet.Filter(3))})
            End If

            If sheet.Merges.Count > 0 Then
                Dim mergeCells As New MergeCells
                For Each m As Integer() In sheet.Merges
                    mergeCells.Append(New MergeCell With {.Reference = CellReference(m(0), m(1)) & ":" & CellReference(m(2), m(3))})
                Next
                worksheet.Append(mergeCells)
            End If

            If sheet.Hyperlinks.Count > 0 Then
                Dim hyperlinks As New Hyperlinks
                For Each link In sheet.Hyperlinks
                    hyperlinks.Append(New Hyperlink With {.Reference = link.Key, .Location = link.Value})
                Next
                worksheet.Append(hyperlinks)
            End If

            worksheet.Append(New PageMargins With {.Left = 0.7, .Right = 0.7, .Top = 0.75, .Bottom = 0.75, .Header = 0.3, .Footer = 0.3})

            If sheet.Pictures.Count > 0 Then
                Dim drawingsPart As DrawingsPart = worksheetPart.AddNewPart(Of DrawingsPart)()
                drawingsPart.WorksheetDrawing = BuildDrawing(sheet, drawingsPart)
                worksheet.Append(New DocumentFormat.OpenXml.Spreadsheet.Drawing With {.Id = worksheetPart.GetIdOfPart(drawingsPart)})
            End If

            Return worksheet
        End Function

        ' Each picture is anchored at one cell with an offset into it and a fixed size.
        Private Shared Function BuildDrawing(sheet As SLSheet, drawingsPart As DrawingsPart) As Xdr.WorksheetDrawing
            Const EmuPerPixel As Long = 9525
            Const EmuPerPoint As Long = 12700
            Dim drawing As New Xdr.WorksheetDrawing
            drawing.AddNamespaceDeclaration("a", "http://schemas.openxmlformats.org/drawingml/2006/main")
            drawing.AddNamespaceDeclaration("r", "http://schemas.openxmlformats.org/officeDocument/2006/relationships")
            Dim id As UInteger = 1
            For Each picture As SLPicture In sheet.Pictures
                Dim imagePart As ImagePart = drawingsPart.AddImagePart(picture.ImageType)
                Using stream As New MemoryStream(picture.Data)
                    imagePart.FeedData(stream)
                End Using

                Dim rowIndex As Integer = CInt(System.Math.Floor(picture.Top))
                Dim columnIndex As Integer = CInt(System.Math.Floor(picture.Left))
                Dim row As SLRow = Nothing
                Dim rowHeight As Double = If(sheet.Rows.TryGetValue(rowIndex + 1, row) AndAlso row.Height > 0, row.Height, 15)
                Dim columnWidth As Double = DefaultColumnWidth
                sheet.ColumnWidths.TryGetValue(columnIndex + 1, columnWidth)
                Dim rowOffset As Long = CLng((picture.Top - rowIndex) * rowHeight * EmuPerPoint)
                Dim columnOffset As Long = CLng((picture.Left - columnIndex) * (columnWidth * 7 + 5) * EmuPerPixel)
                Dim cx As Long = picture.WidthInPixels * EmuPerPixel
                Dim cy As Long = picture.HeightInPixels * EmuPerPixel

                drawing.Append(New Xdr.OneCellAnchor(
                    New Xdr.FromMarker(New Xdr.ColumnId(columnIndex.ToString(CultureInfo.InvariantCulture)),
                                       New Xdr.ColumnOffset(columnOffset.ToString(CultureInfo.InvariantCulture)),
                                       New Xdr.RowId(rowIndex.ToString(CultureInfo.InvariantCulture)),
                                       New Xdr.RowOffset(rowOffset.ToString(CultureInfo.InvariantCulture))),
                    New Xdr.Extent With {.Cx = cx, .Cy = cy},
                    New Xdr.Picture(
                        New Xdr.NonVisualPictureProperties(
                            New Xdr.NonVisualDrawingProperties With {.Id = id, .Name = "Picture " & id.ToString(CultureInfo.InvariantCulture)},
                            New Xdr.NonVisualPictureDrawingProperties(New A.PictureLocks With {.NoChangeAspect = True})),
                        New Xdr.BlipFill(New A.Blip With {.Embed = drawingsPart.GetIdOfPart(imagePart)}, New A.Stretch(New A.FillRectangle())),
                        New Xdr.ShapeProperties(
                            New A.Transform2D(New A.Offset With {.X = 0, .Y = 0}, New A.Extents With {.Cx = cx, .Cy = cy}),
                            New A.PresetGeometry(New A.AdjustValueList()) With {.Preset = A.ShapeTypeValues.Rectangle})),
                    New Xdr.ClientData()))
                id += 1UI
            Next
            Return drawing
        End Function

    End Class

    ' The workbook's shared strings, each kept once.
    Friend Class SLStringTable
        Private ReadOnly items As New List(Of String)
        Private ReadOnly indexes As New Dictionary(Of String, Integer)

        Public Function IndexOf(text As String) As Integer
            Dim index As Integer
            If Not indexes.TryGetValue(text, index) Then
                index = items.Count
                items.Add(text)
                indexes.Add(text, index)
            End If
            Return index
        End Function

        Public Function ToSharedStringTable() As SharedStringTable
            Dim table As New SharedStringTable With {.Count = CUInt(items.Count), .UniqueCount = CUInt(items.Count)}
            For Each text As String In items
                table.Append(New SharedStringItem(New Text(text) With {.Space = SpaceProcessingModeValues.Preserve}))
            Next
            Return table
        End Function
    End Class

    ' The stylesheet: each distinct style becomes one cell format, sharing fonts, fills and
    ' number formats. Index 0 of each list is Excel's default.
    Friend Class SLStyleTable
        Private ReadOnly fonts As New List(Of OpenXmlElement) From {MakeFont(New SLFont)}
        Private ReadOnly fontIndexes As New Dictionary(Of String, UInteger)
        Private ReadOnly fills As New List(Of OpenXmlElement) From {
            New Fill(New PatternFill With {.PatternType = PatternValues.None}),
            New Fill(New PatternFill With {.PatternType = PatternValues.Gray125})}
        Private ReadOnly fillIndexes As New Dictionary(Of String, UInteger)
        Private ReadOnly numberFormats As New Dictionary(Of String, UInteger)
        Private ReadOnly cellFormats As New List(Of OpenXmlElement) From {New CellFormat With {.NumberFormatId = 0UI, .FontId = 0UI, .FillId = 0UI, .BorderId = 0UI, .FormatId = 0UI}}
        Private ReadOnly cellFormatIndexes As New Dictionary(Of String, UInteger)

        Public Function IndexOf(style As SLStyle) As UInteger
            Dim key As String = style.Key()
            Dim index As UInteger
            If cellFormatIndexes.TryGetValue(key, index) Then Return index

            Dim format As New CellFormat With {.NumberFormatId = 0UI, .FontId = 0UI, .FillId = 0UI, .BorderId = 0UI, .FormatId = 0UI}
            If style.Font.IsSet Then
                format.FontId = Lookup(fontIndexes, fonts, style.Font.Key(), Function() MakeFont(style.Font))
                format.ApplyFont = True
            End If
            If style.Fill.PatternType.HasValue Then
                format.FillId = Lookup(fillIndexes, fills, style.Fill.Key(), Function() MakeFill(style.Fill))
                format.ApplyFill = True
            End If
            ' The only border a style can ask for here is the fixed thin grey note border at index
            ' 1, unlike SpreadsheetLight, whose styles can carry any border settings and write
            ' them to the stylesheet.
            If style.NoteBorder Then
                format.BorderId = 1UI
                format.ApplyBorder = True
            End If
            If style.FormatCode IsNot Nothing AndAlso style.FormatCode <> "General" Then
                Dim formatId As UInteger
                If Not numberFormats.TryGetValue(style.FormatCode, formatId) Then
                    formatId = CUInt(164 + numberFormats.Count)
                    numberFormats.Add(style.FormatCode, formatId)
                End If
                format.NumberFormatId = formatId
                format.ApplyNumberFormat = True
            End If
            If style.HorizontalAlignment.HasValue OrElse style.VerticalAlignment.HasValue OrElse style.WrapText.HasValue Then
                Dim alignment As New Alignment
                If style.HorizontalAlignment.HasValue Then alignment.Horizontal = style.HorizontalAlignment.Value
                If style.VerticalAlignment.HasValue Then alignment.Vertical = style.VerticalAlignment.Value
                If style.WrapText.HasValue Then alignment.WrapText = style.WrapText.Value
                format.Append(alignment)
                format.ApplyAlignment = True
            End If

            index = CUInt(cellFormats.Count)
            cellFormats.Add(format)
            cellFormatIndexes.Add(key, index)
            Return index
        End Function

        Private Shared Function Lookup(indexes As Dictionary(Of String, UInteger), list As List(Of OpenXmlElement), key As String, make As Func(Of OpenXmlElement)) As UInteger
            Dim index As UInteger
            If Not indexes.TryGetValue(key, index) Then
                index = CUInt(list.Count)
                list.Add(make())
                indexes.Add(key, index)
            End If
            Return index
        End Function

        Private Shared Function MakeFont(font As SLFont) As Font
            Dim result As New Font
            If font.Bold Then result.Append(New Bold)
            If font.Underline Then result.Append(New Underline)
            result.Append(New FontSize With {.Val = If(font.FontSize > 0, font.FontSize, 11)})
            If font.Color IsNot Nothing Then result.Append(New Color With {.Rgb = "FF" & font.Color})
            result.Append(New FontName With {.Val = If(font.FontName, "Calibri")})
            result.Append(New FontFamilyNumbering With {.Val = 2})
            Return result
        End Function

        Private Shared Function MakeFill(fill As SLFill) As Fill
            Dim pattern As New PatternFill With {.PatternType = fill.PatternType.Value}
            If fill.ForegroundColor IsNot Nothing Then
                pattern.Append(New ForegroundColor With {.Rgb = "FF" & fill.ForegroundColor}, New BackgroundColor With {.Indexed = 64UI})
            End If
            Return New Fill(pattern)
        End Function

        Private Shared Function MakeBorder(color As String) As Border
            Dim edges As BorderPropertiesType() = {New LeftBorder, New RightBorder, New TopBorder, New BottomBorder}
            If color IsNot Nothing Then
                For Each edge As BorderPropertiesType In edges
                    edge.Style = BorderStyleValues.Thin
                    edge.Append(New Color With {.Rgb = "FF" & color})
                Next
            End If
            Dim border As New Border(edges)
            border.Append(New DiagonalBorder)
            Return border
        End Function

        Public Function ToStylesheet() As Stylesheet
            Dim stylesheet As New Stylesheet
            If numberFormats.Count > 0 Then
                Dim formats As New NumberingFormats With {.Count = CUInt(numberFormats.Count)}
                For Each entry In numberFormats
                    formats.Append(New NumberingFormat With {.NumberFormatId = entry.Value, .FormatCode = entry.Key})
                Next
                stylesheet.Append(formats)
            End If
            stylesheet.Append(New Fonts(fonts) With {.Count = CUInt(fonts.Count)})
            stylesheet.Append(New Fills(fills) With {.Count = CUInt(fills.Count)})
            ' Border 1 is the thin grey one of Excel's Note style.
            stylesheet.Append(New Borders(MakeBorder(Nothing), MakeBorder("B2B2B2")) With {.Count = 2UI})
            stylesheet.Append(New CellStyleFormats(New CellFormat With {.NumberFormatId = 0UI, .FontId = 0UI, .FillId = 0UI, .BorderId = 0UI}) With {.Count = 1UI})
            stylesheet.Append(New CellFormats(cellFormats) With {.Count = CUInt(cellFormats.Count)})
            stylesheet.Append(New CellStyles(New CellStyle With {.Name = "Normal", .FormatId = 0UI, .BuiltinId = 0UI}) With {.Count = 1UI})
            Return stylesheet
        End Function
    End Class

End Namespace
