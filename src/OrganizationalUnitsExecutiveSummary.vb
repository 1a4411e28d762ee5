#Region "Imports"

Imports System.Reflection
Imports DocumentFormat.OpenXml.ExtendedProperties
Imports SpreadsheetLight
#End Region

''' <summary>
''' Builds the organizational-unit section of the audit workbook. The module-level lists are rebuilt
''' at the start of each call to CreateOrganizationalUnitsExecutiveSummary.
''' </summary>
Module OrganizationalUnitsExecutiveSummary

#Region "Declarations"
    Private lstClOrganizationalUnitsAttributes As List(Of ClassOrganizationalUnitsAttributes)
    Private clOrganizationalUnitsAttributes As ClassOrganizationalUnitsAttributes

    Private lstClOrganizationalUnitsMembers As List(Of ClassOrganizationalUnitsMembers)
    Private clOrganizationalUnitsMembers As ClassOrganizationalUnitsMembers

    Private lstclOrganizationalUnitMemberType As List(Of ClassOrganizationalUnitMemberType)
    Private clOrganizationalUnitMemberType As ClassOrganizationalUnitMemberType

#End Region

#Region "Organizational Units Executive Summary"
    ''' <summary>
    ''' Builds the OU summary sheet and three report sheets, then appends the results to the
    ''' executive summary. Any exception is logged and swallowed, leaving whatever was already
    ''' written in the workbook.
    ''' </summary>
    Public Sub CreateOrganizationalUnitsExecutiveSummary(xlsxSDFile As SLDocument)
        Dim intStartingRow As Integer = 0
        ' Row 4 of the summary sheet holds the table header, and each report adds the next row.
        Dim intReportRow As Integer = 4
        Dim intReportColumn As Integer = 1
        Dim intReportIndexToLink As Integer = 0
        Dim intCounter As Integer = 0

        ' This count is reused three times. It holds the total number of OUs, then the number with
        ' members in Report 2, then the number without members in Report 3. Each report stores its
        ' own copy in NumberOfOUs before the count is reset.
        Dim lngNumberOfOUs As Integer = 0

        Try

            ' New lists on every call keep a second run from adding to the previous results.
            ' lstclOrganizationalUnitMemberType in particular is only appended to below, never
            ' replaced.
            lstClOrganizationalUnitsAttributes = New List(Of ClassOrganizationalUnitsAttributes)
            lstClOrganizationalUnitsMembers = New List(Of ClassOrganizationalUnitsMembers)
            lstclOrganizationalUnitMemberType = New List(Of ClassOrganizationalUnitMemberType)

            '###########################################################################################################################################################################################################################################
            '
            ' Obtains the information of a Active Directory Organization Units to create the Report Worksheet
            '
            '###########################################################################################################################################################################################################################################

            ' Gets the information of the organization units
            lstClOrganizationalUnitsAttributes = SelectRecords.GetOrganizationalUnitsInformation()

            ' Sorts the Active Directory OUs by name.
            lstClOrganizationalUnitsAttributes.Sort(Function(x, y) x.OU.CompareTo(y.OU))

            lngNumberOfOUs = lstClOrganizationalUnitsAttributes.Count

            ' With no OUs nothing is written for this section: no sheets and no executive summary
            ' rows.
            If lngNumberOfOUs > 0 Then

                '#####################################################################################################################################
                '
                ' Test Information
                '
                Dim clOrganizationalUnitsTests As New ClassOUTests
                Dim intFirstRow As Integer = 0
                Dim intLastRow As Integer = 0
                Dim strOUName As String = ""
                Dim strPreviousOUName As String = ""

                Dim lngLastOUIndextFound As Integer = -1
                Dim ClOrganizationalUnitsObjectsGUID As String

                '#----------------------------------------------------------------------------------------------------------------------------------------------------
                '
                ' Obtains the class members of the Active Directory OUs to create the Report Worksheet
                '
                lstClOrganizationalUnitsMembers = SelectRecords.GetOrganizationalUnitsObjects()

                ' Sorts the Active Directory OUs classes members by name.
                lstClOrganizationalUnitsMembers.Sort(Function(x, y) x.Name.CompareTo(y.Name))

                ' Each member is attached to the OU whose ObjectGUID equals its ObjectParentGUID.
                ' Members with no matching OU are left out of every report and of the type counts.
                ' Members are sorted by name first, so each OU's GUID list is in member-name
                ' order, which sets the row order in Report 2.
                For Each clOrganizationalUnitsMembers In lstClOrganizationalUnitsMembers

                    lngLastOUIndextFound = lstClOrganizationalUnitsAttributes.FindIndex(Function(F)
                                                                                            Return (F.ObjectGUID = clOrganizationalUnitsMembers.ObjectParentGUID)
                                                                                        End Function)

                    ' Store the current information in the list

                    If lngLastOUIndextFound >= 0 Then
                        ' Update the list of OU GUID members
                        lstClOrganizationalUnitsAttributes(lngLastOUIndextFound).lstOrganizationalUnitObjectsGUID.Add(clOrganizationalUnitsMembers.ObjectGUID)

                        ' Check the members type by Schema Class Name
                        If lstclOrganizationalUnitMemberType.Count > 0 Then
                            ' lngLastOUIndextFound is reused here for the member type index, so
                            ' the OU index is no longer available after this line.
                            lngLastOUIndextFound = lstclOrganizationalUnitMemberType.FindIndex(Function(F)
                                                                                                   Return (F.SchemaClassName = clOrganizationalUnitsMembers.SchemaClassName)
                                                                                               End Function)
                        Else
                            lngLastOUIndextFound = -1
                        End If

                        If lngLastOUIndextFound >= 0 Then
                            lstclOrganizationalUnitMemberType(lngLastOUIndextFound).NumberOfMembers += 1
                        Else
                            ' Store the current information in the list
                            clOrganizationalUnitMemberType = New ClassOrganizationalUnitMemberType() With {
                                .SchemaClassName = clOrganizationalUnitsMembers.SchemaClassName,
                                .NumberOfMembers = 1
                            }

                            ' The first member of each schema class creates its entry with a count
                            ' of 1, and later ones increment it above.
                            lstclOrganizationalUnitMemberType.Add(clOrganizationalUnitMemberType)
                        End If
                    End If

                Next

                ' Sorts the classes by name of the Active Directory Organizational Units members
                lstclOrganizationalUnitMemberType.Sort(Function(x, y) x.SchemaClassName.CompareTo(y.SchemaClassName))

                '#----------------------------------------------------------------------------------------------------------------------------------------------------
                '
                ' Report #1: Number of Members by Organizational Unit
                '
                ' Inserts the report header and footer
                xlsxSDFile.AddWorksheet(strOrganizationalUnitES)
                InsertReportHeader_(xlsxSDFile, strOrganizationalUnitES, strExecutiveSummary, 1, 4, 2, 0)
                xlsxSDFile.MoveWorksheet(strOrganizationalUnitES, 6)

                ' Inserts the report table header
                xlsxSDFile.SetCellValue(intReportRow, intReportColumn, "Report")
                xlsxSDFile.SetCellValue(intReportRow, intReportColumn + 1, "Risk Level")
                xlsxSDFile.SetCellValue(intReportRow, intReportColumn + 2, "Number of Organizational Units")
                xlsxSDFile.SetCellValue(intReportRow, intReportColumn + 3, "Description")
                xlsxSDFile.SetCellStyle(intReportRow, intReportColumn, intReportRow, intReportColumn + 3, stHeaderTableCellStyle)

                ' Select Worksheet
                xlsxSDFile.SelectWorksheet(strOrganizationalUnitES)

                ' Obtains the information of a Report
                With clOrganizationalUnitsTests.NumberOfMembersByOU
                    ' Increments the variable to create the report row
                    intReportRow += 1
                    intReportIndexToLink += 1

                    ' Store the information about the test result
                    .Report_Title = "Number of Members by Organizational Unit"
                    .NumberOfOUs = lngNumberOfOUs
                    .Risk_Level = 1
                    .Risk_Description = "Information of the Organizational Units registered in the Active Directory"

                    ' Sheet names follow the report order, so the first report is "O(1)". The same
                    ' string names the new sheet and the summary link, so it must be unique in the
                    ' workbook and set before both are used.
                    .WS_Link = "O(" & intReportIndexToLink.ToString & ")"

                    ' Inserts a description of a report
                    xlsxSDFile.SetCellValue(intReportRow, 1, .Report_Title)

                    ' Inserts a link to the report
                    Call InsertLinkToReportSumary(xlsxSDFile, .WS_Link, intReportRow, intReportColumn)

                    ' Inserts the report risk
                    xlsxSDFile.SetCellValue(intReportRow, intReportColumn + 1, .Risk_Level)

                    ' Inserts the number of OUs of a Report
                    xlsxSDFile.SetCellValue(intReportRow, intReportColumn + 2, .NumberOfOUs)

                    ' Inserts a description of a report
                    xlsxSDFile.SetCellValue(intReportRow, intReportColumn + 3, .Risk_Description)

                    ' Sets the style of a filled cell
                    If (intReportRow Mod 2 = 0) Then ' Even row
                        ' Striping follows the absolute row. The three report rows land on rows 5,
                        ' 6 and 7, so they alternate odd, even, odd.
                        xlsxSDFile.SetCellStyle(intReportRow, 1, intReportRow, intReportColumn + 3, stEvenRowCellStyle)
                    Else
                        xlsxSDFile.SetCellStyle(intReportRow, 1, intReportRow, intReportColumn + 3, stOddRowCellStyle)
                    End If

                    ' Set the Risk color in the Cell
                    SetRiskColorInCell(xlsxSDFile, intReportRow, intReportColumn + 1, intReportRow, intReportColumn + 1, .Risk_Level)

                    ' AddWorksheet makes the new sheet the current one. Everything above went to
                    ' the summary sheet, and everything below goes to the report sheet until the
                    ' summary is selected again.
                    xlsxSDFile.AddWorksheet(.WS_Link)

                    ' Inserts the report header and footer
                    InsertReportHeader_(xlsxSDFile, .Report_Title, strOrganizationalUnitES, 1, 6, 3, intReportRow)

                    '###########################################################################################################################################################################################################################################
                    '####################################################################################### Organization Unit Information #####################################################################################################
                    '###########################################################################################################################################################################################################################################

                    intStartingRow = 4

                    ' Inserts the report table header
                    xlsxSDFile.SetCellValue(intStartingRow, 1, "#")
                    xlsxSDFile.SetCellValue(intStartingRow, 2, "Organizational Unit")
                    xlsxSDFile.SetCellValue(intStartingRow, 3, "Description")
                    xlsxSDFile.SetCellValue(intStartingRow, 4, "# Members")
                    xlsxSDFile.SetCellValue(intStartingRow, 5, "Changed")
                    xlsxSDFile.SetCellValue(intStartingRow, 6, "Created")

                    ' Sets the style of a filled cell
                    xlsxSDFile.SetCellStyle(intStartingRow, 1, intStartingRow, 6, stHeaderTableCellStyle)

                    ' Increments the variable to create the report row
                    intStartingRow += 1

                    ' Numbering restarts at 1 on each report sheet.
                    intCounter = 0

                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes

                        ' Increment Counter
                        intCounter += 1

                        ' Insert Data
                        xlsxSDFile.SetCellValue(intStartingRow, 1, intCounter)
                        xlsxSDFile.SetCellValue(intStartingRow, 2, clOrganizationalUnitsAttributes.Name)
                        xlsxSDFile.SetCellValue(intStartingRow, 3, clOrganizationalUnitsAttributes.Description)
                        ' The count is the number of members attached in the matching loop, not a
                        ' value read from the directory.
                        xlsxSDFile.SetCellValue(intStartingRow, 4, clOrganizationalUnitsAttributes.lstOrganizationalUnitObjectsGUID.Count)
                        xlsxSDFile.SetCellValue(intStartingRow, 5, clOrganizationalUnitsAttributes.whenChanged)
                        xlsxSDFile.SetCellValue(intStartingRow, 6, clOrganizationalUnitsAttributes.whenCreated)

                        ' Sets the style of a filled cell
                        If (intStartingRow Mod 2 = 0) Then ' Even row
                            xlsxSDFile.SetCellStyle(intStartingRow, 1, intStartingRow, 6, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intStartingRow, 1, intStartingRow, 6, stOddRowCellStyle)
                        End If

                        ' Increment Row Counter
                        intStartingRow += 1
                    Next

                    ' Auto Fit Columns
                    xlsxSDFile.AutoFitColumn(1, 6)

                    ' Keeps the top four rows, including the table header on row 4, visible while
                    ' scrolling.
                    xlsxSDFile.FreezePanes(4, 0)

                    ' intStartingRow is one past the last data row. With 3 OUs, data is on rows
                    ' 5-7, intStartingRow ends at 8, and the filter covers rows 4-7.
                    xlsxSDFile.Filter(4, 1, intStartingRow - 1, 6)

                    ' Select Worksheet
                    xlsxSDFile.SelectWorksheet(strOrganizationalUnitES)

                End With

                '#----------------------------------------------------------------------------------------------------------------------------------------------------
                '
                ' Report #2: Organizational Unit Members
                '
                ' Obtains the information of a Report
                With clOrganizationalUnitsTests.OUMembers
                    ' Increments the variable to create the report row
                    intReportRow += 1
                    intReportIndexToLink += 1

                    ' Resets the OU counter
                    lngNumberOfOUs = 0

                    ' Store the information about the test result
                    .Report_Title = "Organizational Unit Members"
                    ' The cell first receives 0. The real count is known only after the detail
                    ' loop and is written over it further down.
                    .NumberOfOUs = lngNumberOfOUs
                    .Risk_Level = 1
                    .Risk_Description = "Information of the Organizational Units Members"

                    .WS_Link = "O(" & intReportIndexToLink.ToString & ")"

                    ' Inserts a description of a report
                    xlsxSDFile.SetCellValue(intReportRow, 1, .Report_Title)

                    ' Inserts a link to the report
                    Call InsertLinkToReportSumary(xlsxSDFile, .WS_Link, intReportRow, intReportColumn)

                    ' Inserts the report risk
                    xlsxSDFile.SetCellValue(intReportRow, intReportColumn + 1, .Risk_Level)

                    ' Inserts the number of OUs of a Report
                    xlsxSDFile.SetCellValue(intReportRow, intReportColumn + 2, .NumberOfOUs)

                    ' Inserts a description of a report
                    xlsxSDFile.SetCellValue(intReportRow, intReportColumn + 3, .Risk_Description)

                    ' Sets the style of a filled cell
                    If (intReportRow Mod 2 = 0) Then ' Even row
                        xlsxSDFile.SetCellStyle(intReportRow, 1, intReportRow, intReportColumn + 3, stEvenRowCellStyle)
                    Else
                        xlsxSDFile.SetCellStyle(intReportRow, 1, intReportRow, intReportColumn + 3, stOddRowCellStyle)
                    End If

                    ' Set the Risk color in the Cell
                    SetRiskColorInCell(xlsxSDFile, intReportRow, intReportColumn + 1, intReportRow, intReportColumn + 1, .Risk_Level)

                    xlsxSDFile.AddWorksheet(.WS_Link)

                    ' Inserts the report header and footer
                    InsertReportHeader_(xlsxSDFile, .Report_Title, strOrganizationalUnitES, 1, 7, 3, intReportRow)

                    '###########################################################################################################################################################################################################################################
                    '################################################################################################## Organization Unit Members #############################################################################################################
                    '###########################################################################################################################################################################################################################################

                    intStartingRow = 4
                    ' Inserts the report table header
                    xlsxSDFile.SetCellValue(intStartingRow, 1, "#")
                    xlsxSDFile.SetCellValue(intStartingRow, 2, "Organizational Unit")
                    xlsxSDFile.SetCellValue(intStartingRow, 3, "Member Name")
                    xlsxSDFile.SetCellValue(intStartingRow, 4, "Type")
                    xlsxSDFile.SetCellValue(intStartingRow, 5, "Status")
                    xlsxSDFile.SetCellValue(intStartingRow, 6, "Changed")
                    xlsxSDFile.SetCellValue(intStartingRow, 7, "Created")

                    ' Sets the style of a filled cell
                    xlsxSDFile.SetCellStyle(intStartingRow, 1, intStartingRow, 7, stHeaderTableCellStyle)

                    ' Increments the variable to create the report row
                    intStartingRow += 1

                    intCounter = 0

                    intFirstRow = 0
                    intLastRow = 0

                    strOUName = ""
                    strPreviousOUName = ""

                    ' Resets the variable
                    lngLastOUIndextFound = -1

                    ' Each OU with members gets a heading row in the totals style, followed by its
                    ' member rows. Only the member rows are grouped. A group is closed when the
                    ' next OU's heading is reached, and the last group after the loop. Example: OU
                    ' A with two members and OU B with one give heading A on row 5 and members on
                    ' rows 6-7, grouped and collapsed at 8. Heading B goes on row 8 and its member
                    ' on row 9, which is grouped after the loop.
                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes

                        ' An OU is counted once here, however many members it has.
                        If (clOrganizationalUnitsAttributes.lstOrganizationalUnitObjectsGUID.Count > 0) Then
                            ' Increments the counter of Organization Units with members
                            lngNumberOfOUs += 1
                        End If

                        For Each ClOrganizationalUnitsObjectsGUID In clOrganizationalUnitsAttributes.lstOrganizationalUnitObjectsGUID
                            ' Finds the AD OU member last index
                            lngLastOUIndextFound = lstClOrganizationalUnitsMembers.FindIndex(Function(F) (F.ObjectGUID = ClOrganizationalUnitsObjectsGUID))

                            If lngLastOUIndextFound >= 0 Then
                                clOrganizationalUnitsMembers = lstClOrganizationalUnitsMembers(lngLastOUIndextFound)

                                strOUName = clOrganizationalUnitsAttributes.DistinguishedName

                                ' Rows are grouped by comparing OU distinguished names, so two
                                ' consecutive OUs with the same Name still get their own heading
                                ' and group. intCounter is not reset per OU, so the # column
                                ' numbers members across the whole sheet, and heading rows get no
                                ' number.
                                If (strOUName = strPreviousOUName) Then
                                    ' The OU name is the same that the previous, it means that there is a member in the same OU
                                    ' Increments the counter
                                    intCounter += 1

                                    ' Insert Data
                                    xlsxSDFile.SetCellValue(intStartingRow, 1, intCounter)
                                    xlsxSDFile.SetCellValue(intStartingRow, 2, clOrganizationalUnitsAttributes.Name)
                                    xlsxSDFile.SetCellValue(intStartingRow, 3, clOrganizationalUnitsMembers.Name)
                                    xlsxSDFile.SetCellValue(intStartingRow, 4, clOrganizationalUnitsMembers.SchemaClassName)
                                    xlsxSDFile.SetCellValue(intStartingRow, 5, clOrganizationalUnitsMembers.Status)
                                    xlsxSDFile.SetCellValue(intStartingRow, 6, clOrganizationalUnitsMembers.whenChanged)
                                    xlsxSDFile.SetCellValue(intStartingRow, 7, clOrganizationalUnitsMembers.whenCreated)


                                    ' Save the current row
                                    intLastRow = intStartingRow

                                    ' Increment Row Counter
                                    intStartingRow += 1
                                Else
                                    ' The OU has a member and the OU is different in the previous interaction, it means that is the first member to insert in the table
                                    If intFirstRow > 0 And intLastRow > 0 Then
                                        ' Group the rows
                                        xlsxSDFile.GroupRows(intFirstRow, intLastRow)
                                        ' CollapseRows takes the row just after the group, which
                                        ' here is the row about to hold the next OU heading.
                                        xlsxSDFile.CollapseRows(intLastRow + 1)
                                    End If

                                    ' Insert the OU Name
                                    xlsxSDFile.SetCellValue(intStartingRow, 2, clOrganizationalUnitsAttributes.Name)

                                    ' Sets the style of a filled cell
                                    xlsxSDFile.SetCellStyle(intStartingRow, 1, intStartingRow, 7, stTotalsRowCellStyle)

                                    ' Increment Row Counter
                                    intStartingRow += 1

                                    ' Increments the counter
                                    intCounter += 1

                                    ' Insert Data
                                    xlsxSDFile.SetCellValue(intStartingRow, 1, intCounter)
                                    xlsxSDFile.SetCellValue(intStartingRow, 2, clOrganizationalUnitsAttributes.Name)
                                    xlsxSDFile.SetCellValue(intStartingRow, 3, clOrganizationalUnitsMembers.Name)
                                    xlsxSDFile.SetCellValue(intStartingRow, 4, clOrganizationalUnitsMembers.SchemaClassName)
                                    xlsxSDFile.SetCellValue(intStartingRow, 5, clOrganizationalUnitsMembers.Status)
                                    xlsxSDFile.SetCellValue(intStartingRow, 6, clOrganizationalUnitsMembers.whenChanged)
                                    xlsxSDFile.SetCellValue(intStartingRow, 7, clOrganizationalUnitsMembers.whenCreated)

                                    ' Save the initial row
                                    intFirstRow = intStartingRow

                                    ' Save the current row
                                    intLastRow = intStartingRow

                                    ' Saves the current OU name
                                    strPreviousOUName = strOUName

                                    ' Increment Row Counter
                                    intStartingRow += 1

                                End If
                            End If
                        Next
                    Next

                    ' Verify if the group of rows to merge are higher that/equal 1
                    If intFirstRow > 0 And intLastRow > 0 Then
                        ' Group the rows
                        xlsxSDFile.GroupRows(intFirstRow, intLastRow)
                        ' The last OU's members are grouped only here. When no OU has members,
                        ' intFirstRow stays 0 and no group is made.
                        xlsxSDFile.CollapseRows(intLastRow + 1)
                    End If

                    ' Auto Fit Columns
                    xlsxSDFile.AutoFitColumn(1, 7)

                    xlsxSDFile.FreezePanes(4, 0)

                    xlsxSDFile.Filter(4, 1, intStartingRow - 1, 7)

                    ' Select Worksheet
                    xlsxSDFile.SelectWorksheet(strOrganizationalUnitES)

                    ' Update the number of Organizational Unit with members
                    .NumberOfOUs = lngNumberOfOUs

                    ' Inserts the number of Organizational Units that have members
                    xlsxSDFile.SetCellValue(intReportRow, intReportColumn + 2, .NumberOfOUs)

                    ' Runs on the summary sheet and refits its four columns after the count cell
                    ' was rewritten.
                    xlsxSDFile.AutoFitColumn(1, 4)

                End With

                ' Select Worksheet
                xlsxSDFile.SelectWorksheet(strOrganizationalUnitES)

                '#----------------------------------------------------------------------------------------------------------------------------------------------------
                '
                ' Report #3: Organizational Units Without Members
                '
                ' Obtains the information of a Report
                With clOrganizationalUnitsTests.OUsWithoutMembers
                    ' Increments the variable to create the report row
                    intReportRow += 1
                    intReportIndexToLink += 1

                    ' Resets the OU counter
                    lngNumberOfOUs = 0

                    ' Store the information about the test result
                    .Report_Title = "Organizational Units Without Members"
                    ' As in Report 2, this 0 is replaced once the loop has counted the empty OUs.
                    .NumberOfOUs = lngNumberOfOUs
                    .Risk_Level = 3
                    .Risk_Description = "Empty non-system Organizational Units are not necessary and should be considered to deletion"

                    .WS_Link = "O(" & intReportIndexToLink.ToString & ")"

                    ' Inserts a description of a report
                    xlsxSDFile.SetCellValue(intReportRow, 1, .Report_Title)

                    ' Inserts a link to the report
                    Call InsertLinkToReportSumary(xlsxSDFile, .WS_Link, intReportRow, intReportColumn)

                    ' Inserts the report risk
                    xlsxSDFile.SetCellValue(intReportRow, intReportColumn + 1, .Risk_Level)

                    ' Inserts the number of OUs of a Report
                    xlsxSDFile.SetCellValue(intReportRow, intReportColumn + 2, .NumberOfOUs)

                    ' Inserts a description of a report
                    xlsxSDFile.SetCellValue(intReportRow, intReportColumn + 3, .Risk_Description)

                    ' Sets the style of a filled cell
                    If (intReportRow Mod 2 = 0) Then ' Even row
                        xlsxSDFile.SetCellStyle(intReportRow, 1, intReportRow, intReportColumn + 3, stEvenRowCellStyle)
                    Else
                        xlsxSDFile.SetCellStyle(intReportRow, 1, intReportRow, intReportColumn + 3, stOddRowCellStyle)
                    End If

                    ' Set the Risk color in the Cell
                    SetRiskColorInCell(xlsxSDFile, intReportRow, intReportColumn + 1, intReportRow, intReportColumn + 1, .Risk_Level)

                    xlsxSDFile.AddWorksheet(.WS_Link)

                    ' Inserts the report header and footer
                    InsertReportHeader_(xlsxSDFile, .Report_Title, strOrganizationalUnitES, 1, 6, 3, intReportRow)

                    ' ##################################################################
                    ' #################### Organizational Units Information ############
                    ' ##################################################################
                    intStartingRow = 4
                    ' Inserts the report table header
                    xlsxSDFile.SetCellValue(intStartingRow, 1, "#")
                    xlsxSDFile.SetCellValue(intStartingRow, 2, "Organizational Unit")
                    xlsxSDFile.SetCellValue(intStartingRow, 3, "Description")
                    xlsxSDFile.SetCellValue(intStartingRow, 4, "Distinguished Name")
                    xlsxSDFile.SetCellValue(intStartingRow, 5, "Changed")
                    xlsxSDFile.SetCellValue(intStartingRow, 6, "Created")

                    ' Sets the style of a filled cell
                    xlsxSDFile.SetCellStyle(intStartingRow, 1, intStartingRow, 6, stHeaderTableCellStyle)

                    ' Increments the variable to create the report row
                    intStartingRow += 1

                    intCounter = 0

                    ' Resets the variable
                    lngLastOUIndextFound = -1

                    For Each clOrganizationalUnitsAttributes In lstClOrganizationalUnitsAttributes

                        ' Emptiness comes from the member matching above. An OU counts as empty
                        ' when no object returned by GetOrganizationalUnitsObjects named it as
                        ' parent.
                        If clOrganizationalUnitsAttributes.lstOrganizationalUnitObjectsGUID.Count = 0 Then

                            ' Increments the counter of Organization Units without members
                            lngNumberOfOUs += 1

                            ' Increase the counter
                            intCounter += 1

                            ' Insert Data
                            xlsxSDFile.SetCellValue(intStartingRow, 1, intCounter)
                            xlsxSDFile.SetCellValue(intStartingRow, 2, clOrganizationalUnitsAttributes.Name)
                            xlsxSDFile.SetCellValue(intStartingRow, 3, clOrganizationalUnitsAttributes.Description)
                            xlsxSDFile.SetCellValue(intStartingRow, 4, clOrganizationalUnitsAttributes.DistinguishedName)
                            xlsxSDFile.SetCellValue(intStartingRow, 5, clOrganizationalUnitsAttributes.whenChanged)
                            xlsxSDFile.SetCellValue(intStartingRow, 6, clOrganizationalUnitsAttributes.whenCreated)

                            ' Sets the style of a filled cell
                            If (intStartingRow Mod 2 = 0) Then ' Even row
                                xlsxSDFile.SetCellStyle(intStartingRow, 1, intStartingRow, 6, stEvenRowCellStyle)
                            Else
                                xlsxSDFile.SetCellStyle(intStartingRow, 1, intStartingRow, 6, stOddRowCellStyle)
                            End If

                            ' Increment Row Counter
                            intStartingRow += 1
                        End If
                    Next

                    ' Auto Fit Columns
                    xlsxSDFile.AutoFitColumn(1, 6)

                    xlsxSDFile.FreezePanes(4, 0)

                    ' With no empty OUs the filter covers only the header row 4.
                    xlsxSDFile.Filter(4, 1, intStartingRow - 1, 6)

                    ' Select Worksheet
                    xlsxSDFile.SelectWorksheet(strOrganizationalUnitES)

                    ' Update the number of Organizational Units without members
                    .NumberOfOUs = lngNumberOfOUs

                    ' Inserts the number of Organizational Units that have no members
                    xlsxSDFile.SetCellValue(intReportRow, intReportColumn + 2, .NumberOfOUs)

                    xlsxSDFile.AutoFitColumn(1, 4)

                End With

                '#----------------------------------------------------------------------------------------------------------------------------------------------------
                '
                ' Write Executive summary values
                '
                int_SE_InitialRow = int_SE_CurrentRow
                int_SE_CurrentRow = int_SE_InitialRow
                int_SE_InitialColumn = int_SE_CurrentColumn
                int_SE_CurrentColumn = int_SE_InitialColumn

                ' Select Worksheet
                xlsxSDFile.SelectWorksheet(strExecutiveSummary)

                int_SE_CurrentRow += 1

                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, strOrganizationalUnitES)
                ' The sheet name is wrapped in apostrophes, as Excel requires for names with
                ' spaces or punctuation. The link opens the summary sheet at A4, its table header.
                xlsxSDFile.InsertHyperlink(int_SE_CurrentRow, int_SE_CurrentColumn, SLHyperlinkTypeValues.InternalDocumentLink, "'" & strOrganizationalUnitES & "'!A4")

                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, "Risk Level")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, "Description")
                xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stHeaderRowCellStyle)

                '#----------------------------------------------------------------------------------------------------------------------------------------------------
                '
                ' Report 1 Values
                '
                With clOrganizationalUnitsTests.NumberOfMembersByOU
                    InsertOUsTestResultInExecutiveSummary(xlsxSDFile, .Report_Title, .NumberOfOUs, .Risk_Level, .Risk_Description, .WS_Link)
                End With

                '#----------------------------------------------------------------------------------------------------------------------------------------------------
                '
                ' Report 2 Values
                '
                With clOrganizationalUnitsTests.OUMembers
                    InsertOUsTestResultInExecutiveSummary(xlsxSDFile, .Report_Title, .NumberOfOUs, .Risk_Level, .Risk_Description, .WS_Link)
                End With

                '#----------------------------------------------------------------------------------------------------------------------------------------------------
                '
                ' Report 3 Values
                '
                With clOrganizationalUnitsTests.OUsWithoutMembers
                    InsertOUsTestResultInExecutiveSummary(xlsxSDFile, .Report_Title, .NumberOfOUs, .Risk_Level, .Risk_Description, .WS_Link)
                End With

            End If

            ' Select Worksheet
            xlsxSDFile.SelectWorksheet(strExecutiveSummary)

            ' Auto Fit Columns
            xlsxSDFile.AutoFitColumn(1, 6)

        Catch ex As Exception
            ' Add the Error to the Error Log file
            Call InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a test result row in the Organizational Units Executive Summary Table
    ''' </summary>
    ''' <param name="xlsxSDFile">SLDocument object</param>
    ''' <param name="strReportTitle">Report title</param>
    ''' <param name="intNumberOfOUs">Organizational Units</param>
    ''' <param name="intTestResultRisk">Report risk level</param>
    ''' <param name="strtestRiskDescription">Report description</param>
    ''' <param name="strReportLink">Report link cell</param>
    Public Sub InsertOUsTestResultInExecutiveSummary(ByVal xlsxSDFile As SLDocument, ByVal strReportTitle As String,
                                                     ByVal intNumberOfOUs As Integer, ByVal intTestResultRisk As Integer,
                                                     ByVal strtestRiskDescription As String, ByVal strReportLink As String)
        ' Errors are logged and not rethrown. If one occurs after the row has advanced, the row
        ' counter stays advanced.
        Try
            ' Results with a count of zero are skipped, so Report 3 adds no row when every OU has
            ' members. Results below the configured minimum risk level are skipped too. Report 1
            ' always has a count above zero here, because this section only runs when OUs exist.
            If intNumberOfOUs > 0 And intTestResultRisk >= PublicVariables.IntMinimumRiskLevelToPresentInReport Then
                ' The shared row advances only for results that are written, so skipped results
                ' leave no blank rows.
                int_SE_CurrentRow += 1

                ' Inserts the report title and the hyperlink to the report detail sheet
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, strReportTitle)

                ' Insert a link to an internal Worksheet
                InsertLinkToReportSumary(xlsxSDFile, strReportLink, int_SE_CurrentRow, int_SE_CurrentColumn)

                ' Inserts the report risk level
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, intTestResultRisk)

                ' Inserts the report Description
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, strtestRiskDescription)

                ' Sets the style of a filled cell
                If (int_SE_CurrentRow Mod 2 = 0) Then ' Even row
                    ' Parity is taken from the absolute row, so the stripes continue from earlier
                    ' sections.
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If

                ' Set the Risk color in the Cell
                SetRiskColorInCell(xlsxSDFile, int_SE_CurrentRow, int_SE_CurrentColumn + 1, int_SE_CurrentRow, int_SE_CurrentColumn + 1, intTestResultRisk)
            End If
        Catch ex As Exception
            ' Add the Error to the Error Log file
            Call InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

#End Region

End Module
