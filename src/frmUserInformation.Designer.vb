Partial Class frmUserInformation
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserInformation))
        Me.lvUserAttributes = New System.Windows.Forms.ListView()
        Me.colUserAttributes = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colUserInventoryValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colUserADValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmsLVUserAttributes = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiSelectAllLVUserAttributes = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiCopyLVUserAttributes = New System.Windows.Forms.ToolStripMenuItem()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.grpbExchangeAttributes = New System.Windows.Forms.GroupBox()
        Me.LVUserMailAttributes = New System.Windows.Forms.ListView()
        Me.ColUserMailAttribute = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColUserMailInventoryValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColUserMailADValue = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmsLVUserMailAttributes = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiSelectAllLVUserMailAttributes = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiCopyLVUserMailAttributes = New System.Windows.Forms.ToolStripMenuItem()
        Me.pbUserPhoto = New System.Windows.Forms.PictureBox()
        Me.lvUserGroups = New System.Windows.Forms.ListView()
        Me.colUserGroupName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colInventoryUserGroup = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colADUserGroup = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colPrimaryGroup = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.clGroupType = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.cmsLVUserGroups = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiSelectAllLVUserGroups = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiCopyLVUserGroups = New System.Windows.Forms.ToolStripMenuItem()
        Me.TmrShowADInformation = New System.Windows.Forms.Timer(Me.components)
        Me.grpUserAttributes = New System.Windows.Forms.GroupBox()
        Me.lblMailData = New System.Windows.Forms.Label()
        Me.lblSAMAccountNameData = New System.Windows.Forms.Label()
        Me.lblUserPrincipalNameData = New System.Windows.Forms.Label()
        Me.lblNameData = New System.Windows.Forms.Label()
        Me.lblDescriptionData = New System.Windows.Forms.Label()
        Me.lblMail = New System.Windows.Forms.Label()
        Me.lblSAMAccountName = New System.Windows.Forms.Label()
        Me.lblUserPrincipalName = New System.Windows.Forms.Label()
        Me.lblName = New System.Windows.Forms.Label()
        Me.grpbGroupAttributes = New System.Windows.Forms.GroupBox()
        Me.cmsLVUserAttributes.SuspendLayout()
        Me.grpbExchangeAttributes.SuspendLayout()
        Me.cmsLVUserMailAttributes.SuspendLayout()
        CType(Me.pbUserPhoto, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsLVUserGroups.SuspendLayout()
        Me.grpUserAttributes.SuspendLayout()
        Me.grpbGroupAttributes.SuspendLayout()
        Me.SuspendLayout()
        '
        'lvUserAttributes
        '
        Me.lvUserAttributes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvUserAttributes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colUserAttributes, Me.colUserInventoryValue, Me.colUserADValue})
        Me.lvUserAttributes.ContextMenuStrip = Me.cmsLVUserAttributes
        Me.lvUserAttributes.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvUserAttributes.FullRowSelect = True
        Me.lvUserAttributes.HideSelection = False
        Me.lvUserAttributes.Location = New System.Drawing.Point(6, 132)
        Me.lvUserAttributes.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.lvUserAttributes.Name = "lvUserAttributes"
        Me.lvUserAttributes.Size = New System.Drawing.Size(695, 720)
        Me.lvUserAttributes.TabIndex = 5
        Me.lvUserAttributes.UseCompatibleStateImageBehavior = False
        Me.lvUserAttributes.View = System.Windows.Forms.View.Details
        '
        'colUserAttributes
        '
        Me.colUserAttributes.Text = "Attribute"
        Me.colUserAttributes.Width = 133
        '
        'colUserInventoryValue
        '
        Me.colUserInventoryValue.Text = "Inventory Value"
        Me.colUserInventoryValue.Width = 283
        '
        'colUserADValue
        '
        Me.colUserADValue.Text = "AD Value"
        Me.colUserADValue.Width = 374
        '
        'cmsLVUserAttributes
        '
        Me.cmsLVUserAttributes.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiSelectAllLVUserAttributes, Me.tsmiCopyLVUserAttributes})
        Me.cmsLVUserAttributes.Name = "ContextMenuStrip1"
        Me.cmsLVUserAttributes.Size = New System.Drawing.Size(123, 48)
        '
        'tsmiSelectAllLVUserAttributes
        '
        Me.tsmiSelectAllLVUserAttributes.Name = "tsmiSelectAllLVUserAttributes"
        Me.tsmiSelectAllLVUserAttributes.Size = New System.Drawing.Size(122, 22)
        Me.tsmiSelectAllLVUserAttributes.Text = "Select All"
        '
        'tsmiCopyLVUserAttributes
        '
        Me.tsmiCopyLVUserAttributes.Name = "tsmiCopyLVUserAttributes"
        Me.tsmiCopyLVUserAttributes.Size = New System.Drawing.Size(122, 22)
        Me.tsmiCopyLVUserAttributes.Text = "Copy"
        '
        'lblDescription
        '
        Me.lblDescription.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.lblDescription.Location = New System.Drawing.Point(138, 92)
        Me.lblDescription.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(173, 36)
        Me.lblDescription.TabIndex = 13
        Me.lblDescription.Text = "Description:"
        Me.lblDescription.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpbExchangeAttributes
        '
        Me.grpbExchangeAttributes.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpbExchangeAttributes.Controls.Add(Me.LVUserMailAttributes)
        Me.grpbExchangeAttributes.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpbExchangeAttributes.ForeColor = System.Drawing.Color.White
        Me.grpbExchangeAttributes.Location = New System.Drawing.Point(720, 458)
        Me.grpbExchangeAttributes.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.grpbExchangeAttributes.Name = "grpbExchangeAttributes"
        Me.grpbExchangeAttributes.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.grpbExchangeAttributes.Size = New System.Drawing.Size(972, 403)
        Me.grpbExchangeAttributes.TabIndex = 14
        Me.grpbExchangeAttributes.TabStop = False
        Me.grpbExchangeAttributes.Text = "Exchange Attributes"
        '
        'LVUserMailAttributes
        '
        Me.LVUserMailAttributes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LVUserMailAttributes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColUserMailAttribute, Me.ColUserMailInventoryValue, Me.ColUserMailADValue})
        Me.LVUserMailAttributes.ContextMenuStrip = Me.cmsLVUserMailAttributes
        Me.LVUserMailAttributes.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LVUserMailAttributes.FullRowSelect = True
        Me.LVUserMailAttributes.HideSelection = False
        Me.LVUserMailAttributes.Location = New System.Drawing.Point(7, 18)
        Me.LVUserMailAttributes.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.LVUserMailAttributes.Name = "LVUserMailAttributes"
        Me.LVUserMailAttributes.Size = New System.Drawing.Size(957, 373)
        Me.LVUserMailAttributes.TabIndex = 22
        Me.LVUserMailAttributes.UseCompatibleStateImageBehavior = False
        Me.LVUserMailAttributes.View = System.Windows.Forms.View.Details
        '
        'ColUserMailAttribute
        '
        Me.ColUserMailAttribute.Text = "Attribute"
        Me.ColUserMailAttribute.Width = 133
        '
        'ColUserMailInventoryValue
        '
        Me.ColUserMailInventoryValue.Text = "Inventory Value"
        Me.ColUserMailInventoryValue.Width = 283
        '
        'ColUserMailADValue
        '
        Me.ColUserMailADValue.Text = "AD Value"
        Me.ColUserMailADValue.Width = 374
        '
        'cmsLVUserMailAttributes
        '
        Me.cmsLVUserMailAttributes.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiSelectAllLVUserMailAttributes, Me.tsmiCopyLVUserMailAttributes})
        Me.cmsLVUserMailAttributes.Name = "ContextMenuStrip1"
        Me.cmsLVUserMailAttributes.Size = New System.Drawing.Size(123, 48)
        '
        'tsmiSelectAllLVUserMailAttributes
        '
        Me.tsmiSelectAllLVUserMailAttributes.Name = "tsmiSelectAllLVUserMailAttributes"
        Me.tsmiSelectAllLVUserMailAttributes.Size = New System.Drawing.Size(122, 22)
        Me.tsmiSelectAllLVUserMailAttributes.Text = "Select All"
        '
        'tsmiCopyLVUserMailAttributes
        '
        Me.tsmiCopyLVUserMailAttributes.Name = "tsmiCopyLVUserMailAttributes"
        Me.tsmiCopyLVUserMailAttributes.Size = New System.Drawing.Size(122, 22)
        Me.tsmiCopyLVUserMailAttributes.Text = "Copy"
        '
        'pbUserPhoto
        '
        Me.pbUserPhoto.BackColor = System.Drawing.Color.Transparent
        Me.pbUserPhoto.ErrorImage = My.Resources.Resources.user_256x256_PNG
        Me.pbUserPhoto.Image = My.Resources.Resources.user_256x256_PNG
        Me.pbUserPhoto.InitialImage = My.Resources.Resources.user_256x256_PNG
        Me.pbUserPhoto.Location = New System.Drawing.Point(6, 18)
        Me.pbUserPhoto.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.pbUserPhoto.Name = "pbUserPhoto"
        Me.pbUserPhoto.Size = New System.Drawing.Size(120, 111)
        Me.pbUserPhoto.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pbUserPhoto.TabIndex = 15
        Me.pbUserPhoto.TabStop = False
        '
        'lvUserGroups
        '
        Me.lvUserGroups.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvUserGroups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colUserGroupName, Me.colInventoryUserGroup, Me.colADUserGroup, Me.colPrimaryGroup, Me.clGroupType})
        Me.lvUserGroups.ContextMenuStrip = Me.cmsLVUserGroups
        Me.lvUserGroups.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lvUserGroups.FullRowSelect = True
        Me.lvUserGroups.HideSelection = False
        Me.lvUserGroups.Location = New System.Drawing.Point(7, 18)
        Me.lvUserGroups.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.lvUserGroups.Name = "lvUserGroups"
        Me.lvUserGroups.Size = New System.Drawing.Size(957, 417)
        Me.lvUserGroups.TabIndex = 21
        Me.lvUserGroups.UseCompatibleStateImageBehavior = False
        Me.lvUserGroups.View = System.Windows.Forms.View.Details
        '
        'colUserGroupName
        '
        Me.colUserGroupName.Text = "Group"
        Me.colUserGroupName.Width = 353
        '
        'colInventoryUserGroup
        '
        Me.colInventoryUserGroup.Text = "Inventory"
        Me.colInventoryUserGroup.Width = 96
        '
        'colADUserGroup
        '
        Me.colADUserGroup.Text = "AD"
        Me.colADUserGroup.Width = 53
        '
        'colPrimaryGroup
        '
        Me.colPrimaryGroup.Text = "Primary"
        '
        'clGroupType
        '
        Me.clGroupType.Text = "Type"
        '
        'cmsLVUserGroups
        '
        Me.cmsLVUserGroups.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiSelectAllLVUserGroups, Me.tsmiCopyLVUserGroups})
        Me.cmsLVUserGroups.Name = "ContextMenuStrip1"
        Me.cmsLVUserGroups.Size = New System.Drawing.Size(123, 48)
        '
        'tsmiSelectAllLVUserGroups
        '
        Me.tsmiSelectAllLVUserGroups.Name = "tsmiSelectAllLVUserGroups"
        Me.tsmiSelectAllLVUserGroups.Size = New System.Drawing.Size(122, 22)
        Me.tsmiSelectAllLVUserGroups.Text = "Select All"
        '
        'tsmiCopyLVUserGroups
        '
        Me.tsmiCopyLVUserGroups.Name = "tsmiCopyLVUserGroups"
        Me.tsmiCopyLVUserGroups.Size = New System.Drawing.Size(122, 22)
        Me.tsmiCopyLVUserGroups.Text = "Copy"
        '
        'grpUserAttributes
        '
        Me.grpUserAttributes.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpUserAttributes.Controls.Add(Me.lblMailData)
        Me.grpUserAttributes.Controls.Add(Me.lblSAMAccountNameData)
        Me.grpUserAttributes.Controls.Add(Me.lblUserPrincipalNameData)
        Me.grpUserAttributes.Controls.Add(Me.lblNameData)
        Me.grpUserAttributes.Controls.Add(Me.lblDescriptionData)
        Me.grpUserAttributes.Controls.Add(Me.lblMail)
        Me.grpUserAttributes.Controls.Add(Me.lblSAMAccountName)
        Me.grpUserAttributes.Controls.Add(Me.lblUserPrincipalName)
        Me.grpUserAttributes.Controls.Add(Me.lblName)
        Me.grpUserAttributes.Controls.Add(Me.lblDescription)
        Me.grpUserAttributes.Controls.Add(Me.pbUserPhoto)
        Me.grpUserAttributes.Controls.Add(Me.lvUserAttributes)
        Me.grpUserAttributes.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.grpUserAttributes.ForeColor = System.Drawing.Color.White
        Me.grpUserAttributes.Location = New System.Drawing.Point(4, 3)
        Me.grpUserAttributes.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.grpUserAttributes.Name = "grpUserAttributes"
        Me.grpUserAttributes.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.grpUserAttributes.Size = New System.Drawing.Size(708, 858)
        Me.grpUserAttributes.TabIndex = 20
        Me.grpUserAttributes.TabStop = False
        Me.grpUserAttributes.Text = "User Attributes"
        '
        'lblMailData
        '
        Me.lblMailData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblMailData.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.lblMailData.Location = New System.Drawing.Point(307, 75)
        Me.lblMailData.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMailData.Name = "lblMailData"
        Me.lblMailData.Size = New System.Drawing.Size(394, 17)
        Me.lblMailData.TabIndex = 23
        Me.lblMailData.Text = "E-Mail:"
        '
        'lblSAMAccountNameData
        '
        Me.lblSAMAccountNameData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSAMAccountNameData.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.lblSAMAccountNameData.Location = New System.Drawing.Point(307, 58)
        Me.lblSAMAccountNameData.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSAMAccountNameData.Name = "lblSAMAccountNameData"
        Me.lblSAMAccountNameData.Size = New System.Drawing.Size(394, 17)
        Me.lblSAMAccountNameData.TabIndex = 22
        Me.lblSAMAccountNameData.Text = "SAM Account Name:"
        '
        'lblUserPrincipalNameData
        '
        Me.lblUserPrincipalNameData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUserPrincipalNameData.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.lblUserPrincipalNameData.Location = New System.Drawing.Point(307, 40)
        Me.lblUserPrincipalNameData.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUserPrincipalNameData.Name = "lblUserPrincipalNameData"
        Me.lblUserPrincipalNameData.Size = New System.Drawing.Size(394, 17)
        Me.lblUserPrincipalNameData.TabIndex = 21
        Me.lblUserPrincipalNameData.Text = "User Principal Name:"
        '
        'lblNameData
        '
        Me.lblNameData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblNameData.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.lblNameData.Location = New System.Drawing.Point(307, 23)
        Me.lblNameData.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblNameData.Name = "lblNameData"
        Me.lblNameData.Size = New System.Drawing.Size(394, 17)
        Me.lblNameData.TabIndex = 20
        Me.lblNameData.Text = "Name:"
        '
        'lblDescriptionData
        '
        Me.lblDescriptionData.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescriptionData.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.lblDescriptionData.Location = New System.Drawing.Point(307, 92)
        Me.lblDescriptionData.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblDescriptionData.Name = "lblDescriptionData"
        Me.lblDescriptionData.Size = New System.Drawing.Size(394, 36)
        Me.lblDescriptionData.TabIndex = 19
        Me.lblDescriptionData.Text = "Description:"
        '
        'lblMail
        '
        Me.lblMail.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.lblMail.Location = New System.Drawing.Point(138, 75)
        Me.lblMail.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMail.Name = "lblMail"
        Me.lblMail.Size = New System.Drawing.Size(173, 17)
        Me.lblMail.TabIndex = 18
        Me.lblMail.Text = "E-Mail:"
        Me.lblMail.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblSAMAccountName
        '
        Me.lblSAMAccountName.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.lblSAMAccountName.Location = New System.Drawing.Point(138, 58)
        Me.lblSAMAccountName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSAMAccountName.Name = "lblSAMAccountName"
        Me.lblSAMAccountName.Size = New System.Drawing.Size(173, 17)
        Me.lblSAMAccountName.TabIndex = 17
        Me.lblSAMAccountName.Text = "SAM Account Name:"
        Me.lblSAMAccountName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblUserPrincipalName
        '
        Me.lblUserPrincipalName.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.lblUserPrincipalName.Location = New System.Drawing.Point(138, 40)
        Me.lblUserPrincipalName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUserPrincipalName.Name = "lblUserPrincipalName"
        Me.lblUserPrincipalName.Size = New System.Drawing.Size(173, 17)
        Me.lblUserPrincipalName.TabIndex = 16
        Me.lblUserPrincipalName.Text = "User Principal Name:"
        Me.lblUserPrincipalName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblName
        '
        Me.lblName.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.lblName.Location = New System.Drawing.Point(138, 23)
        Me.lblName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(173, 17)
        Me.lblName.TabIndex = 14
        Me.lblName.Text = "Name:"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'grpbGroupAttributes
        '
        Me.grpbGroupAttributes.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpbGroupAttributes.Controls.Add(Me.lvUserGroups)
        Me.grpbGroupAttributes.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpbGroupAttributes.ForeColor = System.Drawing.Color.White
        Me.grpbGroupAttributes.Location = New System.Drawing.Point(720, 3)
        Me.grpbGroupAttributes.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.grpbGroupAttributes.Name = "grpbGroupAttributes"
        Me.grpbGroupAttributes.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.grpbGroupAttributes.Size = New System.Drawing.Size(972, 448)
        Me.grpbGroupAttributes.TabIndex = 23
        Me.grpbGroupAttributes.TabStop = False
        Me.grpbGroupAttributes.Text = "Group Attributes"
        '
        'frmUserInformation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1695, 864)
        Me.Controls.Add(Me.grpUserAttributes)
        Me.Controls.Add(Me.grpbGroupAttributes)
        Me.Controls.Add(Me.grpbExchangeAttributes)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.ForeColor = System.Drawing.Color.White
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MinimumSize = New System.Drawing.Size(1024, 768)
        Me.Name = "frmUserInformation"
        Me.ShowInTaskbar = False
        Me.Tag = "User Information"
        Me.Text = "User Information"
        Me.cmsLVUserAttributes.ResumeLayout(False)
        Me.grpbExchangeAttributes.ResumeLayout(False)
        Me.cmsLVUserMailAttributes.ResumeLayout(False)
        CType(Me.pbUserPhoto, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsLVUserGroups.ResumeLayout(False)
        Me.grpUserAttributes.ResumeLayout(False)
        Me.grpbGroupAttributes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lvUserAttributes As ListView
    Friend WithEvents colUserAttributes As ColumnHeader
    Friend WithEvents colUserInventoryValue As ColumnHeader
    Friend WithEvents colUserADValue As ColumnHeader
    Friend WithEvents lblDescription As Label
    Friend WithEvents grpbExchangeAttributes As GroupBox
    Friend WithEvents pbUserPhoto As PictureBox
    Friend WithEvents lvUserGroups As ListView
    Friend WithEvents colInventoryUserGroup As ColumnHeader
    Friend WithEvents colADUserGroup As ColumnHeader
    Friend WithEvents colUserGroupName As ColumnHeader
    Friend WithEvents TmrShowADInformation As Timer
    Friend WithEvents grpUserAttributes As GroupBox
    Friend WithEvents colPrimaryGroup As ColumnHeader
    Friend WithEvents clGroupType As ColumnHeader
End Class
