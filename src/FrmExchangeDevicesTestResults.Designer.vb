<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmExchangeDevicesTestResults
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmExchangeDevicesTestResults))
        Me.PnlTestResults = New System.Windows.Forms.Panel()
        Me.SplitContainerTestResults = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TxtBoxTextToFind = New System.Windows.Forms.TextBox()
        Me.TvTestResults = New System.Windows.Forms.TreeView()
        Me.BtnShowHideTVNodesLevel5Risk = New FontAwesome.Sharp.IconButton()
        Me.BtnShowHideTVNodesTestZero = New FontAwesome.Sharp.IconButton()
        Me.BtnShowHideTVNodesLevel4Risk = New FontAwesome.Sharp.IconButton()
        Me.BtnShowHideTVNodesLevel3Risk = New FontAwesome.Sharp.IconButton()
        Me.BtnShowHideTVDisabledObjects = New FontAwesome.Sharp.IconButton()
        Me.BtnShowHideTVNodesLevel2Risk = New FontAwesome.Sharp.IconButton()
        Me.BtnShowHideTVNodesLevel1Risk = New FontAwesome.Sharp.IconButton()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lvExchangeDeviceInformation = New System.Windows.Forms.ListView()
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
        Me.Panel2.SuspendLayout()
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
        Me.PnlTestResults.Size = New System.Drawing.Size(980, 669)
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
        Me.SplitContainerTestResults.Panel1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.SplitContainerTestResults.Panel1MinSize = 245
        '
        'SplitContainerTestResults.Panel2
        '
        Me.SplitContainerTestResults.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.SplitContainerTestResults.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainerTestResults.Size = New System.Drawing.Size(980, 669)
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
        Me.TableLayoutPanel1.Controls.Add(Me.BtnShowHideTVNodesLevel5Risk, 6, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.BtnShowHideTVNodesTestZero, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.BtnShowHideTVNodesLevel4Risk, 5, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TxtBoxTextToFind, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.BtnShowHideTVNodesLevel3Risk, 4, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.BtnShowHideTVDisabledObjects, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.BtnShowHideTVNodesLevel2Risk, 3, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.BtnShowHideTVNodesLevel1Risk, 2, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(4, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 93.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 3.5!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 3.5!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(237, 663)
        Me.TableLayoutPanel1.TabIndex = 26
        '
        'TxtBoxTextToFind
        '
        Me.TxtBoxTextToFind.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtBoxTextToFind.BackColor = System.Drawing.Color.White
        Me.TableLayoutPanel1.SetColumnSpan(Me.TxtBoxTextToFind, 7)
        Me.TxtBoxTextToFind.Location = New System.Drawing.Point(1, 640)
        Me.TxtBoxTextToFind.Margin = New System.Windows.Forms.Padding(1)
        Me.TxtBoxTextToFind.Name = "TxtBoxTextToFind"
        Me.TxtBoxTextToFind.Size = New System.Drawing.Size(235, 23)
        Me.TxtBoxTextToFind.TabIndex = 15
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
        Me.TvTestResults.Size = New System.Drawing.Size(237, 616)
        Me.TvTestResults.TabIndex = 4
        '
        'BtnShowHideTVNodesLevel5Risk
        '
        Me.BtnShowHideTVNodesLevel5Risk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnShowHideTVNodesLevel5Risk.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.BtnShowHideTVNodesLevel5Risk.FlatAppearance.BorderSize = 0
        Me.BtnShowHideTVNodesLevel5Risk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnShowHideTVNodesLevel5Risk.Font = New System.Drawing.Font("Segoe MDL2 Assets", 18.0!)
        Me.BtnShowHideTVNodesLevel5Risk.ForeColor = System.Drawing.Color.Transparent
        Me.BtnShowHideTVNodesLevel5Risk.IconChar = FontAwesome.Sharp.IconChar.Signal
        Me.BtnShowHideTVNodesLevel5Risk.IconColor = System.Drawing.Color.Red
        Me.BtnShowHideTVNodesLevel5Risk.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnShowHideTVNodesLevel5Risk.IconSize = 24
        Me.BtnShowHideTVNodesLevel5Risk.Location = New System.Drawing.Point(198, 619)
        Me.BtnShowHideTVNodesLevel5Risk.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnShowHideTVNodesLevel5Risk.Name = "BtnShowHideTVNodesLevel5Risk"
        Me.BtnShowHideTVNodesLevel5Risk.Size = New System.Drawing.Size(35, 20)
        Me.BtnShowHideTVNodesLevel5Risk.TabIndex = 23
        Me.BtnShowHideTVNodesLevel5Risk.UseVisualStyleBackColor = True
        '
        'BtnShowHideTVNodesTestZero
        '
        Me.BtnShowHideTVNodesTestZero.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnShowHideTVNodesTestZero.FlatAppearance.BorderSize = 0
        Me.BtnShowHideTVNodesTestZero.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnShowHideTVNodesTestZero.ForeColor = System.Drawing.Color.Transparent
        Me.BtnShowHideTVNodesTestZero.IconChar = CType(&HF4F3, FontAwesome.Sharp.IconChar)
        Me.BtnShowHideTVNodesTestZero.IconColor = System.Drawing.Color.Gray
        Me.BtnShowHideTVNodesTestZero.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnShowHideTVNodesTestZero.IconSize = 24
        Me.BtnShowHideTVNodesTestZero.Location = New System.Drawing.Point(33, 619)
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
        Me.BtnShowHideTVNodesLevel4Risk.IconChar = FontAwesome.Sharp.IconChar.Signal
        Me.BtnShowHideTVNodesLevel4Risk.IconColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.BtnShowHideTVNodesLevel4Risk.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnShowHideTVNodesLevel4Risk.IconSize = 24
        Me.BtnShowHideTVNodesLevel4Risk.Location = New System.Drawing.Point(165, 619)
        Me.BtnShowHideTVNodesLevel4Risk.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnShowHideTVNodesLevel4Risk.Name = "BtnShowHideTVNodesLevel4Risk"
        Me.BtnShowHideTVNodesLevel4Risk.Size = New System.Drawing.Size(33, 20)
        Me.BtnShowHideTVNodesLevel4Risk.TabIndex = 22
        Me.BtnShowHideTVNodesLevel4Risk.UseVisualStyleBackColor = True
        '
        'BtnShowHideTVNodesLevel3Risk
        '
        Me.BtnShowHideTVNodesLevel3Risk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnShowHideTVNodesLevel3Risk.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.BtnShowHideTVNodesLevel3Risk.FlatAppearance.BorderSize = 0
        Me.BtnShowHideTVNodesLevel3Risk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnShowHideTVNodesLevel3Risk.Font = New System.Drawing.Font("Segoe MDL2 Assets", 18.0!)
        Me.BtnShowHideTVNodesLevel3Risk.ForeColor = System.Drawing.Color.Transparent
        Me.BtnShowHideTVNodesLevel3Risk.IconChar = FontAwesome.Sharp.IconChar.Signal
        Me.BtnShowHideTVNodesLevel3Risk.IconColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.BtnShowHideTVNodesLevel3Risk.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnShowHideTVNodesLevel3Risk.IconSize = 24
        Me.BtnShowHideTVNodesLevel3Risk.Location = New System.Drawing.Point(132, 619)
        Me.BtnShowHideTVNodesLevel3Risk.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnShowHideTVNodesLevel3Risk.Name = "BtnShowHideTVNodesLevel3Risk"
        Me.BtnShowHideTVNodesLevel3Risk.Size = New System.Drawing.Size(33, 20)
        Me.BtnShowHideTVNodesLevel3Risk.TabIndex = 21
        Me.BtnShowHideTVNodesLevel3Risk.UseVisualStyleBackColor = True
        '
        'BtnShowHideTVDisabledObjects
        '
        Me.BtnShowHideTVDisabledObjects.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnShowHideTVDisabledObjects.FlatAppearance.BorderSize = 0
        Me.BtnShowHideTVDisabledObjects.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnShowHideTVDisabledObjects.ForeColor = System.Drawing.Color.Transparent
        Me.BtnShowHideTVDisabledObjects.IconChar = CType(&HF235, FontAwesome.Sharp.IconChar)
        Me.BtnShowHideTVDisabledObjects.IconColor = System.Drawing.Color.Gray
        Me.BtnShowHideTVDisabledObjects.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnShowHideTVDisabledObjects.IconSize = 24
        Me.BtnShowHideTVDisabledObjects.Location = New System.Drawing.Point(0, 619)
        Me.BtnShowHideTVDisabledObjects.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnShowHideTVDisabledObjects.Name = "BtnShowHideTVDisabledObjects"
        Me.BtnShowHideTVDisabledObjects.Size = New System.Drawing.Size(33, 20)
        Me.BtnShowHideTVDisabledObjects.TabIndex = 24
        Me.BtnShowHideTVDisabledObjects.UseVisualStyleBackColor = True
        '
        'BtnShowHideTVNodesLevel2Risk
        '
        Me.BtnShowHideTVNodesLevel2Risk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnShowHideTVNodesLevel2Risk.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.BtnShowHideTVNodesLevel2Risk.FlatAppearance.BorderSize = 0
        Me.BtnShowHideTVNodesLevel2Risk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnShowHideTVNodesLevel2Risk.Font = New System.Drawing.Font("Segoe MDL2 Assets", 18.0!)
        Me.BtnShowHideTVNodesLevel2Risk.ForeColor = System.Drawing.Color.Transparent
        Me.BtnShowHideTVNodesLevel2Risk.IconChar = FontAwesome.Sharp.IconChar.Signal
        Me.BtnShowHideTVNodesLevel2Risk.IconColor = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(16, Byte), Integer))
        Me.BtnShowHideTVNodesLevel2Risk.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnShowHideTVNodesLevel2Risk.IconSize = 24
        Me.BtnShowHideTVNodesLevel2Risk.Location = New System.Drawing.Point(99, 619)
        Me.BtnShowHideTVNodesLevel2Risk.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnShowHideTVNodesLevel2Risk.Name = "BtnShowHideTVNodesLevel2Risk"
        Me.BtnShowHideTVNodesLevel2Risk.Size = New System.Drawing.Size(33, 20)
        Me.BtnShowHideTVNodesLevel2Risk.TabIndex = 20
        Me.BtnShowHideTVNodesLevel2Risk.UseVisualStyleBackColor = True
        '
        'BtnShowHideTVNodesLevel1Risk
        '
        Me.BtnShowHideTVNodesLevel1Risk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BtnShowHideTVNodesLevel1Risk.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.BtnShowHideTVNodesLevel1Risk.FlatAppearance.BorderSize = 0
        Me.BtnShowHideTVNodesLevel1Risk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnShowHideTVNodesLevel1Risk.Font = New System.Drawing.Font("Segoe MDL2 Assets", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnShowHideTVNodesLevel1Risk.ForeColor = System.Drawing.Color.Transparent
        Me.BtnShowHideTVNodesLevel1Risk.IconChar = FontAwesome.Sharp.IconChar.Signal
        Me.BtnShowHideTVNodesLevel1Risk.IconColor = System.Drawing.Color.Lime
        Me.BtnShowHideTVNodesLevel1Risk.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.BtnShowHideTVNodesLevel1Risk.IconSize = 24
        Me.BtnShowHideTVNodesLevel1Risk.Location = New System.Drawing.Point(66, 619)
        Me.BtnShowHideTVNodesLevel1Risk.Margin = New System.Windows.Forms.Padding(0)
        Me.BtnShowHideTVNodesLevel1Risk.Name = "BtnShowHideTVNodesLevel1Risk"
        Me.BtnShowHideTVNodesLevel1Risk.Size = New System.Drawing.Size(33, 20)
        Me.BtnShowHideTVNodesLevel1Risk.TabIndex = 19
        Me.BtnShowHideTVNodesLevel1Risk.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Panel2.Controls.Add(Me.lvExchangeDeviceInformation)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(733, 669)
        Me.Panel2.TabIndex = 26
        '
        'lvExchangeDeviceInformation
        '
        Me.lvExchangeDeviceInformation.ContextMenuStrip = Me.cmdGroupTestResults
        Me.lvExchangeDeviceInformation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvExchangeDeviceInformation.FullRowSelect = True
        Me.lvExchangeDeviceInformation.GridLines = True
        Me.lvExchangeDeviceInformation.HideSelection = False
        Me.lvExchangeDeviceInformation.Location = New System.Drawing.Point(0, 0)
        Me.lvExchangeDeviceInformation.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.lvExchangeDeviceInformation.Name = "lvExchangeDeviceInformation"
        Me.lvExchangeDeviceInformation.ShowItemToolTips = True
        Me.lvExchangeDeviceInformation.Size = New System.Drawing.Size(733, 669)
        Me.lvExchangeDeviceInformation.TabIndex = 1
        Me.lvExchangeDeviceInformation.UseCompatibleStateImageBehavior = False
        Me.lvExchangeDeviceInformation.View = System.Windows.Forms.View.Details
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
        'FrmExchangeDevicesTestResults
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(980, 669)
        Me.Controls.Add(Me.PnlTestResults)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Name = "FrmExchangeDevicesTestResults"
        Me.Text = "Exchange Devices Test Results"
        Me.PnlTestResults.ResumeLayout(False)
        Me.SplitContainerTestResults.Panel1.ResumeLayout(False)
        Me.SplitContainerTestResults.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerTestResults, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerTestResults.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.cmdGroupTestResults.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PnlTestResults As Panel
    Friend WithEvents SplitContainerTestResults As SplitContainer
    Friend WithEvents TvTestResults As TreeView
    Friend WithEvents TTFormControlsToolTips As ToolTip
    Friend WithEvents TxtBoxTextToFind As TextBox
    Friend WithEvents cmdGroupTestResults As ContextMenuStrip
    Friend WithEvents tsmiSelectAll As ToolStripMenuItem
    Friend WithEvents tsmiCopy As ToolStripMenuItem
    Friend WithEvents BtnShowHideTVNodesTestZero As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnShowHideTVDisabledObjects As FontAwesome.Sharp.IconButton
    Friend WithEvents Panel2 As Panel
    Friend WithEvents lvExchangeDeviceInformation As ListView
    Friend WithEvents BtnShowHideTVNodesLevel5Risk As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnShowHideTVNodesLevel4Risk As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnShowHideTVNodesLevel3Risk As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnShowHideTVNodesLevel2Risk As FontAwesome.Sharp.IconButton
    Friend WithEvents BtnShowHideTVNodesLevel1Risk As FontAwesome.Sharp.IconButton
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
End Class
