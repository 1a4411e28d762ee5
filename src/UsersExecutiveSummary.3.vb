Partial Module UsersExecutiveSummary
    ''' <summary>
    ''' Writes one table for strReportTitle onto sheet "U(n)" and returns the last sheet row it
    ''' wrote. Rows 1 to 3 hold the report header, row 4 holds the column titles, and data starts at
    ''' row 5. Only the "User Accounts" title reads lstClUserAttributes; every other title reads one
    ''' list from ClUserAccountsTestResults. A title that matches no case still gets column titles
    ''' and a header but no data rows, and 4 is returned.
    ''' </summary>
    Public Function InsertStatInCell(xlsxSDFile As SpreadsheetLight.SLDocument,
                                     lstClUserAttributes As List(Of PublicVariables.ClassUserAttributes),
                                     ClUserAccountsTestResults As PublicVariables.ClassUserAccountsTestResults,
                                     strReportTitle As String,
                                     intUserReportNumber As Integer,
                                     Optional intReferenceRow As Integer = 0) As Integer
        ' The user count fills column 1 with 1, 2, 3 and so on, and restarts at 1 on every call.
        ' While the rows are written it always equals the sheet row minus 4.
        Dim intUserCount = 0
        ' The row stays 0 until the sheet has been selected or added. If SelectWorksheet or
        ' AddWorksheet throws, the Catch below logs the error and 0 is returned. A return of 0
        ' therefore means no title row was written, while 4 means the title row exists but no data
        ' row does.
        Dim intExcelRowNumber = 0
        ' This one counter serves both the title row and every data row. After the Select it is
        ' the only place the table width is kept, so the header, freeze, filter and autofit steps
        ' that follow all read it rather than a separate width variable.
        Dim intExcelColumnNumber = 0
        ' Any exception raised inside this block goes to InsertErrorLog with the method name and
        ' is not rethrown. Cells written before the failure stay in the document, and every later
        ' step in the block is skipped: the remaining rows, the report header, the freeze, the
        ' filter and the column widths.
        Try
            ' For intUserReportNumber 3 the sheet is named "U(3)". Whether the sheet is found or
            ' newly added, it is the current sheet for every write below. An existing sheet is
            ' written over from row 4 down, and nothing here clears cells below the new last row.
            Dim strWSName = "U" & "(" & intUserReportNumber.ToString & ")"
            ' Check if the worsheet name exists.
            If xlsxSDFile.SelectWorksheet(strWSName) = False Then
                ' Add worsheet if does not exists.
                xlsxSDFile.AddWorksheet(strWSName)
            End If
            ' The column titles go on row 4. The literal 4 in FreezePanes and Filter below assumes
            ' this row. Changing it means changing those calls, and the stripe parity, together.
            intExcelRowNumber += 4
            ' Column 1 holds "#" in the title row and the running count in every data row. Each
            ' data loop resets its column to 1 for the same reason, so that # stays in column 1.
            intExcelColumnNumber = 1

            ' #
            xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, "#")

            '   Status
            If strReportTitle = "User Accounts" Then
                ' Status becomes column 2 only for "User Accounts", shifting every later column
                ' right by one.
                intExcelColumnNumber += 1
                ' The "User Accounts" title row becomes #, Status, SAM Account Name, Name, E-Mail,
                ' Last Logon, Description, which is seven columns. Its data loop writes the same
                ' seven in the same order.
                xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, "Status")
            End If
            '   SAM Account Name
            intExcelColumnNumber += 1
            ' SAM Account Name lands in column 3 for "User Accounts" and in column 2 for every
            ' other title. That is why the width check at the end resizes a different column
            ' depending on the title.
            xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, "SAM Account Name")
            '   Name
            intExcelColumnNumber += 1
            ' Name is column 3 for most titles and column 4 for "User Accounts". The data loops
            ' advance their column by the same single steps, so each value sits under its title.
            xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, "Name")
            '   E-Mail
            intExcelColumnNumber += 1
            ' E-Mail is column 4, or 5 for "User Accounts". Every title row gets this column,
            ' including one for a title that no Case label matches.
            xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, "E-Mail")
            '   Last Logon
            intExcelColumnNumber += 1
            ' Last Logon is column 5, or 6 for "User Accounts". Together with #, SAM Account Name,
            ' Name, E-Mail and Description it makes up the six columns every title row has.
            xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, "Last Logon")
            ' This title must be spelled exactly as in the data branch that writes WWWHOMEPAGE, or
            ' the title row and the data rows differ in width.
            If strReportTitle = "With Home Page" Then
                '   WWW Home Page
                intExcelColumnNumber += 1
                ' With this column the title row for "With Home Page" reads #, SAM Account Name,
                ' Name, E-Mail, Last Logon, WWW Home Page, Description, which puts Description in
                ' column 7.
                xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, "WWW Home Page")
            End If
            ' This title must be spelled exactly as in the data branch that writes MANAGEDOBJECTS,
            ' or the title row and the data rows differ in width.
            If strReportTitle = "Manage Other AD Objects" Then
                '   Managed Objects
                intExcelColumnNumber += 1
                ' The two extra-column tests are separate Ifs, but one title cannot equal both
                ' strings, so at most one extra column is added. "User Accounts" gets Status
                ' instead and neither of these, so no title row is wider than seven columns.
                xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, "Managed Objects")
            End If
            '   Description
            intExcelColumnNumber += 1
            ' Description is always the last column, in the title row and in every data row; extra
            ' columns are inserted before it.
            xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, "Description")

            ' At this point intExcelColumnNumber is the last title column, for example 6 for
            ' "Locked Accounts" or 7 for "User Accounts". Every data row of the same title ends on
            ' that same column, so the value is still correct after the loops. It is never touched
            ' when a list is empty. The report header, filter and autofit below all take their
            ' width from it.
            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stHeaderTableCellStyle)

            ' Every branch writes #, SAM Account Name, Name, E-Mail, Last Logon and Description in
            ' that order. Only "User Accounts" adds Status after #. Only "With Home Page" and
            ' "Manage Other AD Objects" add a value just before Description.
            Select Case strReportTitle
                ' Only this branch reads lstClUserAttributes, so the test-results object is not
                ' touched here. If lstClUserAttributes is Nothing, the For Each throws, the error
                ' is logged, 4 is returned, and the header, freeze, filter and widths are never
                ' applied.
                Case "User Accounts"
                    ' This is the only branch that writes a Status column and the only one that
                    ' reads lstClUserAttributes rather than ClUserAccountsTestResults.
                    For Each ClUserAttributes In lstClUserAttributes
                        ' The row advances before anything is written. The first data row is
                        ' therefore 5, and after the loop intExcelRowNumber is the last row
                        ' written.
                        intExcelRowNumber += 1
                        ' The count is raised once per list item, before any cell of the row is
                        ' written. A row cut short by an exception therefore still carries its
                        ' number in column 1.
                        intUserCount += 1
                        ' The column restarts at 1 for each user and ends on Description. That is
                        ' the same last column as the title row, which the styling and filter rely
                        ' on.
                        intExcelColumnNumber = 1

                        ' This writes the Integer count, not a string, so the # column holds
                        ' numbers that sort and filter as numbers. Because the count follows list
                        ' order, sorting by # brings back that order.
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        ' Column 2 is reserved for Status on every row, whether or not the Select
                        ' below writes to it.
                        intExcelColumnNumber += 1

                        ' UAC_02_ACCOUNTDISABLE 0 writes "[E]" and 1 writes "[D]". Any other value
                        ' leaves the Status cell empty, but the rest of the row is still written
                        ' and striped.
                        Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                            ' The column was already advanced to 2 before this Select. A value
                            ' outside 0 and 1 leaves the Status cell blank, but SAM Account Name
                            ' still lands in column 3 and the row stays aligned with its titles.
                            Case 0
                                xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, "[E]")
                            Case 1
                                xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, "[D]")
                        End Select

                        intExcelColumnNumber += 1
                        ' From here the row follows the title row shifted by one: SAM Account Name
                        ' in 3, Name in 4, E-Mail in 5, Last Logon in 6 and Description in 7.
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        ' Last Logon is built from both LASTLOGON and LASTLOGONTIMESTAMP. Every
                        ' branch uses the same call, so the column means the same thing in every
                        ' table.
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        ' Description ends this row at column 7, the width the title row reached
                        ' for "User Accounts", so the stripe below covers exactly the titled
                        ' columns.
                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        ' Stripes follow the sheet row, not the user count. The first data row is
                        ' sheet row 5, which is odd, so it gets stOddRowCellStyle; row 6 gets
                        ' stEvenRowCellStyle, and so on. Moving the title row by one line would
                        ' swap the stripe order. The style spans column 1 to this row's last
                        ' column, which is the same span as the title row.
                        If (intExcelRowNumber Mod 2) = 0 Then
                            ' Even sheet rows 6, 8, 10 and so on get stEvenRowCellStyle. The range
                            ' runs from column 1 to this row's last column, 7 in this branch.
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            ' Odd sheet rows 5, 7, 9 and so on, starting with the first user, get
                            ' stOddRowCellStyle over the same column span as the even rows.
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' Rows here span columns 1 to 6, matching the six titles written for this title.
                ' Three locked users give rows 5, 6 and 7 numbered 1 to 3, and the function
                ' returns 7. If ClUserAccountsTestResults is Nothing, reading its list throws, the
                ' error is logged and 4 is returned.
                Case "Locked Accounts"
                    ' From here each branch repeats the first loop's shape without Status and
                    ' reads its own list on ClUserAccountsTestResults. An empty list writes no
                    ' rows and leaves the returned row at 4.
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstLockedUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        ' Without this reset, the second user's count would be written into column
                        ' 6 and its row would run to column 11, past the six titled columns.
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        ' Description is the sixth write of the row, so the stripe call below
                        ' receives 6 as its last column, the same as the title row for this title.
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch has the same six-column layout as "Locked Accounts" but reads
                ' lstUnLockedUserAccounts_Enabled. intUserCount is local and starts at 0, so
                ' numbering never carries over from an earlier table written by another call.
                Case "UnLocked Accounts"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstUnLockedUserAccounts_Enabled
                        ' With two users, the rows are 5 and 6. Row 5 gets the odd style and row 6
                        ' the even style, and 6 is returned.
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch reads lstNormalUserAccounts_Enabled and writes the six base columns
                ' with no extra value before Description.
                Case "Normal Accounts"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstNormalUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        ' The reset to 1 keeps each row's width independent of the row before it.
                        ' After the first user the column stands at 6, and only this line brings
                        ' the next user back to column 1.
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch reads lstAbNormalUserAccounts_Enabled, keeps the six-column layout,
                ' and has no Status column or extra value.
                Case "Abnormal Accounts"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstAbNormalUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        ' Column 1 gets the running number, not a field of the list item, so the
                        ' same user can carry a different # in each table where it appears.
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch reads lstMemberOfProtectGroupUserAccounts_Enabled. Its rows carry
                ' the same six fields as the other plain branches, with nothing about the groups
                ' themselves.
                Case "Members of Protected Groups"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstMemberOfProtectGroupUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        ' Both logon values go to GetLastLogOn and only its result reaches the
                        ' cell, so column 5 holds whatever that function returns for this pair.
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch reads lstMovedFromAnotherDomainUserAccounts_Enabled and writes six
                ' columns per user.
                Case "Moved From Another Domain"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstMovedFromAnotherDomainUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        ' The third user sits on row 7, which is odd, so it shares
                        ' stOddRowCellStyle with the first user on row 5. The second user on row 6
                        ' is the only even row of the three.
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This is a plain six-column branch. The title row for "With MailBox" has no extra
                ' column, because neither extra-column If matches this title.
                Case "With MailBox"
                    ' The title and the list name differ here: "With MailBox" reads
                    ' lstWithEmailAddressUserAccounts_Enabled.
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstWithEmailAddressUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        ' E-Mail is written here exactly as in every other table. No
                        ' mailbox-specific value is added to this table's rows.
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch reads lstWithPhotoInADUserAccounts_Enabled. No photo data is
                ' written, and the rows keep the six base columns.
                Case "With Photo in AD"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstWithPhotoInADUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch reads lstWithPublicKeysUserAccounts_Enabled. No key data reaches the
                ' sheet, and the rows keep the six base columns.
                Case "With Public Keys"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstWithPublicKeysUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' Together with "Manage Other AD Objects", this is one of two test-result branches
                ' whose rows are seven columns wide. The width matches only because the title-row
                ' If for "With Home Page" added WWW Home Page.
                Case "With Home Page"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstWithHomePageUserAccounts_Enabled
                        ' With four users, rows 5 to 8 are filled, the filter later covers rows 4
                        ' to 8 across columns 1 to 7, and 8 is returned.
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        ' This value sits under "WWW Home Page", a column that exists only because
                        ' the title test above also matched "With Home Page". Description is
                        ' pushed to column 7.
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.WWWHOMEPAGE)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        ' Here the stripe runs from column 1 to 7, one column wider than in the
                        ' six-column branches and equal to this title row's width.
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch reads lstManageOtherADObjectsUserAccounts_Enabled and writes seven
                ' columns. It is also the only branch that gives each of its rows a second,
                ' whole-row style.
                Case "Manage Other AD Objects"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstManageOtherADObjectsUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        ' This value sits under "Managed Objects", added above only for this
                        ' title. Description is pushed to column 7.
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MANAGEDOBJECTS)

                        ' Description lands in column 7 because MANAGEDOBJECTS took column 6. This
                        ' matches the title row, where Managed Objects was placed just before
                        ' Description.
                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)

                            ' Only this branch also applies stWrapTextCellStyle, to the whole
                            ' sheet row and after the stripe style. Both parity arms do it, so
                            ' every row of this table gets it.
                            xlsxSDFile.SetRowStyle(intExcelRowNumber, intExcelRowNumber, stWrapTextCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)

                            ' The wrap style is applied inside the loop, one row at a time. An
                            ' empty list therefore leaves every row of the sheet without it, and
                            ' the title row never receives it.
                            xlsxSDFile.SetRowStyle(intExcelRowNumber, intExcelRowNumber, stWrapTextCellStyle)
                        End If
                    Next
                ' This branch reads lstDomainToDomainTrustUserAccounts_Enabled and writes the six
                ' base columns.
                Case "Domain-to-Domain Trust"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstDomainToDomainTrustUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch reads lstTrustedForKerberosDelegationUserAccounts_Enabled and writes
                ' the six base columns.
                Case "Trusted For Kerberos Delegation"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstTrustedForKerberosDelegationUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' The list name, lstCantBeDelegatedUserAccounts_Enabled, is spelled differently
                ' from the title "Cannot Be Delegated". Renaming either one does not change the
                ' other.
                Case "Cannot Be Delegated"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstCantBeDelegatedUserAccounts_Enabled
                        ' Ten users fill rows 5 to 14 and intUserCount ends at 10. On success, the
                        ' returned 14 minus 4 gives that same count back.
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch reads lstTrustedForDelegationByServiceUserAccounts_Enabled. It is a
                ' separate label from "Trusted For Kerberos Delegation", because Select Case
                ' matches the whole title string.
                Case "Trusted For Delegation By a Service"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstTrustedForDelegationByServiceUserAccounts_Enabled
                        ' With one user, only row 5 is written and styled odd. The filter later
                        ' spans rows 4 to 5, and 5 is returned.
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch reads lstRequiresSmartCardLogOnUserAccounts_Enabled and writes the
                ' six base columns.
                Case "Requires SmartCard to LogOn"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstRequiresSmartCardLogOnUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        ' The count is written before any attribute. If a later write in this row
                        ' throws, # is already in column 1 of the row whose number the function
                        ' returns.
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch reads lstKerberosPreAuthenticationDisabledUserAccounts_Enabled and
                ' writes six columns per user.
                Case "Kerberos Pre-Authentication Disabled"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstKerberosPreAuthenticationDisabledUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch reads lstAllowedDialInUserAccounts_Enabled. No dial-in value is
                ' written, only the six base columns.
                Case "Allowed to Dial In"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstAllowedDialInUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        ' The last write before styling is Description in column 6, so both stripe
                        ' calls receive 6 as their last column.
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch reads lstNotAllowedDialInUserAccounts_Enabled. Select Case compares
                ' the whole title, so "Allowed to Dial In" and this title never share a branch.
                Case "Not Allowed to Dial In"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstNotAllowedDialInUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch reads lstPasswordNotRequiredUserAccounts_Enabled and writes the six
                ' base columns.
                Case "Password Not Required"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstPasswordNotRequiredUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This branch reads lstUserCanNotChangePasswordUserAccounts_Enabled, whose name is
                ' spelled differently from the title, and writes six columns per user.
                Case "User Cannot Change Password"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstUserCanNotChangePasswordUserAccounts_Enabled
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
                ' This is the last Case label. A title that matches none of the labels falls out
                ' of the Select with no rows written, so the filter and autofit below see only the
                ' title row.
                Case "Password Encrypted in Reversible Form"
                    For Each ClUserAttributes In ClUserAccountsTestResults.lstPasswordEncryptedInReversibleFormUserAccounts_Enabled
                        ' As in every branch, the row is advanced before the writes. After the
                        ' loop, intExcelRowNumber is the last row filled here, which is the row
                        ' the filter and the return value use.
                        intExcelRowNumber += 1
                        intUserCount += 1
                        intExcelColumnNumber = 1

                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, intUserCount)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.SAMACCOUNTNAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.NAME)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.MAIL)

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP))

                        intExcelColumnNumber += 1
                        xlsxSDFile.SetCellValue(intExcelRowNumber, intExcelColumnNumber, ClUserAttributes.DESCRIPTION)
                        If (intExcelRowNumber Mod 2) = 0 Then
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stEvenRowCellStyle)
                        Else
                            xlsxSDFile.SetCellStyle(intExcelRowNumber, 1, intExcelRowNumber, intExcelColumnNumber, stOddRowCellStyle)
                        End If
                    Next
            End Select

            ' This is written after the data because it needs the final column count held in
            ' intExcelColumnNumber. intReferenceRow is only passed through here and is 0 when the
            ' caller omits it.
            InsertReportHeader_(xlsxSDFile,
                                strReportTitle,
                                strUserES,
                                1,
                                intExcelColumnNumber,
                                3,
                                intReferenceRow)

            ' This freezes the top four rows (header area and column titles) so they stay visible
            ' while scrolling; no columns are frozen.
            xlsxSDFile.FreezePanes(4, 0)

            ' The filter covers the title row down to the last written row, across columns 1 to
            ' the last column. With no data rows both row bounds are 4, so only the title row is
            ' covered.
            xlsxSDFile.Filter(4, 1, intExcelRowNumber, intExcelColumnNumber)

            ' Autofit runs first so the width test below sees fitted widths. Column 1, the #
            ' count, is then always set to 7 whichever arm runs.
            xlsxSDFile.AutoFitColumn(1, intExcelColumnNumber)
            ' The test uses the autofitted widths of columns 1 and 2, before column 1 is reset.
            ' For example, 4 + 12 = 16 is below 22, so column 1 becomes 7 and column 2 becomes 15.
            ' With 6 + 20 = 26, column 2 keeps its fitted 20. Column 2 is Status for "User
            ' Accounts" and SAM Account Name for every other title. With 3 + 18 = 21, column 2 is
            ' set to 15, which is narrower than its fitted 18.
            If (xlsxSDFile.GetColumnWidth(1) + xlsxSDFile.GetColumnWidth(2)) < 22 Then
                ' Column 1 and column 2 are both set only when their fitted widths together are
                ' under 22.
                xlsxSDFile.SetColumnWidth(1, 7)
                ' In this arm both widths are fixed, so columns 1 and 2 together measure 7 + 15 =
                ' 22, exactly the threshold the test compared against.
                xlsxSDFile.SetColumnWidth(2, 15)
            Else
                ' Column 2 keeps its autofitted width here; only the # column is narrowed or
                ' widened to 7.
                xlsxSDFile.SetColumnWidth(1, 7)
            End If

        Catch ex As Exception
            ' Insert error in logs.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        ' This is the last data row written, or 4 when the list was empty or the title matched no
        ' case.
        Return intExcelRowNumber
    End Function
End Module
