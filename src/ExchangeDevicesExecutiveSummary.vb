' Builds the device section of a SpreadsheetLight workbook report. It loads the device records and
' files each device's object GUID into five tallies held in module-level lists: by user, by device
' ID, by type, by first word of the OS and by access state. It then writes a summary sheet with
' four report rows, each linked to a detail sheet named E(1) to E(4). Each detail sheet re-sorts
' the shared device list by its own key and writes the devices under heading rows, with each group
' of rows outlined and collapsed. InsertExchDevicesTestResultInExecutiveSummary then appends the
' four results to the executive summary sheet, advancing the shared int_SE_CurrentRow counter.
' Every write targets the current worksheet, so the SelectWorksheet calls between sections must
' keep their order.
Imports SpreadsheetLight

Module ExchangeDevicesExecutiveSummary
    ''' <summary>
    ''' Module-level device record that the For Each loops below use as their loop variable, because
    ''' they name it without an As clause. The FindIndex lambdas read it while it holds the current
    ''' device, and after each loop it still holds the last device visited.
    ''' </summary>
    Private ClExchangeDeviceAttributes As PublicVariables.ClassExchangeDeviceAttributes
    ''' <summary>
    ''' Scratch references to the tally entry being created; each is pointed at a new object
    ''' whenever a key is seen for the first time, so their values between calls carry no meaning.
    ''' </summary>
    Private clDeviceByUserName As PublicVariables.ClassDeviceByUserName
    Private clDeviceByDeviceID As PublicVariables.ClassDeviceByDeviceID
    Private clDeviceByDeviceType As PublicVariables.ClassDeviceByDeviceType
    Private clDeviceByDeviceOS As PublicVariables.ClassDeviceByDeviceOS
    Private clDeviceByDeviceAccessState As PublicVariables.ClassDeviceByDeviceAccessState

    ''' <summary>
    ''' Every device record of the current run. It is replaced at each call and re-sorted in place
    ''' before each detail sheet, so its order at any moment is that of the last sort applied.
    ''' </summary>
    Private lstClExchangeDeviceAttributes As New List(Of PublicVariables.ClassExchangeDeviceAttributes)

    ''' <summary>
    ''' Tally lists holding one entry per distinct key, each entry owning the GUIDs of the devices
    ''' that share that key. They are emptied at the start of a run that has devices; when a run
    ''' finds none they are left as they were.
    ''' </summary>
    Private lstClDeviceByUserName As New List(Of PublicVariables.ClassDeviceByUserName)
    Private lstClDeviceByDeviceID As New List(Of PublicVariables.ClassDeviceByDeviceID)
    Private lstClDeviceByDeviceType As New List(Of PublicVariables.ClassDeviceByDeviceType)
    Private lstClDeviceByDeviceOS As New List(Of PublicVariables.ClassDeviceByDeviceOS)
    Private lstClDeviceByDeviceAccessState As New List(Of PublicVariables.ClassDeviceByDeviceAccessState)
    ''' <summary>
    ''' Scratch reference: before each new tally entry is filled it is pointed at a brand-new list,
    ''' which the entry then owns. Reusing a single list here would make every entry share the same
    ''' GUIDs.
    ''' </summary>
    Private lstDeviceObjectGUID As New List(Of String)

    ''' <summary>
    ''' Writes into the workbook passed in and saves nothing. It relies on module-level cell styles,
    ''' sheet-name strings and the int_SE_ position counters, which are shared with the rest of the
    ''' report.
    ''' </summary>
    Sub CreateExchangeDevicesExecutiveSummary(ByVal xlsxSDFile As SLDocument)
        ' Device count, reported as the Number of Devices on all four summary rows because each
        ' report covers the whole list.
        Dim int_TotalRows As Integer = 0
        Dim int_InitialRowDataTable As Integer = 4                  ' Table data begin in Row 4
        Dim int_InitialColumnDataTable As Integer = 1
        Dim int_CurrentRow As Integer = 0
        ' loopCount numbers the detail sheets, giving E(1) to E(4) in the order the reports are
        ' written. loopTotalCount is the running # column within one detail sheet.
        Dim loopCount As Integer = 0
        Dim loopTotalCount As Integer = 0
        Dim ClExchDeviceTests As PublicVariables.ClassExchDeviceTests
        Try
            ' Whatever the loader returns replaces the previous run's list entirely.
            lstClExchangeDeviceAttributes = GetExchangeDevicesInformation()
            ' Culture-aware comparison of user names. A record whose user name is Nothing on the
            ' left side of the comparison makes it throw, and the Catch below turns that into a
            ' log entry.
            lstClExchangeDeviceAttributes.Sort(Function(x, y) x.DeviceUserName.CompareTo(y.DeviceUserName))
            int_TotalRows = lstClExchangeDeviceAttributes.Count
            ' With no devices the whole block is skipped: no summary sheet, no detail sheets and
            ' no executive summary section. Only the final select and autofit below still run.
            If int_TotalRows > 0 Then

                ' The three known access states are seeded first, in this fixed order, so they
                ' exist with empty lists even when no device has them. Any other state value found
                ' below is appended after them and gets no description. This list is recreated on
                ' each call, and the other tally lists are emptied.
                lstClDeviceByDeviceAccessState = New List(Of PublicVariables.ClassDeviceByDeviceAccessState)
                lstClDeviceByUserName.Clear()
                lstClDeviceByDeviceID.Clear()
                lstClDeviceByDeviceType.Clear()
                lstClDeviceByDeviceOS.Clear()

                ' Access states are matched as strings, so a device value must equal "1" exactly
                ' to join this entry; a value such as "01" would start a separate entry.
                clDeviceByDeviceAccessState = New PublicVariables.ClassDeviceByDeviceAccessState
                With clDeviceByDeviceAccessState
                    .MSExchDeviceAccessState = "1"
                    .DeviceAccessStateDescription = "1 - Allowed"
                End With
                lstDeviceObjectGUID = New List(Of String)
                clDeviceByDeviceAccessState.lstDeviceObjectGUID = lstDeviceObjectGUID
                lstClDeviceByDeviceAccessState.Add(clDeviceByDeviceAccessState)

                clDeviceByDeviceAccessState = New PublicVariables.ClassDeviceByDeviceAccessState
                With clDeviceByDeviceAccessState
                    .MSExchDeviceAccessState = "2"
                    .DeviceAccessStateDescription = "2 - Blocked"
                End With
                lstDeviceObjectGUID = New List(Of String)
                clDeviceByDeviceAccessState.lstDeviceObjectGUID = lstDeviceObjectGUID
                lstClDeviceByDeviceAccessState.Add(clDeviceByDeviceAccessState)

                clDeviceByDeviceAccessState = New PublicVariables.ClassDeviceByDeviceAccessState
                With clDeviceByDeviceAccessState
                    .MSExchDeviceAccessState = "3"
                    .DeviceAccessStateDescription = "3 - Quarantined"
                End With
                lstDeviceObjectGUID = New List(Of String)
                clDeviceByDeviceAccessState.lstDeviceObjectGUID = lstDeviceObjectGUID
                lstClDeviceByDeviceAccessState.Add(clDeviceByDeviceAccessState)
                ' FindIndex returns -1 when no entry has the key. Each of the five passes below
                ' either appends the device's GUID to the found entry or creates an entry holding
                ' just that GUID.
                Dim intDeviceIndex As Integer = -1
                ' A single pass fills all five tallies. Because the list was just sorted by user,
                ' the user tally comes out in user-name order, while the other tallies keep the
                ' order in which keys were first seen.
                For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                    ' Example: devices for users A, A, B give two entries, A with two GUIDs and B
                    ' with one.
                    intDeviceIndex = lstClDeviceByUserName.FindIndex(Function(F) F.DeviceUserName = ClExchangeDeviceAttributes.DeviceUserName)
                    If intDeviceIndex >= 0 Then
                        lstClDeviceByUserName(intDeviceIndex).lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                    Else
                        clDeviceByUserName = New PublicVariables.ClassDeviceByUserName
                        clDeviceByUserName.DeviceUserName = ClExchangeDeviceAttributes.DeviceUserName
                        lstDeviceObjectGUID = New List(Of String)
                        lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                        clDeviceByUserName.lstDeviceObjectGUID = lstDeviceObjectGUID
                        lstClDeviceByUserName.Add(clDeviceByUserName)
                    End If

                    ' Keyed by device ID, so two records that share an ID land in one entry
                    ' holding both GUIDs.
                    intDeviceIndex = lstClDeviceByDeviceID.FindIndex(Function(F) F.MSExchDeviceID = ClExchangeDeviceAttributes.MSExchDeviceID)
                    If intDeviceIndex >= 0 Then
                        lstClDeviceByDeviceID(intDeviceIndex).lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                    Else
                        clDeviceByDeviceID = New PublicVariables.ClassDeviceByDeviceID
                        clDeviceByDeviceID.MSExchDeviceID = ClExchangeDeviceAttributes.MSExchDeviceID
                        lstDeviceObjectGUID = New List(Of String)
                        lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                        clDeviceByDeviceID.lstDeviceObjectGUID = lstDeviceObjectGUID
                        lstClDeviceByDeviceID.Add(clDeviceByDeviceID)
                    End If

                    ' Same find-or-create pattern, keyed on the device type exactly as stored.
                    intDeviceIndex = lstClDeviceByDeviceType.FindIndex(Function(F) F.MSExchDeviceType = ClExchangeDeviceAttributes.MSExchDeviceType)
                    If intDeviceIndex >= 0 Then
                        lstClDeviceByDeviceType(intDeviceIndex).lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                    Else
                        clDeviceByDeviceType = New PublicVariables.ClassDeviceByDeviceType
                        clDeviceByDeviceType.MSExchDeviceType = ClExchangeDeviceAttributes.MSExchDeviceType
                        lstDeviceObjectGUID = New List(Of String)
                        lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                        clDeviceByDeviceType.lstDeviceObjectGUID = lstDeviceObjectGUID
                        lstClDeviceByDeviceType.Add(clDeviceByDeviceType)
                    End If

                    ' ********************************
                    ' Utilizo SPLIT porque hay veces que el Sistema Operativo
                    ' aparece de esta forma XX XX. Por eso siempre seleccioon
                    ' el primer valor de la matriz resultante.
                    ' ********************************
                    Dim sDeviceOSArr() As String = ClExchangeDeviceAttributes.MSExchDeviceOS.Split(" "c)
                    Dim sOSName As String
                    ' Example: "iOS 17.2" splits into "iOS" and "17.2", so the tally key is "iOS".
                    ' An empty OS string yields one empty element and therefore the key "", and a
                    ' leading space also gives an empty first element.
                    sOSName = sDeviceOSArr(0).Trim
                    intDeviceIndex = lstClDeviceByDeviceOS.FindIndex(Function(F) F.MSExchDeviceOS = sOSName)
                    If intDeviceIndex >= 0 Then
                        lstClDeviceByDeviceOS(intDeviceIndex).lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                    Else
                        clDeviceByDeviceOS = New PublicVariables.ClassDeviceByDeviceOS
                        ' Only the first word is stored, so "Android 13" and "Android 14" share
                        ' one entry here.
                        clDeviceByDeviceOS.MSExchDeviceOS = sOSName
                        lstDeviceObjectGUID = New List(Of String)
                        lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                        clDeviceByDeviceOS.lstDeviceObjectGUID = lstDeviceObjectGUID
                        lstClDeviceByDeviceOS.Add(clDeviceByDeviceOS)
                    End If

                    ' For states 1 to 3 the found branch runs even for the first device with that
                    ' state, because the seeded entries already exist.
                    intDeviceIndex = lstClDeviceByDeviceAccessState.FindIndex(Function(F) F.MSExchDeviceAccessState = ClExchangeDeviceAttributes.MSExchDeviceAccessState)
                    If intDeviceIndex >= 0 Then
                        lstClDeviceByDeviceAccessState(intDeviceIndex).lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                    Else
                        clDeviceByDeviceAccessState = New PublicVariables.ClassDeviceByDeviceAccessState
                        clDeviceByDeviceAccessState.MSExchDeviceAccessState = ClExchangeDeviceAttributes.MSExchDeviceAccessState
                        lstDeviceObjectGUID = New List(Of String)
                        lstDeviceObjectGUID.Add(ClExchangeDeviceAttributes.ObjectGUID)
                        clDeviceByDeviceAccessState.lstDeviceObjectGUID = lstDeviceObjectGUID
                        lstClDeviceByDeviceAccessState.Add(clDeviceByDeviceAccessState)
                    End If
                Next

                ' These four result objects come from one ClassExchDeviceTests instance and are
                ' filled inside the With blocks below. After the detail sheets are written, they
                ' supply the executive summary rows at the end.
                Dim ClDeviceByUserNameES As PublicVariables.ClassExchDevicesTestResults               ' Exchange Device reported by User
                Dim ClDeviceByDeviceOSES As PublicVariables.ClassExchDevicesTestResults              ' Exchange Device reported by Device Operating System
                Dim ClDeviceByDeviceTypeES As PublicVariables.ClassExchDevicesTestResults             ' Exchange Device reported by Device Type
                Dim ClDeviceByDeviceAccessStateES As PublicVariables.ClassExchDevicesTestResults         ' Exchange Device reported by Device Access State

                ' *****************************************************************
                ' * Inicio Reporte Ejecutivo Exchange Devices
                ClExchDeviceTests = New PublicVariables.ClassExchDeviceTests

                ' Bounds of the outline group being built on a detail sheet. Zero means no group
                ' is open yet, which the GroupRows guards test.
                Dim int_ToGroupInitialRow As Integer = 0
                Dim int_ToGroupFinalRow As Integer = 0

                ' Group key of the current device and of the previous heading; a change between
                ' them starts a new heading row.
                Dim sGroupValue As String = ""
                Dim sPrevGroupValue As String = ""

                ' Adds this section's summary sheet. SpreadsheetLight makes a newly added
                ' worksheet the current one, so the following writes go to it.
                xlsxSDFile.AddWorksheet(strExchangeDeviceES)
                InsertReportHeader_(xlsxSDFile, strExchangeDeviceES, strExecutiveSummary, 1, 4, 2, 0)

                ' Places the summary sheet at position 7 in the workbook. The detail sheets added
                ' later are not moved by this method.
                xlsxSDFile.MoveWorksheet(strExchangeDeviceES, 7)

                ' Header row of the summary table. int_InitialRowDataTable advances by one before
                ' each report row, so the four reports occupy rows 5 to 8.
                xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable, "Report")
                xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable + 1, "Risk Level")
                xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable + 2, "Number of Devices")
                xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable + 3, "Description")
                xlsxSDFile.SetCellStyle(int_InitialRowDataTable, int_InitialColumnDataTable, int_InitialRowDataTable, int_InitialColumnDataTable + 3, stHeaderTableCellStyle)

                ' Makes sure the summary sheet is current before its first report row is written.
                xlsxSDFile.SelectWorksheet(strExchangeDeviceES)

                ' **************************************************************

                ClDeviceByUserNameES = ClExchDeviceTests.ExchDevicesByUser
                ' Row 5 for this first report. Row 5 is odd, so the odd style applies below, and
                ' the bands alternate 5 odd, 6 even, 7 odd, 8 even.
                int_InitialRowDataTable = int_InitialRowDataTable + 1
                loopCount = loopCount + 1
                With ClDeviceByUserNameES
                    .Report_Title = "Exchange Devices by User"
                    .NumberOfExchDevices = int_TotalRows
                    .Risk_Level = 1
                    .Risk_Description = "Exchange Devices registered in the Active Directory used by each User"
                    ' Gives "E(1)" here. The same string is both the link target on the summary
                    ' row and the name of the detail sheet added below, so the two must stay
                    ' identical.
                    .WS_Link = "E(" & loopCount.ToString & ")"
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, 1, .Report_Title)
                    InsertLinkToReportSumary(xlsxSDFile, .WS_Link, int_InitialRowDataTable, int_InitialColumnDataTable)
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable + 1, .Risk_Level)
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable + 2, .NumberOfExchDevices)
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable + 3, .Risk_Description)

                    ' The band style is chosen by the parity of the absolute sheet row, so moving
                    ' the table down one row would swap every band.
                    If int_InitialRowDataTable Mod 2 = 0 Then
                        xlsxSDFile.SetCellStyle(int_InitialRowDataTable, 1, int_InitialRowDataTable, int_InitialColumnDataTable + 3, stEvenRowCellStyle)
                    Else
                        xlsxSDFile.SetCellStyle(int_InitialRowDataTable, 1, int_InitialRowDataTable, int_InitialColumnDataTable + 3, stOddRowCellStyle)
                    End If
                    ' Runs after the band style, so its coloring of the Risk Level cell is applied
                    ' last.
                    SetRiskColorInCell(xlsxSDFile, int_InitialRowDataTable, int_InitialColumnDataTable + 1, int_InitialRowDataTable, int_InitialColumnDataTable + 1, .Risk_Level)

                    ' Creates the detail sheet, which becomes current, so every write until the
                    ' next SelectWorksheet lands on it.
                    xlsxSDFile.AddWorksheet(.WS_Link)
                    InsertReportHeader_(xlsxSDFile, .Report_Title, strExchangeDeviceES, 1, 10, 3, int_InitialRowDataTable)
                    ' The detail column titles also sit on row 4, matching the FreezePanes and
                    ' Filter calls at the end of the block.
                    int_CurrentRow = 4
                    xlsxSDFile.SetCellValue(int_CurrentRow, 1, "#")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 2, "User")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 3, "Operating System")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 4, "Type")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 5, "Model")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 6, "Friendly Name")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 7, "Access State")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 8, "First Sync Time")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 9, "Changed")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 10, "Created")
                    xlsxSDFile.SetCellStyle(int_CurrentRow, 1, int_CurrentRow, 10, stHeaderTableCellStyle)

                    ' Orders devices by user so that each user's records are consecutive. The
                    ' break test below compares only with the previous heading, so an unsorted
                    ' list would repeat headings for the same user.
                    lstClExchangeDeviceAttributes.Sort(Function(x, y) x.DeviceUserName.CompareTo(y.DeviceUserName))
                    int_CurrentRow = int_CurrentRow + 1
                    ' Reset for each sheet so numbering restarts at 1, and so the first device's
                    ' key differs from the empty previous key and opens a heading.
                    loopTotalCount = 0
                    sGroupValue = ""
                    sPrevGroupValue = ""
                    int_ToGroupInitialRow = 0
                    int_ToGroupFinalRow = 0
                    ' Trace for users alice, alice, bob starting at row 5: alice writes heading
                    ' row 5 and device row 6 (#1, group 6 to 6). The second alice writes row 7
                    ' (#2, group 6 to 7). bob calls GroupRows(6,7) and CollapseRows(8), then
                    ' writes heading 8 and device row 9 (#3). After the loop, row 9 is grouped and
                    ' collapsed at 10. The # column counts across all groups.
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        sGroupValue = ClExchangeDeviceAttributes.DeviceUserName
                        ' Same key as the previous device: write a plain device row and stretch
                        ' the open group to include it.
                        If sGroupValue = sPrevGroupValue Then
                            loopTotalCount = loopTotalCount + 1
                            xlsxSDFile.SetCellValue(int_CurrentRow, 1, loopTotalCount)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 2, ClExchangeDeviceAttributes.DeviceUserName)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 3, ClExchangeDeviceAttributes.MSExchDeviceOS)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 4, ClExchangeDeviceAttributes.MSExchDeviceType)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 5, ClExchangeDeviceAttributes.MSExchDeviceModel)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 6, ClExchangeDeviceAttributes.MSExchDeviceFriendlyName)
                            ' Shows code and description, for example "2 - Blocked", taken from
                            ' the device record itself rather than from the seeded tally entries.
                            xlsxSDFile.SetCellValue(int_CurrentRow, 7, ClExchangeDeviceAttributes.MSExchDeviceAccessState & " - " & ClExchangeDeviceAttributes.MSExchDeviceAccessStateDescription)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 8, ClExchangeDeviceAttributes.MSExchFirstSyncTime)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 9, ClExchangeDeviceAttributes.whenChanged)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 10, ClExchangeDeviceAttributes.whenCreated)
                            int_ToGroupFinalRow = int_CurrentRow
                            int_CurrentRow = int_CurrentRow + 1
                        Else
                            ' Key changed: close the previous group, if there is one. CollapseRows
                            ' receives the row just after the group, which is the row about to
                            ' become the new heading.
                            If int_ToGroupInitialRow > 0 And int_ToGroupFinalRow > 0 Then
                                xlsxSDFile.GroupRows(int_ToGroupInitialRow, int_ToGroupFinalRow)
                                xlsxSDFile.CollapseRows(int_ToGroupFinalRow + 1)
                            End If
                            ' Only column 2 of the heading row holds the key, styled as a totals
                            ' row across all ten columns. The heading stays outside the outline
                            ' group, so it remains visible when the group is collapsed.
                            xlsxSDFile.SetCellValue(int_CurrentRow, 2, ClExchangeDeviceAttributes.DeviceUserName)
                            xlsxSDFile.SetCellStyle(int_CurrentRow, 1, int_CurrentRow, 10, stTotalsRowCellStyle)
                            int_CurrentRow = int_CurrentRow + 1
                            loopTotalCount = loopTotalCount + 1
                            xlsxSDFile.SetCellValue(int_CurrentRow, 1, loopTotalCount)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 2, ClExchangeDeviceAttributes.DeviceUserName)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 3, ClExchangeDeviceAttributes.MSExchDeviceOS)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 4, ClExchangeDeviceAttributes.MSExchDeviceType)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 5, ClExchangeDeviceAttributes.MSExchDeviceModel)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 6, ClExchangeDeviceAttributes.MSExchDeviceFriendlyName)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 7, ClExchangeDeviceAttributes.MSExchDeviceAccessState & " - " & ClExchangeDeviceAttributes.MSExchDeviceAccessStateDescription)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 8, ClExchangeDeviceAttributes.MSExchFirstSyncTime)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 9, ClExchangeDeviceAttributes.whenChanged)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 10, ClExchangeDeviceAttributes.whenCreated)
                            ' The new group starts at the device row, not at the heading above it.
                            int_ToGroupInitialRow = int_CurrentRow
                            int_ToGroupFinalRow = int_CurrentRow
                            sPrevGroupValue = sGroupValue
                            int_CurrentRow = int_CurrentRow + 1
                        End If
                    Next
                    ' The last group is never closed inside the loop, so it is grouped here. If
                    ' every device had an empty key, no heading would be written and the zero
                    ' bounds would skip this step.
                    If int_ToGroupInitialRow > 0 And int_ToGroupFinalRow > 0 Then
                        xlsxSDFile.GroupRows(int_ToGroupInitialRow, int_ToGroupFinalRow)
                        xlsxSDFile.CollapseRows(int_ToGroupFinalRow + 1)
                    End If

                    ' Runs after all rows are written, so the widths account for every value.
                    xlsxSDFile.AutoFitColumn(1, 10)
                    ' Keeps rows 1 to 4 (the sheet header and column titles) in view while
                    ' scrolling; no columns are frozen.
                    xlsxSDFile.FreezePanes(4, 0)

                    ' Autofilter from the title row to the last written row. int_CurrentRow points
                    ' one past the last row, hence the minus one: titles at 4 and the last device
                    ' at 9 give rows 4 to 9.
                    xlsxSDFile.Filter(4, 1, int_CurrentRow - 1, 10)
                End With

                ' Back to the summary sheet, where the next report row is written; without this it
                ' would land on E(1).
                xlsxSDFile.SelectWorksheet(strExchangeDeviceES)

                ' Second report: summary row 6, even band, detail sheet E(2). The layout repeats
                ' the user sheet with the OS as group key and the user moved to column 6.
                ClDeviceByDeviceOSES = ClExchDeviceTests.ExchDevicesOS
                int_InitialRowDataTable = int_InitialRowDataTable + 1
                loopCount = loopCount + 1
                With ClDeviceByDeviceOSES
                    .Report_Title = "Exchange Devices Operating System"
                    .NumberOfExchDevices = int_TotalRows
                    .Risk_Level = 1
                    .Risk_Description = "Operating System of each Exchange Device registered in the Active Directory"
                    .WS_Link = "E(" & loopCount.ToString & ")"
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, 1, .Report_Title)
                    InsertLinkToReportSumary(xlsxSDFile, .WS_Link, int_InitialRowDataTable, int_InitialColumnDataTable)
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable + 1, .Risk_Level)
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable + 2, .NumberOfExchDevices)
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable + 3, .Risk_Description)

                    If int_InitialRowDataTable Mod 2 = 0 Then
                        xlsxSDFile.SetCellStyle(int_InitialRowDataTable, 1, int_InitialRowDataTable, int_InitialColumnDataTable + 3, stEvenRowCellStyle)
                    Else
                        xlsxSDFile.SetCellStyle(int_InitialRowDataTable, 1, int_InitialRowDataTable, int_InitialColumnDataTable + 3, stOddRowCellStyle)
                    End If
                    SetRiskColorInCell(xlsxSDFile, int_InitialRowDataTable, int_InitialColumnDataTable + 1, int_InitialRowDataTable, int_InitialColumnDataTable + 1, .Risk_Level)

                    xlsxSDFile.AddWorksheet(.WS_Link)
                    InsertReportHeader_(xlsxSDFile, .Report_Title, strExchangeDeviceES, 1, 10, 3, int_InitialRowDataTable)
                    int_CurrentRow = 4
                    xlsxSDFile.SetCellValue(int_CurrentRow, 1, "#")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 2, "Operating System")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 3, "Type")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 4, "Model")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 5, "Friendly Name")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 6, "User Account")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 7, "Access State")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 8, "First Sync Time")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 9, "Changed")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 10, "Created")
                    xlsxSDFile.SetCellStyle(int_CurrentRow, 1, int_CurrentRow, 10, stHeaderTableCellStyle)

                    ' The sort compares the OS first, ordinally, then the user, and the group test
                    ' below compares the OS alone. Devices with the same OS are expected to sort next to
                    ' each other so that each OS gets exactly one heading. This sheet groups by
                    ' the full OS string, whereas the OS tally above used only its first word.
                    lstClExchangeDeviceAttributes.Sort(Function(x, y) If(String.CompareOrdinal(x.MSExchDeviceOS, y.MSExchDeviceOS) <> 0, String.CompareOrdinal(x.MSExchDeviceOS, y.MSExchDeviceOS), String.Compare(x.DeviceUserName, y.DeviceUserName)))
                    int_CurrentRow = int_CurrentRow + 1
                    loopTotalCount = 0
                    sGroupValue = ""
                    sPrevGroupValue = ""
                    int_ToGroupInitialRow = 0
                    int_ToGroupFinalRow = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        sGroupValue = ClExchangeDeviceAttributes.MSExchDeviceOS
                        ' Exact full-string match, so "iOS 17.2" and "iOS 17.3" become separate
                        ' headings here even though they share one tally entry above.
                        If sGroupValue = sPrevGroupValue Then
                            loopTotalCount = loopTotalCount + 1
                            xlsxSDFile.SetCellValue(int_CurrentRow, 1, loopTotalCount)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 2, ClExchangeDeviceAttributes.MSExchDeviceOS)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 3, ClExchangeDeviceAttributes.MSExchDeviceType)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 4, ClExchangeDeviceAttributes.MSExchDeviceModel)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 5, ClExchangeDeviceAttributes.MSExchDeviceFriendlyName)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 6, ClExchangeDeviceAttributes.DeviceUserName)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 7, ClExchangeDeviceAttributes.MSExchDeviceAccessState & " - " & ClExchangeDeviceAttributes.MSExchDeviceAccessStateDescription)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 8, ClExchangeDeviceAttributes.MSExchFirstSyncTime)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 9, ClExchangeDeviceAttributes.whenChanged)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 10, ClExchangeDeviceAttributes.whenCreated)
                            int_ToGroupFinalRow = int_CurrentRow
                            int_CurrentRow = int_CurrentRow + 1
                        Else
                            If int_ToGroupInitialRow > 0 And int_ToGroupFinalRow > 0 Then
                                xlsxSDFile.GroupRows(int_ToGroupInitialRow, int_ToGroupFinalRow)
                                xlsxSDFile.CollapseRows(int_ToGroupFinalRow + 1)
                            End If
                            xlsxSDFile.SetCellValue(int_CurrentRow, 2, ClExchangeDeviceAttributes.MSExchDeviceOS)
                            xlsxSDFile.SetCellStyle(int_CurrentRow, 1, int_CurrentRow, 10, stTotalsRowCellStyle)
                            int_CurrentRow = int_CurrentRow + 1
                            loopTotalCount = loopTotalCount + 1
                            xlsxSDFile.SetCellValue(int_CurrentRow, 1, loopTotalCount)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 2, ClExchangeDeviceAttributes.MSExchDeviceOS)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 3, ClExchangeDeviceAttributes.MSExchDeviceType)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 4, ClExchangeDeviceAttributes.MSExchDeviceModel)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 5, ClExchangeDeviceAttributes.MSExchDeviceFriendlyName)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 6, ClExchangeDeviceAttributes.DeviceUserName)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 7, ClExchangeDeviceAttributes.MSExchDeviceAccessState & " - " & ClExchangeDeviceAttributes.MSExchDeviceAccessStateDescription)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 8, ClExchangeDeviceAttributes.MSExchFirstSyncTime)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 9, ClExchangeDeviceAttributes.whenChanged)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 10, ClExchangeDeviceAttributes.whenCreated)
                            int_ToGroupInitialRow = int_CurrentRow
                            int_ToGroupFinalRow = int_CurrentRow
                            sPrevGroupValue = sGroupValue
                            int_CurrentRow = int_CurrentRow + 1
                        End If
                    Next
                    If int_ToGroupInitialRow > 0 And int_ToGroupFinalRow > 0 Then
                        xlsxSDFile.GroupRows(int_ToGroupInitialRow, int_ToGroupFinalRow)
                        xlsxSDFile.CollapseRows(int_ToGroupFinalRow + 1)
                    End If

                    xlsxSDFile.AutoFitColumn(1, 10)
                    xlsxSDFile.FreezePanes(4, 0)

                    xlsxSDFile.Filter(4, 1, int_CurrentRow - 1, 10)
                End With

                xlsxSDFile.SelectWorksheet(strExchangeDeviceES)

                ' Third report: summary row 7, detail sheet E(3), grouped by device type with the
                ' user moved to column 6.
                ClDeviceByDeviceTypeES = ClExchDeviceTests.ExchDevicesType
                int_InitialRowDataTable = int_InitialRowDataTable + 1
                loopCount = loopCount + 1
                With ClDeviceByDeviceTypeES
                    .Report_Title = "Exchange Devices Type"
                    .NumberOfExchDevices = int_TotalRows
                    .Risk_Level = 1
                    .Risk_Description = "Type of each Exchange Device registered in the Active Directory"
                    .WS_Link = "E(" & loopCount.ToString & ")"
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, 1, .Report_Title)
                    InsertLinkToReportSumary(xlsxSDFile, .WS_Link, int_InitialRowDataTable, int_InitialColumnDataTable)
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable + 1, .Risk_Level)
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable + 2, .NumberOfExchDevices)
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable + 3, .Risk_Description)

                    If int_InitialRowDataTable Mod 2 = 0 Then
                        xlsxSDFile.SetCellStyle(int_InitialRowDataTable, 1, int_InitialRowDataTable, int_InitialColumnDataTable + 3, stEvenRowCellStyle)
                    Else
                        xlsxSDFile.SetCellStyle(int_InitialRowDataTable, 1, int_InitialRowDataTable, int_InitialColumnDataTable + 3, stOddRowCellStyle)
                    End If
                    SetRiskColorInCell(xlsxSDFile, int_InitialRowDataTable, int_InitialColumnDataTable + 1, int_InitialRowDataTable, int_InitialColumnDataTable + 1, .Risk_Level)

                    xlsxSDFile.AddWorksheet(.WS_Link)
                    InsertReportHeader_(xlsxSDFile, .Report_Title, strExchangeDeviceES, 1, 10, 3, int_InitialRowDataTable)
                    int_CurrentRow = 4
                    xlsxSDFile.SetCellValue(int_CurrentRow, 1, "#")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 2, "Type")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 3, "Operating System")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 4, "Model")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 5, "Friendly Name")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 6, "User Account")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 7, "Access State")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 8, "First Sync Time")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 9, "Changed")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 10, "Created")
                    xlsxSDFile.SetCellStyle(int_CurrentRow, 1, int_CurrentRow, 10, stHeaderTableCellStyle)

                    ' Types are compared ordinally, by character code, and ties are broken by
                    ' culture-aware user-name comparison. This keeps identical types adjacent and
                    ' lists each type's devices by user.
                    lstClExchangeDeviceAttributes.Sort(Function(x, y) If(String.CompareOrdinal(x.MSExchDeviceType, y.MSExchDeviceType) <> 0, String.CompareOrdinal(x.MSExchDeviceType, y.MSExchDeviceType), String.Compare(x.DeviceUserName, y.DeviceUserName)))
                    int_CurrentRow = int_CurrentRow + 1
                    loopTotalCount = 0
                    sGroupValue = ""
                    sPrevGroupValue = ""
                    int_ToGroupInitialRow = 0
                    int_ToGroupFinalRow = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        sGroupValue = ClExchangeDeviceAttributes.MSExchDeviceType
                        If sGroupValue = sPrevGroupValue Then
                            loopTotalCount = loopTotalCount + 1
                            xlsxSDFile.SetCellValue(int_CurrentRow, 1, loopTotalCount)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 2, ClExchangeDeviceAttributes.MSExchDeviceType)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 3, ClExchangeDeviceAttributes.MSExchDeviceOS)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 4, ClExchangeDeviceAttributes.MSExchDeviceModel)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 5, ClExchangeDeviceAttributes.MSExchDeviceFriendlyName)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 6, ClExchangeDeviceAttributes.DeviceUserName)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 7, ClExchangeDeviceAttributes.MSExchDeviceAccessState & " - " & ClExchangeDeviceAttributes.MSExchDeviceAccessStateDescription)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 8, ClExchangeDeviceAttributes.MSExchFirstSyncTime)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 9, ClExchangeDeviceAttributes.whenChanged)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 10, ClExchangeDeviceAttributes.whenCreated)
                            int_ToGroupFinalRow = int_CurrentRow
                            int_CurrentRow = int_CurrentRow + 1
                        Else
                            If int_ToGroupInitialRow > 0 And int_ToGroupFinalRow > 0 Then
                                xlsxSDFile.GroupRows(int_ToGroupInitialRow, int_ToGroupFinalRow)
                                xlsxSDFile.CollapseRows(int_ToGroupFinalRow + 1)
                            End If
                            xlsxSDFile.SetCellValue(int_CurrentRow, 2, ClExchangeDeviceAttributes.MSExchDeviceType)
                            xlsxSDFile.SetCellStyle(int_CurrentRow, 1, int_CurrentRow, 10, stTotalsRowCellStyle)
                            int_CurrentRow = int_CurrentRow + 1
                            loopTotalCount = loopTotalCount + 1
                            xlsxSDFile.SetCellValue(int_CurrentRow, 1, loopTotalCount)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 2, ClExchangeDeviceAttributes.MSExchDeviceType)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 3, ClExchangeDeviceAttributes.MSExchDeviceOS)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 4, ClExchangeDeviceAttributes.MSExchDeviceModel)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 5, ClExchangeDeviceAttributes.MSExchDeviceFriendlyName)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 6, ClExchangeDeviceAttributes.DeviceUserName)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 7, ClExchangeDeviceAttributes.MSExchDeviceAccessState & " - " & ClExchangeDeviceAttributes.MSExchDeviceAccessStateDescription)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 8, ClExchangeDeviceAttributes.MSExchFirstSyncTime)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 9, ClExchangeDeviceAttributes.whenChanged)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 10, ClExchangeDeviceAttributes.whenCreated)
                            int_ToGroupInitialRow = int_CurrentRow
                            int_ToGroupFinalRow = int_CurrentRow
                            sPrevGroupValue = sGroupValue
                            int_CurrentRow = int_CurrentRow + 1
                        End If
                    Next
                    If int_ToGroupInitialRow > 0 And int_ToGroupFinalRow > 0 Then
                        xlsxSDFile.GroupRows(int_ToGroupInitialRow, int_ToGroupFinalRow)
                        xlsxSDFile.CollapseRows(int_ToGroupFinalRow + 1)
                    End If

                    xlsxSDFile.AutoFitColumn(1, 10)
                    xlsxSDFile.FreezePanes(4, 0)

                    xlsxSDFile.Filter(4, 1, int_CurrentRow - 1, 10)
                End With

                xlsxSDFile.SelectWorksheet(strExchangeDeviceES)

                ' Fourth report: summary row 8, even band, detail sheet E(4), grouped by access
                ' state.
                ClDeviceByDeviceAccessStateES = ClExchDeviceTests.ExchDevicesAccessState
                int_InitialRowDataTable = int_InitialRowDataTable + 1
                loopCount = loopCount + 1
                With ClDeviceByDeviceAccessStateES
                    .Report_Title = "Exchange Devices Access State"
                    .NumberOfExchDevices = int_TotalRows
                    .Risk_Level = 1
                    .Risk_Description = "Access State of each Exchange Device registered in the Active Directory"
                    .WS_Link = "E(" & loopCount.ToString & ")"
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, 1, .Report_Title)
                    InsertLinkToReportSumary(xlsxSDFile, .WS_Link, int_InitialRowDataTable, int_InitialColumnDataTable)
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable + 1, .Risk_Level)
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable + 2, .NumberOfExchDevices)
                    xlsxSDFile.SetCellValue(int_InitialRowDataTable, int_InitialColumnDataTable + 3, .Risk_Description)

                    If int_InitialRowDataTable Mod 2 = 0 Then
                        xlsxSDFile.SetCellStyle(int_InitialRowDataTable, 1, int_InitialRowDataTable, int_InitialColumnDataTable + 3, stEvenRowCellStyle)
                    Else
                        xlsxSDFile.SetCellStyle(int_InitialRowDataTable, 1, int_InitialRowDataTable, int_InitialColumnDataTable + 3, stOddRowCellStyle)
                    End If
                    SetRiskColorInCell(xlsxSDFile, int_InitialRowDataTable, int_InitialColumnDataTable + 1, int_InitialRowDataTable, int_InitialColumnDataTable + 1, .Risk_Level)

                    xlsxSDFile.AddWorksheet(.WS_Link)
                    InsertReportHeader_(xlsxSDFile, .Report_Title, strExchangeDeviceES, 1, 10, 3, int_InitialRowDataTable)
                    int_CurrentRow = 4
                    xlsxSDFile.SetCellValue(int_CurrentRow, 1, "#")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 2, "Access State")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 3, "Operating System")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 4, "Type")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 5, "Model")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 6, "Friendly Name")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 7, "User Account")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 8, "First Sync Time")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 9, "Changed")
                    xlsxSDFile.SetCellValue(int_CurrentRow, 10, "Created")
                    xlsxSDFile.SetCellStyle(int_CurrentRow, 1, int_CurrentRow, 10, stHeaderTableCellStyle)

                    ' Sorts on the state joined to the user, so "2 - alice" comes before "2 -
                    ' bob". Devices with the same state end up adjacent and ordered by user. The
                    ' heading key below adds the description, so grouping expects each state to
                    ' carry a single description.
                    lstClExchangeDeviceAttributes.Sort(Function(x, y) (x.MSExchDeviceAccessState & " - " & x.DeviceUserName).CompareTo(y.MSExchDeviceAccessState & " - " & y.DeviceUserName))
                    int_CurrentRow = int_CurrentRow + 1
                    loopTotalCount = 0
                    sGroupValue = ""
                    sPrevGroupValue = ""
                    int_ToGroupInitialRow = 0
                    int_ToGroupFinalRow = 0
                    For Each ClExchangeDeviceAttributes In lstClExchangeDeviceAttributes
                        ' Heading key such as "1 - Allowed"; the same text fills column 2 of every
                        ' device row in that group.
                        sGroupValue = ClExchangeDeviceAttributes.MSExchDeviceAccessState & " - " & ClExchangeDeviceAttributes.MSExchDeviceAccessStateDescription
                        If sGroupValue = sPrevGroupValue Then
                            loopTotalCount = loopTotalCount + 1
                            xlsxSDFile.SetCellValue(int_CurrentRow, 1, loopTotalCount)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 2, ClExchangeDeviceAttributes.MSExchDeviceAccessState & " - " & ClExchangeDeviceAttributes.MSExchDeviceAccessStateDescription)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 3, ClExchangeDeviceAttributes.MSExchDeviceOS)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 4, ClExchangeDeviceAttributes.MSExchDeviceType)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 5, ClExchangeDeviceAttributes.MSExchDeviceModel)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 6, ClExchangeDeviceAttributes.MSExchDeviceFriendlyName)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 7, ClExchangeDeviceAttributes.DeviceUserName)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 8, ClExchangeDeviceAttributes.MSExchFirstSyncTime)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 9, ClExchangeDeviceAttributes.whenChanged)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 10, ClExchangeDeviceAttributes.whenCreated)
                            int_ToGroupFinalRow = int_CurrentRow
                            int_CurrentRow = int_CurrentRow + 1
                        Else
                            If int_ToGroupInitialRow > 0 And int_ToGroupFinalRow > 0 Then
                                xlsxSDFile.GroupRows(int_ToGroupInitialRow, int_ToGroupFinalRow)
                                xlsxSDFile.CollapseRows(int_ToGroupFinalRow + 1)
                            End If
                            xlsxSDFile.SetCellValue(int_CurrentRow, 2, ClExchangeDeviceAttributes.MSExchDeviceAccessState & " - " & ClExchangeDeviceAttributes.MSExchDeviceAccessStateDescription)
                            xlsxSDFile.SetCellStyle(int_CurrentRow, 1, int_CurrentRow, 10, stTotalsRowCellStyle)
                            int_CurrentRow = int_CurrentRow + 1
                            loopTotalCount = loopTotalCount + 1
                            xlsxSDFile.SetCellValue(int_CurrentRow, 1, loopTotalCount)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 2, ClExchangeDeviceAttributes.MSExchDeviceAccessState & " - " & ClExchangeDeviceAttributes.MSExchDeviceAccessStateDescription)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 3, ClExchangeDeviceAttributes.MSExchDeviceOS)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 4, ClExchangeDeviceAttributes.MSExchDeviceType)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 5, ClExchangeDeviceAttributes.MSExchDeviceModel)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 6, ClExchangeDeviceAttributes.MSExchDeviceFriendlyName)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 7, ClExchangeDeviceAttributes.DeviceUserName)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 8, ClExchangeDeviceAttributes.MSExchFirstSyncTime)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 9, ClExchangeDeviceAttributes.whenChanged)
                            xlsxSDFile.SetCellValue(int_CurrentRow, 10, ClExchangeDeviceAttributes.whenCreated)
                            int_ToGroupInitialRow = int_CurrentRow
                            int_ToGroupFinalRow = int_CurrentRow
                            sPrevGroupValue = sGroupValue
                            int_CurrentRow = int_CurrentRow + 1
                        End If
                    Next
                    If int_ToGroupInitialRow > 0 And int_ToGroupFinalRow > 0 Then
                        xlsxSDFile.GroupRows(int_ToGroupInitialRow, int_ToGroupFinalRow)
                        xlsxSDFile.CollapseRows(int_ToGroupFinalRow + 1)
                    End If

                    xlsxSDFile.AutoFitColumn(1, 10)
                    xlsxSDFile.FreezePanes(4, 0)

                    xlsxSDFile.Filter(4, 1, int_CurrentRow - 1, 10)
                End With

                ' Returns to the summary sheet so its four columns can be fitted now that all four
                ' rows are written.
                xlsxSDFile.SelectWorksheet(strExchangeDeviceES)


                ' ******************************************************
                xlsxSDFile.AutoFitColumn(1, 4)

                ' ********************************
                ' * Llenado del Executive Summary

                int_SE_InitialRow = int_SE_CurrentRow
                ' The int_SE_ counters are shared across the report's sections, so this section
                ' starts where the previous one stopped. These assignments leave the current row
                ' and column unchanged and only record that starting point in the Initial
                ' variables.
                int_SE_CurrentRow = int_SE_InitialRow

                int_SE_InitialColumn = int_SE_CurrentColumn
                int_SE_CurrentColumn = int_SE_InitialColumn

                ' All remaining writes of this method and of the helper target the executive
                ' summary sheet.
                xlsxSDFile.SelectWorksheet(strExecutiveSummary)

                ' Moves one row past the end of the previous section (for example from 12 to 13)
                ' and writes this section's header there.
                int_SE_CurrentRow = int_SE_CurrentRow + 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, strExchangeDeviceES)
                ' Internal link to cell A4 of this section's summary sheet. The sheet name is
                ' wrapped in single quotes so that names containing spaces still resolve.
                xlsxSDFile.InsertHyperlink(int_SE_CurrentRow, int_SE_CurrentColumn, SLHyperlinkTypeValues.InternalDocumentLink, "'" & strExchangeDeviceES & "'!A4")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, "Risk Level")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, "Description")
                xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stHeaderRowCellStyle)

                ' Each call adds a row only if the report has devices and its risk meets the
                ' minimum. Here all four carry the full device count and risk 1, so all four
                ' appear when the minimum is 1 or lower, and otherwise only the header row is
                ' written.
                InsertExchDevicesTestResultInExecutiveSummary(xlsxSDFile, ClDeviceByUserNameES.Report_Title, ClDeviceByUserNameES.NumberOfExchDevices, ClDeviceByUserNameES.Risk_Level, ClDeviceByUserNameES.Risk_Description, ClDeviceByUserNameES.WS_Link)
                InsertExchDevicesTestResultInExecutiveSummary(xlsxSDFile, ClDeviceByDeviceOSES.Report_Title, ClDeviceByDeviceOSES.NumberOfExchDevices, ClDeviceByDeviceOSES.Risk_Level, ClDeviceByDeviceOSES.Risk_Description, ClDeviceByDeviceOSES.WS_Link)
                InsertExchDevicesTestResultInExecutiveSummary(xlsxSDFile, ClDeviceByDeviceTypeES.Report_Title, ClDeviceByDeviceTypeES.NumberOfExchDevices, ClDeviceByDeviceTypeES.Risk_Level, ClDeviceByDeviceTypeES.Risk_Description, ClDeviceByDeviceTypeES.WS_Link)
                InsertExchDevicesTestResultInExecutiveSummary(xlsxSDFile, ClDeviceByDeviceAccessStateES.Report_Title, ClDeviceByDeviceAccessStateES.NumberOfExchDevices, ClDeviceByDeviceAccessStateES.Risk_Level, ClDeviceByDeviceAccessStateES.Risk_Description, ClDeviceByDeviceAccessStateES.WS_Link)
            End If

            ' Runs whether or not devices were found, so the executive summary is always selected
            ' and resized at the end.
            xlsxSDFile.SelectWorksheet(strExecutiveSummary)
            xlsxSDFile.AutoFitColumn(1, 6)
        Catch ex As Exception
            ' Any exception ends the method. It is logged under this method's name and not
            ' rethrown, so sheets and rows written before the failure stay in the workbook and the
            ' caller carries on.
            InsertErrorLog(Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Appends one row to the executive summary at the shared int_SE_CurrentRow and advances that
    ''' counter. The caller must select the executive summary sheet first, because every write
    ''' targets the current sheet. The columns match the caller's header: linked title, risk,
    ''' description. The device count only decides whether the row is written and is not shown.
    ''' </summary>
    Sub InsertExchDevicesTestResultInExecutiveSummary(ByVal xlsxSDFile As SLDocument, ByVal strReportTitle As String, ByVal intNumberOfExchDevices As Integer, ByVal intTestResultRisk As Integer, ByVal strtestRiskDescription As String, ByVal strReportLink As String)
        Try
            ' The row is skipped when there are no devices or the risk is below the report-wide
            ' minimum. Example: with the minimum at 2, a risk-1 report adds nothing and the row
            ' counter does not move.
            If intNumberOfExchDevices > 0 And intTestResultRisk >= PublicVariables.IntMinimumRiskLevelToPresentInReport Then
                ' Advances before writing, so the counter always points at the last row written,
                ' which the next call or section continues from.
                int_SE_CurrentRow = int_SE_CurrentRow + 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, strReportTitle)
                InsertLinkToReportSumary(xlsxSDFile, strReportLink, int_SE_CurrentRow, int_SE_CurrentColumn)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, intTestResultRisk)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, strtestRiskDescription)
                ' *******************************************
                ' * Cell Style
                If int_SE_CurrentRow Mod 2 = 0 Then
                    ' Banding follows the absolute sheet row, so it keeps alternating across
                    ' section boundaries wherever this section started.
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If
                ' Colors only the risk cell, after the band style is set.
                SetRiskColorInCell(xlsxSDFile, int_SE_CurrentRow, int_SE_CurrentColumn + 1, int_SE_CurrentRow, int_SE_CurrentColumn + 1, intTestResultRisk)
            End If
        Catch ex As Exception
            ' Failures are logged and swallowed, so the caller moves on to its next row;
            ' int_SE_CurrentRow may already have advanced.
            InsertErrorLog(Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)

        End Try
    End Sub


End Module
