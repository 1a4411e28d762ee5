<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmApplicationInformation
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmApplicationInformation))
        lblCopyRight = New Label()
        lblAbout = New Label()
        llblLicences = New LinkLabel()
        BtnCloseFrmApplicationInformation = New Button()
        lblAppDescription = New Label()
        pnlLicences = New Panel()
        TableLayoutPanel1 = New TableLayoutPanel()
        pnlLicences.SuspendLayout()
        TableLayoutPanel1.SuspendLayout()
        SuspendLayout()
        ' 
        ' lblCopyRight
        ' 
        lblCopyRight.AutoSize = True
        lblCopyRight.BackColor = Color.Transparent
        lblCopyRight.Dock = DockStyle.Left
        lblCopyRight.Font = New Font("Consolas", 12F)
        lblCopyRight.ForeColor = Color.FromArgb(CByte(242), CByte(251), CByte(239))
        lblCopyRight.Location = New Point(8, 29)
        lblCopyRight.Name = "lblCopyRight"
        lblCopyRight.Size = New Size(90, 29)
        lblCopyRight.TabIndex = 0
        lblCopyRight.Text = "CopyRight"
        lblCopyRight.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' lblAbout
        ' 
        lblAbout.AutoSize = True
        lblAbout.BackColor = Color.Transparent
        lblAbout.Dock = DockStyle.Left
        lblAbout.Font = New Font("Consolas", 9.75F, FontStyle.Bold Or FontStyle.Underline, GraphicsUnit.Point, CByte(0))
        lblAbout.ForeColor = Color.FromArgb(CByte(242), CByte(251), CByte(239))
        lblAbout.Location = New Point(8, 58)
        lblAbout.Name = "lblAbout"
        lblAbout.Size = New Size(140, 29)
        lblAbout.TabIndex = 0
        lblAbout.Tag = "This software uses:"
        lblAbout.Text = "This software uses:"
        lblAbout.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' llblLicences
        ' 
        llblLicences.AutoSize = True
        llblLicences.BackColor = Color.Transparent
        llblLicences.Cursor = Cursors.Default
        llblLicences.Font = New Font("Consolas", 9.75F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        llblLicences.LinkColor = Color.FromArgb(CByte(192), CByte(192), CByte(255))
        llblLicences.Location = New Point(3, 0)
        llblLicences.Name = "llblLicences"
        llblLicences.Size = New Size(63, 15)
        llblLicences.TabIndex = 1
        llblLicences.TabStop = True
        llblLicences.Text = "Licences"
        ' 
        ' BtnCloseFrmApplicationInformation
        ' 
        BtnCloseFrmApplicationInformation.BackColor = Color.FromArgb(CByte(224), CByte(224), CByte(224))
        BtnCloseFrmApplicationInformation.Dock = DockStyle.Right
        BtnCloseFrmApplicationInformation.ForeColor = Color.Black
        BtnCloseFrmApplicationInformation.Location = New Point(467, 389)
        BtnCloseFrmApplicationInformation.Name = "BtnCloseFrmApplicationInformation"
        BtnCloseFrmApplicationInformation.Size = New Size(85, 28)
        BtnCloseFrmApplicationInformation.TabIndex = 2
        BtnCloseFrmApplicationInformation.Tag = "Close"
        BtnCloseFrmApplicationInformation.Text = "&Close"
        BtnCloseFrmApplicationInformation.UseVisualStyleBackColor = False
        ' 
        ' lblAppDescription
        ' 
        lblAppDescription.AutoSize = True
        lblAppDescription.Dock = DockStyle.Fill
        lblAppDescription.Font = New Font("Consolas", 14.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        lblAppDescription.Location = New Point(8, 0)
        lblAppDescription.Name = "lblAppDescription"
        lblAppDescription.Size = New Size(544, 29)
        lblAppDescription.TabIndex = 0
        lblAppDescription.Tag = "Active Directory Security Assessment and Audit"
        lblAppDescription.Text = "Active Directory Security Assessment and Audit"
        lblAppDescription.TextAlign = ContentAlignment.MiddleCenter
        ' 
        ' pnlLicences
        ' 
        pnlLicences.AutoScroll = True
        pnlLicences.BackColor = Color.Transparent
        pnlLicences.Controls.Add(llblLicences)
        pnlLicences.Dock = DockStyle.Fill
        pnlLicences.Location = New Point(8, 90)
        pnlLicences.Name = "pnlLicences"
        pnlLicences.Size = New Size(544, 293)
        pnlLicences.TabIndex = 3
        ' 
        ' TableLayoutPanel1
        ' 
        TableLayoutPanel1.BackColor = Color.Transparent
        TableLayoutPanel1.ColumnCount = 3
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 98F))
        TableLayoutPanel1.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 1F))
        TableLayoutPanel1.Controls.Add(pnlLicences, 1, 3)
        TableLayoutPanel1.Controls.Add(lblAppDescription, 1, 0)
        TableLayoutPanel1.Controls.Add(BtnCloseFrmApplicationInformation, 1, 4)
        TableLayoutPanel1.Controls.Add(lblCopyRight, 1, 1)
        TableLayoutPanel1.Controls.Add(lblAbout, 1, 2)
        TableLayoutPanel1.Dock = DockStyle.Fill
        TableLayoutPanel1.Location = New Point(0, 0)
        TableLayoutPanel1.Name = "TableLayoutPanel1"
        TableLayoutPanel1.RowCount = 6
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 7F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 7F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 7F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 70F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 8F))
        TableLayoutPanel1.RowStyles.Add(New RowStyle(SizeType.Percent, 1F))
        TableLayoutPanel1.Size = New Size(562, 428)
        TableLayoutPanel1.TabIndex = 4
        ' 
        ' FrmApplicationInformation
        ' 
        AutoScaleDimensions = New SizeF(96F, 96F)
        AutoScaleMode = AutoScaleMode.Dpi
        BackColor = Color.MidnightBlue
        BackgroundImage = My.Resources.Resources.ADSecurityBlackLogo_Small_PNG
        BackgroundImageLayout = ImageLayout.Center
        ClientSize = New Size(562, 428)
        Controls.Add(TableLayoutPanel1)
        Cursor = Cursors.Default
        DoubleBuffered = True
        Font = New Font("Consolas", 9.75F)
        ForeColor = Color.FromArgb(CByte(242), CByte(251), CByte(239))
        FormBorderStyle = FormBorderStyle.None
        Icon = CType(resources.GetObject("$this.Icon"), Icon)
        Name = "FrmApplicationInformation"
        Opacity = 0.8R
        StartPosition = FormStartPosition.CenterScreen
        pnlLicences.ResumeLayout(False)
        pnlLicences.PerformLayout()
        TableLayoutPanel1.ResumeLayout(False)
        TableLayoutPanel1.PerformLayout()
        ResumeLayout(False)
    End Sub

    Friend WithEvents lblCopyRight As System.Windows.Forms.Label
    Friend WithEvents lblAbout As System.Windows.Forms.Label
    Friend WithEvents llblLicences As System.Windows.Forms.LinkLabel
    Friend WithEvents BtnCloseFrmApplicationInformation As System.Windows.Forms.Button
    Friend WithEvents lblAppDescription As Label
    Friend WithEvents pnlLicences As Panel
    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
End Class
