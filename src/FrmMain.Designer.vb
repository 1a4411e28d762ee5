<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.BtnConnectedToNetwork = New FontAwesome.Sharp.IconButton()
        Me.BtnConnectedToDomain = New FontAwesome.Sharp.IconButton()
        Me.BtnComputerUser = New FontAwesome.Sharp.IconButton()
        Me.CbInventoryForests = New System.Windows.Forms.ComboBox()
        Me.CBInventoryDatesByForest = New System.Windows.Forms.ComboBox()
        Me.PnlTop = New System.Windows.Forms.Panel()
        Me.BtnUsersTestResults = New FontAwesome.Sharp.IconButton()
        Me.BtnGroupsTestResults = New FontAwesome.Sharp.IconButton()
        Me.BtnComputersTestResults = New FontAwesome.Sharp.IconButton()
        Me.BtnOrganizationalUnitsTestResults = New FontAwesome.Sharp.IconButton()
        Me.BtnExchangeDevicesTestResults = New FontAwesome.Sharp.IconButton()
        Me.BtnCreateReport = New FontAwesome.Sharp.IconButton()
        Me.BtnAbout = New FontAwesome.Sharp.IconButton()
        Me.PnlMenu = New System.Windows.Forms.Panel()
        Me.RbLoggedOnForest = New System.Windows.Forms.RadioButton()
        Me.RbOtherForest = New System.Windows.Forms.RadioButton()
        Me.LblDomain = New System.Windows.Forms.Label()
        Me.TxtDomain = New System.Windows.Forms.TextBox()
        Me.LblUser = New System.Windows.Forms.Label()
        Me.TxtUser = New System.Windows.Forms.TextBox()
        Me.LblPassword = New System.Windows.Forms.Label()
        Me.TxtPassword = New System.Windows.Forms.TextBox()
        Me.BtnStartInventory = New System.Windows.Forms.Button()
        Me.BtnCancelInventory = New System.Windows.Forms.Button()
        Me.LblExecutionStatus = New System.Windows.Forms.Label()
        Me.GbInventory = New System.Windows.Forms.GroupBox()
        Me.LblReportsProgress = New System.Windows.Forms.Label()
        Me.PnlReportsProgress = New System.Windows.Forms.Panel()
        Me.TvADObjects = New System.Windows.Forms.TreeView()
        Me.TTFormControlsToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.TmrInventoryStatus = New System.Windows.Forms.Timer(Me.components)
        Me.PnlTop.SuspendLayout()
        Me.PnlMenu.SuspendLayout()
        Me.GbInventory.SuspendLayout()
        Me.PnlReportsProgress.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtnConnectedToNetwork
        '
        Me.BtnConnectedToNetwork.FlatAppearance.BorderSize = 0
        Me.BtnConnectedToNetwork.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnConnectedToNetwork.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.BtnConnectedToNetwork.ForeColor = System.Drawing.Color.White
        Me.BtnConnectedToNetwork.IconChar = FontAwesome.Sharp.IconChar.Signal
        Me.BtnConnectedToNetwork.IconColor = System.Drawing.Color.White
        Me.BtnConnectedToNetwork.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnConnectedToNetwork.IconSize = 24
        Me.BtnConnectedToNetwork.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnConnectedToNetwork.Location = New System.Drawing.Point(3, 3)
        Me.BtnConnectedToNetwork.Size = New System.Drawing.Size(150, 30)
        Me.BtnConnectedToNetwork.Text = "Network: No"
        Me.BtnConnectedToNetwork.UseVisualStyleBackColor = True
        Me.BtnConnectedToNetwork.Name = "BtnConnectedToNetwork"
        '
        'BtnConnectedToDomain
        '
        Me.BtnConnectedToDomain.FlatAppearance.BorderSize = 0
        Me.BtnConnectedToDomain.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnConnectedToDomain.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.BtnConnectedToDomain.ForeColor = System.Drawing.Color.White
        Me.BtnConnectedToDomain.IconChar = FontAwesome.Sharp.IconChar.Sitemap
        Me.BtnConnectedToDomain.IconColor = System.Drawing.Color.White
        Me.BtnConnectedToDomain.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnConnectedToDomain.IconSize = 24
        Me.BtnConnectedToDomain.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnConnectedToDomain.Location = New System.Drawing.Point(156, 3)
        Me.BtnConnectedToDomain.Size = New System.Drawing.Size(150, 30)
        Me.BtnConnectedToDomain.Text = "Domain: No"
        Me.BtnConnectedToDomain.UseVisualStyleBackColor = True
        Me.BtnConnectedToDomain.Name = "BtnConnectedToDomain"
        '
        'BtnComputerUser
        '
        Me.BtnComputerUser.FlatAppearance.BorderSize = 0
        Me.BtnComputerUser.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnComputerUser.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.BtnComputerUser.ForeColor = System.Drawing.Color.White
        Me.BtnComputerUser.IconChar = FontAwesome.Sharp.IconChar.UserAlt
        Me.BtnComputerUser.IconColor = System.Drawing.Color.White
        Me.BtnComputerUser.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnComputerUser.IconSize = 24
        Me.BtnComputerUser.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnComputerUser.Location = New System.Drawing.Point(309, 3)
        Me.BtnComputerUser.Size = New System.Drawing.Size(240, 30)
        Me.BtnComputerUser.Text = "User"
        Me.BtnComputerUser.UseVisualStyleBackColor = True
        Me.BtnComputerUser.Name = "BtnComputerUser"
        '
        'CbInventoryForests
        '
        Me.CbInventoryForests.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbInventoryForests.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.CbInventoryForests.Location = New System.Drawing.Point(560, 7)
        Me.CbInventoryForests.Size = New System.Drawing.Size(220, 23)
        Me.CbInventoryForests.Name = "CbInventoryForests"
        '
        'CBInventoryDatesByForest
        '
        Me.CBInventoryDatesByForest.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBInventoryDatesByForest.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.CBInventoryDatesByForest.Location = New System.Drawing.Point(786, 7)
        Me.CBInventoryDatesByForest.Size = New System.Drawing.Size(200, 23)
        Me.CBInventoryDatesByForest.Name = "CBInventoryDatesByForest"
        '
        'PnlTop
        '
        Me.PnlTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.PnlTop.Controls.Add(Me.CBInventoryDatesByForest)
        Me.PnlTop.Controls.Add(Me.CbInventoryForests)
        Me.PnlTop.Controls.Add(Me.BtnComputerUser)
        Me.PnlTop.Controls.Add(Me.BtnConnectedToDomain)
        Me.PnlTop.Controls.Add(Me.BtnConnectedToNetwork)
        Me.PnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTop.Size = New System.Drawing.Size(1000, 36)
        Me.PnlTop.Name = "PnlTop"
        '
        'BtnUsersTestResults
        '
        Me.BtnUsersTestResults.FlatAppearance.BorderSize = 0
        Me.BtnUsersTestResults.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnUsersTestResults.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.BtnUsersTestResults.ForeColor = System.Drawing.Color.White
        Me.BtnUsersTestResults.IconChar = FontAwesome.Sharp.IconChar.UserLarge
        Me.BtnUsersTestResults.IconColor = System.Drawing.Color.White
        Me.BtnUsersTestResults.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnUsersTestResults.IconSize = 24
        Me.BtnUsersTestResults.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnUsersTestResults.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnUsersTestResults.Location = New System.Drawing.Point(0, 10)
        Me.BtnUsersTestResults.Size = New System.Drawing.Size(210, 40)
        Me.BtnUsersTestResults.Text = "Users"
        Me.BtnUsersTestResults.UseVisualStyleBackColor = True
        Me.BtnUsersTestResults.Name = "BtnUsersTestResults"
        '
        'BtnGroupsTestResults
        '
        Me.BtnGroupsTestResults.FlatAppearance.BorderSize = 0
        Me.BtnGroupsTestResults.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnGroupsTestResults.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.BtnGroupsTestResults.ForeColor = System.Drawing.Color.White
        Me.BtnGroupsTestResults.IconChar = FontAwesome.Sharp.IconChar.Users
        Me.BtnGroupsTestResults.IconColor = System.Drawing.Color.White
        Me.BtnGroupsTestResults.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnGroupsTestResults.IconSize = 24
        Me.BtnGroupsTestResults.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnGroupsTestResults.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnGroupsTestResults.Location = New System.Drawing.Point(0, 54)
        Me.BtnGroupsTestResults.Size = New System.Drawing.Size(210, 40)
        Me.BtnGroupsTestResults.Text = "Groups"
        Me.BtnGroupsTestResults.UseVisualStyleBackColor = True
        Me.BtnGroupsTestResults.Name = "BtnGroupsTestResults"
        '
        'BtnComputersTestResults
        '
        Me.BtnComputersTestResults.FlatAppearance.BorderSize = 0
        Me.BtnComputersTestResults.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnComputersTestResults.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.BtnComputersTestResults.ForeColor = System.Drawing.Color.White
        Me.BtnComputersTestResults.IconChar = FontAwesome.Sharp.IconChar.Desktop
        Me.BtnComputersTestResults.IconColor = System.Drawing.Color.White
        Me.BtnComputersTestResults.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnComputersTestResults.IconSize = 24
        Me.BtnComputersTestResults.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnComputersTestResults.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnComputersTestResults.Location = New System.Drawing.Point(0, 98)
        Me.BtnComputersTestResults.Size = New System.Drawing.Size(210, 40)
        Me.BtnComputersTestResults.Text = "Computers"
        Me.BtnComputersTestResults.UseVisualStyleBackColor = True
        Me.BtnComputersTestResults.Name = "BtnComputersTestResults"
        '
        'BtnOrganizationalUnitsTestResults
        '
        Me.BtnOrganizationalUnitsTestResults.FlatAppearance.BorderSize = 0
        Me.BtnOrganizationalUnitsTestResults.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnOrganizationalUnitsTestResults.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.BtnOrganizationalUnitsTestResults.ForeColor = System.Drawing.Color.White
        Me.BtnOrganizationalUnitsTestResults.IconChar = FontAwesome.Sharp.IconChar.Folder
        Me.BtnOrganizationalUnitsTestResults.IconColor = System.Drawing.Color.White
        Me.BtnOrganizationalUnitsTestResults.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnOrganizationalUnitsTestResults.IconSize = 24
        Me.BtnOrganizationalUnitsTestResults.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnOrganizationalUnitsTestResults.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnOrganizationalUnitsTestResults.Location = New System.Drawing.Point(0, 142)
        Me.BtnOrganizationalUnitsTestResults.Size = New System.Drawing.Size(210, 40)
        Me.BtnOrganizationalUnitsTestResults.Text = "Organizational Units"
        Me.BtnOrganizationalUnitsTestResults.UseVisualStyleBackColor = True
        Me.BtnOrganizationalUnitsTestResults.Name = "BtnOrganizationalUnitsTestResults"
        '
        'BtnExchangeDevicesTestResults
        '
        Me.BtnExchangeDevicesTestResults.FlatAppearance.BorderSize = 0
        Me.BtnExchangeDevicesTestResults.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnExchangeDevicesTestResults.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.BtnExchangeDevicesTestResults.ForeColor = System.Drawing.Color.White
        Me.BtnExchangeDevicesTestResults.IconChar = FontAwesome.Sharp.IconChar.Box
        Me.BtnExchangeDevicesTestResults.IconColor = System.Drawing.Color.White
        Me.BtnExchangeDevicesTestResults.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnExchangeDevicesTestResults.IconSize = 24
        Me.BtnExchangeDevicesTestResults.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnExchangeDevicesTestResults.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnExchangeDevicesTestResults.Location = New System.Drawing.Point(0, 186)
        Me.BtnExchangeDevicesTestResults.Size = New System.Drawing.Size(210, 40)
        Me.BtnExchangeDevicesTestResults.Text = "Exchange Devices"
        Me.BtnExchangeDevicesTestResults.UseVisualStyleBackColor = True
        Me.BtnExchangeDevicesTestResults.Name = "BtnExchangeDevicesTestResults"
        '
        'BtnCreateReport
        '
        Me.BtnCreateReport.FlatAppearance.BorderSize = 0
        Me.BtnCreateReport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnCreateReport.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.BtnCreateReport.ForeColor = System.Drawing.Color.White
        Me.BtnCreateReport.IconChar = FontAwesome.Sharp.IconChar.LayerGroup
        Me.BtnCreateReport.IconColor = System.Drawing.Color.White
        Me.BtnCreateReport.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnCreateReport.IconSize = 24
        Me.BtnCreateReport.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnCreateReport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnCreateReport.Location = New System.Drawing.Point(0, 230)
        Me.BtnCreateReport.Size = New System.Drawing.Size(210, 40)
        Me.BtnCreateReport.Text = "Excel Report"
        Me.BtnCreateReport.UseVisualStyleBackColor = True
        Me.BtnCreateReport.Name = "BtnCreateReport"
        '
        'BtnAbout
        '
        Me.BtnAbout.FlatAppearance.BorderSize = 0
        Me.BtnAbout.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnAbout.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.BtnAbout.ForeColor = System.Drawing.Color.White
        Me.BtnAbout.IconChar = FontAwesome.Sharp.IconChar.Key
        Me.BtnAbout.IconColor = System.Drawing.Color.White
        Me.BtnAbout.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnAbout.IconSize = 24
        Me.BtnAbout.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BtnAbout.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.BtnAbout.Location = New System.Drawing.Point(0, 274)
        Me.BtnAbout.Size = New System.Drawing.Size(210, 40)
        Me.BtnAbout.Text = "About"
        Me.BtnAbout.UseVisualStyleBackColor = True
        Me.BtnAbout.Name = "BtnAbout"
        '
        'PnlMenu
        '
        Me.PnlMenu.BackColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.PnlMenu.Controls.Add(Me.BtnAbout)
        Me.PnlMenu.Controls.Add(Me.BtnCreateReport)
        Me.PnlMenu.Controls.Add(Me.BtnExchangeDevicesTestResults)
        Me.PnlMenu.Controls.Add(Me.BtnOrganizationalUnitsTestResults)
        Me.PnlMenu.Controls.Add(Me.BtnComputersTestResults)
        Me.PnlMenu.Controls.Add(Me.BtnGroupsTestResults)
        Me.PnlMenu.Controls.Add(Me.BtnUsersTestResults)
        Me.PnlMenu.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlMenu.Size = New System.Drawing.Size(210, 564)
        Me.PnlMenu.Name = "PnlMenu"
        '
        'RbLoggedOnForest
        '
        Me.RbLoggedOnForest.Checked = True
        Me.RbLoggedOnForest.Location = New System.Drawing.Point(10, 20)
        Me.RbLoggedOnForest.Size = New System.Drawing.Size(260, 22)
        Me.RbLoggedOnForest.Text = "Forest of the logged-on user"
        Me.RbLoggedOnForest.Name = "RbLoggedOnForest"
        Me.RbLoggedOnForest.TabIndex = 0
        '
        'RbOtherForest
        '
        Me.RbOtherForest.Location = New System.Drawing.Point(10, 46)
        Me.RbOtherForest.Size = New System.Drawing.Size(260, 22)
        Me.RbOtherForest.Text = "Log on to a forest"
        Me.RbOtherForest.Name = "RbOtherForest"
        Me.RbOtherForest.TabIndex = 1
        '
        'LblDomain
        '
        Me.LblDomain.Location = New System.Drawing.Point(280, 22)
        Me.LblDomain.Size = New System.Drawing.Size(80, 22)
        Me.LblDomain.Text = "Domain"
        Me.LblDomain.Name = "LblDomain"
        '
        'TxtDomain
        '
        Me.TxtDomain.Location = New System.Drawing.Point(360, 20)
        Me.TxtDomain.Size = New System.Drawing.Size(220, 22)
        Me.TxtDomain.Name = "TxtDomain"
        Me.TxtDomain.TabIndex = 2
        '
        'LblUser
        '
        Me.LblUser.Location = New System.Drawing.Point(280, 50)
        Me.LblUser.Size = New System.Drawing.Size(80, 22)
        Me.LblUser.Text = "User"
        Me.LblUser.Name = "LblUser"
        '
        'TxtUser
        '
        Me.TxtUser.Location = New System.Drawing.Point(360, 48)
        Me.TxtUser.Size = New System.Drawing.Size(220, 22)
        Me.TxtUser.Name = "TxtUser"
        Me.TxtUser.TabIndex = 3
        '
        'LblPassword
        '
        Me.LblPassword.Location = New System.Drawing.Point(280, 78)
        Me.LblPassword.Size = New System.Drawing.Size(80, 22)
        Me.LblPassword.Text = "Password"
        Me.LblPassword.Name = "LblPassword"
        '
        'TxtPassword
        '
        Me.TxtPassword.Location = New System.Drawing.Point(360, 76)
        Me.TxtPassword.Size = New System.Drawing.Size(220, 22)
        Me.TxtPassword.UseSystemPasswordChar = True
        Me.TxtPassword.Name = "TxtPassword"
        Me.TxtPassword.TabIndex = 4
        '
        'BtnStartInventory
        '
        Me.BtnStartInventory.Location = New System.Drawing.Point(600, 18)
        Me.BtnStartInventory.Size = New System.Drawing.Size(140, 28)
        Me.BtnStartInventory.Text = "Start Inventory"
        Me.BtnStartInventory.UseVisualStyleBackColor = True
        Me.BtnStartInventory.Name = "BtnStartInventory"
        Me.BtnStartInventory.TabIndex = 5
        '
        'BtnCancelInventory
        '
        Me.BtnCancelInventory.Enabled = False
        Me.BtnCancelInventory.Location = New System.Drawing.Point(600, 50)
        Me.BtnCancelInventory.Size = New System.Drawing.Size(140, 28)
        Me.BtnCancelInventory.Text = "Cancel"
        Me.BtnCancelInventory.UseVisualStyleBackColor = True
        Me.BtnCancelInventory.Name = "BtnCancelInventory"
        Me.BtnCancelInventory.TabIndex = 6
        '
        'LblExecutionStatus
        '
        Me.LblExecutionStatus.AutoEllipsis = True
        Me.LblExecutionStatus.Location = New System.Drawing.Point(10, 104)
        Me.LblExecutionStatus.Size = New System.Drawing.Size(760, 22)
        Me.LblExecutionStatus.Name = "LblExecutionStatus"
        '
        'GbInventory
        '
        Me.GbInventory.Controls.Add(Me.LblExecutionStatus)
        Me.GbInventory.Controls.Add(Me.BtnCancelInventory)
        Me.GbInventory.Controls.Add(Me.BtnStartInventory)
        Me.GbInventory.Controls.Add(Me.TxtPassword)
        Me.GbInventory.Controls.Add(Me.LblPassword)
        Me.GbInventory.Controls.Add(Me.TxtUser)
        Me.GbInventory.Controls.Add(Me.LblUser)
        Me.GbInventory.Controls.Add(Me.TxtDomain)
        Me.GbInventory.Controls.Add(Me.LblDomain)
        Me.GbInventory.Controls.Add(Me.RbOtherForest)
        Me.GbInventory.Controls.Add(Me.RbLoggedOnForest)
        Me.GbInventory.Dock = System.Windows.Forms.DockStyle.Top
        Me.GbInventory.Size = New System.Drawing.Size(790, 134)
        Me.GbInventory.Text = "Active Directory Inventory"
        Me.GbInventory.Name = "GbInventory"
        '
        'LblReportsProgress
        '
        Me.LblReportsProgress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LblReportsProgress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblReportsProgress.Name = "LblReportsProgress"
        '
        'PnlReportsProgress
        '
        Me.PnlReportsProgress.Controls.Add(Me.LblReportsProgress)
        Me.PnlReportsProgress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlReportsProgress.Size = New System.Drawing.Size(790, 30)
        Me.PnlReportsProgress.Visible = False
        Me.PnlReportsProgress.Name = "PnlReportsProgress"
        '
        'TvADObjects
        '
        Me.TvADObjects.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TvADObjects.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.TvADObjects.Name = "TvADObjects"
        '
        'TmrInventoryStatus
        '
        Me.TmrInventoryStatus.Interval = 500
        '
        'FrmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1000, 600)
        Me.Controls.Add(Me.TvADObjects)
        Me.Controls.Add(Me.PnlReportsProgress)
        Me.Controls.Add(Me.GbInventory)
        Me.Controls.Add(Me.PnlMenu)
        Me.Controls.Add(Me.PnlTop)
        Me.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.Name = "FrmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AD Security Assessment and Audit"
        Me.PnlTop.ResumeLayout(False)
        Me.PnlMenu.ResumeLayout(False)
        Me.GbInventory.ResumeLayout(False)
        Me.PnlReportsProgress.ResumeLayout(False)
        Me.GbInventory.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtnConnectedToNetwork As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnConnectedToDomain As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnComputerUser As FontAwesome.Sharp.IconButton
    Friend WithEvents CbInventoryForests As System.Windows.Forms.ComboBox
    Friend WithEvents CBInventoryDatesByForest As System.Windows.Forms.ComboBox
    Friend WithEvents PnlTop As System.Windows.Forms.Panel
    Friend WithEvents BtnUsersTestResults As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnGroupsTestResults As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnComputersTestResults As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnOrganizationalUnitsTestResults As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnExchangeDevicesTestResults As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnCreateReport As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnAbout As FontAwesome.Sharp.IconButton
    Friend WithEvents PnlMenu As System.Windows.Forms.Panel
    Friend WithEvents RbLoggedOnForest As System.Windows.Forms.RadioButton
    Friend WithEvents RbOtherForest As System.Windows.Forms.RadioButton
    Friend WithEvents LblDomain As System.Windows.Forms.Label
    Friend WithEvents TxtDomain As System.Windows.Forms.TextBox
    Friend WithEvents LblUser As System.Windows.Forms.Label
    Friend WithEvents TxtUser As System.Windows.Forms.TextBox
    Friend WithEvents LblPassword As System.Windows.Forms.Label
    Friend WithEvents TxtPassword As System.Windows.Forms.TextBox
    Friend WithEvents BtnStartInventory As System.Windows.Forms.Button
    Friend WithEvents BtnCancelInventory As System.Windows.Forms.Button
    Friend WithEvents LblExecutionStatus As System.Windows.Forms.Label
    Friend WithEvents GbInventory As System.Windows.Forms.GroupBox
    Friend WithEvents LblReportsProgress As System.Windows.Forms.Label
    Friend WithEvents PnlReportsProgress As System.Windows.Forms.Panel
    Friend WithEvents TvADObjects As System.Windows.Forms.TreeView
    Friend WithEvents TTFormControlsToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents TmrInventoryStatus As System.Windows.Forms.Timer
End Class
