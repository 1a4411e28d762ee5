''' <summary>
''' The main window: connection status, the inventory selection, the tree of inventoried objects
''' and one button for each screen.
''' </summary>
Public Class FrmMain

    ''' <summary>
    ''' The startup steps run in order. The inventory list is filled and its latest entry picked
    ''' before SetSelectedInventory reads the two combos, because that call does nothing unless both
    ''' combos hold a selection.
    ''' </summary>
    Private Sub FrmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Tag keeps the base title; the inventory selection is appended to it.
            Me.Tag = Me.Text
            CheckDBIntegrity()
            UpdateConnectionStatus()
            ShowInventoryList()
            SelectLastInventory()
            SetSelectedInventory()
        Catch ex As Exception
            ' An exception in any step is only passed to InsertErrorLog with the method name and
            ' PublicVariables.strProcedure. The form still opens, with whatever steps completed
            ' before the failure.
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
    End Sub

    Private Sub CbInventoryForests_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CbInventoryForests.SelectedIndexChanged
        Try
            ' Changing the forest only refills the dates combo. The shared selection changes when
            ' a date is picked, or when a screen, the report or Load calls SetSelectedInventory.
            UpdateInventoryDatesComboBox(SelectRecords.GetInventoryInfo())
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
    End Sub

    Private Sub CBInventoryDatesByForest_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBInventoryDatesByForest.SelectedIndexChanged
        Try
            SetSelectedInventory()
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Takes the inventory chosen in the two combos as the one every screen and report reads.
    ''' </summary>
    Private Sub SetSelectedInventory()
        ' If either combo has no selection, the shared globals keep the inventory they held before
        ' instead of being cleared.
        If CbInventoryForests.SelectedItem Is Nothing OrElse CBInventoryDatesByForest.SelectedItem Is Nothing Then Exit Sub
        strSelectedInventoryDomain = CbInventoryForests.SelectedItem.ToString.Trim
        strSelectedInventoryDate = CBInventoryDatesByForest.SelectedItem.ToString.Trim
        ' The ID is looked up from the two trimmed texts just stored. The domain, the date and the
        ' ID therefore always describe the same selection.
        lngIDInventory = GetSelectedInventoryID(strSelectedInventoryDomain, strSelectedInventoryDate)
    End Sub

    ''' <summary>
    ''' Locks or unlocks the whole menu panel, the two combos and the start button together. This
    ''' stops a second screen, report or inventory from starting while one runs. BtnCancelInventory
    ''' is handled by the inventory code itself.
    ''' </summary>
    Private Sub SetButtonsEnabled(ByVal boolEnabled As Boolean)
        For Each ctlButton As Control In PnlMenu.Controls
            ctlButton.Enabled = boolEnabled
        Next
        CbInventoryForests.Enabled = boolEnabled
        CBInventoryDatesByForest.Enabled = boolEnabled
        BtnStartInventory.Enabled = boolEnabled
    End Sub

    ''' <summary>
    ''' Public because the screens opened from this form call it when they are ready. The inventory
    ''' timer and the report also end with it.
    ''' </summary>
    Public Sub EnableAllButtons()
        SetButtonsEnabled(True)
    End Sub

    ''' <summary>
    ''' Public like EnableAllButtons. BtnCreateReport_Click calls it once InformationExport returns.
    ''' </summary>
    Public Sub HideReportsProgressPanel()
        PnlReportsProgress.Visible = False
    End Sub

    ''' <summary>
    ''' The screens share the show/hide status globals, so each one opens with their defaults.
    ''' The screen enables the buttons again at the end of its Load.
    ''' </summary>
    Private Sub ShowTestResultsForm(ByVal frmTestResults As Form)
        ' The menu is locked and the selection refreshed before Show, so the new screen's Load
        ' reads the inventory now chosen in the combos.
        SetButtonsEnabled(False)
        SetSelectedInventory()
        ' The disabled-object and test-zero statuses start at "Hide", and each risk level from 0
        ' to 5 starts at "Show". They are reset on every open because the globals keep what the
        ' previous screen left in them.
        strBtnShowHideTVDisabledObjectsStatus = "Hide"
        strBtnShowHideTVNodesTestZeroStatus = "Hide"
        strBtnShowHideTVNodesLevel0RiskStatus = "Show"
        strBtnShowHideTVNodesLevel1RiskStatus = "Show"
        strBtnShowHideTVNodesLevel2RiskStatus = "Show"
        strBtnShowHideTVNodesLevel3RiskStatus = "Show"
        strBtnShowHideTVNodesLevel4RiskStatus = "Show"
        strBtnShowHideTVNodesLevel5RiskStatus = "Show"
        ' Show is modeless, so this returns at once while the menu stays locked.
        frmTestResults.Show()
    End Sub

    Private Sub BtnUsersTestResults_Click(sender As Object, e As EventArgs) Handles BtnUsersTestResults.Click
        Try
            ' Each click passes a new instance, so every button opens a fresh screen rather than
            ' reusing an earlier one.
            ShowTestResultsForm(New FrmUsersTestResults)
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
    End Sub

    Private Sub BtnGroupsTestResults_Click(sender As Object, e As EventArgs) Handles BtnGroupsTestResults.Click
        Try
            ShowTestResultsForm(New FrmGroupsTestResults)
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
    End Sub

    Private Sub BtnComputersTestResults_Click(sender As Object, e As EventArgs) Handles BtnComputersTestResults.Click
        Try
            ShowTestResultsForm(New FrmComputersTestResults)
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
    End Sub

    Private Sub BtnOrganizationalUnitsTestResults_Click(sender As Object, e As EventArgs) Handles BtnOrganizationalUnitsTestResults.Click
        Try
            ShowTestResultsForm(New FrmOrganizationalUnitsTestResults)
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
    End Sub

    Private Sub BtnExchangeDevicesTestResults_Click(sender As Object, e As EventArgs) Handles BtnExchangeDevicesTestResults.Click
        Try
            ShowTestResultsForm(New FrmExchangeDevicesTestResults)
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
    End Sub

    Private Sub BtnAbout_Click(sender As Object, e As EventArgs) Handles BtnAbout.Click
        Try
            ' ShowDialog blocks this window with the form as its owner, so the menu needs no
            ' locking. Using disposes the about box when it closes.
            Using frmAbout As New FrmApplicationInformation
                frmAbout.ShowDialog(Me)
            End Using
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
    End Sub

