' Builds a failed-logon report in the LvResultDetails list view.
' PrepareResultsLVForFailedLogOnInfo runs first: it clears the rows, zeroes the shared
' DblLVCol*Width fields, rebuilds the column layout when needed and seeds each width with its
' header text. PutFailedLogOnInfoInLV then runs once per row, merging a user's attributes with
' that user's per-DC failed-logon data into one item and raising any width field the row's text
' exceeds. All columns are added with width 0, and this code never applies the tracked widths to
' them. Both methods log any exception through InsertErrorLog and do not rethrow it.
Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.Security.Principal
Imports SpreadsheetLight
Imports System.Windows.Forms.DataVisualization.Charting
Partial Public Class FrmUsersTestResults
    Inherits System.Windows.Forms.Form

    Public Sub PrepareResultsLVForFailedLogOnInfo()
        ' Set when every column after the first two must be removed and rebuilt, either because
        ' the list view had no columns or because it holds another report's layout.
        Dim blnClearResultContent As Boolean = False

        Try
            'Clean the LV
            LvResultDetails.Items.Clear()
            ' The widths are running maximums, so they must start at zero or a previous report's
            ' wider text would carry over.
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
            'The first columns of each column are used to store ObjectGUID, SID or other information, so initliaze it even though we don't use it.
            If LvResultDetails.Columns.Count = 0 Then
                ' Column 0 holds the ObjectGUID as the item text, and width 0 keeps it out of
                ' view.
                LvResultDetails.Columns.Add("ObjectGUID", 0, HorizontalAlignment.Left)
                LvResultDetails.Columns.Add("#", 0, HorizontalAlignment.Right)
                DblLVCol1Width = GetListViewColumnWidth("Consolas", 11, "#")
                blnClearResultContent = True
            Else
                If LvResultDetails.Columns(2).Text <> "Status" Then
                    blnClearResultContent = True
                End If
            End If

            'Clean the result grid
            If blnClearResultContent = True Then
                ' The first two columns are shared by every layout, so only columns from index 2
                ' onward are dropped.
                While LvResultDetails.Columns.Count > 2
                    LvResultDetails.Columns.RemoveAt(LvResultDetails.Columns.Count - 1)
                End While
            End If
            'a column that contains a ICON to indicate if the user account is enabled or disabled. In addition, the 3rd columns is always the first text column in the LV which is used to order (ASC/DESC) the LV. 
            If LvResultDetails.Columns.Count = 2 Then
                ' Runs only when exactly the two shared columns remain, so an existing Status
                ' layout keeps its columns and only loses its rows.
                LvResultDetails.Columns.Add("Status", 0, HorizontalAlignment.Left)

                LvResultDetails.Columns.Add("SAM Account Name", 0, HorizontalAlignment.Left)

                LvResultDetails.Columns.Add("Name", 0, HorizontalAlignment.Left)

                LvResultDetails.Columns.Add("E-Mail", 0, HorizontalAlignment.Left)

                LvResultDetails.Columns.Add("Last Logon", 0, HorizontalAlignment.Left)

                LvResultDetails.Columns.Add("DC", 0, HorizontalAlignment.Left)

                LvResultDetails.Columns.Add("Attempt Date", 0, HorizontalAlignment.Left)

                LvResultDetails.Columns.Add("Number of Attempts", 0, HorizontalAlignment.Left)

                LvResultDetails.Columns.Add("Description", 0, HorizontalAlignment.Left)

            End If

            ' Each width starts at its header's measured text so a column is never narrower than
            ' its title. DblLVCol1Width is set only when the columns are first created, so it
            ' stays 0 for a reused layout until rows raise it.
            DblLVCol2Width = GetListViewColumnWidth("Consolas", 11, "Status")
            DblLVCol3Width = GetListViewColumnWidth("Consolas", 11, "SAM Account Name")
            DblLVCol4Width = GetListViewColumnWidth("Consolas", 11, "Name")
            DblLVCol5Width = GetListViewColumnWidth("Consolas", 11, "E-Mail")
            DblLVCol6Width = GetListViewColumnWidth("Consolas", 11, "Last Logon")
            DblLVCol7Width = GetListViewColumnWidth("Consolas", 11, "DC")
            DblLVCol8Width = GetListViewColumnWidth("Consolas", 11, "Attempt Date")
            DblLVCol9Width = GetListViewColumnWidth("Consolas", 11, "Number of Attempts")
            DblLVCol10Width = GetListViewColumnWidth("Consolas", 11, "Description")

        Catch ex As Exception
            InsertErrorLog(Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    Public Sub PutFailedLogOnInfoInLV(ByVal ClUserAttributes As ClassUserAttributes, ByVal ClFailedLogOnUserInformation As ClassFailedLogOnUserInformation, ByVal intRowNumber As Integer)

        Try
            ' Sorting is turned off so the new item is appended at the end and the rows stay in
            ' row-number order.
            LvResultDetails.Sorting = SortOrder.None

            Dim DblLVCol1ItemWidth As Double
            Dim DblLVCol2ItemWidth As Double
            Dim DblLVCol3ItemWidth As Double
            Dim DblLVCol4ItemWidth As Double
            Dim DblLVCol5ItemWidth As Double
            Dim DblLVCol6ItemWidth As Double
            Dim DblLVCol7ItemWidth As Double
            Dim DblLVCol8ItemWidth As Double
            Dim DblLVCol9ItemWidth As Double
            Dim DblLVCol10ItemWidth As Double
            ' The GUID becomes the hidden column-0 text, and no width is tracked for it.
            Dim LVItem As ListViewItem = New ListViewItem(ClUserAttributes.ObjectGUID)
            LVItem.SubItems.Add(intRowNumber)
            DblLVCol1ItemWidth = GetListViewColumnWidth("Consolas", 11, intRowNumber.ToString())

            ' Only a zero disable flag shows "[E]". Any other value shows "[D]".
            If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                LVItem.SubItems.Add("[E]")
                DblLVCol2ItemWidth = GetListViewColumnWidth("Consolas", 11, "[E]")
            Else
                LVItem.SubItems.Add("[D]")
                DblLVCol2ItemWidth = GetListViewColumnWidth("Consolas", 11, "[D]")
            End If

            LVItem.SubItems.Add(ClUserAttributes.SAMACCOUNTNAME)
            DblLVCol3ItemWidth = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.SAMACCOUNTNAME)

            LVItem.SubItems.Add(ClUserAttributes.NAME)
            DblLVCol4ItemWidth = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.NAME)

            LVItem.SubItems.Add(ClUserAttributes.MAIL)
            DblLVCol5ItemWidth = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.MAIL)

            ' These columns come from the per-DC failed-logon object, while the other columns come
            ' from the user's attributes.
            LVItem.SubItems.Add(ClFailedLogOnUserInformation.LASTLOGON_IN_DC)
            DblLVCol6ItemWidth = GetListViewColumnWidth("Consolas", 11, ClFailedLogOnUserInformation.LASTLOGON_IN_DC)

            LVItem.SubItems.Add(ClFailedLogOnUserInformation.DCNAME)
            DblLVCol7ItemWidth = GetListViewColumnWidth("Consolas", 11, ClFailedLogOnUserInformation.DCNAME)

            LVItem.SubItems.Add(ClFailedLogOnUserInformation.BADPASSWORDTIME_IN_DC)
            DblLVCol8ItemWidth = GetListViewColumnWidth("Consolas", 11, ClFailedLogOnUserInformation.BADPASSWORDTIME_IN_DC)

            LVItem.SubItems.Add(ClFailedLogOnUserInformation.BADPWDCOUNT_IN_DC)
            DblLVCol9ItemWidth = GetListViewColumnWidth("Consolas", 11, ClFailedLogOnUserInformation.BADPWDCOUNT_IN_DC)

            LVItem.SubItems.Add(ClUserAttributes.DESCRIPTION)
            DblLVCol10ItemWidth = GetListViewColumnWidth("Consolas", 11, ClUserAttributes.DESCRIPTION)
            ' The tooltip repeats the description so it can be read in full when the column is
            ' narrow.
            LVItem.ToolTipText = ClUserAttributes.DESCRIPTION

            ' The item is added before the widths are compared, so an exception in the comparisons
            ' leaves the row in place.
            LvResultDetails.Items.Add(LVItem)

            ' Each field keeps the widest text seen so far. For example, if DblLVCol3Width holds
            ' the width of the header "SAM Account Name", a shorter account name leaves it
            ' unchanged, while a longer one replaces it.
            If DblLVCol1ItemWidth > DblLVCol1Width Then
                DblLVCol1Width = DblLVCol1ItemWidth
            End If
            If DblLVCol2ItemWidth > DblLVCol2Width Then
                DblLVCol2Width = DblLVCol2ItemWidth
            End If
            If DblLVCol3ItemWidth > DblLVCol3Width Then
                DblLVCol3Width = DblLVCol3ItemWidth
            End If
            If DblLVCol4ItemWidth > DblLVCol4Width Then
                DblLVCol4Width = DblLVCol4ItemWidth
            End If
            If DblLVCol5ItemWidth > DblLVCol5Width Then
                DblLVCol5Width = DblLVCol5ItemWidth
            End If
            If DblLVCol6ItemWidth > DblLVCol6Width Then
                DblLVCol6Width = DblLVCol6ItemWidth
            End If
            If DblLVCol7ItemWidth > DblLVCol7Width Then
                DblLVCol7Width = DblLVCol7ItemWidth
            End If
            If DblLVCol8ItemWidth > DblLVCol8Width Then
                DblLVCol8Width = DblLVCol8ItemWidth
            End If
            If DblLVCol9ItemWidth > DblLVCol9Width Then
                DblLVCol9Width = DblLVCol9ItemWidth
            End If
            If DblLVCol10ItemWidth > DblLVCol10Width Then
                DblLVCol10Width = DblLVCol10ItemWidth
            End If

        Catch ex As Exception
            ' If the error happens before the item is added, the row is skipped and the width
            ' fields keep their earlier values.
            InsertErrorLog(Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try

    End Sub
End Class
