<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmUserAuthentication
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmUserAuthentication))
        Me.TxtbUserName = New System.Windows.Forms.TextBox()
        Me.IconPictureBox1 = New FontAwesome.Sharp.IconPictureBox()
        Me.IconPictureBox2 = New FontAwesome.Sharp.IconPictureBox()
        Me.TxtbPassword = New System.Windows.Forms.TextBox()
        Me.CmdBtnEnter = New System.Windows.Forms.Button()
        Me.CmdBtnExit = New System.Windows.Forms.Button()
        Me.TxtbNewPassword = New System.Windows.Forms.TextBox()
        Me.IconPictureBox3 = New FontAwesome.Sharp.IconPictureBox()
        Me.TxtbConfirmPassword = New System.Windows.Forms.TextBox()
        Me.IconPictureBox4 = New FontAwesome.Sharp.IconPictureBox()
        Me.CmdBtnChangePassword = New System.Windows.Forms.Button()
        Me.CmdBtnSavePassword = New System.Windows.Forms.Button()
        CType(Me.IconPictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IconPictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IconPictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IconPictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TxtbUserName
        '
        Me.TxtbUserName.Font = New System.Drawing.Font("Consolas", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtbUserName.Location = New System.Drawing.Point(88, 3)
        Me.TxtbUserName.Name = "TxtbUserName"
        Me.TxtbUserName.Size = New System.Drawing.Size(264, 26)
        Me.TxtbUserName.TabIndex = 0
        Me.TxtbUserName.TabStop = False
        Me.TxtbUserName.Text = "Username"
        Me.TxtbUserName.Visible = False
        '
        'IconPictureBox1
        '
        Me.IconPictureBox1.BackColor = System.Drawing.Color.White
        Me.IconPictureBox1.Enabled = False
        Me.IconPictureBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.IconPictureBox1.IconChar = FontAwesome.Sharp.IconChar.UserAlt
        Me.IconPictureBox1.IconColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.IconPictureBox1.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.IconPictureBox1.IconSize = 26
        Me.IconPictureBox1.Location = New System.Drawing.Point(60, 3)
        Me.IconPictureBox1.Name = "IconPictureBox1"
        Me.IconPictureBox1.Size = New System.Drawing.Size(26, 26)
        Me.IconPictureBox1.TabIndex = 3
        Me.IconPictureBox1.TabStop = False
        Me.IconPictureBox1.Visible = False
        '
        'IconPictureBox2
        '
        Me.IconPictureBox2.BackColor = System.Drawing.Color.White
        Me.IconPictureBox2.Enabled = False
        Me.IconPictureBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.IconPictureBox2.IconChar = FontAwesome.Sharp.IconChar.Key
        Me.IconPictureBox2.IconColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.IconPictureBox2.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.IconPictureBox2.IconSize = 26
        Me.IconPictureBox2.Location = New System.Drawing.Point(60, 23)
        Me.IconPictureBox2.Name = "IconPictureBox2"
        Me.IconPictureBox2.Size = New System.Drawing.Size(26, 26)
        Me.IconPictureBox2.TabIndex = 4
        Me.IconPictureBox2.TabStop = False
        '
        'TxtbPassword
        '
        Me.TxtbPassword.Font = New System.Drawing.Font("Consolas", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtbPassword.Location = New System.Drawing.Point(88, 23)
        Me.TxtbPassword.Name = "TxtbPassword"
        Me.TxtbPassword.Size = New System.Drawing.Size(264, 26)
        Me.TxtbPassword.TabIndex = 1
        Me.TxtbPassword.Text = "Password"
        Me.TxtbPassword.UseSystemPasswordChar = True
        '
        'CmdBtnEnter
        '
        Me.CmdBtnEnter.Font = New System.Drawing.Font("Consolas", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdBtnEnter.ForeColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.CmdBtnEnter.Location = New System.Drawing.Point(12, 167)
        Me.CmdBtnEnter.Name = "CmdBtnEnter"
        Me.CmdBtnEnter.Size = New System.Drawing.Size(80, 40)
        Me.CmdBtnEnter.TabIndex = 4
        Me.CmdBtnEnter.Text = "Enter"
        Me.CmdBtnEnter.UseVisualStyleBackColor = True
        '
        'CmdBtnExit
        '
        Me.CmdBtnExit.Font = New System.Drawing.Font("Consolas", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdBtnExit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.CmdBtnExit.Location = New System.Drawing.Point(323, 167)
        Me.CmdBtnExit.Name = "CmdBtnExit"
        Me.CmdBtnExit.Size = New System.Drawing.Size(80, 40)
        Me.CmdBtnExit.TabIndex = 7
        Me.CmdBtnExit.Text = "Exit"
        Me.CmdBtnExit.UseVisualStyleBackColor = True
        '
        'TxtbNewPassword
        '
        Me.TxtbNewPassword.Font = New System.Drawing.Font("Consolas", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtbNewPassword.Location = New System.Drawing.Point(88, 68)
        Me.TxtbNewPassword.Name = "TxtbNewPassword"
        Me.TxtbNewPassword.Size = New System.Drawing.Size(264, 26)
        Me.TxtbNewPassword.TabIndex = 2
        Me.TxtbNewPassword.Text = "New Password"
        Me.TxtbNewPassword.Visible = False
        '
        'IconPictureBox3
        '
        Me.IconPictureBox3.BackColor = System.Drawing.Color.White
        Me.IconPictureBox3.Enabled = False
        Me.IconPictureBox3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.IconPictureBox3.IconChar = FontAwesome.Sharp.IconChar.Key
        Me.IconPictureBox3.IconColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.IconPictureBox3.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.IconPictureBox3.IconSize = 26
        Me.IconPictureBox3.Location = New System.Drawing.Point(60, 68)
        Me.IconPictureBox3.Name = "IconPictureBox3"
        Me.IconPictureBox3.Size = New System.Drawing.Size(26, 26)
        Me.IconPictureBox3.TabIndex = 6
        Me.IconPictureBox3.TabStop = False
        Me.IconPictureBox3.Visible = False
        '
        'TxtbConfirmPassword
        '
        Me.TxtbConfirmPassword.Font = New System.Drawing.Font("Consolas", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TxtbConfirmPassword.Location = New System.Drawing.Point(89, 103)
        Me.TxtbConfirmPassword.Name = "TxtbConfirmPassword"
        Me.TxtbConfirmPassword.Size = New System.Drawing.Size(264, 26)
        Me.TxtbConfirmPassword.TabIndex = 3
        Me.TxtbConfirmPassword.Text = "Confirm Password"
        Me.TxtbConfirmPassword.Visible = False
        '
        'IconPictureBox4
        '
        Me.IconPictureBox4.BackColor = System.Drawing.Color.White
        Me.IconPictureBox4.Enabled = False
        Me.IconPictureBox4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.IconPictureBox4.IconChar = FontAwesome.Sharp.IconChar.Key
        Me.IconPictureBox4.IconColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.IconPictureBox4.IconFont = FontAwesome.Sharp.IconFont.Auto
        Me.IconPictureBox4.IconSize = 26
        Me.IconPictureBox4.Location = New System.Drawing.Point(61, 103)
        Me.IconPictureBox4.Name = "IconPictureBox4"
        Me.IconPictureBox4.Size = New System.Drawing.Size(26, 26)
        Me.IconPictureBox4.TabIndex = 8
        Me.IconPictureBox4.TabStop = False
        Me.IconPictureBox4.Visible = False
        '
        'CmdBtnChangePassword
        '
        Me.CmdBtnChangePassword.Font = New System.Drawing.Font("Consolas", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdBtnChangePassword.ForeColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.CmdBtnChangePassword.Location = New System.Drawing.Point(98, 167)
        Me.CmdBtnChangePassword.Name = "CmdBtnChangePassword"
        Me.CmdBtnChangePassword.Size = New System.Drawing.Size(158, 40)
        Me.CmdBtnChangePassword.TabIndex = 5
        Me.CmdBtnChangePassword.Text = "Change Password"
        Me.CmdBtnChangePassword.UseVisualStyleBackColor = True
        '
        'CmdBtnSavePassword
        '
        Me.CmdBtnSavePassword.Font = New System.Drawing.Font("Consolas", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CmdBtnSavePassword.ForeColor = System.Drawing.Color.FromArgb(CType(CType(6, Byte), Integer), CType(CType(12, Byte), Integer), CType(CType(21, Byte), Integer))
        Me.CmdBtnSavePassword.Location = New System.Drawing.Point(97, 167)
        Me.CmdBtnSavePassword.Name = "CmdBtnSavePassword"
        Me.CmdBtnSavePassword.Size = New System.Drawing.Size(158, 40)
        Me.CmdBtnSavePassword.TabIndex = 6
        Me.CmdBtnSavePassword.Text = "Save Password"
        Me.CmdBtnSavePassword.UseVisualStyleBackColor = True
        '
        'FrmUserAuthentication
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(14, Byte), Integer), CType(CType(71, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(416, 232)
        Me.Controls.Add(Me.CmdBtnSavePassword)
        Me.Controls.Add(Me.CmdBtnChangePassword)
        Me.Controls.Add(Me.TxtbConfirmPassword)
        Me.Controls.Add(Me.IconPictureBox4)
        Me.Controls.Add(Me.TxtbNewPassword)
        Me.Controls.Add(Me.IconPictureBox3)
        Me.Controls.Add(Me.CmdBtnExit)
        Me.Controls.Add(Me.CmdBtnEnter)
        Me.Controls.Add(Me.TxtbPassword)
        Me.Controls.Add(Me.IconPictureBox2)
        Me.Controls.Add(Me.IconPictureBox1)
        Me.Controls.Add(Me.TxtbUserName)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Consolas", 9.75!)
        Me.ForeColor = System.Drawing.SystemColors.Window
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(432, 271)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(432, 271)
        Me.Name = "FrmUserAuthentication"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = "User Authentication"
        Me.Text = "User Authentication"
        CType(Me.IconPictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IconPictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IconPictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IconPictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TxtbUserName As System.Windows.Forms.TextBox
    Friend WithEvents IconPictureBox1 As FontAwesome.Sharp.IconPictureBox
    Friend WithEvents IconPictureBox2 As FontAwesome.Sharp.IconPictureBox
    Friend WithEvents TxtbPassword As System.Windows.Forms.TextBox
    Friend WithEvents CmdBtnEnter As System.Windows.Forms.Button
    Friend WithEvents CmdBtnExit As System.Windows.Forms.Button
    Friend WithEvents TxtbNewPassword As System.Windows.Forms.TextBox
    Friend WithEvents IconPictureBox3 As FontAwesome.Sharp.IconPictureBox
    Friend WithEvents TxtbConfirmPassword As System.Windows.Forms.TextBox
    Friend WithEvents IconPictureBox4 As FontAwesome.Sharp.IconPictureBox
    Friend WithEvents CmdBtnChangePassword As System.Windows.Forms.Button
    Friend WithEvents CmdBtnSavePassword As System.Windows.Forms.Button
End Class
