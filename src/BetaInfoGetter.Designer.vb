<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BetaInfoGetter
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtBetaKey = New System.Windows.Forms.TextBox()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.lblUsername = New System.Windows.Forms.Label()
        Me.lblBetaKey = New System.Windows.Forms.Label()
        Me.btnProceed = New System.Windows.Forms.Button()
        Me.grpInfos = New System.Windows.Forms.GroupBox()
        Me.chkSave = New System.Windows.Forms.CheckBox()
        Me.btnExit = New System.Windows.Forms.Button()
        Me.grpInfos.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtBetaKey
        '
        Me.txtBetaKey.Location = New System.Drawing.Point(18, 86)
        Me.txtBetaKey.Name = "txtBetaKey"
        Me.txtBetaKey.Size = New System.Drawing.Size(253, 21)
        Me.txtBetaKey.TabIndex = 0
        '
        'txtUsername
        '
        Me.txtUsername.Location = New System.Drawing.Point(18, 37)
        Me.txtUsername.Name = "txtUsername"
        Me.txtUsername.Size = New System.Drawing.Size(145, 21)
        Me.txtUsername.TabIndex = 1
        '
        'lblUsername
        '
        Me.lblUsername.AutoSize = True
        Me.lblUsername.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUsername.Location = New System.Drawing.Point(15, 21)
        Me.lblUsername.Name = "lblUsername"
        Me.lblUsername.Size = New System.Drawing.Size(65, 13)
        Me.lblUsername.TabIndex = 2
        Me.lblUsername.Text = "Username"
        '
        'lblBetaKey
        '
        Me.lblBetaKey.AutoSize = True
        Me.lblBetaKey.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBetaKey.Location = New System.Drawing.Point(15, 70)
        Me.lblBetaKey.Name = "lblBetaKey"
        Me.lblBetaKey.Size = New System.Drawing.Size(57, 13)
        Me.lblBetaKey.TabIndex = 3
        Me.lblBetaKey.Text = "Beta Key"
        '
        'btnProceed
        '
        Me.btnProceed.Location = New System.Drawing.Point(230, 151)
        Me.btnProceed.Name = "btnProceed"
        Me.btnProceed.Size = New System.Drawing.Size(81, 23)
        Me.btnProceed.TabIndex = 4
        Me.btnProceed.Text = "Proceed"
        Me.btnProceed.UseVisualStyleBackColor = True
        '
        'grpInfos
        '
        Me.grpInfos.Controls.Add(Me.txtBetaKey)
        Me.grpInfos.Controls.Add(Me.txtUsername)
        Me.grpInfos.Controls.Add(Me.lblUsername)
        Me.grpInfos.Controls.Add(Me.lblBetaKey)
        Me.grpInfos.Location = New System.Drawing.Point(12, 12)
        Me.grpInfos.Name = "grpInfos"
        Me.grpInfos.Size = New System.Drawing.Size(299, 124)
        Me.grpInfos.TabIndex = 5
        Me.grpInfos.TabStop = False
        Me.grpInfos.Text = "Beta Information"
        '
        'chkSave
        '
        Me.chkSave.AutoSize = True
        Me.chkSave.Checked = True
        Me.chkSave.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSave.Location = New System.Drawing.Point(12, 151)
        Me.chkSave.Name = "chkSave"
        Me.chkSave.Size = New System.Drawing.Size(133, 17)
        Me.chkSave.TabIndex = 6
        Me.chkSave.Text = "Save on this computer"
        Me.chkSave.UseVisualStyleBackColor = True
        '
        'btnExit
        '
        Me.btnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnExit.Location = New System.Drawing.Point(166, 151)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(58, 23)
        Me.btnExit.TabIndex = 7
        Me.btnExit.Text = "Exit"
        Me.btnExit.UseVisualStyleBackColor = True
        '
        'BetaInfoGetter
        '
        Me.AcceptButton = Me.btnProceed
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnExit
        Me.ClientSize = New System.Drawing.Size(322, 184)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.chkSave)
        Me.Controls.Add(Me.grpInfos)
        Me.Controls.Add(Me.btnProceed)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "BetaInfoGetter"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TV3D 6.5 Beta Information Getter"
        Me.grpInfos.ResumeLayout(False)
        Me.grpInfos.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtBetaKey As System.Windows.Forms.TextBox
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents lblUsername As System.Windows.Forms.Label
    Friend WithEvents lblBetaKey As System.Windows.Forms.Label
    Friend WithEvents btnProceed As System.Windows.Forms.Button
    Friend WithEvents grpInfos As System.Windows.Forms.GroupBox
    Friend WithEvents chkSave As System.Windows.Forms.CheckBox
    Friend WithEvents btnExit As System.Windows.Forms.Button
End Class
