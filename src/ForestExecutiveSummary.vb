' Builds the forest worksheet of an Excel report from an Active Directory inventory stored in
' SQLite, then adds that sheet's findings to the executive summary sheet.
' CreateForestExecutiveSummary first writes six titled sections of row labels in column 1. It then
' queries the forest, its domains and, for each domain, the RootDSE, three policy classes, trusts
' and domain controllers, writing each record as one column whose rows line up with those labels.
' That alignment depends on every label writer and its matching data writer emitting the same
' number of rows, and on each returning the last row it wrote. While the data is read, the risk
' routines record scores in one shared ClassAdStructureTestResults object, which the summary rows
' read at the end; every query filters on lngIDInventory over sqlDBConnection, so both must be set
' before the report is built.
Imports Microsoft.Data.Sqlite
Imports SpreadsheetLight

Module ForestExecutiveSummary

#Region "Create Forest Executive Summary Report"

    ''' <summary> Create Forest Executive Summary Report </summary>
    ''' <remarks></remarks>
    Public Sub CreateForestExecutiveSummary(ByVal xlsxSDFile As SLDocument)

        ' Rows 1 to 3 are not written by the section layout. The label pass, the merge pass, the
        ' formatting pass and the frozen panes all start at row 4, and the later passes use the
        ' literal 4, so changing this start means changing those as well.
        Dim intInitialRowIndex As Integer = 4
        ' Column 1 holds the row labels. Every data column is placed to its right, starting at
        ' column 2.
        Dim intInitialColumnIndex As Integer = 1

        ' One cursor pair serves two phases. During the label pass it walks down the rows. During
        ' the data pass its column part marks where the current domain's block of columns begins,
        ' and its row part carries the last row a section wrote.
        Dim intCurrentWorkSheetRowIndex As Integer
        Dim intCurrentWorkSheetColumnIndex As Integer

        ' Each section keeps its own row and column anchor. In the label pass the row anchor is
        ' the section's title row. In the data pass it is recomputed as the previous section's
        ' last row plus 2, which lands on the same title row only if every earlier section wrote
        ' its full set of rows.
        Dim intDataForestRowIndex As Integer
        Dim intDataForestColumnIndex As Integer
        Dim intDataDomainRowIndex As Integer
        Dim intDataDomainColumnIndex As Integer
        Dim intDataDomainROOTDSERowIndex As Integer
        Dim intDataDomainROOTDSEColumnIndex As Integer
        Dim intDataDomainPolicyRowIndex As Integer
        Dim intDataDomainPolicyColumnIndex As Integer
        Dim intDataDomainTrustsRowIndex As Integer
        Dim intDataDomainTrustsColumnIndex As Integer
        Dim intDataDomainControllerRowIndex As Integer
        Dim intDataDomainControllerColumnIndex As Integer
        ' Last label rows of the RootDSE and trusts sections. A domain with no RootDSE record or
        ' no trusts jumps the row cursor to these values, so the following section still starts on
        ' its own title row.
        Dim intDataDomainROOTDSEHeaderEndRowIndex As Integer
        Dim intDataDomainTrustsHeaderEndRowIndex As Integer

        ' Range bounds shared by the merge pass and the formatting pass. Both passes reset them
        ' before use.
        Dim intDataBeginColumnIndex As Integer
        Dim intDataEndColumnIndex As Integer
        Dim intColumnIndex As Integer
        Dim intDataBeginRowIndex As Integer
        Dim intDataEndRowIndex As Integer
        Dim intRowIndex As Integer
        ' During the merge scan this holds the column of the next non-blank cell to the right, or
        ' one past the last data column when none is found.
        Dim intMergeAuxiliaryCellColumnIndex As Integer
        ' Banding counter. It is reset to 1 on each section title row and incremented after every
        ' row, so the label rows alternate starting with the even style.
        Dim intEvenRowCounter As Integer
        ' Line counts used to size each row. The first holds one cell's count; the second holds
        ' the largest count seen so far in the current row.
        Dim numberOfLinesInString As Integer
        Dim rowNumberOfLines As Integer

        Try

            ' Step 1: Declare Class and Class Variable to Hold the Data
            Dim clADSStructureTestResults As ClassAdStructureTestResults
            Dim clForestInfomation As ClassForestInformation
            Dim colDomainInfomation As List(Of ClassDomainInfomation)
            Dim clDomainInfomation As ClassDomainInfomation

            ' ***************************************
            ' Create The Excel File Worksheet
            ' If not exists, create it.
            If xlsxSDFile.SelectWorksheet(strForestES) = False Then
                ' SpreadsheetLight selects a newly added sheet. After either branch the forest
                ' sheet is therefore the active one, and all following cell writes land on it.
                xlsxSDFile.AddWorksheet(strForestES)
            End If
            ' The move happens on every run, so the forest sheet ends up second whether it was
            ' just created or already existed.
            xlsxSDFile.MoveWorksheet(strForestES, 2) '' Move the worksheet to the second position

            intCurrentWorkSheetRowIndex = intInitialRowIndex
            intCurrentWorkSheetColumnIndex = intInitialColumnIndex

            ' *********************************
            '       Forest Data
            xlsxSDFile.SetCellValue(intCurrentWorkSheetRowIndex, intCurrentWorkSheetColumnIndex,
                                " - Forest")
            ' With the start at row 4, the Forest title sits in row 4. The label writer then fills
            ' rows 5 to 12 with its eight labels and returns 12.
            intDataForestRowIndex = intCurrentWorkSheetRowIndex
            intDataForestColumnIndex = intCurrentWorkSheetColumnIndex
            intCurrentWorkSheetRowIndex = SetForestInformationRowHeadersInWorkSheet(xlsxSDFile, intDataForestRowIndex, intDataForestColumnIndex)
            ' Adding 2 leaves one empty row between sections. In this layout the Domain title
            ' lands on row 14.
            intCurrentWorkSheetRowIndex += 2

            ' *********************************
            '       Domain Data
            xlsxSDFile.SetCellValue(intCurrentWorkSheetRowIndex, intCurrentWorkSheetColumnIndex,
                                " - Domain")
            intDataDomainRowIndex = intCurrentWorkSheetRowIndex
            intDataDomainColumnIndex = intCurrentWorkSheetColumnIndex
            ' The seven domain labels fill rows 15 to 21, and the RootDSE title then lands on row
            ' 23.
            intCurrentWorkSheetRowIndex = SetDomainInformationRowHeadersInWorkSheet(xlsxSDFile, intDataDomainRowIndex, intDataDomainColumnIndex)
            intCurrentWorkSheetRowIndex += 2

            ' *********************************
            '       RootDSE Data
            xlsxSDFile.SetCellValue(intCurrentWorkSheetRowIndex, intCurrentWorkSheetColumnIndex,
                                " - RootDSE")
            intDataDomainROOTDSERowIndex = intCurrentWorkSheetRowIndex
            intDataDomainROOTDSEColumnIndex = intCurrentWorkSheetColumnIndex
            intCurrentWorkSheetRowIndex = SetDomainROOTDSERowHeadersInWorkSheet(xlsxSDFile, intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex)
            ' Thirteen RootDSE labels fill rows 24 to 36. Row 36 is stored for domains that turn
            ' out to have no RootDSE data.
            intDataDomainROOTDSEHeaderEndRowIndex = intCurrentWorkSheetRowIndex
            intCurrentWorkSheetRowIndex += 2

            ' *********************************
            '       Policy Information
            xlsxSDFile.SetCellValue(intCurrentWorkSheetRowIndex, intCurrentWorkSheetColumnIndex,
                                " - Policies")
            intDataDomainPolicyRowIndex = intCurrentWorkSheetRowIndex
            intDataDomainPolicyColumnIndex = intCurrentWorkSheetColumnIndex
            ' Nineteen policy labels fill rows 39 to 57, and the Trusts title then lands on row
            ' 59.
            intCurrentWorkSheetRowIndex = SetDomainPolicyRowHeadersInWorkSheet(xlsxSDFile, intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex)
            intCurrentWorkSheetRowIndex += 2

            ' *********************************
            '       Trust Information
            xlsxSDFile.SetCellValue(intCurrentWorkSheetRowIndex, intCurrentWorkSheetColumnIndex,
                                " - Trusts")
            intDataDomainTrustsRowIndex = intCurrentWorkSheetRowIndex
            intDataDomainTrustsColumnIndex = intCurrentWorkSheetColumnIndex
            intCurrentWorkSheetRowIndex = SetDomainTrustsRowHeadersInWorkSheet(xlsxSDFile, intDataDomainTrustsRowIndex, intDataDomainTrustsColumnIndex)
            ' Seven trust labels fill rows 60 to 66. Row 66 is kept for domains without trusts.
            intDataDomainTrustsHeaderEndRowIndex = intCurrentWorkSheetRowIndex
            intCurrentWorkSheetRowIndex += 2

            ' *********************************
            '       Domain Controller Information
            xlsxSDFile.SetCellValue(intCurrentWorkSheetRowIndex, intCurrentWorkSheetColumnIndex,
                                " - Domain Controllers")
            intDataDomainControllerRowIndex = intCurrentWorkSheetRowIndex
            intDataDomainControllerColumnIndex = intCurrentWorkSheetColumnIndex
            ' Eleven controller labels fill rows 69 to 79, the last label row of the sheet.
            intCurrentWorkSheetRowIndex = SetDomainControllerRowHeaderInWorkSheet(xlsxSDFile, intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex)
            ' Data starts one column to the right of the labels.
            intCurrentWorkSheetColumnIndex += 1

            ' ***************************************
            ' Get Forest Information
            ' Initialize Class
            clADSStructureTestResults = New ClassAdStructureTestResults
            ' When the inventory holds no forest, the getter shows a message and returns IDForest
            ' 0, which the check below turns into an early exit.
            clForestInfomation = GetForestInformation()

            ' set variables
            intDataForestRowIndex = intInitialRowIndex
            ' The forest row is rewound to the title row because every data writer advances the
            ' row before each write. Starting at 4 therefore puts the forest values in rows 5 to
            ' 12, beside their labels.
            intCurrentWorkSheetColumnIndex = intInitialColumnIndex + 1
            intDataForestColumnIndex = intCurrentWorkSheetColumnIndex

            ' Check if we have at least 1 row in the data
            If clForestInfomation.IDForest = 0 Then
                ' Leaving here keeps the labels already written but skips the merge, formatting,
                ' report header and executive summary rows.
                Exit Sub
            End If

            ' ***************************************
            ' Get Forest and Domain Risk Level
            GetForestRiskLevel(clADSStructureTestResults, clForestInfomation)
            ' ***************************************
            ' Insert Data in Forest Worksheet
            intCurrentWorkSheetRowIndex = SetForestInformationDataInWorkSheet(xlsxSDFile, clForestInfomation, intDataForestRowIndex, intDataForestColumnIndex)
            ' The forest column moves to 3 only to take part in the end-column calculation below.
            ' A forest without domains still yields a sheet ending at column 2.
            intDataForestColumnIndex += 1


            ' ***************************************
            ' Get Domains
            colDomainInfomation = New List(Of ClassDomainInfomation)
            ' The getter returns an empty list when the forest has no domains or the query fails.
            ' In either case the loop below is skipped.
            colDomainInfomation = GetDomainInformation(clForestInfomation.IDForest)
            ' 12 plus 2 gives row 14, the Domain title row. The domain writer also advances before
            ' writing, so the values land in rows 15 to 21.
            intDataDomainRowIndex = intCurrentWorkSheetRowIndex + 2
            intDataDomainColumnIndex = intCurrentWorkSheetColumnIndex
            If colDomainInfomation.Count > 0 Then

                ' Each domain gets a block of columns starting at intCurrentWorkSheetColumnIndex:
                ' one domain column, one RootDSE column, up to three policy columns, one column
                ' per trust and one per domain controller. Sections in the same block share their
                ' first column and are stacked vertically.
                For Each clDomainInfomation In colDomainInfomation
                    ' ***************************************
                    ' Get Risk Level
                    GetDomainRiskLevel(clADSStructureTestResults, clDomainInfomation)
                    ' ***************************************
                    ' Insert Data in Domain Worksheet
                    intCurrentWorkSheetRowIndex = SetDomainInformationDataInWorkSheet(xlsxSDFile,
                                                                                clDomainInfomation,
                                                                                intDataDomainRowIndex,
                                                                                intDataDomainColumnIndex)
                    ' This counter feeds the block-width calculation at the end of the iteration,
                    ' together with the other sections' counters.
                    intDataDomainColumnIndex += 1

                    ' ***************************************
                    ' Get ROOTDSE of the Domain
                    Dim colDomainROOTDSEInformation As List(Of ClassDomainRootDSEInformation) = New List(Of ClassDomainRootDSEInformation)
                    Dim clDomainROOTDSEInformation As ClassDomainRootDSEInformation
                    ' IDDomain 0 in the result means either that no RootDSE rows exist for this
                    ' domain or that reading them failed.
                    clDomainROOTDSEInformation = GetDomainROOTDSEInformation(clForestInfomation.IDForest, clDomainInfomation.IDDomain)

                    ' Set Variable
                    intDataDomainROOTDSERowIndex = intCurrentWorkSheetRowIndex + 2
                    ' Every section after the domain row restarts at the block's first column.
                    intDataDomainROOTDSEColumnIndex = intCurrentWorkSheetColumnIndex
                    If clDomainROOTDSEInformation.IDDomain <> 0 Then
                        ' Scoring copies this RootDSE's controller functionality into the shared
                        ' results object and replaces whatever an earlier domain put there. The
                        ' summary therefore reflects the last domain that had RootDSE data.
                        GetDomainRootDSERiskLevel(clADSStructureTestResults, clDomainROOTDSEInformation)
                        ' ***************************************
                        ' Insert Data In Domain ROOTDSE Worksheet
                        intCurrentWorkSheetRowIndex = SetDomainROOTDSEDataInWorkSheet(xlsxSDFile,
                                                                                       clDomainROOTDSEInformation,
                                                                                       intDataDomainROOTDSERowIndex,
                                                                                       intDataDomainROOTDSEColumnIndex)
                        intDataDomainROOTDSEColumnIndex += 1
                    Else
                        ' Without RootDSE data the cursor jumps to the section's last label row,
                        ' 36 in this layout, so the policy rows computed next still line up with
                        ' their labels.
                        intCurrentWorkSheetRowIndex = intDataDomainROOTDSEHeaderEndRowIndex
                    End If

                    ' Set Variable
                    intDataDomainPolicyRowIndex = intCurrentWorkSheetRowIndex + 2
                    ' Policies start below the gap after RootDSE: 36 plus 2 gives 38, the Policies
                    ' title row.
                    intDataDomainPolicyColumnIndex = intCurrentWorkSheetColumnIndex
                    ' ***************************************
                    ' Get Policies Of The Domain
                    Dim clDomainPolicyInformation As ClassDomainPolicyInformation = New ClassDomainPolicyInformation
                    ' The domain's own policy comes from objects of class domainDNS. The built-in
                    ' domain and the fine-grained password settings follow, each in its own column
                    ' when found.
                    clDomainPolicyInformation = GetDomainPolicyInformation(clForestInfomation.IDForest, clDomainInfomation.IDDomain, "domainDNS")

                    If clDomainPolicyInformation.IDDomain <> 0 Then
                        ' Each scored policy updates the shared results object.
                        ' GetPoliciesRiskLevel keeps the highest numeric values and any complexity
                        ' or reversible-encryption flag seen so far, so findings accumulate over
                        ' all policies of all domains.
                        GetPoliciesRiskLevel(clADSStructureTestResults, clDomainPolicyInformation)
                        ' ***************************************
                        '   Insert Data In Domain Policies Worksheet
                        intCurrentWorkSheetRowIndex = SetDomainPolicyDataInWorkSheet(xlsxSDFile,
                                                                                     clDomainPolicyInformation,
                                                                                     intDataDomainPolicyRowIndex,
                                                                                     intDataDomainPolicyColumnIndex)
                        ' Only policy classes whose result has a nonzero IDDomain consume a
                        ' column, so a domain may show zero to three policy columns.
                        intDataDomainPolicyColumnIndex += 1
                    End If

                    ' ***************************************
                    ' Get Policies Of The Domain
                    clDomainPolicyInformation = New ClassDomainPolicyInformation
                    ' builtinDomain values go in the next free policy column. That is column one
                    ' of the block when the domainDNS result was absent.
                    clDomainPolicyInformation = GetDomainPolicyInformation(clForestInfomation.IDForest, clDomainInfomation.IDDomain, "builtinDomain")

                    If clDomainPolicyInformation.IDDomain <> 0 Then
                        GetPoliciesRiskLevel(clADSStructureTestResults, clDomainPolicyInformation)

                        ' ***************************************
                        '   Insert Data In Domain Policies Worksheet
                        intCurrentWorkSheetRowIndex = SetDomainPolicyDataInWorkSheet(xlsxSDFile,
                                                                                     clDomainPolicyInformation,
                                                                                     intDataDomainPolicyRowIndex,
                                                                                     intDataDomainPolicyColumnIndex)
                        intDataDomainPolicyColumnIndex += 1
                    End If

                    ' ***************************************
                    ' Get Policies Of The Domain
                    clDomainPolicyInformation = New ClassDomainPolicyInformation
                    ' The getter folds all msDS-PasswordSettings objects of the domain into one
                    ' result, so they share a single column.
                    clDomainPolicyInformation = GetDomainPolicyInformation(clForestInfomation.IDForest, clDomainInfomation.IDDomain, "msDS-PasswordSettings")

                    If clDomainPolicyInformation.IDDomain <> 0 Then
                        GetPoliciesRiskLevel(clADSStructureTestResults, clDomainPolicyInformation)

                        ' ***************************************
                        '   Insert Data In Domain Policies Worksheet
                        intCurrentWorkSheetRowIndex = SetDomainPolicyDataInWorkSheet(xlsxSDFile,
                                                                                     clDomainPolicyInformation,
                                                                                     intDataDomainPolicyRowIndex,
                                                                                     intDataDomainPolicyColumnIndex)
                        intDataDomainPolicyColumnIndex += 1
                    End If

                    ' ***************************************
                    ' Get Trusts
                    Dim clDomainTrustInformation As ClassDomainTrustInformation
                    Dim colDomainTrustInformation As List(Of ClassDomainTrustInformation) = New List(Of ClassDomainTrustInformation)
                    ' One list entry per trustedDomain object. The list is empty when the domain
                    ' has no trusts or the query fails.
                    colDomainTrustInformation = GetDomainTrustInformation(clForestInfomation.IDForest, clDomainInfomation.IDDomain)

                    ' When the policy writer returned 57, this gives row 59, the Trusts title row.
                    intDataDomainTrustsRowIndex = intCurrentWorkSheetRowIndex + 2
                    intDataDomainTrustsColumnIndex = intCurrentWorkSheetColumnIndex

                    ' Each trust takes its own column. GetTrustRiskLevel overwrites the shared
                    ' trust-direction fields each time, so the summary shows the direction of the
                    ' last trust scored in the whole forest.
                    For Each clDomainTrustInformation In colDomainTrustInformation
                        GetTrustRiskLevel(clADSStructureTestResults, clDomainTrustInformation)
                        ' ***************************************
                        '   Insert Data In Trusts Worksheet
                        intCurrentWorkSheetRowIndex = SetDomainTrustDataInWorkSheet(xlsxSDFile,
                                                                                    clDomainTrustInformation,
                                                                                    intDataDomainTrustsRowIndex,
                                                                                    intDataDomainTrustsColumnIndex)
                        intDataDomainTrustsColumnIndex += 1

                    Next
                    If colDomainTrustInformation.Count = 0 Then
                        ' No trust columns were written, so the cursor moves to the trusts' last
                        ' label row (66). This keeps the controller rows aligned.
                        intCurrentWorkSheetRowIndex = intDataDomainTrustsHeaderEndRowIndex
                    End If

                    ' ***************************************
                    ' Get Domain Controllers
                    Dim clDomainControllerInformation As ClassDomainControllerInformation
                    Dim colDomainControllerInformation As List(Of ClassDomainControllerInformation) = New List(Of ClassDomainControllerInformation)
                    ' Controller rows are written without any scoring.
                    colDomainControllerInformation = GetDomainControllersInformation(clForestInfomation.IDForest, clDomainInfomation.IDDomain)

                    ' 66 plus 2 gives the Domain Controllers title row, 68.
                    intDataDomainControllerRowIndex = intCurrentWorkSheetRowIndex + 2
                    intDataDomainControllerColumnIndex = intCurrentWorkSheetColumnIndex

                    ' Each controller takes one column. With no controllers, the row cursor keeps
                    ' the value the trusts section left.
                    For Each clDomainControllerInformation In colDomainControllerInformation
                        ' ***************************************
                        '   Insert Data In Domain Controllers Worksheet
                        intCurrentWorkSheetRowIndex = SetDomainControllerDataInWorkSheet(xlsxSDFile,
                                                                                             clDomainControllerInformation,
                                                                                             intDataDomainControllerRowIndex,
                                                                                             intDataDomainControllerColumnIndex)
                        intDataDomainControllerColumnIndex += 1

                    Next

                    ' ***************************************
                    '   Get the next free column of the Excel File Worksheet
                    intDataBeginColumnIndex = intCurrentWorkSheetColumnIndex

                    ' The next domain's block starts after the widest of this domain's sections.
                    ' Example: a domain starting at column 2 with one domain column, one RootDSE
                    ' column, three policy columns, two trusts and four domain controllers leaves
                    ' the counters at 3, 3, 5, 4 and 6, so the next domain starts at column 6.
                    ' intDataBeginColumnIndex holds the start of the block just written. The merge
                    ' pass later starts again from the first data column.
                    If intDataDomainColumnIndex > intCurrentWorkSheetColumnIndex Then
                        intCurrentWorkSheetColumnIndex = intDataDomainColumnIndex
                    End If

                    If intDataDomainROOTDSEColumnIndex > intCurrentWorkSheetColumnIndex Then
                        intCurrentWorkSheetColumnIndex = intDataDomainROOTDSEColumnIndex
                    End If

                    If intDataDomainPolicyColumnIndex > intCurrentWorkSheetColumnIndex Then
                        intCurrentWorkSheetColumnIndex = intDataDomainPolicyColumnIndex
                    End If

                    If intDataDomainTrustsColumnIndex > intCurrentWorkSheetColumnIndex Then
                        intCurrentWorkSheetColumnIndex = intDataDomainTrustsColumnIndex
                    End If

                    If intDataDomainControllerColumnIndex > intCurrentWorkSheetColumnIndex Then
                        intCurrentWorkSheetColumnIndex = intDataDomainControllerColumnIndex
                    End If

                    ' The RootDSE, policy, trust and controller columns are derived afresh from
                    ' intCurrentWorkSheetColumnIndex on each pass. This assignment and the cursor
                    ' itself are therefore what carry the position into the next domain.
                    intDataDomainColumnIndex = intCurrentWorkSheetColumnIndex
                Next

            End If

            ' With no domains, the cursor is still 2 while the forest column is 3, so the cursor
            ' moves to 3. With domains, the cursor is already past the forest column.
            If intDataForestColumnIndex > intCurrentWorkSheetColumnIndex Then
                intCurrentWorkSheetColumnIndex = intDataForestColumnIndex
            End If

            ' ***************************************
            '   Set All Data Columns Of The Forest
            intDataForestColumnIndex = intCurrentWorkSheetColumnIndex
            ' The cursor points at the first unused column, so the last data column is one less.
            ' For example, a single domain whose widest section has four controllers from column 2
            ' leaves the cursor at 6 and the end column at 5.
            intDataEndColumnIndex = intCurrentWorkSheetColumnIndex - 1

            ' ***************************************
            ' Merge Worksheet Cells, if there is data
            intDataBeginColumnIndex = intInitialColumnIndex + 1
            ' The merge pass covers data columns only, from column 2, and starts at the Forest
            ' title row.
            intDataBeginRowIndex = 4
            ' The end row is whatever row the last section write returned. In this layout that is
            ' 79 when the final domain has controllers.
            intDataEndRowIndex = intCurrentWorkSheetRowIndex
            intRowIndex = intDataBeginRowIndex
            intMergeAuxiliaryCellColumnIndex = 0
            ' Starting from column 2, and then from each non-blank cell it finds, the scan merges
            ' a cell with the run of blank cells to its right. A title row or an empty gap row
            ' therefore becomes one merged span across all data columns, and a single domain value
            ' spans its whole block when trusts or controllers made the block wider.
            While intRowIndex <= intDataEndRowIndex
                intColumnIndex = intDataBeginColumnIndex
                While intColumnIndex <= intDataEndColumnIndex
                    ' The search stops at the first non-blank cell to the right. If none exists,
                    ' the For loop ends with the variable at one past the end column. If the start
                    ' is already past the end, the body never runs and the variable holds that
                    ' start value.
                    For intMergeAuxiliaryCellColumnIndex = intColumnIndex + 1 To intDataEndColumnIndex
                        If xlsxSDFile.GetCellValueAsString(intRowIndex, intMergeAuxiliaryCellColumnIndex).Trim <> "" Then Exit For
                    Next
                    ' A merge is made only when at least one blank cell lies in between. Example
                    ' with end column 5: a value in column 2, blanks in 3 and 4, and a value in 5
                    ' give a merge of columns 2 to 4. Column 5 stays alone, because the search
                    ' from 6 finds nothing and 6 minus 1 minus 5 is 0.
                    If (intMergeAuxiliaryCellColumnIndex - 1 - intColumnIndex) > 0 Then
                        xlsxSDFile.MergeWorksheetCells(intRowIndex, intColumnIndex, intRowIndex, intMergeAuxiliaryCellColumnIndex - 1)
                    End If
                    ' Scanning resumes at the non-blank cell just found, or past the end, which
                    ' ends the inner loop.
                    intColumnIndex = intMergeAuxiliaryCellColumnIndex
                End While
                intRowIndex += 1
            End While

            ' Format the sellected Excel File Worksheet Area
            intDataBeginColumnIndex = 1
            ' Formatting covers column 1 as well, up to the same last data column.
            intDataEndColumnIndex = intCurrentWorkSheetColumnIndex - 1
            intColumnIndex = intDataBeginColumnIndex
            intDataBeginRowIndex = 4
            intDataEndRowIndex = intCurrentWorkSheetRowIndex
            intRowIndex = intDataBeginRowIndex
            ' The counter starts at 0. The Forest title row sets it to 1 before any label row is
            ' styled.
            intEvenRowCounter = 0

            ' set the usual style in the columns
            ' set text wrap in the rows
            xlsxSDFile.SetColumnStyle(1, intDataEndColumnIndex, stUsualCellStyle)
            ' Wrapping lets the newline-joined multi-value cells show every line once the row
            ' heights below are set.
            xlsxSDFile.SetRowStyle(intDataBeginRowIndex, intDataEndRowIndex, stWrapTextCellStyle)

            numberOfLinesInString = 0
            rowNumberOfLines = 0

            ' This second pass runs over the same rows, now including column 1. It bands the rows
            ' and sets each row's height.
            While intRowIndex <= intDataEndRowIndex
                intColumnIndex = intDataBeginColumnIndex
                While intColumnIndex <= intDataEndColumnIndex

                    ' Trimming turns the written titles such as " - Forest" into "- Forest", which
                    ' is the form the comparison below expects.
                    Dim strCellValue As String = xlsxSDFile.GetCellValueAsString(intRowIndex, intColumnIndex).Trim

                    ' Only column 1 decides a row's style, which is then applied across the row up
                    ' to the last data column.
                    If intColumnIndex = 1 Then
                        If strCellValue = "- Forest" Or
                            strCellValue = "- Domain" Or
                            strCellValue = "- RootDSE" Or
                            strCellValue = "- Policies" Or
                            strCellValue = "- Trusts" Or
                            strCellValue = "- Domain Controllers" Then

                            ' Title rows get the header style across the full width of the data.
                            xlsxSDFile.SetCellStyle(intRowIndex, intColumnIndex, intRowIndex, intDataEndColumnIndex, stHeaderRowCellStyle)
                            ' The counter is incremented at the end of this row. The first label
                            ' row below therefore sees 2 and gets the even style, the next the odd
                            ' style, and so on.
                            intEvenRowCounter = 1

                        ElseIf strCellValue.Length > 0 Then

                            ' Rows with an empty column 1, such as the gap rows between sections,
                            ' receive no band style but still advance the counter. The next title
                            ' resets it.
                            If intEvenRowCounter Mod 2 = 0 Then
                                xlsxSDFile.SetCellStyle(intRowIndex, intColumnIndex, intRowIndex, intDataEndColumnIndex, stEvenRowCellStyle)
                            Else
                                xlsxSDFile.SetCellStyle(intRowIndex, intColumnIndex, intRowIndex, intDataEndColumnIndex, stOddRowCellStyle)
                            End If

                        End If

                    End If

                    ' Each cell counts its line breaks plus one. Example: a cell holding three
                    ' values joined by newlines has two breaks, giving 3; an empty cell gives 1.
                    numberOfLinesInString = 1 + CountLinesInString(strCellValue).ToString
                    If numberOfLinesInString > rowNumberOfLines Then
                        rowNumberOfLines = numberOfLinesInString
                    End If

                    intColumnIndex += 1
                End While

                ' The row height is 15 per line of the tallest cell. A row whose largest cell has
                ' three lines gets 45, and a single-line row gets 15.
                xlsxSDFile.SetRowHeight(intRowIndex, rowNumberOfLines * 15)
                ' Both counters are cleared so the next row is measured on its own.
                numberOfLinesInString = 0
                rowNumberOfLines = 0
                intEvenRowCounter += 1
                intRowIndex += 1
            End While


            ' ***************************************
            ' Insert Report Header
            InsertReportHeader_(xlsxSDFile, strForestES, strExecutiveSummary, 1, intDataEndColumnIndex, 2, 0)
            ' ***************************************
            ' Make it look beautiful
            xlsxSDFile.AutoFitColumn(1, intDataEndColumnIndex)
            ' Keeps the top four rows, down to the Forest title row, fixed while scrolling. No
            ' columns are frozen.
            xlsxSDFile.FreezePanes(4, 0)

            ' ***************************************
            ' Fill the Executive Summary Tab
            ' Initialize Variables
            int_SE_InitialRow = 4
            ' The summary cursor variables are not declared in this method. The forest block of
            ' the executive summary sheet starts at row 4, column 4, and every reported finding
            ' moves the row down by one.
            int_SE_CurrentRow = int_SE_InitialRow
            int_SE_InitialColumn = 4
            int_SE_CurrentColumn = int_SE_InitialColumn

            'Activate Excecutive Summary Worksheet
            xlsxSDFile.SelectWorksheet(strExecutiveSummary)
            ' Create cell text with the hyperlink to data
            xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, strForestES)
            ' The link targets cell A4 of the forest sheet, where the Forest title sits. The sheet
            ' name is wrapped in single quotes, as sheet references need when the name contains
            ' spaces.
            xlsxSDFile.InsertHyperlink(int_SE_CurrentRow, int_SE_CurrentColumn, SLHyperlinkTypeValues.InternalDocumentLink, "'" & strForestES & "'!A4")
            xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, "Risk Level")
            xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, "Description")
            ' The three-cell heading row uses the same header style as the section titles on the
            ' forest sheet.
            xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stHeaderRowCellStyle)

            ' ***************************************
            ' Insert the data in the Executive Summary Workshett
            ' Forest Mode
            If clADSStructureTestResults.ForestModeRiskLevel >= intMinimumRiskLevelToPresentInReport Then
                ' A finding is listed only when its level reaches
                ' intMinimumRiskLevelToPresentInReport. Rows stay contiguous because the row moves
                ' down only inside each If.
                int_SE_CurrentRow = int_SE_CurrentRow + 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, "Forest Functionality Mode")
                ' The level is written as a number next to the label, followed by the description
                ' text.
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, clADSStructureTestResults.ForestModeRiskLevel)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, clADSStructureTestResults.ForestModeRiskLevelDescription)

                ' Banding here follows the sheet row number itself: the first finding at row 5 is
                ' odd, the next at row 6 even.
                If (int_SE_CurrentRow Mod 2) = 0 Then
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If
                ' Only the single risk-level cell is coloured, with the level passed as the key.
                SetRiskColorInCell(
                    xlsxSDFile,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    clADSStructureTestResults.ForestModeRiskLevel)
            End If

            ' Domain Mode
            If clADSStructureTestResults.DomainModeRiskLevel >= intMinimumRiskLevelToPresentInReport Then
                ' GetDomainRiskLevel overwrote these fields for every domain, so this row reports
                ' the mode of the last domain in the list.
                int_SE_CurrentRow = int_SE_CurrentRow + 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, "Domain Functionality Mode")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, clADSStructureTestResults.DomainModeRiskLevel)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, clADSStructureTestResults.DomainModeRiskLevelDescription)

                If (int_SE_CurrentRow Mod 2) = 0 Then
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If
                SetRiskColorInCell(
                    xlsxSDFile,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    clADSStructureTestResults.DomainModeRiskLevel)
            End If

            ' Domain Controller Mode
            If clADSStructureTestResults.DomainControllerFunctionalityRiskLevel >= intMinimumRiskLevelToPresentInReport Then
                ' This level comes from the last domain with RootDSE data. It is based on the
                ' lowest controller functionality number read for that domain.
                int_SE_CurrentRow = int_SE_CurrentRow + 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, "Domain Controller Functionality")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, clADSStructureTestResults.DomainControllerFunctionalityRiskLevel)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, clADSStructureTestResults.DomainControllerFunctionalityRiskLevelDescription)

                If (int_SE_CurrentRow Mod 2) = 0 Then
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If

                SetRiskColorInCell(
                    xlsxSDFile,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    clADSStructureTestResults.DomainControllerFunctionalityRiskLevel)
            End If

            ' LockoutDuration
            If clADSStructureTestResults.LockoutDurationRiskLevel >= intMinimumRiskLevelToPresentInReport Then
                ' Lockout duration, threshold, maximum password age, minimum length and history
                ' length are the highest values seen across all scored policies of all domains.
                int_SE_CurrentRow = int_SE_CurrentRow + 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, "LockOut Duration")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, clADSStructureTestResults.LockoutDurationRiskLevel)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, clADSStructureTestResults.LockoutDurationRiskLevelDescription)

                If (int_SE_CurrentRow Mod 2) = 0 Then
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If
                SetRiskColorInCell(
                    xlsxSDFile,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    clADSStructureTestResults.LockoutDurationRiskLevel)
            End If

            ' LockOutThreshold
            If clADSStructureTestResults.LockOutThresholdRiskLevel >= intMinimumRiskLevelToPresentInReport Then
                ' A threshold of 0 is reported only if no scored policy had a higher threshold,
                ' since the results object keeps the maximum.
                int_SE_CurrentRow = int_SE_CurrentRow + 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, "LockOut Threshold")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, clADSStructureTestResults.LockOutThresholdRiskLevel)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, clADSStructureTestResults.LockOutThresholdRiskLevelDescription)

                If (int_SE_CurrentRow Mod 2) = 0 Then
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If
                SetRiskColorInCell(
                    xlsxSDFile,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    clADSStructureTestResults.LockOutThresholdRiskLevel)
            End If

            ' Max Pwd Age
            If clADSStructureTestResults.MaxPwdAgeRiskLevel >= intMinimumRiskLevelToPresentInReport Then
                ' Level 5 appears here only when every scored policy had a maximum password age of
                ' 0.
                int_SE_CurrentRow = int_SE_CurrentRow + 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, "Maximun Password Age")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, clADSStructureTestResults.MaxPwdAgeRiskLevel)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, clADSStructureTestResults.MaxPwdAgeRiskLevelDescription)

                If (int_SE_CurrentRow Mod 2) = 0 Then
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If
                SetRiskColorInCell(
                    xlsxSDFile,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    clADSStructureTestResults.MaxPwdAgeRiskLevel)
            End If

            ' Min Pwd Length
            If clADSStructureTestResults.MinPwdLengthRiskLevel >= intMinimumRiskLevelToPresentInReport Then
                ' Reported from the longest minimum length found across all scored policies.
                int_SE_CurrentRow = int_SE_CurrentRow + 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, "Minimun Password Lenght")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, clADSStructureTestResults.MinPwdLengthRiskLevel)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, clADSStructureTestResults.MinPwdLengthRiskLevelDescription)

                If (int_SE_CurrentRow Mod 2) = 0 Then
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If
                SetRiskColorInCell(
                    xlsxSDFile,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    clADSStructureTestResults.MinPwdLengthRiskLevel)
            End If

            ' PwdComplexity
            If clADSStructureTestResults.PwdComplexityEnabledRiskLevel >= intMinimumRiskLevelToPresentInReport Then
                ' Complexity counts as enabled once any scored policy set the msDS flag to True,
                ' or listed complex passwords in its password properties.
                int_SE_CurrentRow = int_SE_CurrentRow + 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, "Password Complexity Enabed")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, clADSStructureTestResults.PwdComplexityEnabledRiskLevel)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, clADSStructureTestResults.PwdComplexityEnabledRiskLevelDescription)

                If (int_SE_CurrentRow Mod 2) = 0 Then
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If
                SetRiskColorInCell(
                    xlsxSDFile,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    clADSStructureTestResults.PwdComplexityEnabledRiskLevel)
            End If

            ' PwdReversibleEncryptionEnabled
            If clADSStructureTestResults.PwdReversibleEncryptionEnabledRiskLevel >= intMinimumRiskLevelToPresentInReport Then
                ' Reversible encryption is flagged once any scored policy had the msDS flag set to
                ' True, and it stays flagged for the rest of the run.
                int_SE_CurrentRow = int_SE_CurrentRow + 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, "Password Reversible Encryption Enabled")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, clADSStructureTestResults.PwdReversibleEncryptionEnabledRiskLevel)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, clADSStructureTestResults.PwdReversibleEncryptionEnabledRiskLevelDescription)

                If (int_SE_CurrentRow Mod 2) = 0 Then
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If
                SetRiskColorInCell(
                    xlsxSDFile,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    clADSStructureTestResults.PwdReversibleEncryptionEnabledRiskLevel)
            End If

            ' PwdHistoryLength
            If clADSStructureTestResults.PwdHistoryLengthRiskLevel >= intMinimumRiskLevelToPresentInReport Then
                ' Reported from the longest history length found across all scored policies.
                int_SE_CurrentRow = int_SE_CurrentRow + 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, "Password History Lenght")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, clADSStructureTestResults.PwdHistoryLengthRiskLevel)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, clADSStructureTestResults.PwdHistoryLengthRiskLevelDescription)

                If (int_SE_CurrentRow Mod 2) = 0 Then
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If
                SetRiskColorInCell(
                    xlsxSDFile,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    clADSStructureTestResults.PwdHistoryLengthRiskLevel)
            End If

            ' TrustDirection
            If clADSStructureTestResults.TrustDirectionRiskLevel >= intMinimumRiskLevelToPresentInReport Then
                ' The value is the direction of the last trust scored. If no domain had trusts,
                ' GetTrustRiskLevel never ran and the level is whatever the results object started
                ' with.
                int_SE_CurrentRow = int_SE_CurrentRow + 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, "Trust Type")
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, clADSStructureTestResults.TrustDirectionRiskLevel)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, clADSStructureTestResults.TrustDirectionRiskLevelDescription)

                If (int_SE_CurrentRow Mod 2) = 0 Then
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If
                SetRiskColorInCell(
                    xlsxSDFile,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    int_SE_CurrentRow,
                    int_SE_CurrentColumn + 1,
                    clADSStructureTestResults.TrustDirectionRiskLevel)
            End If


            ' Autofit Excel Column Data
            xlsxSDFile.AutoFitColumn(int_SE_InitialColumn, int_SE_InitialColumn + 2)

        Catch ex As Exception

            ' Any exception skips the remaining steps, including formatting and the summary rows.
            ' It is passed to InsertErrorLog with this method's name.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)

        End Try

    End Sub

