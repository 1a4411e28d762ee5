' Builds the Active Directory assessment workbook with SpreadsheetLight, then patches the saved
' file with the Open XML SDK. InformationExport creates the document and fills the shared
' module-level SLStyle fields from the Get...Style functions. It then writes the Executive Summary
' sheet and calls the per-area summary modules in a fixed order. Finally it saves a timestamped
' file, reopens it to put outline summary rows above their detail rows, and launches it. Every
' sheet writer reads the shared styles, so they must be filled before any sheet is written.
' CreateClassWorkSheet, the report banners, column-letter conversion and risk colouring are shared
' helpers for sheet writers.
Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports SpreadsheetLight
Imports SpreadsheetLight.Drawing

Module InformationExportModule

    ''' <summary>
    ''' Executive Summary write cursor, as row and column pairs held at module level.
    ''' InformationExport resets all four to 4 (cell D4) before any sheet is written, and nothing
    ''' else in this module reads or changes them.
    ''' </summary>
    Public int_SE_InitialRow As Integer
    Public int_SE_CurrentRow As Integer
    Public int_SE_InitialColumn As Integer
    Public int_SE_CurrentColumn As Integer
    ''' <summary>
    ''' Shared cell styles, assigned once per export by InformationExport from the matching
    ''' Get...Style function and then read by the sheet writers. They stay Nothing until that
    ''' assignment runs, and each one is built from the document passed to its getter.
    ''' </summary>
    Public stHeaderRowCellStyle As SLStyle
    Public stUsualCellStyle As SLStyle
    Public stEvenRowCellStyle As SLStyle
    Public stOddRowCellStyle As SLStyle
    Public stHeaderTableCellStyle As SLStyle
    Public stTotalsRowCellStyle As SLStyle
    Public stPercentageStyle As SLStyle
    Public stRightAlignStyle As SLStyle
    Public stDateStyle As SLStyle
    Public stVerticalCenterAlignStyle As SLStyle
    Public stHorizontalCenterAlignStyle As SLStyle
    Public stHorizontalVerticalCenterAlignStyle As SLStyle
    Public stHorizontalLeftVerticalCenterAlignStyle As SLStyle
    Public stGoBackCellStyle As SLStyle
    Public stGoForwardCellStyle As SLStyle
    Public stWrapTextCellStyle As SLStyle

    ''' <summary>
    ''' Sheet titles. strExecutiveSummary names the first sheet, is selected before saving and
    ''' switches InsertReportHeader_ to its summary layout; the other titles are not read in this
    ''' module.
    ''' </summary>
    Public strExecutiveSummary As String = "Executive Summary"
    Public strForestES As String = "Forest"
    Public strUserES As String = "Users"
    Public strGroupES As String = "Groups"
    Public strComputerES As String = "Computers"
    Public strOrganizationalUnitES As String = "Organizational Units"
    Public strExchangeDeviceES As String = "Exchange Devices"

    ''' <summary>
    ''' Runs one full export: styles, validation, the seven sheet writers, save, Open XML
    ''' post-processing and opening the file. PublicVariables.intNumberOfReportsGenerated is raised
    ''' after each sheet writer, after SaveAs and after post-processing, nine times on a run with no
    ''' exception. Exceptions are logged through InsertErrorLog. The early return for an empty
    ''' inventory also hides the reports progress panel.
    ''' </summary>
    Public Sub InformationExport()

        Dim xlsxSDFile As SLDocument
        ' Declared outside the Try and set to Nothing so the Catch block can tell whether the Open
        ' XML package was opened and dispose it.
        Dim xlsxFile As SpreadsheetDocument = Nothing

        Try
            'Create a new XLSX file
            xlsxSDFile = New SLDocument

            ' These must be assigned before CreateExcutiveSummary and the summary modules run,
            ' because InsertReportHeader_ and the row styling read these module fields instead of
            ' creating their own styles.
            stHeaderRowCellStyle = GetHeaderRowCellStyle(xlsxSDFile)
            stUsualCellStyle = GetUsualCellStyle(xlsxSDFile)
            stEvenRowCellStyle = GetEvenRowCellStyle(xlsxSDFile)
            stOddRowCellStyle = GetOddRowCellStyle(xlsxSDFile)
            stDateStyle = GetDateStyle(xlsxSDFile)
            stHeaderTableCellStyle = GetHeaderTableCellStyle(xlsxSDFile)
            stTotalsRowCellStyle = GetTotalsRowCellStyle(xlsxSDFile)
            stPercentageStyle = GetPercentageStyle(xlsxSDFile)
            stRightAlignStyle = GetRightAlignStyle(xlsxSDFile)
            stVerticalCenterAlignStyle = GetVerticalCenterAlignStyle(xlsxSDFile)
            stHorizontalCenterAlignStyle = GetHorizontalCenterAlignStyle(xlsxSDFile)
            stHorizontalVerticalCenterAlignStyle = GetHorizontalVerticalCenterAlignStyle(xlsxSDFile)
            stHorizontalLeftVerticalCenterAlignStyle = GetHorizontalLeftVerticalCenterAlignStyle(xlsxSDFile)
            stGoBackCellStyle = GetGoBackCellStyle(xlsxSDFile)
            stGoForwardCellStyle = GetGoForwardCellStyle(xlsxSDFile)
            stWrapTextCellStyle = GetWrapTextCellStyle(xlsxSDFile)

            'Getting the information to validate (IDInventory and DBRecordset)
            Dim intIDInventory As Integer = PublicVariables.lngIDInventory
            '-- ClassSchemasList
            Dim ClassSchemasList As New List(Of PublicVariables.ClassSchemaObjects)
            ' The list created on the line above is replaced here. Its per-class object counts
            ' feed both the emptiness check and the Executive Summary table.
            ClassSchemasList = GetListOfSchemaObjects()

            'Validating the information to continue
            If intIDInventory = 0 _
                Or ClassSchemasList.Count = 0 Then
                ' Or evaluates both conditions. Either a zero inventory ID or no schema classes
                ' stops the export before any sheet is written, so no file is saved or opened.
                MessageBox.Show(FrmMain, "Can't create the report." & vbCr & vbCr & "The Active Directory inventory is empty!")
                FrmMain.HideReportsProgressPanel()
                FrmMain.EnableAllButtons()
                Exit Sub
            End If

            '--STARTING THE PROCESS 
            ' The Executive Summary cursor starts at D4 in every report, even when the Forest
            ' sheet stops before setting it.
            int_SE_InitialRow = 4
            int_SE_CurrentRow = 4
            int_SE_InitialColumn = 4
            int_SE_CurrentColumn = 4
            '--Create Executive Summary Worksheet
            CreateExcutiveSummary(xlsxSDFile, ClassSchemasList)
            ' The Executive Summary is written first and moved to position 1 by
            ' CreateExcutiveSummary. The area summaries below then run in this fixed order against
            ' the same document.
            PublicVariables.intNumberOfReportsGenerated += 1

            '--Create Forest, Domain and Trusts Worksheets
            ForestExecutiveSummary.CreateForestExecutiveSummary(xlsxSDFile)
            PublicVariables.intNumberOfReportsGenerated += 1

            UsersExecutiveSummary.CreateUsersExecutiveSummary(xlsxSDFile)
            PublicVariables.intNumberOfReportsGenerated += 1

            GroupsExecutiveSummary.CreateGroupsExecutiveSummary(xlsxSDFile)
            PublicVariables.intNumberOfReportsGenerated += 1

            ComputersExecutiveSummary.CreateComputersExecutiveSummary(xlsxSDFile)
            PublicVariables.intNumberOfReportsGenerated += 1

            OrganizationalUnitsExecutiveSummary.CreateOrganizationalUnitsExecutiveSummary(xlsxSDFile)
            PublicVariables.intNumberOfReportsGenerated += 1

            ExchangeDevicesExecutiveSummary.CreateExchangeDevicesExecutiveSummary(xlsxSDFile)
            PublicVariables.intNumberOfReportsGenerated += 1

            'Go to first worksheet
            xlsxSDFile.SelectWorksheet(strExecutiveSummary)

            'Save the new XLSX file with a new file name
            Dim strXlsxReportFile As String = "Report.-."

            'Adding year (Now.Year) to the file name
            strXlsxReportFile += Now.Year.ToString
            'Adding month (Now.Month) to the file name
            strXlsxReportFile += If(Now.Month <= 9, "0" + Now.Month.ToString, Now.Month.ToString)
            'Adding day (Now.Day) to the file name
            strXlsxReportFile += If(Now.Day <= 9, "0" + Now.Day.ToString, Now.Day.ToString) + ".-."
            'Adding hour (Now.Hour) to the file name
            strXlsxReportFile += If(Now.Hour <= 9, "0" + Now.Hour.ToString, Now.Hour.ToString)
            'Adding minutes (Now.Minute) to the file name
            strXlsxReportFile += If(Now.Minute <= 9, "0" + Now.Minute.ToString, Now.Minute.ToString)
            'Adding seconds (Now.Seconds) to the file name
            strXlsxReportFile += If(Now.Second <= 9, "0" + Now.Second.ToString, Now.Second.ToString) + ".xlsx"

            ' The name follows the pattern Report.-.yyyyMMdd.-.HHmmss.xlsx, and the If checks
            ' above pad each part below 10 to two digits (month 3 becomes 03). The file goes under
            ' PublicVariables.strReportPath joined with a backslash, so a trailing separator on
            ' that path would give a doubled backslash.
            Dim xlsxReportFilePath As String = PublicVariables.strReportPath + "\" + strXlsxReportFile

            'Setting Document Properties
            xlsxSDFile.DocumentProperties.Description = My.Application.Info.Description
            ' Title and Creator come from the assembly information, so they follow the
            ' application's assembly attributes, not the inventory.
            xlsxSDFile.DocumentProperties.Title = My.Application.Info.Description + " Report"
            xlsxSDFile.DocumentProperties.Creator = My.Application.Info.CompanyName + " (" + My.Application.Info.Copyright + ")"
            xlsxSDFile.DocumentProperties.Subject = "AD Security Assessment And Audit Report"

            'Saving the xlsx file
            xlsxSDFile.SaveAs(xlsxReportFilePath)
            ' SaveAs must run before SpreadsheetDocument.Open below, because the outline change is
            ' applied to the file on disk, not to the SLDocument in memory.
            PublicVariables.intNumberOfReportsGenerated += 1

            'Handling Outline Summary Colums and Rows parameters
            xlsxFile = SpreadsheetDocument.Open(xlsxReportFilePath, True)
            ' Open either returns the editable package or throws into the Catch. The same Nothing
            ' test also gates launching the file further down.
            If Not IsNothing(xlsxFile) Then
                Dim xlsxWorkbook As Workbook = xlsxFile.WorkbookPart.Workbook
                ' Every worksheet part in the package is patched, including the Executive Summary
                ' and the sheets added by the summary modules.
                Dim lstWksPrtFiles As List(Of WorksheetPart) = xlsxWorkbook.WorkbookPart.WorksheetParts.ToList

                'Searching for XML files
                For Each wksPrt As WorksheetPart In lstWksPrtFiles
                    'Summary Rows BELOW Detail is the default setting for spreadsheet applications. To change this setting to ABOVE in an XML spreadsheet, 
                    'set the summaryBelow attribute of the outlinePr element to 0 or "false".
                    'Summary Colums RIGHT of Detail is the default setting for spreadsheet applications. To change this setting to LEFT in an XML spreadsheet, 
                    'set the summaryRight attribute of the outlinePr element to 0 or "false".
                    Dim wksPrtDt As SheetProperties = wksPrt.Worksheet.SheetProperties

                    ' A sheet with no sheetPr element gets a new one holding only outlinePr with
                    ' summaryBelow false, so grouped rows show their summary row above the detail.
                    If IsNothing(wksPrtDt) Then
                        wksPrtDt = New SheetProperties With {.OutlineProperties = New OutlineProperties}
                        wksPrtDt.OutlineProperties.SummaryBelow = False
                        wksPrt.Worksheet.SheetProperties = wksPrtDt
                    Else
                        ' An existing sheetPr keeps its other children, but any outlinePr already
                        ' in it is replaced whole. Outline flags set earlier, such as
                        ' summaryRight, fall back to their defaults.
                        wksPrtDt.OutlineProperties = New OutlineProperties With {.SummaryBelow = False}
                        wksPrt.Worksheet.SheetProperties = wksPrtDt
                    End If
                Next

                ' The workbook part is saved first, then the package. Disposing closes the file
                ' before Process.Start hands it to another program.
                xlsxWorkbook.Save()
                xlsxFile.Save()
                xlsxFile.Dispose()
            End If

            ' xlsxFile still refers to the disposed package here, so the Nothing test below only
            ' shows that Open succeeded. Process.Start then opens the path with the program
            ' associated with the .xlsx extension.
            PublicVariables.intNumberOfReportsGenerated += 1


            '--OPENING REPORT FILE
            If Not IsNothing(xlsxFile) Then
                'Opening the reporte file in the default program
                System.Diagnostics.Process.Start(xlsxReportFilePath)
            End If
        Catch ex As Exception
            ' Disposes the package when the exception came after Open, so the report file is not
            ' left held open by this process.
            If Not IsNothing(xlsxFile) Then
                xlsxFile.Dispose()
            End If
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
            FrmMain.EnableAllButtons()
        End Try
        ' Runs on the success path and again after the Catch block. The early empty-inventory
        ' return skips it and enables the buttons itself.
        FrmMain.EnableAllButtons()

    End Sub

    ''' <summary>
    ''' Writes the Executive Summary sheet. It is a two-column table of object counts for users,
    ''' computers, groups, organizational units, Exchange ActiveSync devices and all other classes
    ''' combined, starting at row 4 under the report banner.
    ''' </summary>
    Public Sub CreateExcutiveSummary(xlsxSDFile As SLDocument, lstADObjectType As List(Of PublicVariables.ClassSchemaObjects))

        Try
            Dim intCellRow, intRowContCnt As Integer

            ' A new SLDocument starts with a sheet named Sheet1, which is renamed and reused as
            ' the summary. If that sheet is missing, a new sheet is added instead. In either case
            ' the summary becomes the current sheet for the writes below.
            If xlsxSDFile.SelectWorksheet("Sheet1") Then
                xlsxSDFile.RenameWorksheet("Sheet1", strExecutiveSummary)
            Else
                xlsxSDFile.AddWorksheet(strExecutiveSummary)
            End If

            'Move the Executive Summary Worksheet to position 1
            xlsxSDFile.MoveWorksheet(strExecutiveSummary, 1)

            ' Passing strExecutiveSummary as the report name makes InsertReportHeader_ write the
            ' domain and inventory date line in row 2 across columns 1 to 6. The empty link
            ' argument is not used on that branch.
            InsertReportHeader_(xlsxSDFile, strExecutiveSummary, "", 1, 6, 1)

            ' Row 3 stays blank between the banner and the table.
            intCellRow = 4

            xlsxSDFile.SetCellValue(intCellRow, 1, "AD Objects")
            ' Widths are first sized to the title text in bold Consolas 11; AutoFitColumn after
            ' the last row may change them to suit the data.
            xlsxSDFile.SetColumnWidth(1, GetColumnWidth("Consolas", 11, "AD Objects", True))
            xlsxSDFile.SetCellValue(intCellRow, 2, "Number")
            xlsxSDFile.SetColumnWidth(2, GetColumnWidth("Consolas", 11, "Number", True))
            xlsxSDFile.SetCellStyle(intCellRow, 1, intCellRow, 2, stHeaderRowCellStyle)
            intCellRow += 1

            'Searching the AD classSchema values
            Dim intNumUserObjects As Integer = 0
            For Each objADObject As PublicVariables.ClassSchemaObjects In lstADObjectType
                intNumUserObjects += objADObject.NumADObjects
            Next

            intRowContCnt = 1

            ' Get the number of objects for each class
            Dim numUsers As Integer = 0
            Dim numComputers As Integer = 0
            Dim numGroups As Integer = 0
            Dim numOrganizationalUnits As Integer = 0
            Dim numExchangeDevices As Integer = 0
            Dim numOtherObjects As Integer = 0
            For Each objADObject As PublicVariables.ClassSchemaObjects In lstADObjectType
                ' Class names are compared case-insensitively by upper-casing both sides. The five
                ' named classes take their count by assignment, so a class listed twice keeps its
                ' last count, while every other class is added to numOtherObjects. Example: user
                ' 120, contact 5 and printQueue 3 give Users 120 and Other AD Objects 8.
                Select Case objADObject.SchemaClassName.ToUpper
                    Case "user".ToUpper
                        numUsers = objADObject.NumADObjects
                    Case "computer".ToUpper
                        numComputers = objADObject.NumADObjects
                    Case "group".ToUpper
                        numGroups = objADObject.NumADObjects
                    Case "organizationalUnit".ToUpper
                        numOrganizationalUnits = objADObject.NumADObjects
                    Case "msExchActiveSyncDevice".ToUpper
                        numExchangeDevices = objADObject.NumADObjects
                    Case Else
                        numOtherObjects += objADObject.NumADObjects
                End Select
            Next

            xlsxSDFile.SetCellValue(intCellRow, 1, "Users")
            ' Counts are written as numeric cells from their string form. Rows 5 to 10 alternate
            ' by row number: row 5 is odd and gets the Note-based odd style, row 6 gets the plain
            ' even style, and so on.
            xlsxSDFile.SetCellValueNumeric(intCellRow, 2, CStr(numUsers))
            If intCellRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(intCellRow, 1, intCellRow, 2, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(intCellRow, 1, intCellRow, 2, stOddRowCellStyle)
            End If
            intCellRow += 1
            intRowContCnt += 1

            xlsxSDFile.SetCellValue(intCellRow, 1, "Computers")
            xlsxSDFile.SetCellValueNumeric(intCellRow, 2, CStr(numComputers))
            If intCellRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(intCellRow, 1, intCellRow, 2, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(intCellRow, 1, intCellRow, 2, stOddRowCellStyle)
            End If
            intCellRow += 1
            intRowContCnt += 1

            xlsxSDFile.SetCellValue(intCellRow, 1, "Groups")
            xlsxSDFile.SetCellValueNumeric(intCellRow, 2, CStr(numGroups))
            If intCellRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(intCellRow, 1, intCellRow, 2, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(intCellRow, 1, intCellRow, 2, stOddRowCellStyle)
            End If
            intCellRow += 1
            intRowContCnt += 1

            xlsxSDFile.SetCellValue(intCellRow, 1, "Organizational Units")
            xlsxSDFile.SetCellValueNumeric(intCellRow, 2, CStr(numOrganizationalUnits))
            If intCellRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(intCellRow, 1, intCellRow, 2, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(intCellRow, 1, intCellRow, 2, stOddRowCellStyle)
            End If
            intCellRow += 1
            intRowContCnt += 1

            xlsxSDFile.SetCellValue(intCellRow, 1, "Exchange Devices")
            xlsxSDFile.SetCellValueNumeric(intCellRow, 2, CStr(numExchangeDevices))
            If intCellRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(intCellRow, 1, intCellRow, 2, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(intCellRow, 1, intCellRow, 2, stOddRowCellStyle)
            End If
            intCellRow += 1
            intRowContCnt += 1

            xlsxSDFile.SetCellValue(intCellRow, 1, "Other AD Objects")
            xlsxSDFile.SetCellValueNumeric(intCellRow, 2, CStr(numOtherObjects))
            If intCellRow Mod 2 = 0 Then
                xlsxSDFile.SetCellStyle(intCellRow, 1, intCellRow, 2, stEvenRowCellStyle)
            Else
                xlsxSDFile.SetCellStyle(intCellRow, 1, intCellRow, 2, stOddRowCellStyle)
            End If
            ' AutoFit and the freeze run once, after the last row, so they cover the whole table.
            ' FreezePanes(4, 0) keeps rows 1 to 4, the banner and the column titles, in view while
            ' scrolling.
            xlsxSDFile.AutoFitColumn(1, 2)
            xlsxSDFile.FreezePanes(4, 0)
            intCellRow += 1
            intRowContCnt += 1

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Adds one table sheet per entry in lstADObjectType, where index 0 holds the sheet name and
    ''' index 1 the class ID. The property names become row 1, and the property values fill the rows
    ''' below, one row per object. Each sheet gets a header style, alternating row styles, a frozen
    ''' first row and an autofilter. Classes with no property names or no values get no sheet. An
    ''' exception stops the remaining classes and is logged.
    ''' </summary>
    Public Sub CreateClassWorkSheet(xlsxSDFile As SLDocument, intParamIDInventory As Integer, lstADObjectType As List(Of List(Of String)))

        ' Position in lstADObjectType, kept alongside the For Each so the current entry can be
        ' read by index. It advances at the end of every pass, whether or not a sheet was added.
        Dim lngWorkSheetClass As Long = 0

        Try
            For Each objADObject As List(Of String) In lstADObjectType

                'Getting the properties names of the class
                Dim lstObjPropNm As New List(Of String)
                ' The class ID at index 1 is converted with CLng, so a non-numeric entry throws
                ' into the Catch and ends the loop.
                lstObjPropNm = SelectRecords.GetObjectPropertiesNames(CInt(intParamIDInventory.ToString.Trim), CLng(lstADObjectType(lngWorkSheetClass)(1)))

                'Getting the properties values of the class
                Dim lstADObjProp As New List(Of List(Of String))
                ' Each value row holds the object identifier at index 0, the property name at
                ' index 1 and the value at index 2. Rows for one object must be consecutive,
                ' because a new table row starts whenever index 0 differs from the previous row.
                lstADObjProp = SelectRecords.GetObjectPropertiesValues(CInt(intParamIDInventory.ToString.Trim), CLng(lstADObjectType(lngWorkSheetClass)(1)))

                ' And evaluates both counts, and either list being empty means no sheet is added
                ' for this class.
                If lstObjPropNm.Count > 0 And lstADObjProp.Count > 0 Then

                    'Join the lists: lstObjPropNm (header) and lstADObjProp (values)
                    Dim lstADObjectInfo As New List(Of List(Of String)) From {lstObjPropNm}

                    Dim v_obgid As String = ""
                    Dim intNum As Integer = 0
                    Dim lstADObjFormatted As New List(Of String)

                    For Each strADObj In lstADObjProp
                        ' When the identifier changes, the finished row is stored and a fresh row
                        ' is started with one blank per header column. Before the first object
                        ' lstADObjFormatted is empty, so the Count test skips storing. Example:
                        ' rows (A,cn,x), (A,mail,y), (B,cn,z) give two table rows: A with x and y
                        ' in their columns, B with z.
                        If v_obgid <> strADObj(0) Then
                            If lstADObjFormatted.Count > 0 Then
                                lstADObjectInfo.Add(lstADObjFormatted)
                            End If

                            lstADObjFormatted = Nothing
                            lstADObjFormatted = New List(Of String)

                            For intNum = 0 To lstObjPropNm.Count - 1
                                lstADObjFormatted.Add("")
                            Next
                            v_obgid = strADObj(0)
                        End If

                        For intNum = 0 To (lstObjPropNm.Count - 1)
                            ' Stops at the first header whose trimmed name equals the trimmed
                            ' property name; that index selects the column. A second value for the
                            ' same property on one object overwrites the first.
                            If strADObj(1).Trim = lstObjPropNm(intNum).Trim Then
                                Exit For
                            End If
                        Next

                        ' Control characters 0x00-0x08, 0x0B, 0x0C and 0x0E-0x1F are replaced by "." because
                        ' XML 1.0 does not allow them in text, and cell values are written as XML.
                        ' 0x09, 0x0A and 0x0D are left as they are.
                        lstADObjFormatted(intNum) = Regex.Replace(strADObj(2), "[\x00-\x08\x0B\x0C\x0E-\x1F]", ".")
                    Next

                    ' The last object never meets an identifier change inside the loop, so its row
                    ' is stored here.
                    lstADObjectInfo.Add(lstADObjFormatted)

                    'Search the Worksheet name
                    Dim strRegistryName As String = lstADObjectType(lngWorkSheetClass)(0).ToString.Trim.ToUpper

                    'Worksheet names can not exceed the Excel 31 charaters rule
                    If strRegistryName.Length > 30 Then
                        ' The name is trimmed and upper-cased before this cut. Example: a
                        ' 35-character class name keeps only its first 30 characters.
                        strRegistryName = strRegistryName.Substring(0, 30)
                    End If

                    'Adding the work sheet
                    xlsxSDFile.AddWorksheet(strRegistryName)

                    '-- We start of creating the table header with it's appropriate style
                    Dim intRowContCnt As Integer = 1
                    ' 1-based row and column cursors into the new sheet. The column cursor goes
                    ' back to 1 at the start of every row.
                    Dim intColContCnt As Integer = 1

                    'Building the table rows and colums
                    For Each lstData In lstADObjectInfo
                        For Each txtData In lstData
                            If txtData.Trim.Length > 0 Then
                                ' A value becomes a number only if IsNumeric accepts it, it has no
                                ' spaces and it is at most 15 characters. Longer digit strings,
                                ' such as 18-digit identifiers, stay text instead of losing digits
                                ' to the 15 significant digits a spreadsheet number keeps. Values
                                ' IsDate accepts are stored with the same format as stDateStyle.
                                ' Blank or whitespace-only values leave the cell empty but still
                                ' use up a column.
                                If IsNumeric(txtData) And Not txtData.Contains(Chr(32)) And txtData.Length <= 15 Then
                                    xlsxSDFile.SetCellValueNumeric(intRowContCnt, intColContCnt, txtData)
                                Else
                                    If IsDate(txtData) Then
                                        xlsxSDFile.SetCellValue(intRowContCnt, intColContCnt, CDate(txtData), "dd/MM/yyyy HH:mm:ss")
                                        xlsxSDFile.SetCellStyle(intRowContCnt, intColContCnt, stDateStyle)
                                    Else
                                        xlsxSDFile.SetCellValue(intRowContCnt, intColContCnt, txtData.ToString)
                                    End If
                                End If
                            End If

                            If intRowContCnt = 1 Then
                                ' Column widths come from row 1 only, the property names measured
                                ' in bold Courier New 11, so longer values in lower rows may spill
                                ' past the column.
                                xlsxSDFile.SetColumnWidth(intColContCnt, GetColumnWidth("Courier New", 11, txtData, True))
                            End If
                            intColContCnt += 1
                        Next
                        intRowContCnt += 1
                        intColContCnt = 1
                    Next

                    'Ending the creation of the table
                    'Setting the style for ranges: headerrow, evenrows, oddrows
                    Dim iNumRows As Integer = lstADObjectInfo.Count
                    ' The column count comes from the header list. Every data row has the same
                    ' length because each one is pre-filled with one blank per header.
                    Dim iNumColums As Integer = lstObjPropNm.Count

                    Dim iRow As Integer = 1

                    'Headers
                    xlsxSDFile.SetCellStyle(iRow, 1, iRow, iNumColums, stHeaderRowCellStyle)

                    ' Row 2 is even and gets the plain even style, and row 3 gets the Note-based
                    ' odd style. A class with one object yields only rows 1 and 2.
                    For iRow = 2 To iNumRows
                        If iRow Mod 2 = 0 Then
                            xlsxSDFile.SetCellStyle(iRow, 1, iRow, iNumColums, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(iRow, 1, iRow, iNumColums, stOddRowCellStyle)
                        End If
                    Next iRow

                    'Freeze header row
                    xlsxSDFile.FreezePanes(1, 0)

                    ' The autofilter spans from A1 to the last data row and the last header
                    ' column.
                    xlsxSDFile.Filter(1, 1, iNumRows, iNumColums)

                    lstADObjectInfo = Nothing
                End If
                lstObjPropNm = Nothing
                lstADObjProp = Nothing
                lngWorkSheetClass += 1
            Next objADObject
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

    End Sub

#Region "Class Styles"

    ''' <summary>
    ''' Bold Consolas 11 on top of the Normal named style, used for banner and column-title cells.
    ''' Each getter starts from CreateStyle on the document passed in. On an exception it logs the
    ''' error and returns whatever it had built so far, or Nothing if CreateStyle itself failed.
    ''' </summary>
    Public Function GetHeaderRowCellStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stHeaderRowCellStyle As SLStyle = Nothing

        Try
            stHeaderRowCellStyle = xlsxSDFile.CreateStyle

            stHeaderRowCellStyle.ApplyNamedCellStyle(SLNamedCellStyleValues.Normal)
            stHeaderRowCellStyle.RemoveFont()
            stHeaderRowCellStyle.Font.FontName = "Consolas"
            stHeaderRowCellStyle.Font.FontSize = 11
            stHeaderRowCellStyle.Font.Bold = True
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stHeaderRowCellStyle

    End Function

    ''' <summary>
    ''' Only a Consolas 11 font, with no fill, border or alignment.
    ''' </summary>
    Public Function GetUsualCellStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stUsualCellStyle As SLStyle = Nothing

        Try
            stUsualCellStyle = xlsxSDFile.CreateStyle

            stUsualCellStyle.RemoveFont()
            stUsualCellStyle.Font.FontName = "Consolas"
            stUsualCellStyle.Font.FontSize = 11
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stUsualCellStyle

    End Function

    ''' <summary>
    ''' Same settings as GetUsualCellStyle. Having no fill sets even rows apart from the Note-based
    ''' odd rows.
    ''' </summary>
    Public Function GetEvenRowCellStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stEvenRowCellStyle As SLStyle = Nothing

        Try
            stEvenRowCellStyle = xlsxSDFile.CreateStyle

            stEvenRowCellStyle.RemoveFont()
            stEvenRowCellStyle.Font.FontName = "Consolas"
            stEvenRowCellStyle.Font.FontSize = 11
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stEvenRowCellStyle

    End Function

    ''' <summary>
    ''' Starts from the built-in Note named cell style and then replaces its font with Consolas 11,
    ''' so odd rows keep the Note fill and border.
    ''' </summary>
    Public Function GetOddRowCellStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stOddRowCellStyle As SLStyle = Nothing

        Try
            stOddRowCellStyle = xlsxSDFile.CreateStyle

            stOddRowCellStyle.ApplyNamedCellStyle(SLNamedCellStyleValues.Note)
            stOddRowCellStyle.RemoveFont()
            stOddRowCellStyle.Font.FontName = "Consolas"
            stOddRowCellStyle.Font.FontSize = 11
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stOddRowCellStyle

    End Function

    ''' <summary>
    ''' This format code matches the one passed to SetCellValue in CreateClassWorkSheet, so date
    ''' cells show day, month, year and 24-hour time.
    ''' </summary>
    Public Function GetDateStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stDateStyle As SLStyle = Nothing

        Try
            stDateStyle = xlsxSDFile.CreateStyle

            stDateStyle.FormatCode = "dd/MM/yyyy HH:mm:ss"
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stDateStyle

    End Function

    ''' <summary>
    ''' Shows a stored fraction as a percentage with two decimals; for example, 0.1234 is shown as
    ''' 12.34%. The local variable is named stDateStyle but holds the percentage style.
    ''' </summary>
    Public Function GetPercentageStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stDateStyle As SLStyle = Nothing

        Try
            stDateStyle = xlsxSDFile.CreateStyle

            stDateStyle.FormatCode = "0.00%"
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stDateStyle

    End Function

    ''' <summary>
    ''' Right horizontal alignment only, with every other setting left at the CreateStyle defaults.
    ''' </summary>
    Public Function GetRightAlignStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stRightAlignStyle As SLStyle = Nothing

        Try
            stRightAlignStyle = xlsxSDFile.CreateStyle

            stRightAlignStyle.SetHorizontalAlignment(HorizontalAlignmentValues.Right)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stRightAlignStyle

    End Function

    ''' <summary>
    ''' Sets right horizontal alignment as well as vertical centring.
    ''' </summary>
    Public Function GetVerticalCenterAlignStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stVerticalCenterAlignStyle As SLStyle = Nothing

        Try
            stVerticalCenterAlignStyle = xlsxSDFile.CreateStyle

            stVerticalCenterAlignStyle.SetHorizontalAlignment(HorizontalAlignmentValues.Right)
            stVerticalCenterAlignStyle.SetVerticalAlignment(VerticalAlignmentValues.Center)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stVerticalCenterAlignStyle

    End Function

    Public Function GetHorizontalCenterAlignStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stHorizontalCenterAlignStyle As SLStyle = Nothing

        Try
            stHorizontalCenterAlignStyle = xlsxSDFile.CreateStyle

            stHorizontalCenterAlignStyle.SetHorizontalAlignment(HorizontalAlignmentValues.Center)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stHorizontalCenterAlignStyle

    End Function

    Public Function GetHorizontalVerticalCenterAlignStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stHorizontalVerticalCenterAlignStyle As SLStyle = Nothing

        Try
            stHorizontalVerticalCenterAlignStyle = xlsxSDFile.CreateStyle

            stHorizontalVerticalCenterAlignStyle.SetHorizontalAlignment(HorizontalAlignmentValues.Center)
            stHorizontalVerticalCenterAlignStyle.SetVerticalAlignment(VerticalAlignmentValues.Center)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stHorizontalVerticalCenterAlignStyle

    End Function

    ''' <summary>
    ''' Left-aligned and vertically centred. InsertReportHeader_ applies it to the title cells in
    ''' rows 1 and 2.
    ''' </summary>
    Public Function GetHorizontalLeftVerticalCenterAlignStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stHorizontalLeftVerticalCenterAlignStyle As SLStyle = Nothing

        Try
            stHorizontalLeftVerticalCenterAlignStyle = xlsxSDFile.CreateStyle

            stHorizontalLeftVerticalCenterAlignStyle.SetHorizontalAlignment(HorizontalAlignmentValues.Left)
            stHorizontalLeftVerticalCenterAlignStyle.SetVerticalAlignment(VerticalAlignmentValues.Center)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stHorizontalLeftVerticalCenterAlignStyle

    End Function

    ''' <summary>
    ''' Built on the FollowedHyperlink named style, with bold Consolas 11 in the Hyperlink theme
    ''' colour. InsertReportHeader_ uses it for the back-link cell in row 2.
    ''' </summary>
    Public Function GetGoBackCellStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stGoBackCellStyle As SLStyle = Nothing

        Try
            stGoBackCellStyle = xlsxSDFile.CreateStyle

            stGoBackCellStyle.ApplyNamedCellStyle(SLNamedCellStyleValues.FollowedHyperlink)
            stGoBackCellStyle.RemoveFont()
            stGoBackCellStyle.Font.FontName = "Consolas"
            stGoBackCellStyle.Font.FontSize = 11
            stGoBackCellStyle.Font.Bold = True
            stGoBackCellStyle.Font.SetFontThemeColor(SLThemeColorIndexValues.Hyperlink)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stGoBackCellStyle

    End Function

    ''' <summary>
    ''' Same bold, hyperlink-coloured font as GetGoBackCellStyle, but without the FollowedHyperlink
    ''' named style underneath.
    ''' </summary>
    Public Function GetGoForwardCellStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stGoForwardCellStyle As SLStyle = Nothing

        Try
            stGoForwardCellStyle = xlsxSDFile.CreateStyle

            stGoForwardCellStyle.RemoveFont()
            stGoForwardCellStyle.Font.FontName = "Consolas"
            stGoForwardCellStyle.Font.FontSize = 11
            stGoForwardCellStyle.Font.Bold = True
            stGoForwardCellStyle.Font.SetFontThemeColor(SLThemeColorIndexValues.Hyperlink)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stGoForwardCellStyle

    End Function

    ''' <summary>
    ''' Bold Consolas 11 on the Normal named style, like GetHeaderRowCellStyle but centred
    ''' horizontally.
    ''' </summary>
    Public Function GetHeaderTableCellStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stHeaderTableCellStyle As SLStyle = Nothing

        Try
            stHeaderTableCellStyle = xlsxSDFile.CreateStyle

            stHeaderTableCellStyle.ApplyNamedCellStyle(SLNamedCellStyleValues.Normal)
            stHeaderTableCellStyle.SetHorizontalAlignment(HorizontalAlignmentValues.Center)
            stHeaderTableCellStyle.RemoveFont()
            stHeaderTableCellStyle.Font.FontName = "Consolas"
            stHeaderTableCellStyle.Font.FontSize = 11
            stHeaderTableCellStyle.Font.Bold = True
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stHeaderTableCellStyle
    End Function

    ''' <summary>
    ''' The Note named style plus bold Consolas 11, which matches the odd-row look in bold.
    ''' </summary>
    Public Function GetTotalsRowCellStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stHTotalsRowCellStyle As SLStyle = Nothing

        Try
            stHTotalsRowCellStyle = xlsxSDFile.CreateStyle

            stHTotalsRowCellStyle.ApplyNamedCellStyle(SLNamedCellStyleValues.Note)
            stHTotalsRowCellStyle.RemoveFont()
            stHTotalsRowCellStyle.Font.FontName = "Consolas"
            stHTotalsRowCellStyle.Font.FontSize = 11
            stHTotalsRowCellStyle.Font.Bold = True
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stHTotalsRowCellStyle

    End Function

    ''' <summary>
    ''' Wraps long text inside the cell and centres it vertically.
    ''' </summary>
    Public Function GetWrapTextCellStyle(ByVal xlsxSDFile As SLDocument) As SLStyle

        Dim stWrapTextCellStyle As SLStyle = Nothing

        Try
            stWrapTextCellStyle = xlsxSDFile.CreateStyle

            stWrapTextCellStyle.SetWrapText(True)
            stWrapTextCellStyle.SetVerticalAlignment(VerticalAlignmentValues.Center)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return stWrapTextCellStyle

    End Function

#End Region

#Region "Utilities Routines"

    ''' <summary>
    ''' Converts a 1-based column number to its letter name. Each pass takes (n - 1) mod 26 as the
    ''' rightmost letter. Because n - rem equals 26q + 1, dividing by 26 gives q + 1/26, which CUInt
    ''' rounds to q, the value left for the next pass. Example: 28 gives rem 1 (B) and next n 1,
    ''' then rem 0 (A) and n 0, so the result is AB. 26 gives Z, and 0 gives an empty string.
    ''' </summary>
    Public Function GetColumnLetterIndexFromNumberIndex(uintColNumberIndex As UInt32) As String
        Dim intRem As UInt32
        Dim strColLetterIndex As String = ""
        Try
            While uintColNumberIndex > 0
                intRem = (CLng(uintColNumberIndex) - 1) Mod 26
                strColLetterIndex = Convert.ToChar(65 + intRem).ToString() + strColLetterIndex
                uintColNumberIndex = CUInt((uintColNumberIndex - intRem) / 26)
            End While
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return strColLetterIndex
    End Function

    ''' <summary>
    ''' Writes the two-row banner at the top of the current sheet. Row 1 holds the logo and the
    ''' application description, merged from intInitialColumn to intFinalColumn. Row 2 holds either
    ''' the Executive Summary title with domain and inventory date or, for any other name, a back
    ''' link to strDestinyLink beside the report name.
    ''' </summary>
    Public Sub InsertReportHeader_(
            xlsxSDFile As SLDocument,
            strReportName As String,
            strDestinyLink As String,
            intInitialColumn As Integer,
            intFinalColumn As Integer,
            intReportNameColumn As Integer,
            Optional intReferenceRow As Integer = 0)

        Try
            ' The logo resource is re-encoded as PNG into a memory stream. ToArray still returns
            ' the bytes after Close, so the stream is closed before the SLPicture is built.
            Dim bmpADSecurityAssessmentAndAuditLogo As System.Drawing.Bitmap = New System.Drawing.Bitmap(My.Resources.ADSecurityBlackLogo_Small_PNG)
            Dim slpADSecurityAssessmentAndAuditLogo As SLPicture
            Dim memStr As MemoryStream = New MemoryStream
            bmpADSecurityAssessmentAndAuditLogo.Save(memStr, System.Drawing.Imaging.ImageFormat.Png)
            bmpADSecurityAssessmentAndAuditLogo.Dispose()
            memStr.Close()
            Dim byteADSecurityAssessmentAndAuditLogo As Byte() = memStr.ToArray
            slpADSecurityAssessmentAndAuditLogo = New SLPicture(byteADSecurityAssessmentAndAuditLogo, ImagePartType.Png)

            slpADSecurityAssessmentAndAuditLogo.SetPosition(0.2, 0.1)
            slpADSecurityAssessmentAndAuditLogo.ResizeInPixels(25, 25)
            ' The picture goes onto the current worksheet, so the caller must select the target
            ' sheet before calling.
            xlsxSDFile.InsertPicture(slpADSecurityAssessmentAndAuditLogo)

            xlsxSDFile.SetCellValue(1, 1, "     " & My.Application.Info.Description)
            xlsxSDFile.SetCellStyle(1, 1, stHeaderRowCellStyle)
            xlsxSDFile.SetCellStyle(1, 1, stHorizontalLeftVerticalCenterAlignStyle)
            xlsxSDFile.SetRowHeight(1, 25)
            ' Row 1 merges from intInitialColumn, while both row-2 layouts start their merges at
            ' column 1.
            xlsxSDFile.MergeWorksheetCells(1, intInitialColumn, 1, intFinalColumn)

            If strReportName.Trim = strExecutiveSummary Then
                ' Joins the report name with the selected inventory's domain and date from
                ' PublicVariables, merged across columns 1 to intFinalColumn.
                xlsxSDFile.SetCellValue(2, 1, strReportName & " - " & PublicVariables.strSelectedInventoryDomain & " - " & PublicVariables.strSelectedInventoryDate)
                xlsxSDFile.SetCellStyle(2, 1, stHeaderRowCellStyle)
                xlsxSDFile.SetCellStyle(2, 1, stHorizontalLeftVerticalCenterAlignStyle)
                xlsxSDFile.SetRowHeight(2, 15)
                xlsxSDFile.MergeWorksheetCells(2, 1, 2, intFinalColumn)
            Else
                xlsxSDFile.SetCellValue(2, 1, strDestinyLink)
                xlsxSDFile.SetCellStyle(2, 1, stGoBackCellStyle)
                xlsxSDFile.SetCellStyle(2, 1, stHorizontalCenterAlignStyle)
                If intReferenceRow > 0 Then
                    ' The sheet name is quoted so names with spaces resolve. Example:
                    ' strDestinyLink "Executive Summary" with intReferenceRow 12 gives 'Executive
                    ' Summary'!A12. When intReferenceRow is zero or less, the link goes to A3.
                    xlsxSDFile.InsertHyperlink(2, 1, SLHyperlinkTypeValues.InternalDocumentLink, "'" & strDestinyLink & "'!A" & intReferenceRow.ToString)
                Else
                    xlsxSDFile.InsertHyperlink(2, 1, SLHyperlinkTypeValues.InternalDocumentLink, "'" & strDestinyLink & "'!A3")
                End If
                xlsxSDFile.SetCellValue(2, intReportNameColumn, "    " & strReportName)
                xlsxSDFile.SetCellStyle(2, intReportNameColumn, stHeaderRowCellStyle)
                xlsxSDFile.SetCellStyle(2, intReportNameColumn, stHorizontalLeftVerticalCenterAlignStyle)
                xlsxSDFile.SetRowHeight(2, 15)
                ' Example: intReportNameColumn 4 and intFinalColumn 8 merge A2:C2 for the link and
                ' D2:H2 for the name. With column 2 the link stays in A2 alone.
                If intReportNameColumn > 2 Then
                    xlsxSDFile.MergeWorksheetCells(2, 1, 2, intReportNameColumn - 1)
                End If
                xlsxSDFile.MergeWorksheetCells(2, intReportNameColumn, 2, intFinalColumn)
            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' A simpler banner: the logo, the application description centred across A1:D1, column A set
    ''' to width 10, and the report name as plain text in B2 with no link.
    ''' </summary>
    Public Sub InsertReportHeader(xlsxSDFile As SLDocument, strReportName As String)

        Try
            Dim bmpADSecurityAssessmentAndAuditLogo As System.Drawing.Bitmap = New System.Drawing.Bitmap(My.Resources.ADSecurityBlackLogo_Small_PNG)
            Dim slpADSecurityAssessmentAndAuditLogo As SLPicture
            Dim memStr As MemoryStream = New MemoryStream
            bmpADSecurityAssessmentAndAuditLogo.Save(memStr, System.Drawing.Imaging.ImageFormat.Png)
            memStr.Close()
            Dim byteADSecurityAssessmentAndAuditLogo As Byte() = memStr.ToArray
            slpADSecurityAssessmentAndAuditLogo = New SLPicture(byteADSecurityAssessmentAndAuditLogo, ImagePartType.Png)

            slpADSecurityAssessmentAndAuditLogo.SetPosition(0.2, 0.1)
            slpADSecurityAssessmentAndAuditLogo.ResizeInPixels(25, 25)
            xlsxSDFile.InsertPicture(slpADSecurityAssessmentAndAuditLogo)

            xlsxSDFile.SetCellValue(1, 1, My.Application.Info.Description)
            xlsxSDFile.SetCellStyle(1, 1, stHeaderRowCellStyle)
            xlsxSDFile.SetCellStyle(1, 1, stHorizontalVerticalCenterAlignStyle)
            xlsxSDFile.SetRowHeight(1, 25)
            xlsxSDFile.MergeWorksheetCells(1, 1, 1, 4)
            xlsxSDFile.SetColumnWidth(1, 10)
            xlsxSDFile.SetCellValue(2, 2, strReportName)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the inclusive range with a solid colour for risk levels 1 (green) to 5 (red), and
    ''' white for any other value. A new style is created on every call. CreateStyle sits outside
    ''' the Try, so an exception there goes to the caller instead of InsertErrorLog.
    ''' </summary>
    Public Sub SetRiskColorInCell(xlsxSDFile As SLDocument, intStartRow As Integer, intStartColumn As Integer, intEndRow As Integer, intEndColumn As Integer, intRiskValue As Integer)

        Dim stRiskLevelCellStyle As SLStyle = Nothing
        stRiskLevelCellStyle = xlsxSDFile.CreateStyle

        Try
            stRiskLevelCellStyle.Fill.SetPatternType(PatternValues.Solid)
            Select Case intRiskValue
                Case 1
                    'VeryLow - Green
                    stRiskLevelCellStyle.Fill.SetPatternForegroundColor(System.Drawing.Color.FromArgb(0, 255, 0))
                Case 2
                    'Low - YellowGreen
                    stRiskLevelCellStyle.Fill.SetPatternForegroundColor(System.Drawing.Color.FromArgb(180, 255, 0))
                Case 3
                    'Medium - Yellow
                    stRiskLevelCellStyle.Fill.SetPatternForegroundColor(System.Drawing.Color.FromArgb(255, 255, 0))
                Case 4
                    'High - Orange
                    stRiskLevelCellStyle.Fill.SetPatternForegroundColor(System.Drawing.Color.FromArgb(255, 180, 0))
                Case 5
                    'VeryHigh - Red
                    stRiskLevelCellStyle.Fill.SetPatternForegroundColor(System.Drawing.Color.FromArgb(255, 0, 0))
                Case Else
                    stRiskLevelCellStyle.Fill.SetPatternForegroundColor(System.Drawing.Color.FromArgb(255, 255, 255))
            End Select
            xlsxSDFile.SetCellStyle(intStartRow, intStartColumn, intEndRow, intEndColumn, stRiskLevelCellStyle)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

#End Region

End Module
