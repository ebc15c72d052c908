<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUnlockWizard
    Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		Try
			If disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(disposing)
		End Try
	End Sub
	
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.frmWarning = New System.Windows.Forms.GroupBox()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.frmDeactivationResults = New System.Windows.Forms.GroupBox()
        Me.lblDeactivationResults = New System.Windows.Forms.Label()
        Me.frmUserIDAndPassword = New System.Windows.Forms.GroupBox()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.lblUserName = New System.Windows.Forms.Label()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.optDeactivateNoInternet = New System.Windows.Forms.RadioButton()
        Me.cmdCopy = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.optDeactivateInternet = New System.Windows.Forms.RadioButton()
        Me.frmDeactivationType = New System.Windows.Forms.GroupBox()
        Me.imgAbout = New System.Windows.Forms.PictureBox()
        Me.frmWarning.SuspendLayout()
        Me.frmDeactivationResults.SuspendLayout()
        Me.frmUserIDAndPassword.SuspendLayout()
        Me.frmDeactivationType.SuspendLayout()
        CType(Me.imgAbout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtUserName
        '
        Me.txtUserName.AcceptsReturn = True
        Me.txtUserName.BackColor = System.Drawing.SystemColors.Window
        Me.txtUserName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUserName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUserName.Location = New System.Drawing.Point(168, 37)
        Me.txtUserName.MaxLength = 0
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtUserName.Size = New System.Drawing.Size(224, 23)
        Me.txtUserName.TabIndex = 5
        '
        'frmWarning
        '
        Me.frmWarning.BackColor = System.Drawing.SystemColors.Control
        Me.frmWarning.Controls.Add(Me.lblWarning)
        Me.frmWarning.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmWarning.Location = New System.Drawing.Point(95, 14)
        Me.frmWarning.Name = "frmWarning"
        Me.frmWarning.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmWarning.Size = New System.Drawing.Size(542, 250)
        Me.frmWarning.TabIndex = 21
        Me.frmWarning.TabStop = False
        Me.frmWarning.Text = "warning"
        '
        'lblWarning
        '
        Me.lblWarning.BackColor = System.Drawing.SystemColors.Control
        Me.lblWarning.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWarning.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWarning.Location = New System.Drawing.Point(19, 28)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWarning.Size = New System.Drawing.Size(505, 213)
        Me.lblWarning.TabIndex = 13
        '
        'frmDeactivationResults
        '
        Me.frmDeactivationResults.BackColor = System.Drawing.SystemColors.Control
        Me.frmDeactivationResults.Controls.Add(Me.lblDeactivationResults)
        Me.frmDeactivationResults.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmDeactivationResults.Location = New System.Drawing.Point(95, 14)
        Me.frmDeactivationResults.Name = "frmDeactivationResults"
        Me.frmDeactivationResults.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmDeactivationResults.Size = New System.Drawing.Size(542, 250)
        Me.frmDeactivationResults.TabIndex = 16
        Me.frmDeactivationResults.TabStop = False
        Me.frmDeactivationResults.Text = "results"
        '
        'lblDeactivationResults
        '
        Me.lblDeactivationResults.BackColor = System.Drawing.SystemColors.Control
        Me.lblDeactivationResults.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDeactivationResults.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDeactivationResults.Location = New System.Drawing.Point(19, 28)
        Me.lblDeactivationResults.Name = "lblDeactivationResults"
        Me.lblDeactivationResults.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDeactivationResults.Size = New System.Drawing.Size(505, 213)
        Me.lblDeactivationResults.TabIndex = 7
        '
        'frmUserIDAndPassword
        '
        Me.frmUserIDAndPassword.BackColor = System.Drawing.SystemColors.Control
        Me.frmUserIDAndPassword.Controls.Add(Me.txtUserName)
        Me.frmUserIDAndPassword.Controls.Add(Me.txtPassword)
        Me.frmUserIDAndPassword.Controls.Add(Me.lblUserName)
        Me.frmUserIDAndPassword.Controls.Add(Me.lblPassword)
        Me.frmUserIDAndPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmUserIDAndPassword.Location = New System.Drawing.Point(95, 14)
        Me.frmUserIDAndPassword.Name = "frmUserIDAndPassword"
        Me.frmUserIDAndPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmUserIDAndPassword.Size = New System.Drawing.Size(542, 250)
        Me.frmUserIDAndPassword.TabIndex = 19
        Me.frmUserIDAndPassword.TabStop = False
        Me.frmUserIDAndPassword.Text = "user and pwd"
        '
        'txtPassword
        '
        Me.txtPassword.AcceptsReturn = True
        Me.txtPassword.BackColor = System.Drawing.SystemColors.Window
        Me.txtPassword.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPassword.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPassword.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtPassword.Location = New System.Drawing.Point(168, 65)
        Me.txtPassword.MaxLength = 0
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = "*"c
        Me.txtPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPassword.Size = New System.Drawing.Size(224, 23)
        Me.txtPassword.TabIndex = 6
        '
        'lblUserName
        '
        Me.lblUserName.BackColor = System.Drawing.SystemColors.Control
        Me.lblUserName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUserName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserName.Location = New System.Drawing.Point(19, 37)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUserName.Size = New System.Drawing.Size(122, 20)
        Me.lblUserName.TabIndex = 10
        Me.lblUserName.Text = "username:"
        '
        'lblPassword
        '
        Me.lblPassword.BackColor = System.Drawing.SystemColors.Control
        Me.lblPassword.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblPassword.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPassword.Location = New System.Drawing.Point(19, 65)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblPassword.Size = New System.Drawing.Size(122, 20)
        Me.lblPassword.TabIndex = 9
        Me.lblPassword.Text = "username:"
        '
        'cmdNext
        '
        Me.cmdNext.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNext.Location = New System.Drawing.Point(533, 279)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNext.Size = New System.Drawing.Size(104, 23)
        Me.cmdNext.TabIndex = 18
        Me.cmdNext.Text = "Next"
        Me.cmdNext.UseVisualStyleBackColor = False
        '
        'optDeactivateNoInternet
        '
        Me.optDeactivateNoInternet.BackColor = System.Drawing.SystemColors.Control
        Me.optDeactivateNoInternet.Cursor = System.Windows.Forms.Cursors.Default
        Me.optDeactivateNoInternet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDeactivateNoInternet.Location = New System.Drawing.Point(19, 65)
        Me.optDeactivateNoInternet.Name = "optDeactivateNoInternet"
        Me.optDeactivateNoInternet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optDeactivateNoInternet.Size = New System.Drawing.Size(514, 23)
        Me.optDeactivateNoInternet.TabIndex = 4
        Me.optDeactivateNoInternet.TabStop = True
        Me.optDeactivateNoInternet.Text = "Option2"
        Me.optDeactivateNoInternet.UseVisualStyleBackColor = False
        '
        'cmdCopy
        '
        Me.cmdCopy.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCopy.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCopy.Enabled = False
        Me.cmdCopy.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCopy.Location = New System.Drawing.Point(94, 279)
        Me.cmdCopy.Name = "cmdCopy"
        Me.cmdCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCopy.Size = New System.Drawing.Size(104, 23)
        Me.cmdCopy.TabIndex = 22
        Me.cmdCopy.Text = "Copy"
        Me.cmdCopy.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(421, 279)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(104, 23)
        Me.cmdCancel.TabIndex = 17
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'optDeactivateInternet
        '
        Me.optDeactivateInternet.BackColor = System.Drawing.SystemColors.Control
        Me.optDeactivateInternet.Checked = True
        Me.optDeactivateInternet.Cursor = System.Windows.Forms.Cursors.Default
        Me.optDeactivateInternet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optDeactivateInternet.Location = New System.Drawing.Point(19, 37)
        Me.optDeactivateInternet.Name = "optDeactivateInternet"
        Me.optDeactivateInternet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optDeactivateInternet.Size = New System.Drawing.Size(514, 20)
        Me.optDeactivateInternet.TabIndex = 3
        Me.optDeactivateInternet.TabStop = True
        Me.optDeactivateInternet.Text = "Option1"
        Me.optDeactivateInternet.UseVisualStyleBackColor = False
        '
        'frmDeactivationType
        '
        Me.frmDeactivationType.BackColor = System.Drawing.SystemColors.Control
        Me.frmDeactivationType.Controls.Add(Me.optDeactivateInternet)
        Me.frmDeactivationType.Controls.Add(Me.optDeactivateNoInternet)
        Me.frmDeactivationType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmDeactivationType.Location = New System.Drawing.Point(95, 14)
        Me.frmDeactivationType.Name = "frmDeactivationType"
        Me.frmDeactivationType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmDeactivationType.Size = New System.Drawing.Size(542, 250)
        Me.frmDeactivationType.TabIndex = 20
        Me.frmDeactivationType.TabStop = False
        Me.frmDeactivationType.Text = "How to activate your license?"
        '
        'imgAbout
        '
        Me.imgAbout.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgAbout.Location = New System.Drawing.Point(14, 14)
        Me.imgAbout.Name = "imgAbout"
        Me.imgAbout.Size = New System.Drawing.Size(65, 248)
        Me.imgAbout.TabIndex = 23
        Me.imgAbout.TabStop = False
        '
        'frmUnlockWizard
        '
        Me.AcceptButton = Me.cmdNext
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(650, 316)
        Me.Controls.Add(Me.frmWarning)
        Me.Controls.Add(Me.frmUserIDAndPassword)
        Me.Controls.Add(Me.frmDeactivationType)
        Me.Controls.Add(Me.frmDeactivationResults)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdCopy)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.imgAbout)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmUnlockWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "frmUnlockWizard2"
        Me.frmWarning.ResumeLayout(False)
        Me.frmDeactivationResults.ResumeLayout(False)
        Me.frmUserIDAndPassword.ResumeLayout(False)
        Me.frmUserIDAndPassword.PerformLayout()
        Me.frmDeactivationType.ResumeLayout(False)
        CType(Me.imgAbout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents ToolTip1 As ToolTip
    Public WithEvents txtUserName As TextBox
    Public WithEvents frmWarning As GroupBox
    Public WithEvents lblWarning As Label
    Public WithEvents frmDeactivationResults As GroupBox
    Public WithEvents lblDeactivationResults As Label
    Public WithEvents frmUserIDAndPassword As GroupBox
    Public WithEvents txtPassword As TextBox
    Public WithEvents lblUserName As Label
    Public WithEvents lblPassword As Label
    Public WithEvents cmdNext As Button
    Public WithEvents optDeactivateNoInternet As RadioButton
    Public WithEvents cmdCopy As Button
    Public WithEvents cmdCancel As Button
    Public WithEvents optDeactivateInternet As RadioButton
    Public WithEvents frmDeactivationType As GroupBox
    Public WithEvents imgAbout As PictureBox
End Class