#End Region

#Region "Set Forest Information In WorkSheet"

    ''' <summary>
    ''' Writes the eight forest labels on the rows below the given title row and returns the last
    ''' row written. SetForestInformationDataInWorkSheet must write its values in the same order and
    ''' count, since the caller aligns sections by this return value.
    ''' </summary>
    Function SetForestInformationRowHeadersInWorkSheet(ByVal xlsxSDFile As SLDocument, ByVal intDataForestRowIndex As Integer, ByVal intDataForestColumnIndex As Integer) As Integer
        Try

            ' ForestName
            intDataForestRowIndex += 1
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                "Forest")

            'RootDomain
            intDataForestRowIndex += 1
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                "Root Domain")

            ' Sites
            intDataForestRowIndex += 1
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                "Sites")

            'ForestMode
            intDataForestRowIndex += 1
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                "Forest Mode")

            ' ApplicationPartitions
            intDataForestRowIndex += 1
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                "Application Partitions")

            'GlobalCatalogs
            intDataForestRowIndex += 1
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                "Global Catalogs")


            'NamingRoleOwner
            intDataForestRowIndex += 1
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                "Naming Role Owner")

            'SchemaRoleOwner
            intDataForestRowIndex += 1
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                "Schema Role Owner")

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        ' If a write throws, the row reached so far is returned. That shortens the section and
        ' moves every later section up.
        Return intDataForestRowIndex
    End Function

    ''' <summary>
    ''' Mirrors the forest label writer: the row advances before each write, so a start of 4 fills
    ''' rows 5 to 12 and returns 12.
    ''' </summary>
    Function SetForestInformationDataInWorkSheet(ByVal xlsxSDFile As SLDocument, ByVal ClForestInformation As ClassForestInformation, ByVal intDataForestRowIndex As Integer, ByVal intDataForestColumnIndex As Integer) As Integer
        Try

            ' ---------------------------------
            '   Forest Tab Information
            ' ----------------------------------

            ' ForestName
            intDataForestRowIndex += 1
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                ClForestInformation.ForestName)

            'RootDomain
            intDataForestRowIndex += 1
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                ClForestInformation.RootDomain)

            ' Sites
            intDataForestRowIndex += 1
            ' Sites, application partitions and global catalogs arrive already split into
            ' newline-separated lines. The formatting pass later makes their rows taller.
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                ClForestInformation.Sites)

            'ForestMode
            intDataForestRowIndex += 1
            ' The descriptive text is written here, not the numeric mode kept for scoring.
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                ClForestInformation.ForestModeLevel)

            ' ApplicationPartitions
            intDataForestRowIndex += 1
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                ClForestInformation.ApplicationPartitions)

            'GlobalCatalogs
            intDataForestRowIndex += 1
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                ClForestInformation.GlobalCatalogs)


            'NamingRoleOwner
            intDataForestRowIndex += 1
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                ClForestInformation.NamingRoleOwner)

            'SchemaRoleOwner
            intDataForestRowIndex += 1
            xlsxSDFile.SetCellValue(intDataForestRowIndex, intDataForestColumnIndex,
                                ClForestInformation.SchemaRoleOwner)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return intDataForestRowIndex

    End Function


#End Region

#Region "Set Domain Information In WorkSheet"

    ''' <summary> Set Row Headers for Domain Data </summary>
    ''' <remarks></remarks>
    Function SetDomainInformationRowHeadersInWorkSheet(ByVal xlsxSDFile As SLDocument, ByVal intDataDomainRowIndex As Integer, ByVal intDataDomainColumnIndex As Integer) As Integer
        ' Seven labels. SetDomainInformationDataInWorkSheet writes the same seven rows in this
        ' order.
        Try

            ' Forest
            intDataDomainRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainRowIndex, intDataDomainColumnIndex,
                                "Forest")
            'Domain
            intDataDomainRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainRowIndex, intDataDomainColumnIndex,
                                "Domain")

            ' Domain Mode
            intDataDomainRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainRowIndex, intDataDomainColumnIndex,
                                "Domain Mode")

            ' Parent Domain
            intDataDomainRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainRowIndex, intDataDomainColumnIndex,
                                "Parent Domain")

            ' Infrastructure Role Owner
            intDataDomainRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainRowIndex, intDataDomainColumnIndex,
                                "Infrastructure Role Owner")

            ' PDC Emulator Role Owner
            intDataDomainRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainRowIndex, intDataDomainColumnIndex,
                                "PDC Role Owner")

            ' RID Role Owener
            intDataDomainRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainRowIndex, intDataDomainColumnIndex,
                                "RID Role Owner")

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return intDataDomainRowIndex
    End Function

    ''' <summary> Set the Domain Data in the Worksheet </summary>
    ''' <remarks></remarks>
    Function SetDomainInformationDataInWorkSheet(ByVal xlsxSDFile As SLDocument, ByVal ClDomainInfomation As ClassDomainInfomation, ByVal intDataDomainRowIndex As Integer, ByVal intDataDomainColumnIndex As Integer) As Integer
        ' Writes one domain's values down one column, one row per value below the title row, and
        ' returns the last row.
        Try

            ' Forest
            intDataDomainRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainRowIndex, intDataDomainColumnIndex,
                                ClDomainInfomation.ForestName)
            'Domain
            intDataDomainRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainRowIndex, intDataDomainColumnIndex,
                                ClDomainInfomation.DomainName)


            ' Domain Mode
            intDataDomainRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainRowIndex, intDataDomainColumnIndex,
                                ClDomainInfomation.DomainModeLevel)

            ' Parent Domain
            intDataDomainRowIndex += 1
            ' A ParentDomainID of 0 marks a domain without a parent. The cell is then left blank,
            ' but the row has already advanced, so later rows stay aligned. Otherwise the cell
            ' shows the id, a dash and the parent name.
            If ClDomainInfomation.ParentDomainID <> 0 Then
                xlsxSDFile.SetCellValue(intDataDomainRowIndex, intDataDomainColumnIndex,
                                ClDomainInfomation.ParentDomainID & " - " & ClDomainInfomation.ParentDomainName)
            End If

            ' Infrastructure Role Owner
            intDataDomainRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainRowIndex, intDataDomainColumnIndex,
                                ClDomainInfomation.InfrastructureRoleOwner)

            ' PDC Emulator Role Owner
            intDataDomainRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainRowIndex, intDataDomainColumnIndex,
                                ClDomainInfomation.PdcRoleOwner)

            ' RID Role Owener
            intDataDomainRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainRowIndex, intDataDomainColumnIndex,
                                ClDomainInfomation.RidRoleOwner)

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return intDataDomainRowIndex
    End Function

#End Region

#Region "Set Domain RootDSE In WorkSheet"

    ''' <summary> Set Row Headers for Domain RootDSE Data </summary>
    ''' <remarks></remarks>
    Function SetDomainROOTDSERowHeadersInWorkSheet(ByVal xlsxSDFile As SLDocument, ByVal intDataDomainROOTDSERowIndex As Integer, ByVal intDataDomainROOTDSEColumnIndex As Integer) As Integer
        ' Thirteen labels, in the order SetDomainROOTDSEDataInWorkSheet writes them.
        Try

            'Forest Functionality Mode
            intDataDomainROOTDSERowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                "Forest Functionality Mode")

            ' Domain Functionality Mode
            intDataDomainROOTDSERowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                "Domain Functionality Mode")

            ' Domain Controller Functionality Mode
            intDataDomainROOTDSERowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                "Domain Controller Functionality Mode")

            ' Naming Contexts
            intDataDomainROOTDSERowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                "Naming Contexts")

            ' Root Domain Naming Context
            intDataDomainROOTDSERowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                "Root Domain Naming Context")

            ' Default Naming Context
            intDataDomainROOTDSERowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                "Default Naming Context")

            ' Schema Naming Context
            intDataDomainROOTDSERowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                "Schema Naming Context")

            ' Is Global Catalog Ready
            intDataDomainROOTDSERowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                "Is Global Catalog Ready")

            ' Is Synchronized
            intDataDomainROOTDSERowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                "Is Synchronized")

            ' LDAP Service Name
            intDataDomainROOTDSERowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                "LDAP Service Name")

            ' Supported LDAP Version
            intDataDomainROOTDSERowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                "Supported LDAP Version")

            ' Server Name
            intDataDomainROOTDSERowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                "Server Name")

            ' DNS Host Name
            intDataDomainROOTDSERowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                "DNS Host Name")

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return intDataDomainROOTDSERowIndex
    End Function

    ''' <summary> Set the Domain ROOTDSE Data in the Worksheet </summary>
    ''' <remarks></remarks>
    Function SetDomainROOTDSEDataInWorkSheet(ByVal xlsxSDFile As SLDocument, ByVal ClDomainRootDSEInformation As ClassDomainRootDSEInformation, ByVal intDataDomainROOTDSERowIndex As Integer, ByVal intDataDomainROOTDSEColumnIndex As Integer) As Integer
        ' Fields are read with Length without a Nothing check. This holds because
        ' GetDomainROOTDSEInformation sets all thirteen fields to text, empty when missing, before
        ' returning a result with a nonzero IDDomain, and that is the only case the caller writes.
        Try

            'Forest Functionality Mode

            intDataDomainROOTDSERowIndex += 1
            ' An empty field leaves the cell blank, but the row still advances, keeping later
            ' values beside their labels.
            If ClDomainRootDSEInformation.ForestFunctionality.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                    ClDomainRootDSEInformation.ForestFunctionality)
            End If


            ' Domain Functionality Mode
            intDataDomainROOTDSERowIndex += 1
            If ClDomainRootDSEInformation.DomainFunctionality.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                    ClDomainRootDSEInformation.DomainFunctionality)
            End If


            ' Domain Controller Functionality Mode
            intDataDomainROOTDSERowIndex += 1
            If ClDomainRootDSEInformation.DomainControllerFunctionalityLevel.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                    ClDomainRootDSEInformation.DomainControllerFunctionalityLevel)
            End If

            ' Naming Contexts
            intDataDomainROOTDSERowIndex += 1
            If ClDomainRootDSEInformation.NamingContexts.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                    ClDomainRootDSEInformation.NamingContexts)
            End If

            ' Root Domain Naming Context
            intDataDomainROOTDSERowIndex += 1
            If ClDomainRootDSEInformation.RootDomainNamingContext.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                    ClDomainRootDSEInformation.RootDomainNamingContext)
            End If

            ' Default Naming Context
            intDataDomainROOTDSERowIndex += 1
            If ClDomainRootDSEInformation.DefaultNamingContext.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                    ClDomainRootDSEInformation.DefaultNamingContext)

            End If

            ' Schema Naming Context
            intDataDomainROOTDSERowIndex += 1
            If ClDomainRootDSEInformation.SchemaNamingContext.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                    ClDomainRootDSEInformation.SchemaNamingContext)
            End If

            ' Is Global Catalog Ready
            intDataDomainROOTDSERowIndex += 1
            If ClDomainRootDSEInformation.ISGlobalCatalogReady.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                    ClDomainRootDSEInformation.ISGlobalCatalogReady)
            End If


            ' Is Synchronized
            intDataDomainROOTDSERowIndex += 1
            If ClDomainRootDSEInformation.ISSynchronized.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                    ClDomainRootDSEInformation.ISSynchronized)
            End If

            ' LDAP Service Name
            intDataDomainROOTDSERowIndex += 1
            If ClDomainRootDSEInformation.LDAPServiceName.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                    ClDomainRootDSEInformation.LDAPServiceName)
            End If


            ' Supported LDAP Version
            intDataDomainROOTDSERowIndex += 1
            If ClDomainRootDSEInformation.SupportedLDAPVersion.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                    ClDomainRootDSEInformation.SupportedLDAPVersion)
            End If


            ' Server Name
            intDataDomainROOTDSERowIndex += 1
            If ClDomainRootDSEInformation.ServerName.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                    ClDomainRootDSEInformation.ServerName)
            End If


            ' DNS Host Name
            intDataDomainROOTDSERowIndex += 1
            If ClDomainRootDSEInformation.DNSHostName.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainROOTDSERowIndex, intDataDomainROOTDSEColumnIndex,
                                    ClDomainRootDSEInformation.DNSHostName)
            End If

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return intDataDomainROOTDSERowIndex
    End Function

#End Region

#Region "Set Domain Policy In WorkSheet"

    ''' <summary> Set Row Headers for Domain Policy Data </summary>
    ''' <remarks></remarks>
    Function SetDomainPolicyRowHeadersInWorkSheet(ByVal xlsxSDFile As SLDocument, ByVal intDataDomainPolicyRowIndex As Integer, ByVal intDataDomainPolicyColumnIndex As Integer) As Integer
        ' Nineteen labels, matching the nineteen rows SetDomainPolicyDataInWorkSheet writes.
        Try

            'Policy
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Policy")

            'Policy Name
            intDataDomainPolicyRowIndex += 1

            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Policy Name")

            'Auditing Policy
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Auditing Policy")

            'Force LogOff Policy
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Force LogOff Policy")

            'Lockout Duration
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Lockout Duration")

            'LockOut Observation Window
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "LockOut Observation Window")

            'LockOut Threshold
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "LockOut Threshold")

            'Maximun Password Age
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Maximun Password Age")

            'Minimun Password Age
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Minimun Password Age")

            'Minimun Password Lenght
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Minimun Password Lenght")

            'Password Complexity Enabled
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Password Complexity Enabed")

            'Password Reversible Encryption Enabled
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Password Reversible Encryption Enabled")

            'PasswordSettings Precedence
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Password Settings Precedence")

            'PasswordSettings Applies To
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Password Settings Applies To")

            'Password History Length
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Password History Lenght")

            'Password Properties
            intDataDomainPolicyRowIndex += 1
            ' The value under this label can span several lines, one per set bit of the password
            ' properties.
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Password Properties")

            'WhenChanged
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Changed")

            'WhenCreated
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Created")
            'Highest Domain or Forest Functional Level
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                "Highest Domain or Forest Functional Level")

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return intDataDomainPolicyRowIndex
    End Function

    ''' <summary> Set the Domain Policy Data in the Worksheet </summary>
    ''' <remarks></remarks>
    Function SetDomainPolicyDataInWorkSheet(ByVal xlsxSDFile As SLDocument, ByVal ClDomainPolicyInformation As ClassDomainPolicyInformation, ByVal intDataDomainPolicyRowIndex As Integer, ByVal intDataDomainPolicyColumnIndex As Integer) As Integer
        ' Writes one policy result per column in label order and returns the last row. No field is
        ' checked for emptiness before it is written.
        Try

            'Policy
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.Policy)

            'Policy Name
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.Name)

            'Auditing Policy
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.AuditingPolicy)

            'Force LogOff Policy
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.ForceLogOff)

            'Lockout Duration
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.LockOutDuration)

            'LockOut Observation Window
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.LockOutObservationWindow)

            'LockOut Threshold
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.LockOutThreshold)

            'Maximun Password Age
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.MaxPwdAge)

            'Minimun Password Age
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.MinPwdAge)

            'Minimun Password Lenght
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.MinPwdLength)

            'Password Complexity Enabled
            intDataDomainPolicyRowIndex += 1
            ' The complexity and reversible-encryption rows show the raw attribute text, whereas
            ' scoring compares that text with "True".
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.MSDSPwdComplexityEnabled)

            'Password Reversible Encryption Enabled
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.MSDSPwdReversibleEncryptionEnabled)

            'PasswordSettings Precedence
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.MSDSPwdSettingsPrecedence)

            'PasswordSettings Applies To
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.MSDSPSOAppliesTo)

            'Password History Length
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.PwdHistoryLength)

            'Password Properties
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.PwdProperties)

            'WhenChanged
            intDataDomainPolicyRowIndex += 1
            ' Shows the greatest change time among the class's rows, compared as text by the
            ' getter.
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.WhenChanged)
            'WhenCreated
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.WhenCreated)

            'Highest Domain or Forest Functional Level
            intDataDomainPolicyRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainPolicyRowIndex, intDataDomainPolicyColumnIndex,
                                ClDomainPolicyInformation.MSDSBehaviorVersion)
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return intDataDomainPolicyRowIndex
    End Function

#End Region

#Region "Set Domain Trust In WorkSheet"

    ''' <summary> Set Row Headers for Domain Trusts Data </summary>
    ''' <remarks></remarks>
    Function SetDomainTrustsRowHeadersInWorkSheet(ByVal xlsxSDFile As SLDocument, ByVal intDataDomainTrustsRowIndex As Integer, ByVal intDataDomainTrustsColumnIndex As Integer) As Integer
        ' Seven labels. The first row shows the trust's flat name under the label NetBios Name.
        Try

            'FlatName
            intDataDomainTrustsRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainTrustsRowIndex, intDataDomainTrustsColumnIndex,
                                "NetBios Name")

            'Name
            intDataDomainTrustsRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainTrustsRowIndex, intDataDomainTrustsColumnIndex,
                                "Name")

            'Trust Attributes
            intDataDomainTrustsRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainTrustsRowIndex, intDataDomainTrustsColumnIndex,
                                "Trust Attributes")

            'TrustDirection
            intDataDomainTrustsRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainTrustsRowIndex, intDataDomainTrustsColumnIndex,
                                "Trust Direction")

            'Trust Partner
            intDataDomainTrustsRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainTrustsRowIndex, intDataDomainTrustsColumnIndex,
                                "Trust Partner")

            'Trust Type
            intDataDomainTrustsRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainTrustsRowIndex, intDataDomainTrustsColumnIndex,
                                "Trust Type")

            'Encryption Types Supported By Trust Accounts
            intDataDomainTrustsRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainTrustsRowIndex, intDataDomainTrustsColumnIndex,
                                "Encryption Types Supported By Trust Accounts")

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return intDataDomainTrustsRowIndex
    End Function

    ''' <summary> Set the Domain Trust Data in the Worksheet </summary>
    ''' <remarks></remarks>
    Function SetDomainTrustDataInWorkSheet(ByVal xlsxSDFile As SLDocument, ByVal ClDomainTrustInformation As ClassDomainTrustInformation, ByVal intDataDomainTrustsRowIndex As Integer, ByVal intDataDomainTrustsColumnIndex As Integer) As Integer
        ' Each non-empty field is written to its row. Empty fields keep a blank cell, but the row
        ' still advances.
        Try

            'FlatName
            intDataDomainTrustsRowIndex += 1
            If ClDomainTrustInformation.FlatName.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainTrustsRowIndex, intDataDomainTrustsColumnIndex,
                                    ClDomainTrustInformation.FlatName)
            End If


            'Name
            intDataDomainTrustsRowIndex += 1
            If ClDomainTrustInformation.Name.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainTrustsRowIndex, intDataDomainTrustsColumnIndex,
                                    ClDomainTrustInformation.Name)
            End If


            'Trust Attributes
            intDataDomainTrustsRowIndex += 1
            If ClDomainTrustInformation.TrustAttributes.Length > 0 Then
                ' Trust attributes, like encryption types, are newline-joined descriptions of set
                ' bits, so these cells can be several lines tall.
                xlsxSDFile.SetCellValue(intDataDomainTrustsRowIndex, intDataDomainTrustsColumnIndex,
                                    ClDomainTrustInformation.TrustAttributes)
            End If


            ' TrustDirection
            intDataDomainTrustsRowIndex += 1
            If ClDomainTrustInformation.TrustDirection.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainTrustsRowIndex, intDataDomainTrustsColumnIndex,
                                    ClDomainTrustInformation.TrustDirection)
            End If


            'Trust Partner
            intDataDomainTrustsRowIndex += 1
            If ClDomainTrustInformation.TrustPartner.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainTrustsRowIndex, intDataDomainTrustsColumnIndex,
                                    ClDomainTrustInformation.TrustPartner)
            End If


            'Trust Type
            intDataDomainTrustsRowIndex += 1
            If ClDomainTrustInformation.TrustType.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainTrustsRowIndex, intDataDomainTrustsColumnIndex,
                                    ClDomainTrustInformation.TrustType)
            End If


            'Encryption Types Supported By Trust Accounts
            intDataDomainTrustsRowIndex += 1
            If ClDomainTrustInformation.MSDSSupportedEncryptionTypes.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainTrustsRowIndex, intDataDomainTrustsColumnIndex,
                                    ClDomainTrustInformation.MSDSSupportedEncryptionTypes)
            End If

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return intDataDomainTrustsRowIndex
    End Function

#End Region

#Region "Set Domain Controller In WorkSheet"

    ''' <summary> Set Row Headers for Domain Controller Data </summary>
    ''' <remarks></remarks>
    Function SetDomainControllerRowHeaderInWorkSheet(ByVal xlsxSDFile As SLDocument, ByVal intDataDomainControllerRowIndex As Integer, ByVal intDataDomainControllerColumnIndex As Integer) As Integer
        ' Eleven labels, matching the order of SetDomainControllerDataInWorkSheet.
        Try

            'Name
            intDataDomainControllerRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                "Name")
            ' Forest
            intDataDomainControllerRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                "Forest")

            'Domain
            intDataDomainControllerRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                "Domain")

            'Roles
            intDataDomainControllerRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                "Roles")

            'Site
            intDataDomainControllerRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                "Site")

            'Is Global Catalog
            intDataDomainControllerRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                "Is Global Catalog")

            'Inbound Connections
            intDataDomainControllerRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                "Inbound Connections")

            'Outbound Connections
            intDataDomainControllerRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                "Outbound Connections")

            'Partitions
            intDataDomainControllerRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                "Partitions")

            'IPAddress
            intDataDomainControllerRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                "IPAddress")

            'OSVersion
            intDataDomainControllerRowIndex += 1
            xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                "OS Version")

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return intDataDomainControllerRowIndex
    End Function
    ''' <summary> Set the Domain Controller Data in the Worksheet </summary>
    ''' <remarks></remarks>
    Function SetDomainControllerDataInWorkSheet(ByVal xlsxSDFile As SLDocument, ByVal ClDomainControllerInformation As ClassDomainControllerInformation, ByVal intDataDomainControllerRowIndex As Integer, ByVal intDataDomainControllerColumnIndex As Integer) As Integer
        ' One controller per column. Each field is written only when non-empty, and the row
        ' advances either way.
        Try

            'Name
            intDataDomainControllerRowIndex += 1
            If ClDomainControllerInformation.Name.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                            ClDomainControllerInformation.Name)
            End If


            'Forest
            intDataDomainControllerRowIndex += 1
            If ClDomainControllerInformation.Forest.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                ClDomainControllerInformation.Forest)
            End If


            'Domain
            intDataDomainControllerRowIndex += 1
            If ClDomainControllerInformation.Domain.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                ClDomainControllerInformation.Domain)
            End If


            'Roles
            intDataDomainControllerRowIndex += 1
            If ClDomainControllerInformation.Roles.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                    ClDomainControllerInformation.Roles)
            End If


            'SiteName
            intDataDomainControllerRowIndex += 1
            If ClDomainControllerInformation.SiteName.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                    ClDomainControllerInformation.SiteName)
            End If

            'IsGlobalCatalog
            intDataDomainControllerRowIndex += 1
            If ClDomainControllerInformation.IsGlobalCatalog.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                    ClDomainControllerInformation.IsGlobalCatalog)
            End If


            'Inbound Connections
            intDataDomainControllerRowIndex += 1
            If ClDomainControllerInformation.InboundConnections.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                    ClDomainControllerInformation.InboundConnections)
            End If

            'Outbound Connections
            intDataDomainControllerRowIndex += 1
            If ClDomainControllerInformation.OutboundConnections.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                    ClDomainControllerInformation.OutboundConnections)
            End If


            'Partitions
            intDataDomainControllerRowIndex += 1
            If ClDomainControllerInformation.Partitions.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                    ClDomainControllerInformation.Partitions)
            End If


            'IPAddress
            intDataDomainControllerRowIndex += 1
            If ClDomainControllerInformation.IPAddress.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                    ClDomainControllerInformation.IPAddress)
            End If


            'OSVersion
            intDataDomainControllerRowIndex += 1
            If ClDomainControllerInformation.OSVersion.Length > 0 Then
                xlsxSDFile.SetCellValue(intDataDomainControllerRowIndex, intDataDomainControllerColumnIndex,
                                    ClDomainControllerInformation.OSVersion)
            End If


        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return intDataDomainControllerRowIndex
    End Function

#End Region

#Region "Get Forest and Domain Information Information"

    ''' <summary> Get Forest information </summary>
    ''' <remarks></remarks>
    Function GetForestInformation() As ClassForestInformation
        ' The reader and command are declared before the Try so the Finally block can dispose them
        ' whether or not the query succeeds.
        Dim Get_Forest_DataReader As SqliteDataReader = Nothing
        Dim Forest_SQLCommand As SqliteCommand = Nothing
        Dim Return_Forest_Class As ClassForestInformation = New ClassForestInformation
        Try
            'Get Forest Data 
            Dim Forest_RunSQL_Command As String

            ' The column order in this SELECT fixes the ordinals 0 to 8 read below. Adding a
            ' column means shifting those indexes.
            Forest_RunSQL_Command = "SELECT ForestName, RootDomain, Sites, ForestModeLevel, ApplicationPartitions, GlobalCatalogs, NamingRoleOwner, SchemaRoleOwner, F.IDForest "
            Forest_RunSQL_Command &= "FROM Inventory I "
            Forest_RunSQL_Command &= "INNER JOIN Forest F ON (F.IDInventory = I.IDInventory) "
            Forest_RunSQL_Command &= "WHERE I.IDInventory = @IDInventory ;"

            Forest_SQLCommand = New SqliteCommand(Forest_RunSQL_Command, sqlDBConnection)
            ' lngIDInventory selects which stored inventory the report is built from.
            Forest_SQLCommand.Parameters.AddWithValue("@IDInventory", lngIDInventory)
            Get_Forest_DataReader = Forest_SQLCommand.ExecuteReader()

            ' Only the first matching row is read, so an inventory is treated as holding one
            ' forest.
            If Get_Forest_DataReader.HasRows = True Then

                Get_Forest_DataReader.Read()

                Return_Forest_Class.ForestName = Get_Forest_DataReader.GetString(0)
                Return_Forest_Class.RootDomain = Get_Forest_DataReader.GetString(1)
                ' Multi-valued text stored with semicolons is turned into newline-separated lines
                ' for display.
                Return_Forest_Class.Sites = SplitStringValues(Get_Forest_DataReader.GetString(2))
                Return_Forest_Class.ForestMode = Get_Forest_DataReader.GetInt32(3)
                ' The numeric mode is kept for scoring, and a readable text is built for the
                ' sheet.
                Return_Forest_Class.ForestModeLevel = GetWindowsServerVersion(Get_Forest_DataReader.GetInt32(3)) & " Forest Mode"
                Return_Forest_Class.ApplicationPartitions = SplitStringValues(Get_Forest_DataReader.GetString(4))
                Return_Forest_Class.GlobalCatalogs = SplitStringValues(Get_Forest_DataReader.GetString(5))
                Return_Forest_Class.NamingRoleOwner = Get_Forest_DataReader.GetString(6)
                Return_Forest_Class.SchemaRoleOwner = Get_Forest_DataReader.GetString(7)
                ' A nonzero IDForest is what tells the caller that the forest exists.
                Return_Forest_Class.IDForest = Get_Forest_DataReader.GetInt64(8)
            Else
                ' The message is shown over the main form. IDForest 0 makes the caller stop
                ' building the sheet.
                MessageBox.Show(FrmMain, "The selected AD inventory does not contain a Forest!")
                Return_Forest_Class.IDForest = 0
            End If

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        Finally
            ' Disposal happens even when the query throws, after the error has been logged.
            If Get_Forest_DataReader IsNot Nothing Then Get_Forest_DataReader.Dispose()
            If Forest_SQLCommand IsNot Nothing Then Forest_SQLCommand.Dispose()
        End Try
        'Return Forest Data 
        Return Return_Forest_Class
    End Function

    ''' <summary> Get Domains in the Forest </summary>
    ''' <remarks></remarks>
    Function GetDomainInformation(ByVal lngIDForest As Integer) As List(Of ClassDomainInfomation)
        ' Reads every domain of the given forest within the current inventory, one result per row,
        ' in the order the database returns them.
        Dim Get_Domain_DataReader As SqliteDataReader
        Dim Return_Domain_Class_Collection As List(Of ClassDomainInfomation) = New List(Of ClassDomainInfomation)
        Try
            'Get Domain Data 
            Dim Domain_RunSQL_Command As String
            'Forest, DomainName, DomainModeLevel, ParentDomainID, ParentDomainName, InfrastructureRoleOwner, PdcRoleOwner, RidRoleOwner 
            Domain_RunSQL_Command = "SELECT Forest, DomainName, DomainModeLevel, ParentDomainID, ParentDomainName, InfrastructureRoleOwner, PdcRoleOwner, RidRoleOwner, D.IDForest, D.IDDomain "
            ' Ordinals 0 to 9 below follow this column list.
            Domain_RunSQL_Command &= "FROM Domain D "
            Domain_RunSQL_Command &= "    INNER JOIN Forest F ON (F.IDForest = D.IDForest) "
            Domain_RunSQL_Command &= "WHERE F.IDInventory = @IDInventory "
            Domain_RunSQL_Command &= "    AND D.IDForest = @IDForest "
            Domain_RunSQL_Command &= "; "

            Dim Domain_SQLCommand As SqliteCommand = New SqliteCommand(Domain_RunSQL_Command, sqlDBConnection)
            Domain_SQLCommand.Parameters.AddWithValue("@IDInventory", lngIDInventory)
            ' The forest id is filtered together with the inventory id, so a forest id from
            ' another inventory returns nothing.
            Domain_SQLCommand.Parameters.AddWithValue("@IDForest", lngIDForest)
            Get_Domain_DataReader = Domain_SQLCommand.ExecuteReader()

            If Get_Domain_DataReader.HasRows = True Then

                While Get_Domain_DataReader.Read
                    Dim Return_Domain_Class As ClassDomainInfomation = New ClassDomainInfomation
                    With Return_Domain_Class
                        .ForestName = Get_Domain_DataReader.GetString(0)
                        .DomainName = Get_Domain_DataReader.GetString(1)
                        .DomainMode = Get_Domain_DataReader.GetInt32(2)
                        .DomainModeLevel = GetWindowsServerVersion(Get_Domain_DataReader.GetInt32(2)) & " Domain Mode"
                        ' A parent id of 0 marks a domain without a parent. Its name is then
                        ' forced to empty instead of being read.
                        If Get_Domain_DataReader.GetInt32(3) <> 0 Then
                            .ParentDomainID = Get_Domain_DataReader.GetInt32(3)
                            .ParentDomainName = Get_Domain_DataReader.GetString(4)
                        Else
                            .ParentDomainID = 0
                            .ParentDomainName = ""
                        End If
                        .InfrastructureRoleOwner = Get_Domain_DataReader.GetString(5)
                        .PdcRoleOwner = Get_Domain_DataReader.GetString(6)
                        .RidRoleOwner = Get_Domain_DataReader.GetString(7)
                        .IDForest = Get_Domain_DataReader.GetInt32(8)
                        ' IDDomain is the key for every per-domain query that follows in the
                        ' report.
                        .IDDomain = Get_Domain_DataReader.GetInt32(9)

                    End With
                    Return_Domain_Class_Collection.Add(Return_Domain_Class)
                End While
            Else
                ' The message only informs the user. An empty list is returned, and the caller
                ' skips the domain loop.
                MessageBox.Show(FrmMain, "The selected AD inventory does not contain Domains!")
            End If

        Catch ex As Exception
            ' On failure, the domains already added are still returned.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        'Return Domain Data 
        Return Return_Domain_Class_Collection
    End Function

    ''' <summary> Get ROOTDSE of the Domain </summary>
    ''' <remarks></remarks>
    Function GetDomainROOTDSEInformation(ByVal intParamIDForest As Integer, ByVal intParamIDDomain As Integer) As ClassDomainRootDSEInformation
        ' Collects the RootDSE attributes stored for one domain into a single result, gathering
        ' several values per attribute when they differ.
        Dim Get_Domain_ROOTDSE_DataReader As SqliteDataReader
        Dim Return_Domain_Class As ClassDomainRootDSEInformation = New ClassDomainRootDSEInformation
        Try
            ' Domain Data Variables
            Dim Domain_ROOTDSE_RunSQL_Command As String

            ' Get Domain ROOTDSE
            Domain_ROOTDSE_RunSQL_Command = "SELECT  UPPER(AN.Name), AV.Value "
            ' The joins walk from the inventory through forest, domain and each of the domain's
            ' controllers to the attributes of their stored objects. Every controller's RootDSE
            ' therefore contributes rows.
            Domain_ROOTDSE_RunSQL_Command &= "FROM Inventory I "
            Domain_ROOTDSE_RunSQL_Command &= "	INNER JOIN Forest F ON (F.IDInventory = I.IDInventory) "
            Domain_ROOTDSE_RunSQL_Command &= "	INNER JOIN Domain D ON (D.IDForest = F.IDForest) "
            Domain_ROOTDSE_RunSQL_Command &= "	INNER JOIN DomainController DC ON (DC.IDDomain = D.IDDomain) "
            Domain_ROOTDSE_RunSQL_Command &= "	INNER JOIN ADObject O ON (O.IDDomainController = DC.IDDomainController) "
            Domain_ROOTDSE_RunSQL_Command &= "	INNER JOIN SchemaClass S ON (S.IDSchemaClass = O.IDSchemaClass) "
            Domain_ROOTDSE_RunSQL_Command &= "	INNER JOIN ADObjectAttribute A ON (A.IDAdObject = O.IDAdObject) "
            Domain_ROOTDSE_RunSQL_Command &= "	INNER JOIN AttributeName AN ON (AN.IDName = A.IDName) "
            Domain_ROOTDSE_RunSQL_Command &= "	INNER JOIN AttributeValue AV ON (AV.IDValue = A.IDValue) "
            Domain_ROOTDSE_RunSQL_Command &= "WHERE I.IDInventory = @IDInventory "
            Domain_ROOTDSE_RunSQL_Command &= "   AND F.IDForest    = @IDForest "
            Domain_ROOTDSE_RunSQL_Command &= "   AND D.IDDomain    = @IDDomain "
            ' The object is matched by name regardless of case.
            Domain_ROOTDSE_RunSQL_Command &= "   AND UPPER(O.NAME) = 'ROOTDSE' "
            ' Grouping on name and value drops duplicates, so a value reported identically by two
            ' controllers appears once.
            Domain_ROOTDSE_RunSQL_Command &= "GROUP BY UPPER(AN.Name), AV.Value "
            ' Rows come sorted by attribute name only. The query does not fix the order of values
            ' within one name.
            Domain_ROOTDSE_RunSQL_Command &= "ORDER BY UPPER(AN.Name);"

            Dim Domain_ROOTDSE_SQLCommand As SqliteCommand = New SqliteCommand(Domain_ROOTDSE_RunSQL_Command, sqlDBConnection)
            Domain_ROOTDSE_SQLCommand.Parameters.AddWithValue("@IDInventory", lngIDInventory)
            Domain_ROOTDSE_SQLCommand.Parameters.AddWithValue("@IDForest", intParamIDForest)
            Domain_ROOTDSE_SQLCommand.Parameters.AddWithValue("@IDDomain", intParamIDDomain)
            Get_Domain_ROOTDSE_DataReader = Domain_ROOTDSE_SQLCommand.ExecuteReader()

            If Get_Domain_ROOTDSE_DataReader.HasRows = True Then
                Return_Domain_Class = New ClassDomainRootDSEInformation

                While Get_Domain_ROOTDSE_DataReader.Read

                    Dim strTempString As String = ""
                    Dim strName As String = Get_Domain_ROOTDSE_DataReader.GetString(0)

                    Select Case strName
                        Case "FORESTFUNCTIONALITY"
                            ' Functionality numbers are turned into readable text before being
                            ' collected. A non-numeric value throws, which ends the read and marks
                            ' the result as missing.
                            strTempString = GetWindowsServerVersion(Convert.ToInt32(Get_Domain_ROOTDSE_DataReader.GetString(1))) & " Forest Mode"
                            ' Values are collected with ";" between them: the first value is
                            ' stored as is, and later ones are appended after a semicolon.
                            Return_Domain_Class.ForestFunctionality = If(StringIsEmpty(Return_Domain_Class.ForestFunctionality), strTempString, Return_Domain_Class.ForestFunctionality & ";" & strTempString)

                        Case "DOMAINFUNCTIONALITY"
                            strTempString = GetWindowsServerVersion(Convert.ToInt32(Get_Domain_ROOTDSE_DataReader.GetString(1))) & " Domain Mode"
                            Return_Domain_Class.DomainFunctionality = If(StringIsEmpty(Return_Domain_Class.DomainFunctionality), strTempString, Return_Domain_Class.DomainFunctionality & ";" & strTempString)

                        Case "DOMAINCONTROLLERFUNCTIONALITY"
                            ' Keeps the lowest controller functionality number for scoring. While
                            ' the stored number is above zero, a smaller value replaces it;
                            ' otherwise the value read is stored. Reading 7 then 6, or 6 then 7,
                            ' both leave 6.
                            If Return_Domain_Class.DomainControllerFunctionality > 0 Then
                                If Return_Domain_Class.DomainControllerFunctionality > Convert.ToInt32(Get_Domain_ROOTDSE_DataReader.GetString(1)) Then
                                    Return_Domain_Class.DomainControllerFunctionality = Convert.ToInt32(Get_Domain_ROOTDSE_DataReader.GetString(1))
                                End If
                            Else
                                Return_Domain_Class.DomainControllerFunctionality = Convert.ToInt32(Get_Domain_ROOTDSE_DataReader.GetString(1))
                            End If
                            ' The readable level text keeps every distinct value read, while the
                            ' number above keeps only the lowest.
                            strTempString = SplitStringValuesWindowsServerVersion(Get_Domain_ROOTDSE_DataReader.GetString(1))
                            Return_Domain_Class.DomainControllerFunctionalityLevel = If(StringIsEmpty(Return_Domain_Class.DomainControllerFunctionalityLevel), strTempString, Return_Domain_Class.DomainControllerFunctionalityLevel & ";" & strTempString)

                        Case "NAMINGCONTEXTS"
                            strTempString = Get_Domain_ROOTDSE_DataReader.GetString(1)
                            ' Example of the collecting pattern: controllers reporting naming
                            ' contexts A and B give "A;B", which the final pass below turns into
                            ' two lines.
                            Return_Domain_Class.NamingContexts = If(StringIsEmpty(Return_Domain_Class.NamingContexts), strTempString, Return_Domain_Class.NamingContexts & ";" & strTempString)

                        Case "ROOTDOMAINNAMINGCONTEXT"
                            strTempString = Get_Domain_ROOTDSE_DataReader.GetString(1)
                            Return_Domain_Class.RootDomainNamingContext = If(StringIsEmpty(Return_Domain_Class.RootDomainNamingContext), strTempString, Return_Domain_Class.RootDomainNamingContext & ";" & strTempString)

                        Case "DEFAULTNAMINGCONTEXT"
                            strTempString = Get_Domain_ROOTDSE_DataReader.GetString(1)
                            Return_Domain_Class.DefaultNamingContext = If(StringIsEmpty(Return_Domain_Class.DefaultNamingContext), strTempString, Return_Domain_Class.DefaultNamingContext & ";" & strTempString)

                        Case "SCHEMANAMINGCONTEXT"
                            strTempString = Get_Domain_ROOTDSE_DataReader.GetString(1)
                            Return_Domain_Class.SchemaNamingContext = If(StringIsEmpty(Return_Domain_Class.SchemaNamingContext), strTempString, Return_Domain_Class.SchemaNamingContext & ";" & strTempString)

                        Case "ISGLOBALCATALOGREADY"
                            strTempString = Get_Domain_ROOTDSE_DataReader.GetString(1)
                            Return_Domain_Class.ISGlobalCatalogReady = If(StringIsEmpty(Return_Domain_Class.ISGlobalCatalogReady), strTempString, Return_Domain_Class.ISGlobalCatalogReady & ";" & strTempString)

                        Case "ISSYNCHRONIZED"
                            strTempString = Get_Domain_ROOTDSE_DataReader.GetString(1)
                            Return_Domain_Class.ISSynchronized = If(StringIsEmpty(Return_Domain_Class.ISSynchronized), strTempString, Return_Domain_Class.ISSynchronized & ";" & strTempString)

                        Case "LDAPSERVICENAME"
                            strTempString = Get_Domain_ROOTDSE_DataReader.GetString(1)
                            Return_Domain_Class.LDAPServiceName = If(StringIsEmpty(Return_Domain_Class.LDAPServiceName), strTempString, Return_Domain_Class.LDAPServiceName & ";" & strTempString)

                        Case "SUPPORTEDLDAPVERSION"
                            strTempString = Get_Domain_ROOTDSE_DataReader.GetString(1)
                            Return_Domain_Class.SupportedLDAPVersion = If(StringIsEmpty(Return_Domain_Class.SupportedLDAPVersion), strTempString, Return_Domain_Class.SupportedLDAPVersion & ";" & strTempString)

                        Case "SERVERNAME"
                            strTempString = Get_Domain_ROOTDSE_DataReader.GetString(1)
                            Return_Domain_Class.ServerName = If(StringIsEmpty(Return_Domain_Class.ServerName), strTempString, Return_Domain_Class.ServerName & ";" & strTempString)

                        Case "DNSHOSTNAME"
                            strTempString = Get_Domain_ROOTDSE_DataReader.GetString(1)
                            Return_Domain_Class.DNSHostName = If(StringIsEmpty(Return_Domain_Class.DNSHostName), strTempString, Return_Domain_Class.DNSHostName & ";" & strTempString)
                    End Select
                End While
                ' After reading, each field becomes either an empty string or its values split
                ' into lines. No field is left as Nothing, which the sheet writer relies on when
                ' it tests Length.
                Return_Domain_Class.ForestFunctionality = If(StringIsEmpty(Return_Domain_Class.ForestFunctionality), "", SplitStringValues(Return_Domain_Class.ForestFunctionality))
                Return_Domain_Class.DomainFunctionality = If(StringIsEmpty(Return_Domain_Class.DomainFunctionality), "", SplitStringValues(Return_Domain_Class.DomainFunctionality))
                Return_Domain_Class.DomainControllerFunctionalityLevel = If(StringIsEmpty(Return_Domain_Class.DomainControllerFunctionalityLevel), "", SplitStringValues(Return_Domain_Class.DomainControllerFunctionalityLevel))
                Return_Domain_Class.NamingContexts = If(StringIsEmpty(Return_Domain_Class.NamingContexts), "", SplitStringValues(Return_Domain_Class.NamingContexts))
                Return_Domain_Class.RootDomainNamingContext = If(StringIsEmpty(Return_Domain_Class.RootDomainNamingContext), "", SplitStringValues(Return_Domain_Class.RootDomainNamingContext))
                Return_Domain_Class.DefaultNamingContext = If(StringIsEmpty(Return_Domain_Class.DefaultNamingContext), "", SplitStringValues(Return_Domain_Class.DefaultNamingContext))
                Return_Domain_Class.SchemaNamingContext = If(StringIsEmpty(Return_Domain_Class.SchemaNamingContext), "", SplitStringValues(Return_Domain_Class.SchemaNamingContext))
                Return_Domain_Class.ISGlobalCatalogReady = If(StringIsEmpty(Return_Domain_Class.ISGlobalCatalogReady), "", SplitStringValues(Return_Domain_Class.ISGlobalCatalogReady))
                Return_Domain_Class.ISSynchronized = If(StringIsEmpty(Return_Domain_Class.ISSynchronized), "", SplitStringValues(Return_Domain_Class.ISSynchronized))
                Return_Domain_Class.LDAPServiceName = If(StringIsEmpty(Return_Domain_Class.LDAPServiceName), "", SplitStringValues(Return_Domain_Class.LDAPServiceName))
                Return_Domain_Class.SupportedLDAPVersion = If(StringIsEmpty(Return_Domain_Class.SupportedLDAPVersion), "", SplitStringValues(Return_Domain_Class.SupportedLDAPVersion))
                Return_Domain_Class.ServerName = If(StringIsEmpty(Return_Domain_Class.ServerName), "", SplitStringValues(Return_Domain_Class.ServerName))
                Return_Domain_Class.DNSHostName = If(StringIsEmpty(Return_Domain_Class.DNSHostName), "", SplitStringValues(Return_Domain_Class.DNSHostName))
                ' The ids are set only when rows were found. The caller uses a nonzero IDDomain as
                ' the signal that RootDSE data exists.
                Return_Domain_Class.IDForest = intParamIDForest
                Return_Domain_Class.IDDomain = intParamIDDomain
            Else
                Return_Domain_Class.IDDomain = 0
            End If

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
            ' Any read or conversion error discards the partly filled result by marking it as not
            ' found.
            Return_Domain_Class.IDDomain = 0
        End Try
        Return Return_Domain_Class
    End Function

    ''' <summary> Get Domain Policies </summary>
    ''' <remarks></remarks>
    Function GetDomainPolicyInformation(
        ByVal intParamIDForest As Long,
        ByVal intParamIDDomain As Long,
        ByVal strPolicyClass As String) As ClassDomainPolicyInformation

        ' The function name doubles as the result variable. One result object collects every row
        ' returned for the given policy class.
        Dim Get_Domain_Policy_DataReader As SqliteDataReader
        GetDomainPolicyInformation = New ClassDomainPolicyInformation
        Try
            ' Domain Data Variables
            Dim Domain_Policy_RunSQL_Command As String

            'Get Domain Data 
            Domain_Policy_RunSQL_Command = "SELECT UPPER(S.SchemaClassName), UPPER(AN.Name), AV.Value "
            ' Uses the same join chain as the RootDSE query, narrowed by schema class and by a
            ' fixed list of attribute names. The ordinals are 0 for the class name, 1 for the
            ' attribute name and 2 for the value.
            Domain_Policy_RunSQL_Command &= "FROM Inventory I "
            Domain_Policy_RunSQL_Command &= "	INNER JOIN Forest F ON (F.IDInventory = I.IDInventory) "
            Domain_Policy_RunSQL_Command &= "	INNER JOIN Domain D ON (D.IDForest = F.IDForest) "
            Domain_Policy_RunSQL_Command &= "	INNER JOIN DomainController DC ON (DC.IDDomain = D.IDDomain) "
            Domain_Policy_RunSQL_Command &= "	INNER JOIN ADObject O ON (O.IDDomainController = DC.IDDomainController) "
            Domain_Policy_RunSQL_Command &= "	INNER JOIN SchemaClass S ON (S.IDSchemaClass = O.IDSchemaClass) "
            Domain_Policy_RunSQL_Command &= "	INNER JOIN ADObjectAttribute A ON (A.IDAdObject = O.IDAdObject) "
            Domain_Policy_RunSQL_Command &= "	INNER JOIN AttributeName AN ON (AN.IDName = A.IDName) "
            Domain_Policy_RunSQL_Command &= "	INNER JOIN AttributeValue AV ON (AV.IDValue = A.IDValue) "
            Domain_Policy_RunSQL_Command &= "WHERE I.IDInventory = @IDInventory "
            Domain_Policy_RunSQL_Command &= "   AND F.IDForest = @IDForest "
            Domain_Policy_RunSQL_Command &= "   AND D.IDDomain = @IDDomain "
            ' The class is compared without regard to case, so the caller's domainDNS,
            ' builtinDomain and msDS-PasswordSettings match however the stored name is cased.
            Domain_Policy_RunSQL_Command &= "   AND UPPER(S.SchemaClassName) = UPPER(@PolicyClass) "
            ' Both the classic names and their msDS- counterparts are fetched. The Select Case
            ' below maps each pair onto one field.
            Domain_Policy_RunSQL_Command &= "   AND UPPER(AN.Name) IN ('AUDITINGPOLICY','FORCELOGOFF','LOCKOUTDURATION','LOCKOUTDURATION_SECONDS','LOCKOUTOBSERVATIONWINDOW','LOCKOUTTHRESHOLD','MAXPWDAGE','MINPWDAGE','MINPWDLENGTH','MSDS-BEHAVIOR-VERSION','MSDS-LOCKOUTDURATION','MSDS-LOCKOUTOBSERVATIONWINDOW','MSDS-LOCKOUTTHRESHOLD','MSDS-MAXIMUMPASSWORDAGE','MSDS-MINIMUMPASSWORDAGE','MSDS-MINIMUMPASSWORDLENGTH','MSDS-PASSWORDCOMPLEXITYENABLED','MSDS-PASSWORDHISTORYLENGTH','MSDS-PASSWORDREVERSIBLEENCRYPTIONENABLED','MSDS-PASSWORDSETTINGSPRECEDENCE','MSDS-PSOAPPLIESTO','NAME','PWDHISTORYLENGTH','PWDPROPERTIES','WHENCHANGED','WHENCREATED') "
            ' Grouping removes duplicate name and value pairs, such as the same policy stored from
            ' several controllers.
            Domain_Policy_RunSQL_Command &= "GROUP BY UPPER(S.SchemaClassName), UPPER(AN.Name), AV.Value "
            Domain_Policy_RunSQL_Command &= "ORDER BY UPPER(S.SchemaClassName), UPPER(AN.Name);"

            Dim Domain_Policy_SQLCommand As SqliteCommand = New SqliteCommand(Domain_Policy_RunSQL_Command, sqlDBConnection)
            Domain_Policy_SQLCommand.Parameters.AddWithValue("@IDInventory", lngIDInventory)
            Domain_Policy_SQLCommand.Parameters.AddWithValue("@IDForest", intParamIDForest)
            Domain_Policy_SQLCommand.Parameters.AddWithValue("@IDDomain", intParamIDDomain)
            Domain_Policy_SQLCommand.Parameters.AddWithValue("@PolicyClass", strPolicyClass)
            Get_Domain_Policy_DataReader = Domain_Policy_SQLCommand.ExecuteReader()

            If Get_Domain_Policy_DataReader.HasRows = True Then

                While Get_Domain_Policy_DataReader.Read

                    ' Set on every row to the upper-cased class name, such as DOMAINDNS. All rows
                    ' share the same class, so the value does not change.
                    GetDomainPolicyInformation.Policy = Get_Domain_Policy_DataReader.GetString(0)

                    Select Case Get_Domain_Policy_DataReader.GetString(1)

                        ' Any number above zero is shown as Enabled, and zero or less as Disabled.
                        ' A non-numeric value throws, and the whole result is marked as not found.
                        Case "AUDITINGPOLICY"
                            ' Auditing is enabled when any audit setting is set
                            GetDomainPolicyInformation.AuditingPolicy = If(Convert.ToInt32(Get_Domain_Policy_DataReader.GetString(2)) > 0, "Enabled", "Disabled")

                        Case "FORCELOGOFF"
                            ' Time after which the user is forced to log off from the network after the logon hours expire.
                            GetDomainPolicyInformation.ForceLogOff = Get_Domain_Policy_DataReader.GetString(2)

                        ' When several objects of the class are folded into one result, a later
                        ' row for the same attribute overwrites the earlier value.
                        Case "LOCKOUTDURATION", "MSDS-LOCKOUTDURATION"
                            ' Specify the lockout duration relating to a certain number of failed logon attempts
                            GetDomainPolicyInformation.LockOutDurationValue = GetTimeFromNano(Get_Domain_Policy_DataReader.GetString(2), "Minutes")
                            ' The numeric minutes are kept for scoring, and a text with the unit
                            ' is kept for the sheet.
                            GetDomainPolicyInformation.LockOutDuration = GetTimeFromNano(Get_Domain_Policy_DataReader.GetString(2), "Minutes").ToString & " Minutes"

                        Case "LOCKOUTDURATION_SECONDS"
                            ' Stored as the raw text with a seconds suffix, without any
                            ' conversion.
                            GetDomainPolicyInformation.LockOutDuration_Seconds = Get_Domain_Policy_DataReader.GetString(2) & " Seconds"

                        Case "LOCKOUTOBSERVATIONWINDOW", "MSDS-LOCKOUTOBSERVATIONWINDOW"
                            ' Only the text form is kept. No numeric observation window is scored.
                            GetDomainPolicyInformation.LockOutObservationWindow = GetTimeFromNano(Get_Domain_Policy_DataReader.GetString(2), "Minutes").ToString & " Minutes"

                        Case "LOCKOUTTHRESHOLD", "MSDS-LOCKOUTTHRESHOLD"
                            ' Specify the lockout threshold , count of failed logon attempts
                            GetDomainPolicyInformation.LockOutThresholdValue = Convert.ToInt64(Get_Domain_Policy_DataReader.GetString(2))
                            ' The count is parsed as a 64-bit number. The numeric copy feeds
                            ' scoring, and this text feeds the sheet.
                            GetDomainPolicyInformation.LockOutThreshold = Convert.ToInt64(Get_Domain_Policy_DataReader.GetString(2)).ToString & " Failed LogOn Attempts"

                        Case "MAXPWDAGE", "MSDS-MAXIMUMPASSWORDAGE"
                            ' Days are computed both for the numeric value used in scoring and for
                            ' the displayed text.
                            GetDomainPolicyInformation.MaxPwdAgeValue = GetTimeFromNano(Get_Domain_Policy_DataReader.GetString(2), "Days")
                            GetDomainPolicyInformation.MaxPwdAge = GetTimeFromNano(Get_Domain_Policy_DataReader.GetString(2), "Days").ToString & " Days"

                        Case "MINPWDAGE", "MSDS-MINIMUMPASSWORDAGE"
                            GetDomainPolicyInformation.MinPwdAge = GetTimeFromNano(Get_Domain_Policy_DataReader.GetString(2), "Days").ToString & " Days"

                        Case "MINPWDLENGTH", "MSDS-MINIMUMPASSWORDLENGTH"
                            ' The length is parsed for scoring, while the displayed text uses the
                            ' raw value. A non-numeric value throws before the text is set.
                            GetDomainPolicyInformation.MinPwdLengthValue = Convert.ToInt32(Get_Domain_Policy_DataReader.GetString(2))
                            GetDomainPolicyInformation.MinPwdLength = Get_Domain_Policy_DataReader.GetString(2) & " Chars"

                        ' The highest functional level number is shown through the same version
                        ' text used for forest and domain modes.
                        Case "MSDS-BEHAVIOR-VERSION"
                            ' Highest domain or forest functional level
                            GetDomainPolicyInformation.MSDSBehaviorVersion = GetWindowsServerVersion(Convert.ToInt32(Get_Domain_Policy_DataReader.GetString(2)))

                        Case "MSDS-PASSWORDCOMPLEXITYENABLED"
                            ' Kept as raw text. Scoring treats only the exact value "True" as
                            ' enabled.
                            GetDomainPolicyInformation.MSDSPwdComplexityEnabled = Get_Domain_Policy_DataReader.GetString(2)

                        Case "MSDS-PASSWORDREVERSIBLEENCRYPTIONENABLED"
                            GetDomainPolicyInformation.MSDSPwdReversibleEncryptionEnabled = Get_Domain_Policy_DataReader.GetString(2)

                        Case "MSDS-PASSWORDSETTINGSPRECEDENCE"
                            GetDomainPolicyInformation.MSDSPwdSettingsPrecedence = Get_Domain_Policy_DataReader.GetString(2)

                        Case "MSDS-PSOAPPLIESTO"
                            GetDomainPolicyInformation.MSDSPSOAppliesTo = Get_Domain_Policy_DataReader.GetString(2)

                        Case "NAME"
                            ' With several objects in the class, the name shown is the last one
                            ' read.
                            GetDomainPolicyInformation.Name = Get_Domain_Policy_DataReader.GetString(2)

                        Case "PWDHISTORYLENGTH", "MSDS-PASSWORDHISTORYLENGTH"
                            'Define the numnber of previous user passwords which will be retained and checked against.
                            ' The value of 0 means password history is not enforced. 
                            GetDomainPolicyInformation.PwdHistoryLengthValue = Convert.ToInt32(Get_Domain_Policy_DataReader.GetString(2))
                            ' The number feeds scoring and the text feeds the sheet. A value of 0
                            ' gives "0 Last Passwords".
                            GetDomainPolicyInformation.PwdHistoryLength = Get_Domain_Policy_DataReader.GetString(2) & " Last Passwords"

                        Case "PWDPROPERTIES"
                            'Define password properties as a bitmask setting
                            Dim strTempString As String = ""
                            ' Each set bit adds one line of text, in ascending bit order, and a
                            ' value of 0 or less yields an empty string. Example: 17 sets bits 1
                            ' and 16, giving "Complex Passwords Are Required" and then "Passwords
                            ' Stored In Cleartext" on separate lines.
                            Dim intAttributeValue As Integer = Convert.ToInt32(Get_Domain_Policy_DataReader.GetString(2))
                            If intAttributeValue > 0 Then
                                ' A newline is inserted only when text already exists, so the
                                ' first description has no leading break.
                                If (intAttributeValue And 1) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") & "Complex Passwords Are Required"
                                If (intAttributeValue And 2) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") & "Password Cannot Be Changed Without Logging On"
                                If (intAttributeValue And 4) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") & "No Plaintext Passwords"
                                If (intAttributeValue And 8) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") & "Built-in administrator Can Be Locked Out"
                                If (intAttributeValue And 16) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") & "Passwords Stored In Cleartext"
                                If (intAttributeValue And 32) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") & "Refuse Machine Account Password Changes"
                            End If
                            ' GetPoliciesRiskLevel searches this text for "Complex Passwords Are
                            ' Required", so that wording must stay in step with the check there.
                            GetDomainPolicyInformation.PwdProperties = strTempString

                        Case "WHENCHANGED"
                            ' Keep the most recent WhenChanged value
                            If IsNothing(GetDomainPolicyInformation.WhenChanged) Then
                                ' The first value is taken as is. A later one replaces it only
                                ' when it sorts higher as text, so the greatest string is kept
                                ' rather than a parsed date.
                                GetDomainPolicyInformation.WhenChanged = Get_Domain_Policy_DataReader.GetString(2)
                            ElseIf Get_Domain_Policy_DataReader.GetString(2) > GetDomainPolicyInformation.WhenChanged Then
                                GetDomainPolicyInformation.WhenChanged = Get_Domain_Policy_DataReader.GetString(2)
                            End If

                        Case "WHENCREATED"

                            GetDomainPolicyInformation.WhenCreated = Get_Domain_Policy_DataReader.GetString(2)

                    End Select
                End While
                ' The ids are stored only when rows were found. A nonzero IDDomain is how the
                ' caller knows this class exists for the domain.
                GetDomainPolicyInformation.IDForest = intParamIDForest
                GetDomainPolicyInformation.IDDomain = intParamIDDomain
            Else
                GetDomainPolicyInformation.IDDomain = 0
            End If

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
            ' An exception marks the result as not found, so a single bad value drops the whole
            ' policy column.
            GetDomainPolicyInformation.IDDomain = 0
        End Try
        Return GetDomainPolicyInformation
    End Function

    ''' <summary> Get Domain Trusts </summary>
    ''' <remarks></remarks>
    Function GetDomainTrustInformation(ByVal intParamIDForest As Long, ByVal intParamIDDomain As Long) As List(Of ClassDomainTrustInformation)
        ' Builds one result per trustedDomain object from attribute rows that arrive sorted by
        ' object id, closing an object whenever the id changes.
        Dim Get_Domain_Trust_DataReader As SqliteDataReader
        Dim Return_Domain_Class_Collection As List(Of ClassDomainTrustInformation) = New List(Of ClassDomainTrustInformation)
        Try
            ' Set Variables
            Dim intAttributeRow As Long = 0
            ' intAttributeRow holds the previous row's object id, starting at 0.
            ' intAttributeObject holds the current row's id.
            Dim intAttributeObject As Long

            ' Domain Data Variables
            Dim Domain_Trust_RunSQL_Command As String

            'Get Domain Data 
            Domain_Trust_RunSQL_Command = "SELECT O.IDAdObject, UPPER(AN.Name), AV.Value "
            ' The ordinals are 0 for the object id, 1 for the upper-cased attribute name and 2 for
            ' the value. The ORDER BY on object id keeps each object's rows together, which the
            ' grouping loop depends on.
            Domain_Trust_RunSQL_Command &= "FROM Inventory I "
            Domain_Trust_RunSQL_Command &= "	INNER JOIN Forest F ON (F.IDInventory = I.IDInventory) "
            Domain_Trust_RunSQL_Command &= "	INNER JOIN Domain D ON (D.IDForest = F.IDForest) "
            Domain_Trust_RunSQL_Command &= "	INNER JOIN DomainController DC ON (DC.IDDomain = D.IDDomain) "
            Domain_Trust_RunSQL_Command &= "	INNER JOIN ADObject O ON (O.IDDomainController = DC.IDDomainController) "
            Domain_Trust_RunSQL_Command &= "	INNER JOIN SchemaClass S ON (S.IDSchemaClass = O.IDSchemaClass) "
            Domain_Trust_RunSQL_Command &= "	INNER JOIN ADObjectAttribute A ON (A.IDAdObject = O.IDAdObject) "
            Domain_Trust_RunSQL_Command &= "	INNER JOIN AttributeName AN ON (AN.IDName = A.IDName) "
            Domain_Trust_RunSQL_Command &= "	INNER JOIN AttributeValue AV ON (AV.IDValue = A.IDValue) "
            Domain_Trust_RunSQL_Command &= "WHERE I.IDInventory = @IDInventory "
            Domain_Trust_RunSQL_Command &= "   AND F.IDForest    = @IDForest "
            Domain_Trust_RunSQL_Command &= "   AND D.IDDomain    = @IDDomain "
            Domain_Trust_RunSQL_Command &= "   AND UPPER(S.SchemaClassName)=upper('TRUSTEDDOMAIN') "
            Domain_Trust_RunSQL_Command &= "   AND UPPER(AN.Name) IN ('FLATNAME', 'MSDS-SUPPORTEDENCRYPTIONTYPES', 'NAME', 'TRUSTATTRIBUTES', 'TRUSTDIRECTION', 'TRUSTPARTNER', 'TRUSTTYPE') "
            Domain_Trust_RunSQL_Command &= "GROUP BY O.IDAdObject, UPPER(AN.Name), AV.Value "
            Domain_Trust_RunSQL_Command &= "ORDER BY O.IDAdObject, UPPER(AN.Name);"

            Dim Domain_Trust_SQLCommand As SqliteCommand = New SqliteCommand(Domain_Trust_RunSQL_Command, sqlDBConnection)
            Domain_Trust_SQLCommand.Parameters.AddWithValue("@IDInventory", lngIDInventory)
            Domain_Trust_SQLCommand.Parameters.AddWithValue("@IDForest", intParamIDForest)
            Domain_Trust_SQLCommand.Parameters.AddWithValue("@IDDomain", intParamIDDomain)
            Get_Domain_Trust_DataReader = Domain_Trust_SQLCommand.ExecuteReader()

            ' The first object is created before the loop. Each later one is created when the
            ' previous one is added to the list.
            Dim Return_Domain_Class As ClassDomainTrustInformation = New ClassDomainTrustInformation

            If Get_Domain_Trust_DataReader.HasRows = True Then

                While Get_Domain_Trust_DataReader.Read

                    intAttributeObject = Get_Domain_Trust_DataReader.GetInt32(0)

                    ' A change of object id, other than on the very first row, adds the finished
                    ' object. Example: rows for object 10 followed by rows for object 12 add
                    ' object 10 when the first row of 12 arrives, and object 12 is added after the
                    ' loop. This relies on no object id being 0.
                    If intAttributeObject <> intAttributeRow And intAttributeRow <> 0 Then
                        Return_Domain_Class.IDForest = intParamIDForest
                        Return_Domain_Class.IDDomain = intParamIDDomain
                        Return_Domain_Class_Collection.Add(Return_Domain_Class)
                        Return_Domain_Class = New ClassDomainTrustInformation
                    End If

                    Get_Domain_Trust_DataReader.GetString(1)

                    Select Case Get_Domain_Trust_DataReader.GetString(1)
                        ' The flat name is displayed under the NetBios Name label.
                        Case "FLATNAME"
                            ' The Windows 2000–style flat name (also known as the NetBIOS name) of the domain name attribute.
                            Return_Domain_Class.FlatName = Get_Domain_Trust_DataReader.GetString(2)

                        Case "NAME"
                            Return_Domain_Class.Name = Get_Domain_Trust_DataReader.GetString(2)

                        Case "TRUSTATTRIBUTES"
                            ' Defines specific behavior to modify the authentication behavior in trust relationship, as a bitmask
                            Dim lngAttributeValue As Integer
                            Dim strTempString As String = ""
                            ' Each set bit from 1 to 1024, except 256, adds its description on a
                            ' new line in ascending bit order. Example: 12 sets bits 4 and 8,
                            ' giving the quarantined line and then the cross-forest line. An empty
                            ' value leaves the field as an empty string.
                            Dim strValue As String = Get_Domain_Trust_DataReader.GetString(2)
                            If strValue.Length > 0 Then
                                If strValue <> "" Then
                                    lngAttributeValue = Convert.ToInt32(strValue)
                                Else
                                    lngAttributeValue = 0
                                End If

                                If lngAttributeValue > 0 Then
                                    If (lngAttributeValue And 1) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "Trust Cannot Be Used Transitively"
                                    If (lngAttributeValue And 2) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "Only Windows 2000 And Newer Clients Can Use The Trust Link"
                                    If (lngAttributeValue And 4) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "Trusted Domain Is Quarantined"
                                    If (lngAttributeValue And 8) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "Trust Link Is a Cross-Forest Trust Between The Root Domains Of Two Forests"
                                    If (lngAttributeValue And 16) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "Trust Is To a Domain Or Forest That Is Not Part Of The Organization"
                                    If (lngAttributeValue And 32) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "Trusted Domain Is Within The Same Forest"
                                    If (lngAttributeValue And 64) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "Cross-Forest Trust To a Domain Is To Be Treated As An External Trust"
                                    If (lngAttributeValue And 128) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "Trust Is Capable Of Using RC4 Encryption"
                                    If (lngAttributeValue And 512) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "Tickets Granted Under This Trust MUST NOT Be Trusted For Delegation"
                                    If (lngAttributeValue And 1024) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "Cross-Forest Trust To a Domain Is To Be Treated As Privileged Identity Management Trust"
                                End If
                            End If
                            Return_Domain_Class.TrustAttributes = strTempString

                        Case "TRUSTDIRECTION"
                            ' Defines the direction of the trust relationship
                            ' 0x00000000 – Disabled
                            ' 0x00000001 – Inbound
                            ' 0x00000002 – Outbound
                            ' 0x00000003 – Bidirectional
                            Dim lngAttributeValue As Integer = 0
                            ' The number is kept in TrustDirectionValue for scoring, and the text
                            ' shown follows the listed codes. Other numbers leave the text empty,
                            ' and an empty value sets neither field.
                            Dim strValue As String = Get_Domain_Trust_DataReader.GetString(2)
                            If strValue.Length > 0 Then
                                If strValue <> "" Then
                                    lngAttributeValue = Convert.ToInt32(strValue)
                                Else
                                    lngAttributeValue = 0
                                End If
                                Return_Domain_Class.TrustDirectionValue = lngAttributeValue
                                Select Case lngAttributeValue
                                    Case 0
                                        Return_Domain_Class.TrustDirection = "Disabled"
                                    Case 1
                                        Return_Domain_Class.TrustDirection = "Inbound"
                                    Case 2
                                        Return_Domain_Class.TrustDirection = "Outbound"
                                    Case 3
                                        Return_Domain_Class.TrustDirection = "Bidirectional"
                                    Case Else
                                        Return_Domain_Class.TrustDirection = ""
                                End Select
                            End If

                        ' Repeated partner values are joined with semicolons and are not split
                        ' into lines.
                        Case "TRUSTPARTNER"
                            ' The DNS name of the trusted domain or forest
                            Return_Domain_Class.TrustPartner = If(StringIsEmpty(Return_Domain_Class.TrustPartner), Get_Domain_Trust_DataReader.GetString(2), Return_Domain_Class.TrustPartner & ";" & Get_Domain_Trust_DataReader.GetString(2))

                        Case "TRUSTTYPE"
                            ' Defines the trust partner type
                            Dim lngAttributeValue As Integer
                            ' Codes 1, 2 and 4 get a description. Any other number gives an empty
                            ' text, and an empty value sets nothing.
                            Dim strValue As String = Get_Domain_Trust_DataReader.GetString(2)
                            If strValue.Length > 0 Then
                                If strValue <> "" Then
                                    lngAttributeValue = Convert.ToInt32(strValue)
                                Else
                                    lngAttributeValue = 0
                                End If

                                Select Case lngAttributeValue
                                    Case 1
                                        Return_Domain_Class.TrustType = "Downlevel - Trusted domain is a Windows domain not running Active Directory"
                                    Case 2
                                        Return_Domain_Class.TrustType = "Uplevel - Trusted domain is a Windows domain running Active Directory"
                                    Case 4
                                        Return_Domain_Class.TrustType = "MIT - Trusted domain is running a non-Windows"
                                    Case Else
                                        Return_Domain_Class.TrustType = ""
                                End Select
                            End If

                        Case "MSDS-SUPPORTEDENCRYPTIONTYPES"
                            ' The supported encryption types of the trust, as a bitmask
                            Dim lngAttributeValue As Integer
                            Dim strTempString As String = ""
                            ' Each set bit from 1 to 256 adds one encryption type name on its own
                            ' line. Example: 24 sets bits 8 and 16, giving the AES128 line
                            ' followed by the AES256 line; 0 gives an empty string.
                            Dim strValue As String = Get_Domain_Trust_DataReader.GetString(2)

                            If strValue.Length > 0 Then
                                If strValue <> "" Then
                                    lngAttributeValue = Convert.ToInt32(strValue)
                                Else
                                    lngAttributeValue = 0
                                End If
                                If lngAttributeValue > 0 Then


                                    If (lngAttributeValue And 1) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "DES-CBC-CRC"
                                    If (lngAttributeValue And 2) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "DES-CBC-MD5"
                                    If (lngAttributeValue And 4) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "RC4-HMAC"
                                    If (lngAttributeValue And 8) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "AES128-CTS-HMAC-SHA1-96"
                                    If (lngAttributeValue And 16) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "AES256-CTS-HMAC-SHA1-96"
                                    If (lngAttributeValue And 32) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "FAST-supported"
                                    If (lngAttributeValue And 64) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "Compound-identity-supported"
                                    If (lngAttributeValue And 128) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "Claims-supported"
                                    If (lngAttributeValue And 256) <> 0 Then strTempString = strTempString & If(strTempString.Trim.Length > 0, vbNewLine, "") + "Resource-SID-compression-disabled"
                                End If
                                Return_Domain_Class.MSDSSupportedEncryptionTypes = strTempString
                            End If
                    End Select
                    ' Remembers this row's object id so the next row can detect the start of a new
                    ' object.
                    intAttributeRow = intAttributeObject
                End While
                ' No id change follows the last object, so it is added here. This runs only when
                ' at least one row was read.
                Return_Domain_Class.IDForest = intParamIDForest
                Return_Domain_Class.IDDomain = intParamIDDomain
                Return_Domain_Class_Collection.Add(Return_Domain_Class)

            End If

        Catch ex As Exception
            ' On failure, the list holds only the objects already completed. The one being filled
            ' is not added.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return Return_Domain_Class_Collection
    End Function

    ''' <summary> Get Domain Controller Information </summary>
    ''' <remarks></remarks>
    Function GetDomainControllersInformation(ByVal intParamIDForest As Long, ByVal intParamIDDomain As Long) As List(Of ClassDomainControllerInformation)
        ' Reads the controllers of one domain straight from the DomainController table, one result
        ' per row.
        Dim Get_Domain_DataReader As SqliteDataReader
        Dim Return_Domain_Controller_Class_Collection As List(Of ClassDomainControllerInformation) = New List(Of ClassDomainControllerInformation)
        Try
            'Get Domain Controller Data 
            Dim Domain_Controller_RunSQL_Command As String
            ' Ordinals 0 to 10 follow this column list. Adding or reordering columns means
            ' shifting the GetString indexes below.
            Domain_Controller_RunSQL_Command = "SELECT DC.Name, DC.Forest, DC.Domain, DC.Roles, DC.SiteName, DC.IsGlobalCatalog, DC.InboundConnections, DC.OutboundConnections, DC.Partitions, DC.IPAddress, DC.OSVersion "
            Domain_Controller_RunSQL_Command &= "FROM Inventory I "
            Domain_Controller_RunSQL_Command &= "   INNER Join Forest F ON (F.IDInventory = I.IDInventory) "
            Domain_Controller_RunSQL_Command &= "   INNER Join Domain D ON (D.IDForest = F.IDForest) "
            Domain_Controller_RunSQL_Command &= "   INNER Join DomainController DC ON (DC.IDDomain = D.IDDomain) "
            Domain_Controller_RunSQL_Command &= "WHERE I.IDInventory = @IDInventory "
            Domain_Controller_RunSQL_Command &= "  AND F.IDForest    = @IDForest "
            Domain_Controller_RunSQL_Command &= "  AND D.IDDomain    = @IDDomain;"

            Dim Domain_Controller_SQLCommand As SqliteCommand = New SqliteCommand(Domain_Controller_RunSQL_Command, sqlDBConnection)
            Domain_Controller_SQLCommand.Parameters.AddWithValue("@IDInventory", lngIDInventory)
            Domain_Controller_SQLCommand.Parameters.AddWithValue("@IDForest", intParamIDForest)
            Domain_Controller_SQLCommand.Parameters.AddWithValue("@IDDomain", intParamIDDomain)
            Get_Domain_DataReader = Domain_Controller_SQLCommand.ExecuteReader()

            If Get_Domain_DataReader.HasRows = True Then

                While Get_Domain_DataReader.Read
                    Dim Return_Domain_Controller_Class As ClassDomainControllerInformation = New ClassDomainControllerInformation
                    With Return_Domain_Controller_Class
                        .Name = Get_Domain_DataReader.GetString(0)
                        .Forest = Get_Domain_DataReader.GetString(1)
                        .Domain = Get_Domain_DataReader.GetString(2)
                        ' Roles, site, connections and partitions are split from semicolon lists
                        ' into lines. Name, forest, domain, the global catalog flag, address and
                        ' OS version are kept as read.
                        .Roles = SplitStringValues(Get_Domain_DataReader.GetString(3))
                        .SiteName = SplitStringValues(Get_Domain_DataReader.GetString(4))
                        .IsGlobalCatalog = Get_Domain_DataReader.GetString(5)
                        .InboundConnections = SplitStringValues(Get_Domain_DataReader.GetString(6))
                        .OutboundConnections = SplitStringValues(Get_Domain_DataReader.GetString(7))
                        .Partitions = SplitStringValues(Get_Domain_DataReader.GetString(8))
                        .IPAddress = Get_Domain_DataReader.GetString(9)
                        .OSVersion = Get_Domain_DataReader.GetString(10)
                        ' The ids come from the parameters, not from the row.
                        .IDForest = intParamIDForest
                        .IDDomain = intParamIDDomain
                    End With
                    Return_Domain_Controller_Class_Collection.Add(Return_Domain_Controller_Class)
                End While
            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return Return_Domain_Controller_Class_Collection
    End Function

#End Region

#Region "Common Functions"

    ''' <summary> Split values in the ; separated string </summary>
    ''' <remarks></remarks>
    Function SplitStringValues(ByVal strValuesToSplit As String) As String
        ' Turns a semicolon-separated list into lines joined by newlines. Example: "A;B;C;" loses
        ' its trailing semicolon and then yields A, B and C on three lines. An empty string
        ' returns empty.
        Dim strTempString As String = ""
        Try
            ' string validations
            If strValuesToSplit.Length > 0 Then
                ' Only one trailing semicolon is removed.
                If strValuesToSplit.Last = ";" Then
                    strValuesToSplit = strValuesToSplit.Substring(0, strValuesToSplit.Length - 1)
                End If

                ' The loop runs while a semicolon exists after the first character. A semicolon at
                ' position 0 stops it and the remainder is appended unchanged, so "A;;B" gives A
                ' and then ";B".
                While strValuesToSplit.IndexOf(";") > 0
                    strTempString = strTempString & strValuesToSplit.Substring(0, strValuesToSplit.IndexOf(";")) & vbNewLine
                    strValuesToSplit = strValuesToSplit.Substring(strValuesToSplit.IndexOf(";") + 1)
                End While

                ' The last element, or the whole string when it has no semicolon, is appended
                ' without a trailing newline.
                strTempString = strTempString & strValuesToSplit
            End If

        Catch ex As Exception
            ' A Nothing argument throws on Length and is logged, and an empty string is returned.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return strTempString

    End Function

    ''' <summary> Split values in the ; separated string </summary>
    ''' <remarks></remarks>
    Function SplitStringValuesWindowsServerVersion(ByVal strValuesToSplit As String) As String
        ' Splits like SplitStringValues, but each element is parsed as a number, converted to
        ' version text and suffixed with " Mode".
        Dim strTempString As String = ""
        Try
            ' string validations
            If strValuesToSplit.Length > 0 Then
                If strValuesToSplit.Last = ";" Then
                    strValuesToSplit = strValuesToSplit.Substring(0, strValuesToSplit.Length - 1)
                End If

                While strValuesToSplit.IndexOf(";") > 0
                    ' A non-numeric element throws. The lines built before it are returned after
                    ' the error is logged.
                    Dim strValue As String = GetWindowsServerVersion(Convert.ToInt32(strValuesToSplit.Substring(0, strValuesToSplit.IndexOf(";"))))
                    strTempString = strTempString & strValue & " Mode" & vbNewLine
                    strValuesToSplit = strValuesToSplit.Substring(strValuesToSplit.IndexOf(";") + 1)
                End While

                Dim strValue2 As String = GetWindowsServerVersion(Convert.ToInt32(strValuesToSplit))
                strTempString = strTempString & strValue2 & " Mode"
            End If

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return strTempString

    End Function

    ''' <summary> Checks if a string is empty </summary>
    ''' <remarks></remarks>
    Function StringIsEmpty(ByVal strStringToTest As String) As Boolean
        ' Returns True for Nothing, an empty string or a string of only white space. It decides
        ' whether a semicolon list is started or extended.
        Dim ReturnValue As Boolean = False
        Try
            If IsNothing(strStringToTest) Then
                ReturnValue = True
            ElseIf strStringToTest.Length = 0 Then
                ReturnValue = True
            ElseIf strStringToTest.Trim = "" Then
                ReturnValue = True
            End If
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return ReturnValue
    End Function

    ''' <summary> Counts the line breaks in a string </summary>
    ''' <remarks></remarks>
    Function CountLinesInString(ByVal strOriginalString As String) As Long
        ' Counts line breaks by removing carriage returns and line feeds separately and taking the
        ' larger length difference, so a CR LF pair counts once. Example: "a" CR LF "b" CR LF "c"
        ' has length 7 and length 5 without either character, giving 2.
        Dim lngTotalLength As Long
        Dim lngLengthWithoutCR As Long
        Dim lngLengthWithoutLF As Long
        Dim lngNumberOfLines As Long = 0
        Try
            ' Lengths are taken after Trim, which also strips leading and trailing breaks. Only
            ' breaks between text are counted, and white-space-only input gives 0.
            lngTotalLength = strOriginalString.Trim.Length
            If lngTotalLength > 0 Then
                lngLengthWithoutCR = strOriginalString.Replace(vbCr, "").Trim.Length
                lngLengthWithoutLF = strOriginalString.Replace(vbLf, "").Trim.Length
                ' A smaller length without CR means there are more CRs than LFs, so the CR count
                ' is used; otherwise the LF count is used.
                If lngLengthWithoutCR < lngLengthWithoutLF Then
                    lngNumberOfLines = lngTotalLength - lngLengthWithoutCR
                Else
                    lngNumberOfLines = lngTotalLength - lngLengthWithoutLF
                End If
            End If
        Catch ex As Exception
            ' A Nothing argument throws on Trim, and 0 is returned.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        Return lngNumberOfLines
    End Function
#End Region

#Region "Forest Functionality Mode Function Routine"

    ''' <summary> Get Forest Mode Risk Level </summary>
    ''' <remarks></remarks>
    Sub GetForestRiskLevel(
        ByVal ClAdStructureTestResults As ClassAdStructureTestResults,
        ByVal ClForestInformation As ClassForestInformation)

        ' Copies the forest's numeric mode and its text into the shared results and assigns a risk
        ' level from the number. It is called once per report.
        Try
            ' Set Variables
            ClAdStructureTestResults.ForestMode = ClForestInformation.ForestMode
            ClAdStructureTestResults.ForestModeDescription = ClForestInformation.ForestModeLevel
            ' Get Risk level
            ' Windows 2000
            '           0 - Windows 2000
            '           1 - Windows Server 2003 interim
            '           2 - Windows Server 2003
            ' Newer than Windows Server 2008
            '			3 - Windows Server 2008
            '			4 - Windows Server 2008 R2
            '			5 - Windows Server 2012
            '			6 - Windows Server 2012 R2
            '			7 - Windows Server 2016

            Select Case ClAdStructureTestResults.ForestMode
                ' Modes 0 to 2 give level 5, 3 gives 4, 4 gives 3, 5 and 6 give 2, and 7 gives 1.
                ' Example: mode 6 yields level 2 with the 2012 R2 description.
                Case 0
                    ClAdStructureTestResults.ForestModeRiskLevel = 5
                    ClAdStructureTestResults.ForestModeRiskLevelDescription = "The Windows 2000 Forest Mode is obsolete (the Windows Server Version has reached End-Of-Life), lacks security features present in newer modes and the most recent server version that suports this mode is Windows Server 2008 R2."

                Case 1
                    ClAdStructureTestResults.ForestModeRiskLevel = 5
                    ClAdStructureTestResults.ForestModeRiskLevelDescription = "The Windows 2003 Forest Mode is obsolete (the Windows Server Version has reached End-Of-Life), lacks security features present in newer modes and the most recent server version that suports this mode is Windows Server 2016."

                Case 2
                    ClAdStructureTestResults.ForestModeRiskLevel = 5
                    ClAdStructureTestResults.ForestModeRiskLevelDescription = "The Windows 2003 Forest Mode is obsolete (the Windows Server Version has reached End-Of-Life), lacks security features present in newer modes and the most recent server version that suports this mode is Windows Server 2016."

                Case 3
                    ClAdStructureTestResults.ForestModeRiskLevel = 4
                    ClAdStructureTestResults.ForestModeRiskLevelDescription = "The Windows 2008 Forest Mode is obsolete (the Windows Server Version has reached End-Of-Life) and lacks security features present in newer modes."

                Case 4
                    ClAdStructureTestResults.ForestModeRiskLevel = 3
                    ClAdStructureTestResults.ForestModeRiskLevelDescription = "The Windows 2008 R2 Forest Mode is obsolete (the Windows Server Version has reached End-Of-Life) and lacks security features present in newer modes."

                Case 5
                    ClAdStructureTestResults.ForestModeRiskLevel = 2
                    ClAdStructureTestResults.ForestModeRiskLevelDescription = "The Windows 2012 Forest Mode lacks a few security features present in newer modes."

                Case 6
                    ClAdStructureTestResults.ForestModeRiskLevel = 2
                    ClAdStructureTestResults.ForestModeRiskLevelDescription = "The Windows 2012 R2 Forest Mode lacks a few security features present in newer modes."

                Case 7
                    ClAdStructureTestResults.ForestModeRiskLevel = 1
                    ClAdStructureTestResults.ForestModeRiskLevelDescription = "The Windows Forest Mode is up to date."

                ' Numbers above 7 count as up to date, with level 1. Any other value reaching this
                ' branch is negative and gets level 5 as unknown.
                Case Else
                    If ClAdStructureTestResults.ForestMode > 7 Then
                        ClAdStructureTestResults.ForestModeRiskLevel = 1
                        ClAdStructureTestResults.ForestModeRiskLevelDescription = "The Windows Forest Mode is up to date."
                    Else
                        ClAdStructureTestResults.ForestModeRiskLevel = 5
                        ClAdStructureTestResults.ForestModeRiskLevelDescription = "Unknown Windows Forest Mode."
                    End If
            End Select

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

    End Sub

#End Region

#Region "Domain Functionality Mode Function Routine"

    ''' <summary> Get Domain Mode Risk Level </summary>
    ''' <remarks></remarks>
    Sub GetDomainRiskLevel(
        ByVal ClAdStructureTestResults As ClassAdStructureTestResults,
        ByVal ClDomainInfomation As ClassDomainInfomation)

        ' Applies the forest routine's mapping to a domain mode. Because it overwrites the shared
        ' fields, the result after the domain loop belongs to the last domain processed.
        Try
            ' Set Variables
            ClAdStructureTestResults.DomainMode = ClDomainInfomation.DomainMode
            ClAdStructureTestResults.DomainModeDescription = ClDomainInfomation.DomainModeLevel
            ' Get Risk level
            ' Windows 2000
            '           0 - Windows 2000
            '           1 - Windows Server 2003 interim
            '           2 - Windows Server 2003
            ' Newer than Windows Server 2008
            '			3 - Windows Server 2008
            '			4 - Windows Server 2008 R2
            '			5 - Windows Server 2012
            '			6 - Windows Server 2012 R2
            '			7 - Windows Server 2016

            Select Case ClAdStructureTestResults.DomainMode
                ' Levels follow the forest table: 5 for 0 to 2, 4 for 3, 3 for 4, 2 for 5 and 6, 1
                ' for 7 and above, and 5 for negative values.
                Case 0
                    ClAdStructureTestResults.DomainModeRiskLevel = 5
                    ClAdStructureTestResults.DomainModeRiskLevelDescription = "The Windows 2000 Domain Mode is obsolete (the Windows Server Version has reached End-Of-Life), lacks security features present in newer modes and the most recent server version that suports this mode is Windows Server 2008 R2."

                Case 1
                    ClAdStructureTestResults.DomainModeRiskLevel = 5
                    ClAdStructureTestResults.DomainModeRiskLevelDescription = "The Windows 2003 Domain Mode is obsolete (the Windows Server Version has reached End-Of-Life), lacks security features present in newer modes and the most recent server version that suports this mode is Windows Server 2016."

                Case 2
                    ClAdStructureTestResults.DomainModeRiskLevel = 5
                    ClAdStructureTestResults.DomainModeRiskLevelDescription = "The Windows 2003 Domain Mode is obsolete (the Windows Server Version has reached End-Of-Life), lacks security features present in newer modes and the most recent server version that suports this mode is Windows Server 2016."

                Case 3
                    ClAdStructureTestResults.DomainModeRiskLevel = 4
                    ClAdStructureTestResults.DomainModeRiskLevelDescription = "The Windows 2008 Domain Mode is obsolete (the Windows Server Version has reached End-Of-Life) and lacks security features present in newer modes."

                Case 4
                    ClAdStructureTestResults.DomainModeRiskLevel = 3
                    ClAdStructureTestResults.DomainModeRiskLevelDescription = "The Windows 2008 R2 Domain Mode is obsolete (the Windows Server Version has reached End-Of-Life) and lacks security features present in newer modes."

                Case 5
                    ClAdStructureTestResults.DomainModeRiskLevel = 2
                    ClAdStructureTestResults.DomainModeRiskLevelDescription = "The Windows 2012 Domain Mode lacks a few security features present in newer modes."

                Case 6
                    ClAdStructureTestResults.DomainModeRiskLevel = 2
                    ClAdStructureTestResults.DomainModeRiskLevelDescription = "The Windows 2012 R2 Domain Mode lacks a few security features present in newer modes."

                Case 7
                    ClAdStructureTestResults.DomainModeRiskLevel = 1
                    ClAdStructureTestResults.DomainModeRiskLevelDescription = "The Windows Domain Mode is up to date."

                Case Else
                    If ClAdStructureTestResults.DomainMode > 7 Then
                        ClAdStructureTestResults.DomainModeRiskLevel = 1
                        ClAdStructureTestResults.DomainModeRiskLevelDescription = "The Windows Domain Mode is up to date."
                    Else
                        ClAdStructureTestResults.DomainModeRiskLevel = 5
                        ClAdStructureTestResults.DomainModeRiskLevelDescription = "Unknown Windows Domain Mode."
                    End If
            End Select

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

    End Sub

#End Region

#Region "Domain DomainControllerFunctionality Mode Function Routine"

    ''' <summary> Get Domain Controller Mode Risk Level </summary>
    ''' <remarks></remarks>
    Sub GetDomainRootDSERiskLevel(
        ByVal ClAdStructureTestResults As ClassAdStructureTestResults,
        ByVal ClDomainRootDSEInformation As ClassDomainRootDSEInformation)

        ' Scores the controller functionality number from the RootDSE result, which is the lowest
        ' value read for that domain. The shared fields are overwritten for each domain that has
        ' RootDSE data.
        Try
            ' Set Variables
            ClAdStructureTestResults.DomainControllerFunctionality = ClDomainRootDSEInformation.DomainControllerFunctionality
            ' The description is the newline-joined list of all levels read, not just the lowest.
            ClAdStructureTestResults.DomainControllerFunctionalityDescription = ClDomainRootDSEInformation.DomainControllerFunctionalityLevel
            ' Get Risk level
            ' Windows 2000
            '           0 - Windows 2000
            '           1 - Windows Server 2003 interim
            '           2 - Windows Server 2003
            ' Newer than Windows Server 2008
            '			3 - Windows Server 2008
            '			4 - Windows Server 2008 R2
            '			5 - Windows Server 2012
            '			6 - Windows Server 2012 R2
            '			7 - Windows Server 2016

            Select Case ClAdStructureTestResults.DomainControllerFunctionality
                ' Uses the same level table as the forest and domain routines.
                Case 0
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevel = 5
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevelDescription = "The Windows 2000 Domain Controller Functionality Mode is obsolete (the Windows Server Version has reached End-Of-Life), lacks security features present in newer modes and the most recent server version that suports this mode is Windows Server 2008 R2."

                Case 1
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevel = 5
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevelDescription = "The Windows 2003 Domain Controller Functionality Mode is obsolete (the Windows Server Version has reached End-Of-Life), lacks security features present in newer modes and the most recent server version that suports this mode is Windows Server 2016."

                Case 2
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevel = 5
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevelDescription = "The Windows 2003 Domain Controller Functionality Mode is obsolete (the Windows Server Version has reached End-Of-Life), lacks security features present in newer modes and the most recent server version that suports this mode is Windows Server 2016."

                Case 3
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevel = 4
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevelDescription = "The Windows 2008 Domain Controller Functionality Mode is obsolete (the Windows Server Version has reached End-Of-Life) and lacks security features present in newer modes."

                Case 4
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevel = 3
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevelDescription = "The Windows 2008 R2 Domain Controller Functionality Mode is obsolete (the Windows Server Version has reached End-Of-Life) and lacks security features present in newer modes."

                Case 5
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevel = 2
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevelDescription = "The Windows 2012 Domain Controller Functionality Modee lacks a few security features present in newer modes."

                Case 6
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevel = 2
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevelDescription = "The Windows 2012 R2 Domain Controller Functionality Mode lacks a few security features present in newer modes."

                Case 7
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevel = 1
                    ClAdStructureTestResults.DomainControllerFunctionalityRiskLevelDescription = "The Windows Domain Controller Functionality Mode is up to date."

                Case Else
                    If ClAdStructureTestResults.DomainControllerFunctionality > 7 Then
                        ClAdStructureTestResults.DomainControllerFunctionalityRiskLevel = 1
                        ClAdStructureTestResults.DomainControllerFunctionalityRiskLevelDescription = "The Windows Domain Controller Functionality Mode is up to date."
                    Else
                        ClAdStructureTestResults.DomainControllerFunctionalityRiskLevel = 5
                        ClAdStructureTestResults.DomainControllerFunctionalityRiskLevelDescription = "Unknown Windows Domain Controller Functionality Mode."
                    End If
            End Select

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

    End Sub

#End Region

#Region "Domain Policies Routine"

    ''' <summary> Get Policies Risk Level </summary>
    ''' <remarks></remarks>
    Sub GetPoliciesRiskLevel(
        ByVal ClAdStructureTestResults As ClassAdStructureTestResults,
        ByVal ClDomainPolicyInformation As ClassDomainPolicyInformation)

        ' Merges one policy into the shared results. Numeric settings keep the highest value seen
        ' over every call, the complexity and reversible-encryption flags only ever turn on here,
        ' and each level is recomputed from the merged values. Calls for all policies of all
        ' domains therefore add up to one forest-wide finding per setting.
        Try
            ' Get Risk level
            If (Not IsNothing(ClDomainPolicyInformation.LockOutDurationValue)) Then
                ' Set Domain LockOutDuration Variables
                If ClAdStructureTestResults.LockoutDuration < ClDomainPolicyInformation.LockOutDurationValue Then
                    ' Example: a domainDNS duration of 0 followed by a password settings object
                    ' with 30 leaves 30, and the level becomes 1 on the second call.
                    ClAdStructureTestResults.LockoutDuration = ClDomainPolicyInformation.LockOutDurationValue
                End If

                ' Get Domain Risk
                If ClAdStructureTestResults.LockoutDuration = 0 Then
                    ' A merged duration of 0 means no scored policy set a duration.
                    ClAdStructureTestResults.LockoutDurationRiskLevel = 5
                    ClAdStructureTestResults.LockoutDurationRiskLevelDescription = "There's no Lockout Duration defined. An attacker can repeatedly attempt to sign in with a specific account."
                Else
                    ClAdStructureTestResults.LockoutDurationRiskLevel = 1
                    ClAdStructureTestResults.LockoutDurationRiskLevelDescription = ""
                End If
            End If

            If (Not IsNothing(ClDomainPolicyInformation.LockOutThresholdValue)) Then
                ' Set Domain LockOutThreshold Variables
                If ClAdStructureTestResults.LockOutThreshold < ClDomainPolicyInformation.LockOutThresholdValue Then
                    ' The threshold follows the same keep-the-highest rule as the duration.
                    ClAdStructureTestResults.LockOutThreshold = ClDomainPolicyInformation.LockOutThresholdValue
                End If

                ' Get Domain Risk
                If ClAdStructureTestResults.LockOutThreshold = 0 Then
                    ClAdStructureTestResults.LockOutThresholdRiskLevel = 5
                    ClAdStructureTestResults.LockOutThresholdRiskLevelDescription = "There's no Lockout Threshold defined. An attacker can repeatedly attempt to sign in with a specific account without lock the account."
                Else
                    ClAdStructureTestResults.LockOutThresholdRiskLevel = 1
                    ClAdStructureTestResults.LockOutThresholdRiskLevelDescription = ""
                End If
            End If

            If (Not IsNothing(ClDomainPolicyInformation.MaxPwdAgeValue)) Then
                ' Set Domain Maximun age Variables
                If ClAdStructureTestResults.MaxPwdAge < ClDomainPolicyInformation.MaxPwdAgeValue Then
                    ' Maximum password age in days, again keeping the highest value seen.
                    ClAdStructureTestResults.MaxPwdAge = ClDomainPolicyInformation.MaxPwdAgeValue
                End If

                ' Get Domain Risk
                If ClAdStructureTestResults.MaxPwdAge = 0 Then
                    ' Level 5 is given only while every scored policy has had a maximum age of 0.
                    ClAdStructureTestResults.MaxPwdAgeRiskLevel = 5
                    ClAdStructureTestResults.MaxPwdAgeRiskLevelDescription = "Users Should Periodically Change the Password."
                Else
                    ClAdStructureTestResults.MaxPwdAgeRiskLevel = 1
                    ClAdStructureTestResults.MaxPwdAgeRiskLevelDescription = ""
                End If
            End If

            If Not IsNothing(ClDomainPolicyInformation.MinPwdLengthValue) Then
                ' Set Domain minimum password length Variables
                If ClAdStructureTestResults.MinPwdLength < ClDomainPolicyInformation.MinPwdLengthValue Then
                    ClAdStructureTestResults.MinPwdLength = ClDomainPolicyInformation.MinPwdLengthValue
                End If

                ' Get Domain Risk
                If ClAdStructureTestResults.MinPwdLength <= 8 Then
                    ' Bands on the merged length: up to 8 gives 5, 9 and 10 give 4, 11 and 12 give
                    ' 3, 13 and 14 give 2, and 15 or more gives 1. Example: a longest minimum of
                    ' 12 gives 3.
                    ClAdStructureTestResults.MinPwdLengthRiskLevel = 5
                    ClAdStructureTestResults.MinPwdLengthRiskLevelDescription = "The Password Length is short."
                ElseIf ClAdStructureTestResults.MinPwdLength <= 10 Then
                    ClAdStructureTestResults.MinPwdLengthRiskLevel = 4
                    ClAdStructureTestResults.MinPwdLengthRiskLevelDescription = "The Password Length is short."
                ElseIf ClAdStructureTestResults.MinPwdLength <= 12 Then
                    ClAdStructureTestResults.MinPwdLengthRiskLevel = 3
                    ClAdStructureTestResults.MinPwdLengthRiskLevelDescription = "The Password Length is short."
                ElseIf ClAdStructureTestResults.MinPwdLength <= 14 Then
                    ClAdStructureTestResults.MinPwdLengthRiskLevel = 2
                Else
                    ClAdStructureTestResults.MinPwdLengthRiskLevel = 1
                End If
            End If

            ' Only the exact text "True" in this field turns the flag on, and nothing in this
            ' routine turns it off.
            If Not IsNothing(ClDomainPolicyInformation.MSDSPwdComplexityEnabled) Then
                ' Set Domain MSDS Password Complexity
                If ClDomainPolicyInformation.MSDSPwdComplexityEnabled = "True" Then
                    ClAdStructureTestResults.PwdComplexityEnabled = True
                End If
            End If

            ' The flag can also come from the password properties, by finding the description text
            ' that GetDomainPolicyInformation builds for bit 1.
            If Not IsNothing(ClDomainPolicyInformation.PwdProperties) Then
                ' Set Domain Password Complexity from the password properties
                If ClDomainPolicyInformation.PwdProperties.Contains("Complex Passwords Are Required") Then
                    ClAdStructureTestResults.PwdComplexityEnabled = True
                End If
            End If

            ' This is evaluated on every call, so each call leaves level 5 until some policy
            ' enables complexity.
            If ClAdStructureTestResults.PwdComplexityEnabled = True Then
                ClAdStructureTestResults.PwdComplexityEnabledRiskLevel = 1
                ClAdStructureTestResults.PwdComplexityEnabledRiskLevelDescription = ""
            Else
                ClAdStructureTestResults.PwdComplexityEnabledRiskLevel = 5
                ClAdStructureTestResults.PwdComplexityEnabledRiskLevelDescription = "Complex Passwords Should Be Required."
            End If

            If Not IsNothing(ClDomainPolicyInformation.MSDSPwdReversibleEncryptionEnabled) Then
                ' Set Domain MSDS Password Reversible Encryption 
                If ClDomainPolicyInformation.MSDSPwdReversibleEncryptionEnabled = "True" Then
                    ClAdStructureTestResults.PwdReversibleEncryptionEnabled = True
                End If
            End If

            ' Once any policy enables reversible encryption, the level stays 5 for all later
            ' calls.
            If ClAdStructureTestResults.PwdReversibleEncryptionEnabled = True Then
                ClAdStructureTestResults.PwdReversibleEncryptionEnabledRiskLevel = 5
                ClAdStructureTestResults.PwdReversibleEncryptionEnabledRiskLevelDescription = "Passwords Should Not Be In Reversible Encryption Form."
            Else
                ClAdStructureTestResults.PwdReversibleEncryptionEnabledRiskLevel = 1
                ClAdStructureTestResults.PwdReversibleEncryptionEnabledRiskLevelDescription = ""
            End If

            If Not IsNothing(ClDomainPolicyInformation.PwdHistoryLengthValue) Then
                ' Set Domain password history length Variables
                If ClAdStructureTestResults.PwdHistoryLength < ClDomainPolicyInformation.PwdHistoryLengthValue Then
                    ' History length is merged as the highest value seen.
                    ClAdStructureTestResults.PwdHistoryLength = ClDomainPolicyInformation.PwdHistoryLengthValue
                End If

                ' Get Domain Risk
                If ClAdStructureTestResults.PwdHistoryLength <= 2 Then
                    ' Bands: 2 or fewer gives 5, 3 and 4 give 3, and 5 or more gives 1. Example: a
                    ' merged history of 4 gives 3.
                    ClAdStructureTestResults.PwdHistoryLengthRiskLevel = 5
                    ClAdStructureTestResults.PwdHistoryLengthRiskLevelDescription = "Users Should Not Be Able To Reuse the last 5 Passwords."
                ElseIf ClAdStructureTestResults.PwdHistoryLength <= 4 Then
                    ClAdStructureTestResults.PwdHistoryLengthRiskLevel = 3
                    ClAdStructureTestResults.PwdHistoryLengthRiskLevelDescription = "Users Should Not Be Able To Reuse the last 5 Passwords."
                Else
                    ClAdStructureTestResults.PwdHistoryLengthRiskLevel = 1
                    ClAdStructureTestResults.PwdHistoryLengthRiskLevelDescription = ""
                End If
            End If

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

    End Sub

    ''' <summary> Get Trust Risk Level routine </summary>
    ''' <remarks></remarks>
    Sub GetTrustRiskLevel(
        ByVal ClAdStructureTestResults As ClassAdStructureTestResults,
        ByVal ClDomainTrustInformation As ClassDomainTrustInformation)

        ' Stores one trust's direction number in the shared results and maps it to a level: 0
        ' gives 1, 1 gives 2, 2 gives 3, and 3 gives 4. Each call replaces the previous trust's
        ' values.
        Try
            ' Set Variables
            ClAdStructureTestResults.TrustDirection = ClDomainTrustInformation.TrustDirectionValue

            ' Numbers outside 0 to 3 match no case. The direction number is still stored, but the
            ' level and texts keep their earlier values.
            Select Case ClAdStructureTestResults.TrustDirection
                Case 0
                    ClAdStructureTestResults.TrustDirectionDescription = "Disabled"
                    ClAdStructureTestResults.TrustDirectionRiskLevel = 1
                    ClAdStructureTestResults.TrustDirectionRiskLevelDescription = ""
                Case 1
                    ClAdStructureTestResults.TrustDirectionDescription = "Inbound"
                    ClAdStructureTestResults.TrustDirectionRiskLevel = 2
                    ClAdStructureTestResults.TrustDirectionRiskLevelDescription = "Users of This Domain can access resources or log into machines (if granted) of the Other Domain."
                Case 2
                    ClAdStructureTestResults.TrustDirectionDescription = "Outbound"
                    ClAdStructureTestResults.TrustDirectionRiskLevel = 3
                    ClAdStructureTestResults.TrustDirectionRiskLevelDescription = "Users of The Other Domain can access resources or log into machines (if granted) of This Domain."
                Case 3
                    ClAdStructureTestResults.TrustDirectionDescription = "Bidirectional"
                    ClAdStructureTestResults.TrustDirectionRiskLevel = 4
                    ClAdStructureTestResults.TrustDirectionRiskLevelDescription = "Users of Both Domains can access resources or log into machines (if granted) of Both Domains."
            End Select


        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

    End Sub

#End Region

End Module
