' Turns one cell of a SpreadsheetLight workbook into a styled link to cell A5 of a named report
' sheet.
Imports SpreadsheetLight

Partial Module UsersExecutiveSummary
#Region "Export Domain Information"

    Public Sub InsertLinkToReportSumary(ByVal xlsxSDFile As SLDocument, ByVal strReportSheet As String, ByVal intLinkRowIndex As Integer, intLinkColumnIndex As Integer)
        Try

            xlsxSDFile.SetCellStyle(intLinkRowIndex, intLinkColumnIndex,
                                    intLinkRowIndex, intLinkColumnIndex,
                                    stGoForwardCellStyle)

            ' Single quotes keep the reference valid for sheet names with spaces, e.g. 'User
            ' Report'!A5.
            xlsxSDFile.InsertHyperlink(intLinkRowIndex, intLinkColumnIndex, SLHyperlinkTypeValues.InternalDocumentLink, "'" & strReportSheet & "'" & "!A5")

        Catch ex As Exception
            ' Errors are logged under this method's name and not rethrown, so the caller carries
            ' on.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
#End Region

End Module