#Region "Inventory"
    ''' <summary>
    ''' Copied from the radio button on the UI thread before the worker starts. RunInventory reads
    ''' this field instead of the control.
    ''' </summary>
    Private boolInventoryLogOnToAForest As Boolean
    ''' <summary>
    ''' Written by the worker. The timer reads it only after boolMainThreadInExecution has dropped
    ''' to False.
    ''' </summary>
    Private boolInventoryDone As Boolean

    Private Sub BtnStartInventory_Click(sender As Object, e As EventArgs) Handles BtnStartInventory.Click
        Try
            boolInventoryLogOnToAForest = RbOtherForest.Checked
            If boolInventoryLogOnToAForest Then
                ' All three fields must be filled. The domain and user are trimmed, but the
                ' password is taken exactly as typed.
                If TxtDomain.Text.Trim.Length = 0 Or TxtUser.Text.Trim.Length = 0 Or TxtPassword.Text.Length = 0 Then
                    MessageBox.Show(Me, "Enter the domain, the user and the password of the forest to inventory.", "Inventory", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
                strDomainToInventory = TxtDomain.Text.Trim
                strUserLDAPToInventory = TxtUser.Text.Trim
                strPasswdUserLDAPToInventory = TxtPassword.Text
            Else
                ' With the logged-on account the credentials are Nothing, so DirectoryEntry binds
                ' as the current user. ExecuteProcedureInAThread treats an empty user as "no
                ' stored credentials".
                strDomainToInventory = Nothing
                strUserLDAPToInventory = Nothing
                strPasswdUserLDAPToInventory = Nothing
            End If

            SetButtonsEnabled(False)
            BtnCancelInventory.Enabled = True
            ' The old tree is removed because ExecuteInventory clears lstTVObjects. The tree is
            ' rebuilt only after a successful run.
            TvADObjects.Nodes.Clear()
            ' Both flags are set before Start. This keeps the first timer tick from seeing the
            ' worker as finished, and keeps the worker from starting already cancelled.
            boolInventoryExecutionCanceled = False
            boolMainThreadInExecution = True
            ' A background thread does not keep the program alive if the window closes during a
            ' run.
            thrMainThread = New Threading.Thread(AddressOf RunInventory) With {.IsBackground = True}
            thrMainThread.Start()
            TmrInventoryStatus.Start()
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
    End Sub

    ''' <summary>
    ''' The worker thread: it touches no control; the timer reads what it leaves.
    ''' </summary>
    Private Sub RunInventory()
        Try
            boolInventoryDone = ExecuteInventory(boolInventoryLogOnToAForest)
        Catch ex As Exception
            ' Any exception counts as a failed run. The timer then shows strExecutionStatus in an
            ' error box unless the run was cancelled.
            boolInventoryDone = False
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
        ' Outside the Try, so it runs even after an exception. It is cleared only after
        ' boolInventoryDone is written, so the timer never acts on an earlier result.
        boolMainThreadInExecution = False
    End Sub

    Private Sub BtnCancelInventory_Click(sender As Object, e As EventArgs) Handles BtnCancelInventory.Click
        Try
            ' Only raises the flag. ExecuteInventory checks it between domain controllers and
            ' InventoryDomainController checks it between objects, and the transaction is then
            ' rolled back.
            boolInventoryExecutionCanceled = True
            BtnCancelInventory.Enabled = False
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
    End Sub

    Private Sub TmrInventoryStatus_Tick(sender As Object, e As EventArgs) Handles TmrInventoryStatus.Tick
        Try
            ' clPresentInventoryStats is Nothing until ExecuteInventory creates it. During a run
            ' the label reads, for example, "Reading DC01...  (Domains: 1 - DCs: 1/2 - Objects:
            ' 350/1200)".
            If clPresentInventoryStats IsNot Nothing Then
                LblExecutionStatus.Text = strExecutionStatus & "  (Domains: " & clPresentInventoryStats.PresentNumberOfForestDomains &
                    " - DCs: " & clPresentInventoryStats.PresentNumberOfDomainDCs & "/" & clPresentInventoryStats.TotalNumberOfDomainDCs &
                    " - Objects: " & clPresentInventoryStats.PresentNumberOfDCObjects & "/" & clPresentInventoryStats.TotalNumberOfDCObjects & ")"
            Else
                LblExecutionStatus.Text = strExecutionStatus
            End If
            ' While the worker runs, each tick only refreshes the label. Everything below happens
            ' once, on the first tick after the worker has ended.
            If boolMainThreadInExecution Then Exit Sub

            TmrInventoryStatus.Stop()
            BtnCancelInventory.Enabled = False
            ' A successful run reloads the list, selects the newest inventory (the one just made)
            ' and builds the tree. A cancelled run shows no message, since its status is already
            ' on the label.
            If boolInventoryDone Then
                ActivateBDAnalize()
                ShowInventoryList()
                SelectLastInventory()
                SetSelectedInventory()
                ShowInventoryTree()
            ElseIf Not boolInventoryExecutionCanceled Then
                MessageBox.Show(Me, strExecutionStatus, "Inventory", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            EnableAllButtons()
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the inventoried objects (name, GUID, class, parent GUID) under the forest, each under
    ''' its parent where the parent was read too.
    ''' </summary>
    Private Sub ShowInventoryTree()
        ' Two passes over lstTVObjects. The first creates a node for each object keyed by its GUID
        ' (index 1). The second attaches each node to its parent's node, so a child listed before
        ' its parent still finds it.
        Dim dicNodes As New Dictionary(Of String, TreeNode)
        TvADObjects.BeginUpdate()
        TvADObjects.Nodes.Clear()
        TvADObjects.ImageList = GetTvImageList()
        tvItemRaiz = TvADObjects.Nodes.Add(strForestName, strForestName, 0, 0)
        ' The shared lngLastObjinTV is the loop variable. After the loop it equals
        ' lstTVObjects.Count.
        For lngLastObjinTV = 0 To lstTVObjects.Count - 1
            Dim lstNode As List(Of String) = lstTVObjects(CInt(lngLastObjinTV))
            Dim intImage As Integer = GetTvImageIndex(lstNode(2))
            dicNodes(lstNode(1)) = New TreeNode(lstNode(0), intImage, intImage) With {.Name = lstNode(1), .ToolTipText = lstNode(2)}
        Next
        For Each lstNode As List(Of String) In lstTVObjects
            Dim tnParent As TreeNode = Nothing
            ' An object whose parent GUID (index 3) is not among the read objects hangs directly
            ' under the forest node.
            If Not dicNodes.TryGetValue(lstNode(3), tnParent) Then tnParent = tvItemRaiz
            tnParent.Nodes.Add(dicNodes(lstNode(1)))
        Next
        tvItemRaiz.Expand()
        TvADObjects.EndUpdate()
    End Sub

    ''' <summary>
    ''' The icon GetTvImageList holds for a class: domain, computer, group, container, user, device,
    ''' other.
    ''' </summary>
    Private Function GetTvImageIndex(ByVal strSchemaClassName As String) As Integer
        ' The index must match the image order of GetTvImageList. "builtinDomain" shares the
        ' domain icon, "container" shares the organizational unit icon, and any other class, such
        ' as "contact", gets 6.
        Select Case strSchemaClassName
            Case "domainDNS", "builtinDomain"
                Return 0
            Case "computer"
                Return 1
            Case "group"
                Return 2
            Case "organizationalUnit", "container"
                Return 3
            Case "user"
                Return 4
            Case "msExchActiveSyncDevice"
                Return 5
            Case Else
                Return 6
        End Select
    End Function
#End Region

#Region "Report"
    Private Sub BtnCreateReport_Click(sender As Object, e As EventArgs) Handles BtnCreateReport.Click
        Try
            ' The selection is refreshed first, so the report covers the inventory shown in the
            ' combos.
            SetSelectedInventory()
            LblReportsProgress.Text = "Creating the report..."
            PnlReportsProgress.Visible = True
            SetButtonsEnabled(False)
            ' InformationExport runs on this thread, so the panel is shown and painted before it
            ' starts.
            Application.DoEvents()
            ' Runs on the UI thread, which stays blocked until the export returns.
            InformationExport()
            HideReportsProgressPanel()
            EnableAllButtons()
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
    End Sub
#End Region

End Class
