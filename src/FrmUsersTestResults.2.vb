' Shows Active Directory user test results in a tree of tests and a detail list view. On load it
' sets up the controls and builds a six-icon image list from font glyphs for the tree. It then
' loads user attributes and failed logon data into form fields, fills the results and opens one
' node's details. Selecting a tree node shows that node's details, keyed by the node's Name. Seven
' toggle buttons each flip a "Show"/"Hide" status string, recolour their icon and call a matching
' routine. Column clicks sort the list view.
Imports System.Reflection
Imports FontAwesome.Sharp

Partial Public Class FrmUsersTestResults
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs inside one Try, so a failure at any step skips every later step, and the error goes to
    ''' InsertErrorLog instead of to the user.
    ''' </summary>
    Private Sub FrmUsersTestResults_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try
            Application.EnableVisualStyles()

            Call SetCueText(TxtBoxTextToFind, "Search Results...")

            SplitContainerTestResults.Panel2.DoubleBuffered(True)

            LvResultDetails.DoubleBuffered(True)

            PnlTestResults.DoubleBuffered(True)

            LvResultDetails.DoubleBuffered(True)

            LoadFormControlsToolTips()

            ' The count check only covers the forests combo. If either combo has no selected item,
            ' SelectedItem.ToString throws, and loading stops at the Catch.
            If FrmMain.CbInventoryForests.Items.Count > 0 Then
                lngIDInventory = GetSelectedInventoryID(FrmMain.CbInventoryForests.SelectedItem.ToString.Trim, FrmMain.CBInventoryDatesByForest.SelectedItem.ToString.Trim)

                Dim lngID As Integer = CInt(lngIDInventory)
            End If

            ' Each glyph is drawn as a 64 pixel bitmap and then scaled down to the 22 by 22 image
            ' list size, so a 64 by 64 source is shown at 22 by 22.
            Dim intImageSize As Integer = 64

            Dim dimension As Integer = 22

            imglstLVImageList.ImageSize = New Size(dimension, dimension)
            ' 32-bit depth keeps the alpha channel, so the glyph edges blend with the background
            ' instead of showing a solid box.
            imglstLVImageList.ColorDepth = ColorDepth.Depth32Bit
            ' Add order sets the image indexes: 0 is zero results and 1 to 5 are risk levels 1 to
            ' 5. Any code that picks these images by index relies on this order.
            imglstLVImageList.Images.Add(CType(GenerateBitMapFromFontGlyph(ChrW(&HE0E3), "Segoe MDL2 Assets", intImageSize, Color.White), Image))  'Test Zero Results
            imglstLVImageList.Images.Add(CType(GenerateBitMapFromFontGlyph(ChrW(&HE904), "Segoe MDL2 Assets", intImageSize, Color.FromArgb(0, 255, 0)), Image))  'Level 1 Risk - Green
            imglstLVImageList.Images.Add(CType(GenerateBitMapFromFontGlyph(ChrW(&HE905), "Segoe MDL2 Assets", intImageSize, Color.FromArgb(175, 213, 16)), Image)) 'Level 2 Risk - Yellow Green
            imglstLVImageList.Images.Add(CType(GenerateBitMapFromFontGlyph(ChrW(&HE906), "Segoe MDL2 Assets", intImageSize, Color.FromArgb(255, 235, 44)), Image)) 'Level 3 Risk - Yellow
            imglstLVImageList.Images.Add(CType(GenerateBitMapFromFontGlyph(ChrW(&HE907), "Segoe MDL2 Assets", intImageSize, Color.FromArgb(252, 115, 0)), Image))  'Level 4 Risk - Orange
            imglstLVImageList.Images.Add(CType(GenerateBitMapFromFontGlyph(ChrW(&HE908), "Segoe MDL2 Assets", intImageSize, Color.FromArgb(255, 0, 0)), Image))  'Level 5 Risk - Red
            ' The list is attached to the tree view, not to a list view, despite its name.
            TvTestResults.ImageList = imglstLVImageList

            'Load User Attributes
            lstClUserAttributes = New List(Of ClassUserAttributes)
            ' The assigned result replaces the list created on the line above. If
            ' GetUserAttributes returns Nothing, the Count check below throws and the Catch logs
            ' it.
            lstClUserAttributes = GetUserAttributes()
            ClAllFailedLogOnInformation = New ClassAllFailedLogOnInformation
            ClAllFailedLogOnInformation = GetFailedLogOnInformation()

            ' With no users, it stops before any results or details are drawn.
            If lstClUserAttributes.Count = 0 Then
                MessageBox.Show(Me, "Can't show results." & vbCr & vbCr & "The Active Directory inventory is empty!")
                FrmMain.EnableAllButtons()
                Exit Sub
            End If

            Call ShowUsersTestResults()

            ' Fills the detail list for a fixed node key at startup, using the same Name format
            ' that AfterSelect passes for a clicked node.
            Call ShowResultsInfoInLV("01.00.00.01.00")

        Catch ex As Exception
            ' Logs the method name together with the kind label "Procedure".
            Call InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try

        ' This sits after the Try, so it also runs when loading throws. The Exit Sub above enables
        ' the buttons itself, as it returns before reaching this.
        FrmMain.EnableAllButtons()

    End Sub

    ''' <summary>
    ''' The five risk tooltips go from Reduced (level 1) to Critical (level 5), matching the
    ''' green-to-red glyph order in the image list.
    ''' </summary>
    Sub LoadFormControlsToolTips()

        Try

            TTFormControlsToolTips.SetToolTip(BtnShowHideTVDisabledObjects, "Show / Hide Disabled Objects")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesTestZero, "Show / Hide tests with [0] zero results")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesLevel1Risk, "Show / Hide tests with Reduced Risk")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesLevel2Risk, "Show / Hide tests with Low Risk")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesLevel3Risk, "Show / Hide tests with Medium Risk")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesLevel4Risk, "Show / Hide tests with High Risk")
            TTFormControlsToolTips.SetToolTip(BtnShowHideTVNodesLevel5Risk, "Show / Hide tests with Critical Risk")

        Catch ex As Exception
            Call InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try

    End Sub

    Private Sub TvTestResults_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TvTestResults.AfterSelect

        Try
            ' Passes the node's Name, not its Text, so each node's Name must be a key that
            ' ShowResultsInfoInLV understands.
            Call ShowResultsInfoInLV(TvTestResults.SelectedNode.Name)

        Catch ex As Exception
            Call InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try

    End Sub

    Private Sub BtnShowHideTVDisabledObjects_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVDisabledObjects.Click

        Try

            ' Only the exact value "Show" switches to "Hide". Any other value, including one never
            ' set, switches to "Show", so the first click from an unset state shows.
            If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                strBtnShowHideTVDisabledObjectsStatus = "Hide"
                ' Grey (128,128,128) marks the hidden state, and white marks the shown state.
                BtnShowHideTVDisabledObjects.IconColor = Color.FromArgb(128, 128, 128)

            Else
                strBtnShowHideTVDisabledObjectsStatus = "Show"
                BtnShowHideTVDisabledObjects.IconColor = Color.FromArgb(255, 255, 255)
            End If

            ' The status is changed before the call, so the routine runs with the new value
            ' already in place.
            Call ShowHideTVDisabledObjects()

        Catch ex As Exception
            Call InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try

    End Sub

    Private Sub BtnShowHideTVNodesTestZero_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesTestZero.Click

        Try

            ' Works the same way as the disabled-objects toggle. The shown colour is white, the
            ' same colour as the zero-results glyph at image index 0.
            If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                strBtnShowHideTVNodesTestZeroStatus = "Hide"
                BtnShowHideTVNodesTestZero.IconColor = Color.FromArgb(128, 128, 128)

            Else
                strBtnShowHideTVNodesTestZeroStatus = "Show"
                BtnShowHideTVNodesTestZero.IconColor = Color.FromArgb(255, 255, 255)
            End If

            Call ShowHideTVNodesTestZeroResults()

        Catch ex As Exception
            Call InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try

    End Sub

    Private Sub BtnShowHideTVNodesLevel1Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel1Risk.Click

        Try

            ' Same toggle. The shown colour (0,255,0) is the level 1 glyph colour from the image
            ' list, so the button matches the tree icons.
            If strBtnShowHideTVNodesLevel1RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel1RiskStatus = "Hide"
                BtnShowHideTVNodesLevel1Risk.IconColor = Color.FromArgb(128, 128, 128)

            Else
                strBtnShowHideTVNodesLevel1RiskStatus = "Show"
                BtnShowHideTVNodesLevel1Risk.IconColor = Color.FromArgb(0, 255, 0)
            End If

            Call ShowHideTVNodesLevel1RiskResults()

        Catch ex As Exception
            Call InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try


    End Sub

    Private Sub BtnShowHideTVNodesLevel2Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel2Risk.Click

        Try

            ' Same toggle. The shown colour (175,213,16) matches the level 2 glyph at image index
            ' 2.
            If strBtnShowHideTVNodesLevel2RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel2RiskStatus = "Hide"
                BtnShowHideTVNodesLevel2Risk.IconColor = Color.FromArgb(128, 128, 128)

            Else
                strBtnShowHideTVNodesLevel2RiskStatus = "Show"
                BtnShowHideTVNodesLevel2Risk.IconColor = Color.FromArgb(175, 213, 16)
            End If

            Call ShowHideTVNodesLevel2RiskResults()

        Catch ex As Exception
            Call InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Function", ex)
        End Try

    End Sub

    Private Sub BtnShowHideTVNodesLevel3Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel3Risk.Click

        Try

            ' Same toggle. The shown colour (255,235,44) matches the level 3 glyph at image index
            ' 3.
            If strBtnShowHideTVNodesLevel3RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel3RiskStatus = "Hide"
                BtnShowHideTVNodesLevel3Risk.IconColor = Color.FromArgb(128, 128, 128)

            Else
                strBtnShowHideTVNodesLevel3RiskStatus = "Show"
                BtnShowHideTVNodesLevel3Risk.IconColor = Color.FromArgb(255, 235, 44)
            End If

            Call ShowHideTVNodesLevel3RiskResults()

        Catch ex As Exception
            Call InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Function", ex)
        End Try

    End Sub

    Private Sub BtnShowHideTVNodesLevel4Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel4Risk.Click

        Try

            ' Same toggle. The shown colour (252,115,0) matches the level 4 glyph at image index
            ' 4.
            If strBtnShowHideTVNodesLevel4RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel4RiskStatus = "Hide"
                BtnShowHideTVNodesLevel4Risk.IconColor = Color.FromArgb(128, 128, 128)

            Else
                strBtnShowHideTVNodesLevel4RiskStatus = "Show"
                BtnShowHideTVNodesLevel4Risk.IconColor = Color.FromArgb(252, 115, 0)
            End If

            Call ShowHideTVNodesLevel4RiskResults()

        Catch ex As Exception
            Call InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Function", ex)
        End Try

    End Sub

    Private Sub BtnShowHideTVNodesLevel5Risk_Click(sender As Object, e As EventArgs) Handles BtnShowHideTVNodesLevel5Risk.Click

        Try

            ' Same toggle. The shown colour (255,0,0) matches the level 5 glyph at image index 5.
            If strBtnShowHideTVNodesLevel5RiskStatus = "Show" Then
                strBtnShowHideTVNodesLevel5RiskStatus = "Hide"
                BtnShowHideTVNodesLevel5Risk.IconColor = Color.FromArgb(128, 128, 128)

            Else
                strBtnShowHideTVNodesLevel5RiskStatus = "Show"
                BtnShowHideTVNodesLevel5Risk.IconColor = Color.FromArgb(255, 0, 0)
            End If

            Call ShowHideTVNodesLevel5RiskResults()

        Catch ex As Exception
            Call InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Function", ex)
        End Try

    End Sub

    Private Sub LvResultDetails_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles LvResultDetails.ColumnClick
        ' The clicked column is stored before the Try and compared below with the last sorted
        ' column.
        LvResultDetailsSortColumn = e.Column

        Try

            ' Sorting needs at least one row, because the comparer type is chosen from the first
            ' row's cell. With an empty list, a click changes nothing except the stored sort
            ' column.
            If LvResultDetails.Items.Count > 0 Then
                'Determine whether the column is the same as the last column clicked.
                If LvResultDetailsLastSortColumn = LvResultDetailsSortColumn Then
                    'Reverse the current sort direction for this column.
                    If (LvResultDetails.Sorting = SortOrder.Ascending) Then
                        ' A second click on the same column flips the direction. For example,
                        ' clicking column 2 twice gives ascending and then descending.
                        LvResultDetails.Sorting = SortOrder.Descending
                    Else
                        LvResultDetails.Sorting = SortOrder.Ascending
                    End If
                Else
                    'Default to ascending sort direction.
                    LvResultDetails.Sorting = SortOrder.Ascending
                End If

                'Sort the list
                If IsNumeric(LvResultDetails.Items.Item(0).SubItems(LvResultDetailsSortColumn).Text) Then
                    'Treat text as a number
                    LvResultDetails.ListViewItemSorter = New ListViewItemComparer_Number(LvResultDetailsSortColumn, LvResultDetails.Sorting)
                Else
                    ' Any text that is not numeric in the first row uses the string comparer, in
                    ' the direction chosen above.
                    LvResultDetails.ListViewItemSorter = New ListViewItemComparer_String(LvResultDetailsSortColumn, LvResultDetails.Sorting)
                End If

                ' Sorts the rows with the comparer and direction that were just set.
                LvResultDetails.Sort()

                'Set the current column as last column clicked.
                LvResultDetailsLastSortColumn = LvResultDetailsSortColumn
            End If

        Catch ex As Exception
            Call InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try

    End Sub

End Class
