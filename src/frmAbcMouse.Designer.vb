<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbcMouse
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAbcMouse))
        Me.ProgBar1 = New System.Windows.Forms.ProgressBar()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblProgBar = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lblBack2 = New System.Windows.Forms.Label()
        Me.linkKotMainEntryPoint = New System.Windows.Forms.LinkLabel()
        Me.linkKotLoginHelp = New System.Windows.Forms.LinkLabel()
        Me.lblBack3 = New System.Windows.Forms.Label()
        Me.lblZalnevelSchool = New System.Windows.Forms.Label()
        Me.lblDbVersionInfo = New System.Windows.Forms.Label()
        Me.lblProgramVersion = New System.Windows.Forms.Label()
        Me.lblUserInfo = New System.Windows.Forms.Label()
        Me.btnSchools = New System.Windows.Forms.Button()
        Me.btnTracking = New System.Windows.Forms.Button()
        Me.picAbcMouse = New System.Windows.Forms.PictureBox()
        Me.btnTransmit = New System.Windows.Forms.Button()
        Me.btnNotepad = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblTransmitForSchool = New System.Windows.Forms.Label()
        Me.btnClassrooms = New System.Windows.Forms.Button()
        Me.lblBack1 = New System.Windows.Forms.Label()
        CType(Me.picAbcMouse, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ProgBar1
        '
        Me.ProgBar1.Location = New System.Drawing.Point(75, 226)
        Me.ProgBar1.Name = "ProgBar1"
        Me.ProgBar1.Size = New System.Drawing.Size(264, 14)
        Me.ProgBar1.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgBar1.TabIndex = 9
        '
        'lblUserName
        '
        Me.lblUserName.AutoSize = True
        Me.lblUserName.BackColor = System.Drawing.SystemColors.Control
        Me.lblUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserName.Location = New System.Drawing.Point(57, 66)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(45, 16)
        Me.lblUserName.TabIndex = 3
        Me.lblUserName.Text = "Email:"
        '
        'txtPassword
        '
        Me.txtPassword.BackColor = System.Drawing.Color.White
        Me.txtPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(108, 91)
        Me.txtPassword.MaxLength = 16
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(130, 22)
        Me.txtPassword.TabIndex = 6
        '
        'lblProgBar
        '
        Me.lblProgBar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgBar.Location = New System.Drawing.Point(75, 204)
        Me.lblProgBar.Name = "lblProgBar"
        Me.lblProgBar.Size = New System.Drawing.Size(264, 19)
        Me.lblProgBar.TabIndex = 8
        Me.lblProgBar.Text = "lblProgBar"
        Me.lblProgBar.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtUserName
        '
        Me.txtUserName.BackColor = System.Drawing.Color.White
        Me.txtUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtUserName.Location = New System.Drawing.Point(108, 63)
        Me.txtUserName.MaxLength = 50
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.Size = New System.Drawing.Size(266, 22)
        Me.txtUserName.TabIndex = 4
        '
        'lblPassword
        '
        Me.lblPassword.AutoSize = True
        Me.lblPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPassword.Location = New System.Drawing.Point(32, 94)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(71, 16)
        Me.lblPassword.TabIndex = 5
        Me.lblPassword.Text = "Password:"
        '
        'lblBack2
        '
        Me.lblBack2.BackColor = System.Drawing.SystemColors.Control
        Me.lblBack2.Location = New System.Drawing.Point(17, 43)
        Me.lblBack2.Name = "lblBack2"
        Me.lblBack2.Size = New System.Drawing.Size(383, 262)
        Me.lblBack2.TabIndex = 2
        '
        'linkKotMainEntryPoint
        '
        Me.linkKotMainEntryPoint.AutoSize = True
        Me.linkKotMainEntryPoint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.linkKotMainEntryPoint.Location = New System.Drawing.Point(147, 263)
        Me.linkKotMainEntryPoint.Name = "linkKotMainEntryPoint"
        Me.linkKotMainEntryPoint.Size = New System.Drawing.Size(106, 13)
        Me.linkKotMainEntryPoint.TabIndex = 10
        Me.linkKotMainEntryPoint.TabStop = True
        Me.linkKotMainEntryPoint.Text = "www.abcmouse.com"
        '
        'linkKotLoginHelp
        '
        Me.linkKotLoginHelp.AutoSize = True
        Me.linkKotLoginHelp.Location = New System.Drawing.Point(110, 281)
        Me.linkKotLoginHelp.Name = "linkKotLoginHelp"
        Me.linkKotLoginHelp.Size = New System.Drawing.Size(183, 13)
        Me.linkKotLoginHelp.TabIndex = 11
        Me.linkKotLoginHelp.TabStop = True
        Me.linkKotLoginHelp.Text = "www.abcmouse.com/forgotpassword"
        '
        'lblBack3
        '
        Me.lblBack3.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.lblBack3.Location = New System.Drawing.Point(394, 38)
        Me.lblBack3.Name = "lblBack3"
        Me.lblBack3.Size = New System.Drawing.Size(203, 272)
        Me.lblBack3.TabIndex = 12
        '
        'lblZalnevelSchool
        '
        Me.lblZalnevelSchool.BackColor = System.Drawing.SystemColors.Control
        Me.lblZalnevelSchool.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblZalnevelSchool.ForeColor = System.Drawing.Color.FromArgb(CType(CType(5, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(108, Byte), Integer))
        Me.lblZalnevelSchool.Location = New System.Drawing.Point(12, 9)
        Me.lblZalnevelSchool.Name = "lblZalnevelSchool"
        Me.lblZalnevelSchool.Size = New System.Drawing.Size(585, 23)
        Me.lblZalnevelSchool.TabIndex = 0
        Me.lblZalnevelSchool.Text = "Sample School - Main Campus 001"
        Me.lblZalnevelSchool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblDbVersionInfo
        '
        Me.lblDbVersionInfo.AutoSize = True
        Me.lblDbVersionInfo.Location = New System.Drawing.Point(12, 349)
        Me.lblDbVersionInfo.Name = "lblDbVersionInfo"
        Me.lblDbVersionInfo.Size = New System.Drawing.Size(84, 13)
        Me.lblDbVersionInfo.TabIndex = 15
        Me.lblDbVersionInfo.Text = "lblDbVersionInfo"
        '
        'lblProgramVersion
        '
        Me.lblProgramVersion.AutoSize = True
        Me.lblProgramVersion.Location = New System.Drawing.Point(12, 364)
        Me.lblProgramVersion.Name = "lblProgramVersion"
        Me.lblProgramVersion.Size = New System.Drawing.Size(91, 13)
        Me.lblProgramVersion.TabIndex = 16
        Me.lblProgramVersion.Text = "lblProgramVersion"
        '
        'lblUserInfo
        '
        Me.lblUserInfo.AutoSize = True
        Me.lblUserInfo.Location = New System.Drawing.Point(12, 334)
        Me.lblUserInfo.Name = "lblUserInfo"
        Me.lblUserInfo.Size = New System.Drawing.Size(57, 13)
        Me.lblUserInfo.TabIndex = 17
        Me.lblUserInfo.Text = "lblUserInfo"
        '
        'btnSchools
        '
        Me.btnSchools.Image = My.Resources.Resources.School_24
        Me.btnSchools.Location = New System.Drawing.Point(283, 319)
        Me.btnSchools.Name = "btnSchools"
        Me.btnSchools.Size = New System.Drawing.Size(74, 62)
        Me.btnSchools.TabIndex = 19
        Me.btnSchools.Text = "Schools"
        Me.btnSchools.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnSchools.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnSchools.UseVisualStyleBackColor = True
        '
        'btnTracking
        '
        Me.btnTracking.Image = My.Resources.Resources.List_24
        Me.btnTracking.Location = New System.Drawing.Point(443, 319)
        Me.btnTracking.Name = "btnTracking"
        Me.btnTracking.Size = New System.Drawing.Size(74, 62)
        Me.btnTracking.TabIndex = 18
        Me.btnTracking.Text = "Tracking"
        Me.btnTracking.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnTracking.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnTracking.UseVisualStyleBackColor = True
        '
        'picAbcMouse
        '
        Me.picAbcMouse.Image = My.Resources.Resources.ABCMouse
        Me.picAbcMouse.Location = New System.Drawing.Point(399, 43)
        Me.picAbcMouse.Name = "picAbcMouse"
        Me.picAbcMouse.Size = New System.Drawing.Size(193, 262)
        Me.picAbcMouse.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picAbcMouse.TabIndex = 14
        Me.picAbcMouse.TabStop = False
        '
        'btnTransmit
        '
        Me.btnTransmit.Image = My.Resources.Resources.WorldUpload_24
        Me.btnTransmit.Location = New System.Drawing.Point(75, 139)
        Me.btnTransmit.Name = "btnTransmit"
        Me.btnTransmit.Size = New System.Drawing.Size(74, 62)
        Me.btnTransmit.TabIndex = 7
        Me.btnTransmit.Text = "Transmit"
        Me.btnTransmit.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnTransmit.UseVisualStyleBackColor = True
        '
        'btnNotepad
        '
        Me.btnNotepad.Image = My.Resources.Resources.TextDocument_24
        Me.btnNotepad.Location = New System.Drawing.Point(203, 319)
        Me.btnNotepad.Name = "btnNotepad"
        Me.btnNotepad.Size = New System.Drawing.Size(74, 62)
        Me.btnNotepad.TabIndex = 13
        Me.btnNotepad.Text = "Notepad"
        Me.btnNotepad.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnNotepad.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnNotepad.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Image = My.Resources.Resources.ExitForm_24
        Me.btnCancel.Location = New System.Drawing.Point(523, 319)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(74, 62)
        Me.btnCancel.TabIndex = 14
        Me.btnCancel.Text = "Exit"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblTransmitForSchool
        '
        Me.lblTransmitForSchool.AutoSize = True
        Me.lblTransmitForSchool.Location = New System.Drawing.Point(157, 163)
        Me.lblTransmitForSchool.Name = "lblTransmitForSchool"
        Me.lblTransmitForSchool.Size = New System.Drawing.Size(25, 13)
        Me.lblTransmitForSchool.TabIndex = 20
        Me.lblTransmitForSchool.Text = "For:"
        '
        'btnClassrooms
        '
        Me.btnClassrooms.Image = My.Resources.Resources.School_24
        Me.btnClassrooms.Location = New System.Drawing.Point(363, 319)
        Me.btnClassrooms.Name = "btnClassrooms"
        Me.btnClassrooms.Size = New System.Drawing.Size(74, 62)
        Me.btnClassrooms.TabIndex = 21
        Me.btnClassrooms.Text = "Classrooms"
        Me.btnClassrooms.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnClassrooms.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnClassrooms.UseVisualStyleBackColor = True
        '
        'lblBack1
        '
        Me.lblBack1.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(198, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.lblBack1.Location = New System.Drawing.Point(12, 38)
        Me.lblBack1.Name = "lblBack1"
        Me.lblBack1.Size = New System.Drawing.Size(392, 272)
        Me.lblBack1.TabIndex = 1
        '
        'frmAbcMouse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(609, 391)
        Me.Controls.Add(Me.btnClassrooms)
        Me.Controls.Add(Me.lblTransmitForSchool)
        Me.Controls.Add(Me.btnSchools)
        Me.Controls.Add(Me.btnTracking)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.lblUserInfo)
        Me.Controls.Add(Me.lblProgramVersion)
        Me.Controls.Add(Me.lblDbVersionInfo)
        Me.Controls.Add(Me.lblZalnevelSchool)
        Me.Controls.Add(Me.linkKotMainEntryPoint)
        Me.Controls.Add(Me.linkKotLoginHelp)
        Me.Controls.Add(Me.picAbcMouse)
        Me.Controls.Add(Me.lblBack3)
        Me.Controls.Add(Me.ProgBar1)
        Me.Controls.Add(Me.lblUserName)
        Me.Controls.Add(Me.lblProgBar)
        Me.Controls.Add(Me.btnTransmit)
        Me.Controls.Add(Me.lblPassword)
        Me.Controls.Add(Me.lblBack2)
        Me.Controls.Add(Me.lblBack1)
        Me.Controls.Add(Me.btnNotepad)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbcMouse"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Zalnevel - ABC Mouse - Connector"
        CType(Me.picAbcMouse, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnTransmit As System.Windows.Forms.Button
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblUserName As System.Windows.Forms.Label
    Friend WithEvents ProgBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgBar As System.Windows.Forms.Label
    Friend WithEvents btnNotepad As System.Windows.Forms.Button
    Friend WithEvents lblBack2 As System.Windows.Forms.Label
    Friend WithEvents linkKotMainEntryPoint As System.Windows.Forms.LinkLabel
    Friend WithEvents linkKotLoginHelp As System.Windows.Forms.LinkLabel
    Friend WithEvents picAbcMouse As System.Windows.Forms.PictureBox
    Friend WithEvents lblBack3 As System.Windows.Forms.Label
    Friend WithEvents lblZalnevelSchool As System.Windows.Forms.Label
    Friend WithEvents lblDbVersionInfo As System.Windows.Forms.Label
    Friend WithEvents lblProgramVersion As System.Windows.Forms.Label
    Friend WithEvents lblUserInfo As System.Windows.Forms.Label
    Friend WithEvents btnTracking As System.Windows.Forms.Button
    Friend WithEvents btnSchools As System.Windows.Forms.Button
    Friend WithEvents lblTransmitForSchool As System.Windows.Forms.Label
    Friend WithEvents btnClassrooms As System.Windows.Forms.Button
    Friend WithEvents lblBack1 As System.Windows.Forms.Label
End Class
