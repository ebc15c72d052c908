<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSubscribe
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
	Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSubscribe))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.lblProduct = New System.Windows.Forms.Label()
        Me.cmdUnlockLic = New System.Windows.Forms.Button()
        Me.lblCopyRight = New System.Windows.Forms.Label()
        Me.cmdActivate = New System.Windows.Forms.Button()
        Me.lblWarning = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdOrderLic = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.frmLicensedTo = New System.Windows.Forms.GroupBox()
        Me.lblLicensedTo = New System.Windows.Forms.Label()
        Me.frmLine = New System.Windows.Forms.GroupBox()
        Me.imgAbout = New System.Windows.Forms.PictureBox()
        Me.frmLicensedTo.SuspendLayout()
        CType(Me.imgAbout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "CP")
        Me.ImageList1.Images.SetKeyName(1, "DP")
        Me.ImageList1.Images.SetKeyName(2, "IP")
        Me.ImageList1.Images.SetKeyName(3, "MP")
        Me.ImageList1.Images.SetKeyName(4, "NP")
        Me.ImageList1.Images.SetKeyName(5, "OP")
        Me.ImageList1.Images.SetKeyName(6, "PP")
        Me.ImageList1.Images.SetKeyName(7, "SP")
        Me.ImageList1.Images.SetKeyName(8, "TP")
        '
        'lblProduct
        '
        Me.lblProduct.BackColor = System.Drawing.SystemColors.Control
        Me.lblProduct.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblProduct.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProduct.Location = New System.Drawing.Point(94, 13)
        Me.lblProduct.Name = "lblProduct"
        Me.lblProduct.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblProduct.Size = New System.Drawing.Size(367, 33)
        Me.lblProduct.TabIndex = 16
        '
        'cmdUnlockLic
        '
        Me.cmdUnlockLic.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUnlockLic.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUnlockLic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUnlockLic.Location = New System.Drawing.Point(253, 107)
        Me.cmdUnlockLic.Name = "cmdUnlockLic"
        Me.cmdUnlockLic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUnlockLic.Size = New System.Drawing.Size(104, 23)
        Me.cmdUnlockLic.TabIndex = 5
        Me.cmdUnlockLic.Text = "Unlock"
        Me.cmdUnlockLic.UseVisualStyleBackColor = False
        '
        'lblCopyRight
        '
        Me.lblCopyRight.BackColor = System.Drawing.SystemColors.Control
        Me.lblCopyRight.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCopyRight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCopyRight.Location = New System.Drawing.Point(94, 59)
        Me.lblCopyRight.Name = "lblCopyRight"
        Me.lblCopyRight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCopyRight.Size = New System.Drawing.Size(367, 33)
        Me.lblCopyRight.TabIndex = 15
        '
        'cmdActivate
        '
        Me.cmdActivate.BackColor = System.Drawing.SystemColors.Control
        Me.cmdActivate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdActivate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdActivate.Location = New System.Drawing.Point(132, 107)
        Me.cmdActivate.Name = "cmdActivate"
        Me.cmdActivate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdActivate.Size = New System.Drawing.Size(104, 23)
        Me.cmdActivate.TabIndex = 4
        Me.cmdActivate.Text = "Enter"
        Me.cmdActivate.UseVisualStyleBackColor = False
        '
        'lblWarning
        '
        Me.lblWarning.BackColor = System.Drawing.SystemColors.Control
        Me.lblWarning.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWarning.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblWarning.Location = New System.Drawing.Point(14, 283)
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblWarning.Size = New System.Drawing.Size(336, 89)
        Me.lblWarning.TabIndex = 14
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(356, 283)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(104, 23)
        Me.cmdClose.TabIndex = 11
        Me.cmdClose.Text = "OK"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdOrderLic
        '
        Me.cmdOrderLic.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOrderLic.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOrderLic.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOrderLic.Location = New System.Drawing.Point(10, 107)
        Me.cmdOrderLic.Name = "cmdOrderLic"
        Me.cmdOrderLic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOrderLic.Size = New System.Drawing.Size(104, 23)
        Me.cmdOrderLic.TabIndex = 3
        Me.cmdOrderLic.Text = "Buy"
        Me.cmdOrderLic.UseVisualStyleBackColor = False
        '
        'frmLicensedTo
        '
        Me.frmLicensedTo.BackColor = System.Drawing.SystemColors.Control
        Me.frmLicensedTo.Controls.Add(Me.cmdUnlockLic)
        Me.frmLicensedTo.Controls.Add(Me.cmdActivate)
        Me.frmLicensedTo.Controls.Add(Me.cmdOrderLic)
        Me.frmLicensedTo.Controls.Add(Me.lblLicensedTo)
        Me.frmLicensedTo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmLicensedTo.Location = New System.Drawing.Point(94, 122)
        Me.frmLicensedTo.Name = "frmLicensedTo"
        Me.frmLicensedTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmLicensedTo.Size = New System.Drawing.Size(365, 140)
        Me.frmLicensedTo.TabIndex = 13
        Me.frmLicensedTo.TabStop = False
        '
        'lblLicensedTo
        '
        Me.lblLicensedTo.BackColor = System.Drawing.SystemColors.Control
        Me.lblLicensedTo.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLicensedTo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLicensedTo.Location = New System.Drawing.Point(9, 18)
        Me.lblLicensedTo.Name = "lblLicensedTo"
        Me.lblLicensedTo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLicensedTo.Size = New System.Drawing.Size(351, 80)
        Me.lblLicensedTo.TabIndex = 6
        '
        'frmLine
        '
        Me.frmLine.BackColor = System.Drawing.SystemColors.Control
        Me.frmLine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.frmLine.Location = New System.Drawing.Point(14, 273)
        Me.frmLine.Name = "frmLine"
        Me.frmLine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.frmLine.Size = New System.Drawing.Size(446, 2)
        Me.frmLine.TabIndex = 12
        Me.frmLine.TabStop = False
        '
        'imgAbout
        '
        Me.imgAbout.Cursor = System.Windows.Forms.Cursors.Default
        Me.imgAbout.Location = New System.Drawing.Point(14, 14)
        Me.imgAbout.Name = "imgAbout"
        Me.imgAbout.Size = New System.Drawing.Size(65, 248)
        Me.imgAbout.TabIndex = 17
        Me.imgAbout.TabStop = False
        '
        'frmSubscribe
        '
        Me.AcceptButton = Me.cmdClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(468, 387)
        Me.Controls.Add(Me.lblProduct)
        Me.Controls.Add(Me.lblCopyRight)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.frmLicensedTo)
        Me.Controls.Add(Me.frmLine)
        Me.Controls.Add(Me.imgAbout)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSubscribe"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Subscription"
        Me.frmLicensedTo.ResumeLayout(False)
        CType(Me.imgAbout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
	Public WithEvents lblProduct As System.Windows.Forms.Label
	Public WithEvents cmdUnlockLic As System.Windows.Forms.Button
	Public WithEvents lblCopyRight As System.Windows.Forms.Label
    Public WithEvents cmdActivate As System.Windows.Forms.Button
    Public WithEvents lblWarning As System.Windows.Forms.Label
    Public WithEvents cmdClose As System.Windows.Forms.Button
	Public WithEvents cmdOrderLic As System.Windows.Forms.Button
	Public WithEvents frmLicensedTo As System.Windows.Forms.GroupBox
	Public WithEvents lblLicensedTo As System.Windows.Forms.Label
	Public WithEvents frmLine As System.Windows.Forms.GroupBox
	Public WithEvents imgAbout As System.Windows.Forms.PictureBox
#End Region 
End Class
