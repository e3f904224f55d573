<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTracking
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
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.cmbTracking = New System.Windows.Forms.ComboBox()
        Me.lblChooseTrackingItem = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Image = My.Resources.Resources.ExitForm_24
        Me.btnCancel.Location = New System.Drawing.Point(465, 175)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(58, 62)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "Exit"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnCancel.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.SystemColors.Info
        Me.lblInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Padding = New System.Windows.Forms.Padding(3)
        Me.lblInfo.Size = New System.Drawing.Size(511, 99)
        Me.lblInfo.TabIndex = 16
        Me.lblInfo.Text = "Text in code"
        '
        'cmbTracking
        '
        Me.cmbTracking.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTracking.FormattingEnabled = True
        Me.cmbTracking.Location = New System.Drawing.Point(42, 146)
        Me.cmbTracking.Name = "cmbTracking"
        Me.cmbTracking.Size = New System.Drawing.Size(390, 21)
        Me.cmbTracking.TabIndex = 17
        '
        'lblChooseTrackingItem
        '
        Me.lblChooseTrackingItem.AutoSize = True
        Me.lblChooseTrackingItem.Location = New System.Drawing.Point(40, 130)
        Me.lblChooseTrackingItem.Name = "lblChooseTrackingItem"
        Me.lblChooseTrackingItem.Size = New System.Drawing.Size(120, 13)
        Me.lblChooseTrackingItem.TabIndex = 18
        Me.lblChooseTrackingItem.Text = "Choose a Tracking Item"
        '
        'frmTracking
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(535, 249)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblChooseTrackingItem)
        Me.Controls.Add(Me.cmbTracking)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTracking"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Child Tracking"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents cmbTracking As System.Windows.Forms.ComboBox
    Friend WithEvents lblChooseTrackingItem As Label
End Class
