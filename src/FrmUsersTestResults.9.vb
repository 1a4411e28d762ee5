' Builds, fills and sizes the list of user test results, and opens a user's details from it.
' PrepareResultsLV must run first. It resets the shared width fields DblLVCol0Width to
' DblLVCol10Width, keeps the fixed columns, and appends any additional columns and Description
' after them. PutInfoInLV then adds one row per user in that same column order, and raises each
' width field to the widest text measured so far. AdjustListViewColumnWidth runs last and turns
' those widths into real column widths that share the control's width. The first column is created
' with zero width and is never resized here; it holds the ObjectGUID that the double-click and
' Enter handlers pass on through strSelectedTestResultUserGUID.
Imports System.Reflection
Partial Public Class FrmUsersTestResults
    Inherits System.Windows.Forms.Form

    Public Sub PrepareResultsLV(Optional ByVal strFirstAdiccionalColumn As String = "", Optional ByVal strSecondAdiccionalColumn As String = "")
        Try
            Dim blnObjectGUIDColumnExists As Boolean = False
            Dim blnIndexColumnExists As Boolean = False
            Dim blnAccountNameColumnExists As Boolean = False
            Dim blnNameColumnExists As Boolean = False
            Dim blnEmailColumnExists As Boolean = False
            Dim blnLastLogOnColumnExists As Boolean = False
            Dim blnDescriptionColumnExists As Boolean = False

            ' Rows and width fields are cleared so that measurements from an earlier run cannot
            ' widen the columns of this one.
            LvResultDetails.Items.Clear()
            DblLVCol0Width = 0
            DblLVCol1Width = 0
            DblLVCol2Width = 0
            DblLVCol3Width = 0
            DblLVCol4Width = 0
            DblLVCol5Width = 0
            DblLVCol6Width = 0
            DblLVCol7Width = 0
            DblLVCol8Width = 0
            DblLVCol9Width = 0
            DblLVCol10Width = 0
            LvResultDetails.View = View.Details
            Dim ColumnNumber As Integer = 0
            ' The index only advances when a column is kept. After a RemoveAt, the next column
            ' slides into the same index and is checked on the next pass.
            Do While ColumnNumber <= LvResultDetails.Columns.Count - 1
                Select Case LvResultDetails.Columns.Item(ColumnNumber).Text
                    Case "ObjectGUID"
                        blnObjectGUIDColumnExists = True
                        ColumnNumber += 1
                    Case "#"
                        blnIndexColumnExists = True
                        DblLVCol1Width = GetListViewColumnWidth("Consolas", 11, "#")
                        ColumnNumber += 1
                    Case "SAM Account Name"
                        blnAccountNameColumnExists = True
                        DblLVCol2Width = GetListViewColumnWidth("Consolas", 11, "SAM Account Name")
                        ColumnNumber += 1
                    Case "Name"
                        blnNameColumnExists = True
                        DblLVCol3Width = GetListViewColumnWidth("Consolas", 11, "Name")
                        ColumnNumber += 1
                    Case "E-Mail"
                        blnEmailColumnExists = True
                        DblLVCol4Width = GetListViewColumnWidth("Consolas", 11, "E-Mail")
                        ColumnNumber += 1
                    Case "Last Logon"
                        blnLastLogOnColumnExists = True
                        DblLVCol5Width = GetListViewColumnWidth("Consolas", 11, "Last Logon")
                        ColumnNumber += 1
                    ' Every other header is dropped, including Description and any additional
                    ' column from an earlier run. This lets those columns be re-added below in the
                    ' right order.
                    Case Else
                        LvResultDetails.Columns.RemoveAt(ColumnNumber)
                End Select
            Loop

            ' Missing fixed columns are appended with width 0. Each width field is seeded with the
            ' measured header text, so a column never ends narrower than its heading.
            ' DblLVCol0Width stays 0, so the ObjectGUID column gets no share of the width later.
            If Not blnObjectGUIDColumnExists Then
                LvResultDetails.Columns.Add("ObjectGUID", 0, HorizontalAlignment.Left)
            End If
            If Not blnIndexColumnExists Then
                LvResultDetails.Columns.Add("#", 0, HorizontalAlignment.Right)
                DblLVCol1Width = GetListViewColumnWidth("Consolas", 11, "#")
            End If
            If Not blnAccountNameColumnExists Then
                LvResultDetails.Columns.Add("SAM Account Name", 0, HorizontalAlignment.Left)
                DblLVCol2Width = GetListViewColumnWidth("Consolas", 11, "SAM Account Name")
            End If
            If Not blnNameColumnExists Then
                LvResultDetails.Columns.Add("Name", 0, HorizontalAlignment.Left)
                DblLVCol3Width = GetListViewColumnWidth("Consolas", 11, "Name")
            End If
            If Not blnEmailColumnExists Then
                LvResultDetails.Columns.Add("E-Mail", 0, HorizontalAlignment.Left)
                DblLVCol4Width = GetListViewColumnWidth("Consolas", 11, "E-Mail")
            End If
            If Not blnLastLogOnColumnExists Then
                LvResultDetails.Columns.Add("Last Logon", 0, HorizontalAlignment.Left)
                DblLVCol5Width = GetListViewColumnWidth("Consolas", 11, "Last Logon")
            End If
            ' An additional column is added only for a non-empty header. When it is absent,
            ' DblLVCol6Width or DblLVCol7Width stays 0 and AdjustListViewColumnWidth skips it.
            If strFirstAdiccionalColumn.Length > 0 Then
                LvResultDetails.Columns.Add(strFirstAdiccionalColumn, 0, HorizontalAlignment.Left)
                DblLVCol6Width = GetListViewColumnWidth("Consolas", 11, strFirstAdiccionalColumn)
            End If
            If strSecondAdiccionalColumn.Length > 0 Then
                LvResultDetails.Columns.Add(strSecondAdiccionalColumn, 0, HorizontalAlignment.Left)
                DblLVCol7Width = GetListViewColumnWidth("Consolas", 11, strSecondAdiccionalColumn)
            End If
            ' blnDescriptionColumnExists is never set to True, so Description is appended on every
            ' call and always ends up last, after the additional columns.
            If Not blnDescriptionColumnExists Then
                LvResultDetails.Columns.Add("Description", 0, HorizontalAlignment.Left)
                DblLVCol8Width = GetListViewColumnWidth("Consolas", 11, "Description")
            End If
        Catch ex As Exception
            ' Exceptions are logged and swallowed, so the column set may be left partly rebuilt.
            InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds one row whose cells must follow the column order that PrepareResultsLV produced. The
    ''' caller must pass the same additional headers that were given to that method.
    ''' </summary>
    Public Sub PutInfoInLV(ByVal ClUserAttributes As ClassUserAttributes, ByVal intRowNumber As Integer, Optional ByVal strFirstAdiccionalColumn As String = "", Optional ByVal strSecondAdiccionalColumn As String = "", Optional ByVal strExceptionTestResult As String = "")
        ' These widths stay 0 when no additional cell is added, so the maximum checks at the end
        ' leave DblLVCol6Width and DblLVCol7Width unchanged.
        Dim dblFirstAdiccionalSubItemtWidth As Double
        Dim dblSecondAdiccionalSubItemtWidth As Double
        Try
            ' With sorting off, each new item is appended in call order rather than inserted at a
            ' sorted position.
            LvResultDetails.Sorting = SortOrder.None
            'Feed the Listview
            Dim LviDetail As New ListViewItem(ClUserAttributes.ObjectGUID)
            ' The item text is the ObjectGUID, which lands in the zero-width first column. The
            ' double-click and Enter handlers read it back from there.
            LviDetail.SubItems.Add(intRowNumber)
            Dim dblIndexSubItemtWidth As Double = GetListViewColumnWidth("Consolas", 11, intRowNumber.ToString)
            LviDetail.SubItems.Add(ClUserAttributes.SAMACCOUNTNAME)
            Dim dblSamAccountNameSubItemtWidth As Double = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.SAMACCOUNTNAME)
            LviDetail.SubItems.Add(ClUserAttributes.NAME)
            Dim dblNameSubItemtWidth As Double = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.NAME)
            LviDetail.SubItems.Add(ClUserAttributes.MAIL)
            Dim dblMailSubItemtWidth As Double = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.MAIL)
            ' GetLastLogOn derives the displayed value from both the LASTLOGON and
            ' LASTLOGONTIMESTAMP attributes.
            Dim strLastLogOn As String = GetLastLogOn(ClUserAttributes.LASTLOGON, ClUserAttributes.LASTLOGONTIMESTAMP)
            LviDetail.SubItems.Add(strLastLogOn)
            Dim dblLastLogOnSubItemtWidth As Double = GetListViewColumnWidth("Consolas", 11, strLastLogOn)
            ' The header must match a Case exactly. For any other non-empty header no cell is
            ' added, and Description shifts into the additional column's position. For the
            ' date-type cases, a non-empty strExceptionTestResult is shown instead of the
            ' attribute value.
            Select Case strFirstAdiccionalColumn
                Case "WWW Home Page"
                    LviDetail.SubItems.Add(ClUserAttributes.WWWHOMEPAGE)
                    dblFirstAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.WWWHOMEPAGE)
                Case "Managed Objects"
                    LviDetail.SubItems.Add(ClUserAttributes.MANAGEDOBJECTS)
                    dblFirstAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.MANAGEDOBJECTS)
                Case "Account Expires"
                    LviDetail.SubItems.Add(ClUserAttributes.ACCOUNTEXPIRES)
                    dblFirstAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.ACCOUNTEXPIRES)
                Case "Password Expiration Date"
                    If strExceptionTestResult.Length > 0 Then
                        LviDetail.SubItems.Add(strExceptionTestResult)
                        dblFirstAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, strExceptionTestResult)
                    Else
                        LviDetail.SubItems.Add(ClUserAttributes.PASSWORDEXPIRATIONDATE)
                        dblFirstAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.PASSWORDEXPIRATIONDATE)
                    End If
                Case "Password Last Set"
                    If strExceptionTestResult.Length > 0 Then
                        LviDetail.SubItems.Add(strExceptionTestResult)
                        dblFirstAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, strExceptionTestResult)
                    Else
                        LviDetail.SubItems.Add(ClUserAttributes.PWDLASTSET)
                        dblFirstAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.PWDLASTSET)
                    End If
                Case "Last Attempt"
                    If strExceptionTestResult.Length > 0 Then
                        LviDetail.SubItems.Add(strExceptionTestResult)
                        dblFirstAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, strExceptionTestResult)
                    Else
                        LviDetail.SubItems.Add(ClUserAttributes.BADPASSWORDTIME)
                        dblFirstAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.BADPASSWORDTIME)
                    End If
                Case "Number of Attempts"
                    LviDetail.SubItems.Add(ClUserAttributes.BADPWDCOUNT)
                    dblFirstAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.BADPWDCOUNT)
                Case "Created"
                    If strExceptionTestResult.Length > 0 Then
                        LviDetail.SubItems.Add(strExceptionTestResult)
                        dblFirstAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, strExceptionTestResult)
                    Else
                        LviDetail.SubItems.Add(ClUserAttributes.WHENCREATED)
                        dblFirstAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.WHENCREATED)
                    End If
                Case "Changed"
                    If strExceptionTestResult.Length > 0 Then
                        LviDetail.SubItems.Add(strExceptionTestResult)
                        dblFirstAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, strExceptionTestResult)
                    Else
                        LviDetail.SubItems.Add(ClUserAttributes.WHENCHANGED)
                        dblFirstAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.WHENCHANGED)
                    End If
            End Select

            ' Only two headers are recognised here, and strExceptionTestResult is never applied to
            ' the second column.
            Select Case strSecondAdiccionalColumn
                Case "Number of Attempts"
                    LviDetail.SubItems.Add(ClUserAttributes.BADPWDCOUNT)
                    dblSecondAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.BADPWDCOUNT)
                Case "Last Attempt"
                    LviDetail.SubItems.Add(ClUserAttributes.BADPASSWORDTIME)
                    dblSecondAdiccionalSubItemtWidth = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.BADPASSWORDTIME)
            End Select
            LviDetail.SubItems.Add(ClUserAttributes.Description)
            Dim dblDescriptionSubItemtWidth As Double = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.Description)
            ' The tooltip shows the full description even when AdjustListViewColumnWidth caps the
            ' column narrower than its text.
            LviDetail.ToolTipText = ClUserAttributes.Description

            LvResultDetails.Items.Add(LviDetail)

            'Adjust width of columns if tooldate
            If dblIndexSubItemtWidth > DblLVCol1Width Then
                ' Each field keeps a running maximum over the header and all rows. For example, if
                ' "Name" measured 40 and this row's name measures 120, DblLVCol3Width becomes 120,
                ' and a later shorter name leaves it at 120.
                DblLVCol1Width = dblIndexSubItemtWidth
            End If
            If dblSamAccountNameSubItemtWidth > DblLVCol2Width Then
                DblLVCol2Width = dblSamAccountNameSubItemtWidth
            End If
            If dblNameSubItemtWidth > DblLVCol3Width Then
                DblLVCol3Width = dblNameSubItemtWidth
            End If
            If dblMailSubItemtWidth > DblLVCol4Width Then
                DblLVCol4Width = dblMailSubItemtWidth
            End If
            If dblLastLogOnSubItemtWidth > DblLVCol5Width Then
                DblLVCol5Width = dblLastLogOnSubItemtWidth
            End If
            If dblFirstAdiccionalSubItemtWidth > DblLVCol6Width Then
                DblLVCol6Width = dblFirstAdiccionalSubItemtWidth
            End If
            If dblSecondAdiccionalSubItemtWidth > DblLVCol7Width Then
                DblLVCol7Width = dblSecondAdiccionalSubItemtWidth
            End If
            If dblDescriptionSubItemtWidth > DblLVCol8Width Then
                DblLVCol8Width = dblDescriptionSubItemtWidth
            End If
        Catch ex As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Shares the control's width among the visible columns from left to right. Each column gets
    ''' its measured width, capped at an equal share of whatever width is still unassigned.
    ''' </summary>
    Public Sub AdjustListViewColumnWidth()
        Try
            Dim dblSumColumnsWidth As Double = Convert.ToDouble(LvResultDetails.Width)
            Dim intNumberOfTotalColumns As Integer
            Dim intActualColumn As Integer = 0

            ' Only columns with a non-zero width field are counted. DblLVCol0Width is excluded, so
            ' the hidden ObjectGUID column takes no share.
            If DblLVCol1Width > 0 Then
                intNumberOfTotalColumns += 1
            End If
            If DblLVCol2Width > 0 Then
                intNumberOfTotalColumns += 1
            End If
            If DblLVCol3Width > 0 Then
                intNumberOfTotalColumns += 1
            End If
            If DblLVCol4Width > 0 Then
                intNumberOfTotalColumns += 1
            End If
            If DblLVCol5Width > 0 Then
                intNumberOfTotalColumns += 1
            End If
            If DblLVCol6Width > 0 Then
                intNumberOfTotalColumns += 1
            End If
            If DblLVCol7Width > 0 Then
                intNumberOfTotalColumns += 1
            End If
            If DblLVCol8Width > 0 Then
                intNumberOfTotalColumns += 1
            End If
            If DblLVCol9Width > 0 Then
                intNumberOfTotalColumns += 1
            End If
            If DblLVCol10Width > 0 Then
                intNumberOfTotalColumns += 1
            End If
            ' This first share is overwritten before it is used, because column 1 is sized to its
            ' content instead.
            Dim dblAvailableWidthForColumn As Double = dblSumColumnsWidth / intNumberOfTotalColumns
            intActualColumn += 1
            ' Index 1 is the "#" column when PrepareResultsLV has built the columns. It is sized
            ' to its cell contents and not to DblLVCol1Width.
            LvResultDetails.AutoResizeColumn(intActualColumn, ColumnHeaderAutoResizeStyle.ColumnContent)
            dblSumColumnsWidth = dblSumColumnsWidth - LvResultDetails.Columns.Item(intActualColumn).Width
            ' Example: a width of 800 with 7 counted columns and "#" auto-sized to 40 leaves 760,
            ' shared by 6 columns as about 126.7. A SAM width of 90 stays 90 and leaves 670/5 =
            ' 134. A Name width of 200 is then capped to 134.
            dblAvailableWidthForColumn = dblSumColumnsWidth / (intNumberOfTotalColumns - intActualColumn)

            If DblLVCol2Width > 0 Then
                If DblLVCol2Width > dblAvailableWidthForColumn Then
                    DblLVCol2Width = dblAvailableWidthForColumn
                End If
                intActualColumn += 1
                ' intActualColumn advances only for columns that are present, so it follows the
                ' positions PrepareResultsLV laid out. If only a second additional column was
                ' given, it sits at index 6 and DblLVCol7Width is applied there.
                LvResultDetails.Columns.Item(intActualColumn).Width = DblLVCol2Width
                ' Capping also rewrites the shared width field, so a second call without new
                ' measurements reuses the capped value.
                dblSumColumnsWidth = dblSumColumnsWidth - DblLVCol2Width
                dblAvailableWidthForColumn = dblSumColumnsWidth / (intNumberOfTotalColumns - intActualColumn)
            End If
            If DblLVCol3Width > 0 Then
                If DblLVCol3Width > dblAvailableWidthForColumn Then
                    DblLVCol3Width = dblAvailableWidthForColumn
                End If
                intActualColumn += 1
                LvResultDetails.Columns.Item(intActualColumn).Width = DblLVCol3Width
                dblSumColumnsWidth = dblSumColumnsWidth - DblLVCol3Width
                dblAvailableWidthForColumn = dblSumColumnsWidth / (intNumberOfTotalColumns - intActualColumn)
            End If
            If DblLVCol4Width > 0 Then
                If DblLVCol4Width > dblAvailableWidthForColumn Then
                    DblLVCol4Width = dblAvailableWidthForColumn
                End If
                intActualColumn += 1
                LvResultDetails.Columns.Item(intActualColumn).Width = DblLVCol4Width
                dblSumColumnsWidth = dblSumColumnsWidth - DblLVCol4Width
                dblAvailableWidthForColumn = dblSumColumnsWidth / (intNumberOfTotalColumns - intActualColumn)
            End If
            If DblLVCol5Width > 0 Then
                If DblLVCol5Width > dblAvailableWidthForColumn Then
                    DblLVCol5Width = dblAvailableWidthForColumn
                End If
                intActualColumn += 1
                LvResultDetails.Columns.Item(intActualColumn).Width = DblLVCol5Width
                dblSumColumnsWidth = dblSumColumnsWidth - DblLVCol5Width
                dblAvailableWidthForColumn = dblSumColumnsWidth / (intNumberOfTotalColumns - intActualColumn)
            End If
            If DblLVCol6Width > 0 Then
                If DblLVCol6Width > dblAvailableWidthForColumn Then
                    DblLVCol6Width = dblAvailableWidthForColumn
                End If
                intActualColumn += 1
                LvResultDetails.Columns.Item(intActualColumn).Width = DblLVCol6Width
                dblSumColumnsWidth = dblSumColumnsWidth - DblLVCol6Width
                dblAvailableWidthForColumn = dblSumColumnsWidth / (intNumberOfTotalColumns - intActualColumn)
            End If
            If DblLVCol7Width > 0 Then
                If DblLVCol7Width > dblAvailableWidthForColumn Then
                    DblLVCol7Width = dblAvailableWidthForColumn
                End If
                intActualColumn += 1
                LvResultDetails.Columns.Item(intActualColumn).Width = DblLVCol7Width
                dblSumColumnsWidth = dblSumColumnsWidth - DblLVCol7Width
                dblAvailableWidthForColumn = dblSumColumnsWidth / (intNumberOfTotalColumns - intActualColumn)
            End If
            ' From here on the remaining width is no longer reduced. Each later column is capped
            ' by the last share computed, which, when Description is the final counted column,
            ' equals all the width still unassigned.
            If DblLVCol8Width > 0 Then
                If DblLVCol8Width > dblAvailableWidthForColumn Then
                    DblLVCol8Width = dblAvailableWidthForColumn
                End If
                intActualColumn += 1
                LvResultDetails.Columns.Item(intActualColumn).Width = DblLVCol8Width
            End If
            If DblLVCol9Width > 0 Then
                If DblLVCol9Width > dblAvailableWidthForColumn Then
                    DblLVCol9Width = dblAvailableWidthForColumn
                End If
                intActualColumn += 1
                LvResultDetails.Columns.Item(intActualColumn).Width = DblLVCol9Width
            End If
            If DblLVCol10Width > 0 Then
                If DblLVCol10Width > dblAvailableWidthForColumn Then
                    DblLVCol10Width = dblAvailableWidthForColumn
                End If
                intActualColumn += 1
                LvResultDetails.Columns.Item(intActualColumn).Width = DblLVCol10Width
            End If
        Catch ex As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    Private Sub LvResultDetails_DoubleClick(sender As Object, e As EventArgs) Handles LvResultDetails.DoubleClick
        Try
            ' SelectedItems(0) throws when nothing is selected; the exception is caught and logged
            ' and no form opens.
            strSelectedTestResultUserGUID = LvResultDetails.SelectedItems(0).Text
            Dim frmUserInformation As New frmUserInformation With {.TopLevel = True, .FormBorderStyle = FormBorderStyle.Sizable}
            frmUserInformation.BringToFront()
            ' ShowDialog blocks until the user information form closes. That form is expected to
            ' read strSelectedTestResultUserGUID, set just above.
            frmUserInformation.ShowDialog()
            ' A form shown with ShowDialog is only hidden when it closes, so it is disposed
            ' explicitly here.
            frmUserInformation.Dispose()
        Catch ex As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    Private Sub LvResultDetails_KeyDown(sender As Object, e As KeyEventArgs) Handles LvResultDetails.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ' Enter does the same as a double-click: it opens the details for the first
                ' selected row.
                strSelectedTestResultUserGUID = LvResultDetails.SelectedItems(0).Text
                Dim frmUserInformation As New frmUserInformation With {.TopLevel = True, .FormBorderStyle = FormBorderStyle.Sizable}
                frmUserInformation.BringToFront()
                frmUserInformation.ShowDialog()
                frmUserInformation.Dispose()
                ' Marking the key handled and suppressed stops the control from processing Enter
                ' any further.
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub TsmiSelectAllLvResultDetails_Click(sender As Object, e As EventArgs) Handles tsmiSelectAllLvResultDetails.Click
        Try
            ' The selection work is delegated to the shared helper, and any exception it raises is
            ' logged under this handler's name.
            SelectAllLVItems(LvResultDetails)
        Catch ex As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    Private Sub TsmiCopyLvResultDetails_Click(sender As Object, e As EventArgs) Handles tsmiCopyLvResultDetails.Click
        Try
            ' The copy is delegated to the shared CopyLVItemsToClipboard helper, called with the
            ' fixed argument 1, and its exceptions are logged like the other handlers'.
            CopyLVItemsToClipboard(LvResultDetails, 1)
        Catch ex As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
End Class
