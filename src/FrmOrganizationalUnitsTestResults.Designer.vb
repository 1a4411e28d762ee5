<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmOrganizationalUnitsTestResults
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmOrganizationalUnitsTestResults))
        Me.PnlTestResults = New System.Windows.Forms.Panel()
        Me.SplitContainerTestResults = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TvTestResults = New System.Windows.Forms.TreeView()
        Me.TxtBoxTextToFind = New System.Windows.Forms.TextBox()
        Me.BtnShowHideTVNodesLevel5Risk = New FontAwesome.Sharp.IconButton()
        Me.BtnShowHideTVNodesTestZero = New FontAwesome.Sharp.IconButton()
        Me.BtnShowHideTVNodesLevel4Risk = New FontAwesome.Sharp.IconButton()
        Me.BtnShowHideTVDisabledObjects = New FontAwesome.Sharp.IconButton()
        Me.BtnShowHideTVNodesLevel3Risk = New FontAwesome.Sharp.IconButton()
        Me.BtnShowHideTVNodesLevel1Risk = New FontAwesome.Sharp.IconButton()
        Me.BtnShowHideTVNodesLevel2Risk = New FontAwesome.Sharp.IconButton()
        Me.lvOrganizationalUnitInformation = New System.Windows.Forms.ListView()
        Me.cmdGroupTestResults = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiSelectAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmiCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.TTFormControlsToolTips = New System.Windows.Forms.ToolTip(Me.components)
        Me.PnlTestResults.SuspendLayout()
        CType(Me.SplitContainerTestResults, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerTestResults.Panel1.SuspendLayout()
        Me.SplitContainerTestResults.Panel2.SuspendLayout()
        Me.SplitContainerTestResults.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.cmdGroupTestResults.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlTestResults
        '
        Me.PnlTestResults.BackColor = System.Drawing.Color.Silver
        Me.PnlTestResults.Controls.Add(Me.SplitContainerTestResults)
        Me.PnlTestResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PnlTestResults.Location = New System.Drawing.Point(0, 0)
        Me.PnlTestResults.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.PnlTestResults.Name = "PnlTestResults"
        Me.PnlTestResults.Size = New System.Drawing.Size(994, 613)
        Me.PnlTestResults.TabIndex = 15
        '
        'SplitContainerTestResults
        '
        Me.SplitContainerTestResults.BackColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.SplitContainerTestResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerTestResults.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainerTestResults.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerTestResults.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SplitContainerTestResults.Name = "SplitContainerTestResults"
        '
        'SplitContainerTestResults.Panel1
        '
        Me.SplitContainerTestResults.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.SplitContainerTestResults.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.SplitContainerTestResults.Panel1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SplitContainerTestResults.Panel1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SplitContainerTestResults.Panel1MinSize = 245
        '
        'SplitContainerTestResults.Panel2
        '
        Me.SplitContainerTestResults.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.SplitContainerTestResults.Panel2.Controls.Add(Me.lvOrganizationalUnitInformation)
        Me.SplitContainerTestResults.Size = New System.Drawing.Size(994, 613)
        Me.SplitContainerTestResults.SplitterDistance = 245
        Me.SplitContainerTestResults.SplitterWidth = 2
        Me.SplitContainerTestResults.TabIndex = 10
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 7
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28571!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 14.28572!))
        Me.TableLayoutPanel1.Controls.Add(Me.TvTestResults, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TxtBoxTextToFind, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.BtnShowHideTVNodesLevel5Risk, 6, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.BtnShowHideTVNodesTestZero, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.BtnShowHideTVNodesLevel4Risk, 5, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.BtnShowHideTVDisabledObjects, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.BtnShowHideTVNodesLevel3Risk, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.BtnShowHideTVNodesLevel1Risk, 2, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.BtnShowHideTVNodesLevel2Risk, 3, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(4, 3)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 93.26923!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 3.365385!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 3.365385!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(237, 607)
        Me.TableLayoutPanel1.TabIndex = 26
        '
        'TvTestResults
        '
        Me.TvTestResults.BackColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.TvTestResults.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TableLayoutPanel1.SetColumnSpan(Me.TvTestResults, 7)
        Me.TvTestResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TvTestResults.ForeColor = System.Drawing.Color.FromArgb(CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.TvTestResults.HideSelection = False
        Me.TvTestResults.Location = New System.Drawing.Point(0, 0)
        Me.TvTestResults.Margin = New System.Windows.Forms.Padding(0)
        Me.TvTestResults.Name = "TvTestResults"
        Me.TvTestResults.Size = New System.Drawing.Size(237, 566)
        Me.TvTestResults.TabIndex = 4
        '
        'TxtBoxTextToFind
        '
        Me.TxtBoxTextToFind.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtBoxTextToFind.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.SetColumnSpan(Me.TxtBoxTextToFind, 7)
        Me.TxtBoxTextToFind.Location = New System.Drawing.Point(1, 587)
        Me.TxtBoxTextToFind.Margin = New System.Windows.Forms.Padding(1)
        Me.TxtBoxTextToFind.Name = "TxtBoxTextToFind"
        Me.TxtBoxTextToFind.Size = New System.Drawing.Size(235, 23)
        Me.TxtBoxTextToFind.TabIndex = 15
        '
        'BtnShowHideTVNodesLevel5Risk
        '
        Me.BtnShowHideTVNodesLevel5Risk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnShowHideTVNodesLevel5Risk.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.BtnShowHideTVNodesLevel5Risk.FlatAppearance.BorderSize = 0
        Me.BtnShowHideTVNodesLevel5Risk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnShowHideTVNodesLevel5Risk.Font = New System.Drawing.Font("Segoe MDL2 Assets", 18.0!)
        Me.BtnShowHideTVNodesLevel5Risk.ForeColor = System.Drawing.Color.Transparent
        Me.BtnShowHideTVNodesLevel5Risk.IconChar = CType(61458, FontAwesome.Sharp.IconChar)
        Me.BtnShowHideTVNodesLevel5Risk.IconColor = System.Drawing.Color.Red
        Me.BtnShowHideTVNodesLevel5Risk.IconFont = FontAwesome.Sharp.IconFont.[Auto]
        Me.BtnShowHideTVNodesLevel5Risk.IconSize = 24
        Me.BtnShowHideTVNodesLevel5Risk.Location = New System.Drawing.Point(198, 566)
        Me.BtnShowHideTVNodesLevel5Risk.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnShowHideTVNodesLevel5Risk.Name = "BtnShowHideTVNodesLevel5Risk"
        Me.BtnShowHideTVNodesLevel5Risk.Size = New System.Drawing.Size(39, 20)
        Me.BtnShowHideTVNodesLevel5Risk.TabIndex = 23
        Me.BtnShowHideTVNodesLevel5Risk.UseVisualStyleBackColor = True
        '
        'BtnShowHideTVNodesTestZero
        '
        Me.BtnShowHideTVNodesTestZero.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnShowHideTVNodesTestZero.FlatAppearance.BorderSize = 0
        Me.BtnShowHideTVNodesTestZero.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnShowHideTVNodesTestZero.ForeColor = System.Drawing.Color.Transparent
        Me.BtnShowHideTVNodesTestZero.IconChar = CType(62707, FontAwesome.Sharp.IconChar)
        Me.BtnShowHideTVNodesTestZero.IconColor = System.Drawing.Color.Gray
        Me.BtnShowHideTVNodesTestZero.IconFont = FontAwesome.Sharp.IconFont.[Auto]
        Me.BtnShowHideTVNodesTestZero.IconSize = 24
        Me.BtnShowHideTVNodesTestZero.Location = New System.Drawing.Point(33, 566)
        Me.BtnShowHideTVNodesTestZero.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnShowHideTVNodesTestZero.Name = "BtnShowHideTVNodesTestZero"
        Me.BtnShowHideTVNodesTestZero.Size = New System.Drawing.Size(33, 20)
        Me.BtnShowHideTVNodesTestZero.TabIndex = 25
        Me.BtnShowHideTVNodesTestZero.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.BtnShowHideTVNodesTestZero.UseVisualStyleBackColor = False
        '
        'BtnShowHideTVNodesLevel4Risk
        '
        Me.BtnShowHideTVNodesLevel4Risk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnShowHideTVNodesLevel4Risk.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.BtnShowHideTVNodesLevel4Risk.FlatAppearance.BorderSize = 0
        Me.BtnShowHideTVNodesLevel4Risk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnShowHideTVNodesLevel4Risk.Font = New System.Drawing.Font("Segoe MDL2 Assets", 18.0!)
        Me.BtnShowHideTVNodesLevel4Risk.ForeColor = System.Drawing.Color.Transparent
        Me.BtnShowHideTVNodesLevel4Risk.IconChar = CType(61458, FontAwesome.Sharp.IconChar)
        Me.BtnShowHideTVNodesLevel4Risk.IconColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnShowHideTVNodesLevel4Risk.IconFont = FontAwesome.Sharp.IconFont.[Auto]
        Me.BtnShowHideTVNodesLevel4Risk.IconSize = 24
        Me.BtnShowHideTVNodesLevel4Risk.Location = New System.Drawing.Point(165, 566)
        Me.BtnShowHideTVNodesLevel4Risk.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnShowHideTVNodesLevel4Risk.Name = "BtnShowHideTVNodesLevel4Risk"
        Me.BtnShowHideTVNodesLevel4Risk.Size = New System.Drawing.Size(33, 20)
        Me.BtnShowHideTVNodesLevel4Risk.TabIndex = 22
        Me.BtnShowHideTVNodesLevel4Risk.UseVisualStyleBackColor = True
        '
        'BtnShowHideTVDisabledObjects
        '
        Me.BtnShowHideTVDisabledObjects.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnShowHideTVDisabledObjects.FlatAppearance.BorderSize = 0
        Me.BtnShowHideTVDisabledObjects.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnShowHideTVDisabledObjects.ForeColor = System.Drawing.Color.Transparent
        Me.BtnShowHideTVDisabledObjects.IconChar = CType(62005, FontAwesome.Sharp.IconChar)
        Me.BtnShowHideTVDisabledObjects.IconColor = System.Drawing.Color.Gray
        Me.BtnShowHideTVDisabledObjects.IconFont = FontAwesome.Sharp.IconFont.[Auto]
        Me.BtnShowHideTVDisabledObjects.IconSize = 24
        Me.BtnShowHideTVDisabledObjects.Location = New System.Drawing.Point(0, 566)
        Me.BtnShowHideTVDisabledObjects.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnShowHideTVDisabledObjects.Name = "BtnShowHideTVDisabledObjects"
        Me.BtnShowHideTVDisabledObjects.Size = New System.Drawing.Size(33, 20)
        Me.BtnShowHideTVDisabledObjects.TabIndex = 24
        Me.BtnShowHideTVDisabledObjects.UseVisualStyleBackColor = True
        '
        'BtnShowHideTVNodesLevel3Risk
        '
        Me.BtnShowHideTVNodesLevel3Risk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnShowHideTVNodesLevel3Risk.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.BtnShowHideTVNodesLevel3Risk.FlatAppearance.BorderSize = 0
        Me.BtnShowHideTVNodesLevel3Risk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnShowHideTVNodesLevel3Risk.Font = New System.Drawing.Font("Segoe MDL2 Assets", 18.0!)
        Me.BtnShowHideTVNodesLevel3Risk.ForeColor = System.Drawing.Color.Transparent
        Me.BtnShowHideTVNodesLevel3Risk.IconChar = CType(61458, FontAwesome.Sharp.IconChar)
        Me.BtnShowHideTVNodesLevel3Risk.IconColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.BtnShowHideTVNodesLevel3Risk.IconFont = FontAwesome.Sharp.IconFont.[Auto]
        Me.BtnShowHideTVNodesLevel3Risk.IconSize = 24
        Me.BtnShowHideTVNodesLevel3Risk.Location = New System.Drawing.Point(132, 566)
        Me.BtnShowHideTVNodesLevel3Risk.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnShowHideTVNodesLevel3Risk.Name = "BtnShowHideTVNodesLevel3Risk"
        Me.BtnShowHideTVNodesLevel3Risk.Size = New System.Drawing.Size(33, 20)
        Me.BtnShowHideTVNodesLevel3Risk.TabIndex = 21
        Me.BtnShowHideTVNodesLevel3Risk.UseVisualStyleBackColor = True
        '
        'BtnShowHideTVNodesLevel1Risk
        '
        Me.BtnShowHideTVNodesLevel1Risk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnShowHideTVNodesLevel1Risk.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.BtnShowHideTVNodesLevel1Risk.FlatAppearance.BorderSize = 0
        Me.BtnShowHideTVNodesLevel1Risk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnShowHideTVNodesLevel1Risk.Font = New System.Drawing.Font("Segoe MDL2 Assets", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnShowHideTVNodesLevel1Risk.ForeColor = System.Drawing.Color.Transparent
        Me.BtnShowHideTVNodesLevel1Risk.IconChar = CType(61458, FontAwesome.Sharp.IconChar)
        Me.BtnShowHideTVNodesLevel1Risk.IconColor = System.Drawing.Color.Lime
        Me.BtnShowHideTVNodesLevel1Risk.IconFont = FontAwesome.Sharp.IconFont.[Auto]
        Me.BtnShowHideTVNodesLevel1Risk.IconSize = 24
        Me.BtnShowHideTVNodesLevel1Risk.Location = New System.Drawing.Point(66, 566)
        Me.BtnShowHideTVNodesLevel1Risk.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnShowHideTVNodesLevel1Risk.Name = "BtnShowHideTVNodesLevel1Risk"
        Me.BtnShowHideTVNodesLevel1Risk.Size = New System.Drawing.Size(33, 20)
        Me.BtnShowHideTVNodesLevel1Risk.TabIndex = 19
        Me.BtnShowHideTVNodesLevel1Risk.UseVisualStyleBackColor = True
        '
        'BtnShowHideTVNodesLevel2Risk
        '
        Me.BtnShowHideTVNodesLevel2Risk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnShowHideTVNodesLevel2Risk.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.BtnShowHideTVNodesLevel2Risk.FlatAppearance.BorderSize = 0
        Me.BtnShowHideTVNodesLevel2Risk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnShowHideTVNodesLevel2Risk.Font = New System.Drawing.Font("Segoe MDL2 Assets", 18.0!)
        Me.BtnShowHideTVNodesLevel2Risk.ForeColor = System.Drawing.Color.Transparent
        Me.BtnShowHideTVNodesLevel2Risk.IconChar = CType(61458, FontAwesome.Sharp.IconChar)
        Me.BtnShowHideTVNodesLevel2Risk.IconColor = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(16, Byte), Integer))
        Me.BtnShowHideTVNodesLevel2Risk.IconFont = FontAwesome.Sharp.IconFont.[Auto]
        Me.BtnShowHideTVNodesLevel2Risk.IconSize = 24
        Me.BtnShowHideTVNodesLevel2Risk.Location = New System.Drawing.Point(99, 566)
        Me.BtnShowHideTVNodesLevel2Risk.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnShowHideTVNodesLevel2Risk.Name = "BtnShowHideTVNodesLevel2Risk"
        Me.BtnShowHideTVNodesLevel2Risk.Size = New System.Drawing.Size(33, 20)
        Me.BtnShowHideTVNodesLevel2Risk.TabIndex = 20
        Me.BtnShowHideTVNodesLevel2Risk.UseVisualStyleBackColor = True
        '
        'lvOrganizationalUnitInformation
        '
        Me.lvOrganizationalUnitInformation.ContextMenuStrip = Me.cmdGroupTestResults
        Me.lvOrganizationalUnitInformation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvOrganizationalUnitInformation.FullRowSelect = True
        Me.lvOrganizationalUnitInformation.GridLines = True
        Me.lvOrganizationalUnitInformation.HideSelection = False
        Me.lvOrganizationalUnitInformation.Location = New System.Drawing.Point(0, 0)
        Me.lvOrganizationalUnitInformation.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.lvOrganizationalUnitInformation.Name = "lvOrganizationalUnitInformation"
        Me.lvOrganizationalUnitInformation.ShowItemToolTips = True
        Me.lvOrganizationalUnitInformation.Size = New System.Drawing.Size(747, 613)
        Me.lvOrganizationalUnitInformation.TabIndex = 1
        Me.lvOrganizationalUnitInformation.UseCompatibleStateImageBehavior = False
        Me.lvOrganizationalUnitInformation.View = System.Windows.Forms.View.Details
        '
        'cmdGroupTestResults
        '
        Me.cmdGroupTestResults.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.cmdGroupTestResults.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiSelectAll, Me.tsmiCopy})
        Me.cmdGroupTestResults.Name = "cmsLvResultDetails"
        Me.cmdGroupTestResults.Size = New System.Drawing.Size(123, 48)
        '
        'tsmiSelectAll
        '
        Me.tsmiSelectAll.Name = "tsmiSelectAll"
        Me.tsmiSelectAll.Size = New System.Drawing.Size(122, 22)
        Me.tsmiSelectAll.Text = "Select All"
        '
        'tsmiCopy
        '
        Me.tsmiCopy.Name = "tsmiCopy"
        Me.tsmiCopy.Size = New System.Drawing.Size(122, 22)
        Me.tsmiCopy.Text = "Copy"
        '
        'FrmOrganizationalUnitsTestResults
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(994, 613)
        Me.Controls.Add(Me.PnlTestResults)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "FrmOrganizationalUnitsTestResults"
        Me.Text = "Organizational Unit's Test Results"
        Me.PnlTestResults.ResumeLayout(False)
        Me.SplitContainerTestResults.Panel1.ResumeLayout(False)
        Me.SplitContainerTestResults.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerTestResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerTestResults.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.cmdGroupTestResults.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PnlTestResults As Panel
    Friend WithEvents SplitContainerTestResults As SplitContainer
    Friend WithEvents TvTestResults As TreeView
    Friend WithEvents TTFormControlsToolTips As ToolTip
    Friend WithEvents TxtBoxTextToFind As TextBox
    Friend WithEvents cmdGroupTestResults As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmiSelectAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BtnShowHideTVNodesTestZero As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnShowHideTVDisabledObjects As FontAwesome.Sharp.IconButton
    Friend WithEvents lvOrganizationalUnitInformation As ListView
    Friend WithEvents BtnShowHideTVNodesLevel5Risk As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnShowHideTVNodesLevel4Risk As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnShowHideTVNodesLevel3Risk As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnShowHideTVNodesLevel2Risk As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnShowHideTVNodesLevel1Risk As FontAwesome.Sharp.IconButton
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
End Class
