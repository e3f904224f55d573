<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmClassrooms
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
        Me.DataGridClassrooms = New System.Windows.Forms.DataGridView()
        Me.colIsSelected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.colClassroomName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colClassroomID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnAll = New System.Windows.Forms.Button()
        Me.btnNone = New System.Windows.Forms.Button()
        CType(Me.DataGridClassrooms, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridClassrooms
        '
        Me.DataGridClassrooms.AllowUserToAddRows = False
        Me.DataGridClassrooms.AllowUserToDeleteRows = False
        Me.DataGridClassrooms.AllowUserToResizeColumns = False
        Me.DataGridClassrooms.AllowUserToResizeRows = False
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridClassrooms.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridClassrooms.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridClassrooms.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIsSelected, Me.colClassroomName, Me.colClassroomID})
        Me.DataGridClassrooms.Location = New System.Drawing.Point(12, 80)
        Me.DataGridClassrooms.MultiSelect = False
        Me.DataGridClassrooms.Name = "DataGridClassrooms"
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridClassrooms.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridClassrooms.RowHeadersVisible = False
        Me.DataGridClassrooms.RowHeadersWidth = 51
        Me.DataGridClassrooms.Size = New System.Drawing.Size(419, 310)
        Me.DataGridClassrooms.TabIndex = 0
        '
        'colIsSelected
        '
        Me.colIsSelected.DataPropertyName = "IsSelected"
        Me.colIsSelected.HeaderText = "Selected"
        Me.colIsSelected.MinimumWidth = 6
        Me.colIsSelected.Name = "colIsSelected"
        Me.colIsSelected.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.colIsSelected.Width = 60
        '
        'colClassroomName
        '
        Me.colClassroomName.DataPropertyName = "ClassroomName"
        Me.colClassroomName.HeaderText = "Classroom"
        Me.colClassroomName.MinimumWidth = 6
        Me.colClassroomName.Name = "colClassroomName"
        Me.colClassroomName.ReadOnly = True
        Me.colClassroomName.Width = 340
        '
        'colClassroomID
        '
        Me.colClassroomID.DataPropertyName = "WorkAreaId"
        Me.colClassroomID.HeaderText = "ClassroomID"
        Me.colClassroomID.MinimumWidth = 6
        Me.colClassroomID.Name = "colClassroomID"
        Me.colClassroomID.ReadOnly = True
        Me.colClassroomID.Visible = False
        Me.colClassroomID.Width = 125
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.SystemColors.Info
        Me.lblInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Padding = New System.Windows.Forms.Padding(3, 3, 3, 3)
        Me.lblInfo.Size = New System.Drawing.Size(419, 59)
        Me.lblInfo.TabIndex = 17
        Me.lblInfo.Text = "Text in code"
        '
        'btnSave
        '
        Me.btnSave.Image = My.Resources.Resources.GreenCheckmark_24
        Me.btnSave.Location = New System.Drawing.Point(309, 396)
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
        Me.btnCancel.Location = New System.Drawing.Point(373, 396)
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
        Me.btnAll.Location = New System.Drawing.Point(11, 396)
        Me.btnAll.Name = "btnAll"
        Me.btnAll.Size = New System.Drawing.Size(43, 23)
        Me.btnAll.TabIndex = 23
        Me.btnAll.Text = "All"
        Me.btnAll.UseVisualStyleBackColor = True
        '
        'btnNone
        '
        Me.btnNone.Location = New System.Drawing.Point(61, 396)
        Me.btnNone.Name = "btnNone"
        Me.btnNone.Size = New System.Drawing.Size(43, 23)
        Me.btnNone.TabIndex = 24
        Me.btnNone.Text = "None"
        Me.btnNone.UseVisualStyleBackColor = True
        '
        'frmClassrooms
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(443, 470)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnNone)
        Me.Controls.Add(Me.btnAll)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.DataGridClassrooms)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmClassrooms"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Select Classrooms for:"
        CType(Me.DataGridClassrooms, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DataGridClassrooms As DataGridView
    Friend WithEvents lblInfo As Label
    Friend WithEvents btnCancel As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnAll As Button
    Friend WithEvents btnNone As Button
    Friend WithEvents colIsSelected As DataGridViewCheckBoxColumn
    Friend WithEvents colClassroomName As DataGridViewTextBoxColumn
    Friend WithEvents colClassroomID As DataGridViewTextBoxColumn
End Class
