' Adds one row per qualifying test result to the executive summary sheet. It advances the shared
' int_SE_CurrentRow counter and writes the title, link, risk score and description across three
' columns, with banded row styles.
Imports System.DirectoryServices
Imports System.Drawing
Imports SpreadsheetLight


Partial Module UsersExecutiveSummary

#Region "Insert Test Results in Executive Summary"

    Public Sub InsertUsersTestResultInExecutiveSummary(xlsxSDFile As SLDocument, strReportTitle As String, intNumberOfAccounts As Integer, intTestResultRisk As Integer, strtestRiskDescription As String, strReportLink As String)
        Try

            ' When either test fails, nothing is written and the row counter stays unchanged.
            If intNumberOfAccounts > 0 And intTestResultRisk >= IntMinimumRiskLevelToPresentInReport Then
                ' The counter is incremented before writing, so it always holds the last row
                ' written; for example, 5 becomes 6.
                int_SE_CurrentRow = int_SE_CurrentRow + 1
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn, strReportTitle)
                InsertLinkToReportSumary(xlsxSDFile, strReportLink, int_SE_CurrentRow, int_SE_CurrentColumn)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 1, intTestResultRisk)
                xlsxSDFile.SetCellValue(int_SE_CurrentRow, int_SE_CurrentColumn + 2, strtestRiskDescription)

                ' Row 6 is even and gets the even style; row 7 gets the odd style.
                If int_SE_CurrentRow Mod 2 = 0 Then
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stEvenRowCellStyle)
                Else
                    xlsxSDFile.SetCellStyle(int_SE_CurrentRow, int_SE_CurrentColumn, int_SE_CurrentRow, int_SE_CurrentColumn + 2, stOddRowCellStyle)
                End If

                ' Only the risk cell is coloured, after the banded style is set.
                SetRiskColorInCell(xlsxSDFile, int_SE_CurrentRow, int_SE_CurrentColumn + 1, int_SE_CurrentRow, int_SE_CurrentColumn + 1, intTestResultRisk)


            End If

        Catch ex As Exception
            ' Errors are logged, not rethrown, so a row may be half-written with the counter
            ' already advanced.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try


    End Sub

#End Region


End Module
