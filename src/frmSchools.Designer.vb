<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSchools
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DataGridSchools = New System.Windows.Forms.DataGridView()
        Me.colIsSelected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colRegionName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSchoolCode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSchoolName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSchoolID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnAll = New System.Windows.Forms.Button()
        Me.btnNone = New System.Windows.Forms.Button()
        CType(Me.DataGridSchools, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridSchools
        '
        Me.DataGridSchools.AllowUserToAddRows = False
        Me.DataGridSchools.AllowUserToDeleteRows = False
        Me.DataGridSchools.AllowUserToResizeColumns = False
        Me.DataGridSchools.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridSchools.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridSchools.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridSchools.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIsSelected, Me.colRegionName, Me.colSchoolCode, Me.colSchoolName, Me.colSchoolID})
        Me.DataGridSchools.Location = New System.Drawing.Point(11, 57)
        Me.DataGridSchools.MultiSelect = False
        Me.DataGridSchools.Name = "DataGridSchools"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridSchools.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridSchools.RowHeadersVisible = False
        Me.DataGridSchools.Size = New System.Drawing.Size(581, 310)
        Me.DataGridSchools.TabIndex = 0
        '
        'colIsSelected
        '
        Me.colIsSelected.DataPropertyName = "IsSelected"
        Me.colIsSelected.HeaderText = "Selected"
        Me.colIsSelected.Name = "colIsSelected"
        Me.colIsSelected.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colIsSelected.Width = 60
        '
        'colRegionName
        '
        Me.colRegionName.DataPropertyName = "RegionName"
        Me.colRegionName.HeaderText = "Region"
        Me.colRegionName.Name = "colRegionName"
        Me.colRegionName.ReadOnly = True
        Me.colRegionName.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colRegionName.Width = 200
        '
        'colSchoolCode
        '
        Me.colSchoolCode.DataPropertyName = "SchoolCode"
        Me.colSchoolCode.HeaderText = "Code"
        Me.colSchoolCode.Name = "colSchoolCode"
        Me.colSchoolCode.ReadOnly = True
        Me.colSchoolCode.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colSchoolCode.Width = 70
        '
        'colSchoolName
        '
        Me.colSchoolName.DataPropertyName = "SchoolName"
        Me.colSchoolName.HeaderText = "School Name"
        Me.colSchoolName.Name = "colSchoolName"
        Me.colSchoolName.ReadOnly = True
        Me.colSchoolName.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colSchoolName.Width = 230
        '
        'colSchoolID
        '
        Me.colSchoolID.DataPropertyName = "SchoolId"
        Me.colSchoolID.HeaderText = "SchoolID"
        Me.colSchoolID.Name = "colSchoolID"
        Me.colSchoolID.ReadOnly = True
        Me.colSchoolID.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colSchoolID.Visible = False
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.SystemColors.Info
        Me.lblInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Padding = New System.Windows.Forms.Padding(3)
        Me.lblInfo.Size = New System.Drawing.Size(580, 41)
        Me.lblInfo.TabIndex = 17
        Me.lblInfo.Text = "Text in code"
        '
        'btnSave
        '
        Me.btnSave.Image = My.Resources.Resources.GreenCheckmark_24
        Me.btnSave.Location = New System.Drawing.Point(470, 373)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(58, 62)
        Me.btnSave.TabIndex = 19
        Me.btnSave.Text = "Save"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnSave.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Image = My.Resources.Resources.ExitForm_24
        Me.btnCancel.Location = New System.Drawing.Point(534, 373)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(58, 62)
        Me.btnCancel.TabIndex = 18
        Me.btnCancel.Text = "Exit"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnAll
        '
        Me.btnAll.Location = New System.Drawing.Point(12, 373)
        Me.btnAll.Name = "btnAll"
        Me.btnAll.Size = New System.Drawing.Size(43, 23)
        Me.btnAll.TabIndex = 23
        Me.btnAll.Text = "All"
        Me.btnAll.UseVisualStyleBackColor = True
        '
        'btnNone
        '
        Me.btnNone.Location = New System.Drawing.Point(57, 373)
        Me.btnNone.Name = "btnNone"
        Me.btnNone.Size = New System.Drawing.Size(43, 23)
        Me.btnNone.TabIndex = 24
        Me.btnNone.Text = "None"
        Me.btnNone.UseVisualStyleBackColor = True
        '
        'frmSchools
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(605, 447)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnNone)
        Me.Controls.Add(Me.btnAll)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.DataGridSchools)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSchools"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select/Approve Schools"
        CType(Me.DataGridSchools, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridSchools As DataGridView
    Friend WithEvents lblInfo As Label
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnAll As Button
    Friend WithEvents btnNone As Button
    Friend WithEvents colIsSelected As DataGridViewCheckBoxColumn
    Friend WithEvents colRegionName As DataGridViewTextBoxColumn
    Friend WithEvents colSchoolCode As DataGridViewTextBoxColumn
    Friend WithEvents colSchoolName As DataGridViewTextBoxColumn
    Friend WithEvents colSchoolID As DataGridViewTextBoxColumn
End Class
