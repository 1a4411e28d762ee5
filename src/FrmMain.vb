''' <summary>
''' The main window: connection status, the inventory selection, the tree of inventoried objects
''' and one button for each screen.
''' </summary>
Public Class FrmMain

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
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
    End Sub

    Private Sub CbInventoryForests_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CbInventoryForests.SelectedIndexChanged
        UpdateInventoryDatesComboBox(SelectRecords.GetInventoryInfo())
    End Sub

    Private Sub CBInventoryDatesByForest_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBInventoryDatesByForest.SelectedIndexChanged
        SetSelectedInventory()
    End Sub

    ''' <summary>
    ''' Takes the inventory chosen in the two combos as the one every screen and report reads.
    ''' </summary>
    Private Sub SetSelectedInventory()
        If CbInventoryForests.SelectedItem Is Nothing OrElse CBInventoryDatesByForest.SelectedItem Is Nothing Then Exit Sub
        strSelectedInventoryDomain = CbInventoryForests.SelectedItem.ToString.Trim
        strSelectedInventoryDate = CBInventoryDatesByForest.SelectedItem.ToString.Trim
        lngIDInventory = GetSelectedInventoryID(strSelectedInventoryDomain, strSelectedInventoryDate)
    End Sub

    Private Sub SetButtonsEnabled(ByVal boolEnabled As Boolean)
        For Each ctlButton As Control In PnlMenu.Controls
            ctlButton.Enabled = boolEnabled
        Next
        CbInventoryForests.Enabled = boolEnabled
        CBInventoryDatesByForest.Enabled = boolEnabled
        BtnStartInventory.Enabled = boolEnabled
    End Sub

    Public Sub EnableAllButtons()
        SetButtonsEnabled(True)
    End Sub

    Public Sub HideReportsProgressPanel()
        TmrReportsProgress.Stop()
        PnlReportsProgress.Visible = False
    End Sub

    ''' <summary>
    ''' The screens share the show/hide status globals, so each one opens with their defaults.
    ''' The screen enables the buttons again at the end of its Load.
    ''' </summary>
    Private Sub ShowTestResultsForm(ByVal frmTestResults As Form)
        SetButtonsEnabled(False)
        SetSelectedInventory()
        strBtnShowHideTVDisabledObjectsStatus = "Hide"
        strBtnShowHideTVNodesTestZeroStatus = "Hide"
        strBtnShowHideTVNodesLevel0RiskStatus = "Show"
        strBtnShowHideTVNodesLevel1RiskStatus = "Show"
        strBtnShowHideTVNodesLevel2RiskStatus = "Show"
        strBtnShowHideTVNodesLevel3RiskStatus = "Show"
        strBtnShowHideTVNodesLevel4RiskStatus = "Show"
        strBtnShowHideTVNodesLevel5RiskStatus = "Show"
        frmTestResults.Show()
    End Sub

    Private Sub BtnUsersTestResults_Click(sender As Object, e As EventArgs) Handles BtnUsersTestResults.Click
        ShowTestResultsForm(New FrmUsersTestResults)
    End Sub

    Private Sub BtnGroupsTestResults_Click(sender As Object, e As EventArgs) Handles BtnGroupsTestResults.Click
        ShowTestResultsForm(New FrmGroupsTestResults)
    End Sub

    Private Sub BtnComputersTestResults_Click(sender As Object, e As EventArgs) Handles BtnComputersTestResults.Click
        ShowTestResultsForm(New FrmComputersTestResults)
    End Sub

    Private Sub BtnOrganizationalUnitsTestResults_Click(sender As Object, e As EventArgs) Handles BtnOrganizationalUnitsTestResults.Click
        ShowTestResultsForm(New FrmOrganizationalUnitsTestResults)
    End Sub

    Private Sub BtnExchangeDevicesTestResults_Click(sender As Object, e As EventArgs) Handles BtnExchangeDevicesTestResults.Click
        ShowTestResultsForm(New FrmExchangeDevicesTestResults)
    End Sub

    Private Sub BtnAbout_Click(sender As Object, e As EventArgs) Handles BtnAbout.Click
        Using frmAbout As New FrmApplicationInformation
            frmAbout.ShowDialog(Me)
        End Using
    End Sub

End Class
