<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmActivationWizard
#Region "Windows Form Designer generated code "
  <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
    Try
      If Disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
    Finally
      MyBase.Dispose(Disposing)
    End Try
  End Sub
  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer
  Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
  Public WithEvents frmEnterLicenseKey As System.Windows.Forms.GroupBox
  Public WithEvents cmdPaste As System.Windows.Forms.Button
  Public WithEvents txtKeyPart5 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPart4 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPart3 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPart2 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPart1 As System.Windows.Forms.TextBox
  Public WithEvents lblEnterKey1 As System.Windows.Forms.Label
  Public WithEvents lblEnterKey2 As System.Windows.Forms.Label
  Public WithEvents txtAPIKey As System.Windows.Forms.TextBox
  Public WithEvents txtUserName As System.Windows.Forms.TextBox
  Public WithEvents lblPassword As System.Windows.Forms.Label
  Public WithEvents optManualActivationEnter As System.Windows.Forms.RadioButton
  Public WithEvents optManualActivationRequest As System.Windows.Forms.RadioButton
  Public WithEvents optActivateInternet As System.Windows.Forms.RadioButton
  Public WithEvents frmActivationType As System.Windows.Forms.GroupBox
  Public WithEvents optActivateNoInternet As System.Windows.Forms.RadioButton
  Public WithEvents cmdCopy As System.Windows.Forms.Button
  Public WithEvents cmdCancel As System.Windows.Forms.Button
  Public WithEvents cmdNext As System.Windows.Forms.Button
  Public WithEvents frmUserIDAndPassword As System.Windows.Forms.GroupBox
  Public WithEvents lblUserName As System.Windows.Forms.Label
  Public WithEvents frmManualActivationType As System.Windows.Forms.GroupBox
  Public WithEvents imgAbout As System.Windows.Forms.PictureBox
  Public WithEvents frmActivationResults As System.Windows.Forms.GroupBox
  Public WithEvents lblActivationResults As System.Windows.Forms.Label
  Public WithEvents txtKeyPartB5 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPartB4 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPartB3 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPartB2 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPartB1 As System.Windows.Forms.TextBox
  Public WithEvents lblEnterKeyB1 As System.Windows.Forms.Label
  Public WithEvents txtKeyPartA5 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPartA4 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPartA3 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPartA2 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPartA1 As System.Windows.Forms.TextBox
  Public WithEvents lblEnterKeyA1 As System.Windows.Forms.Label
  Public WithEvents cmdPasteB As System.Windows.Forms.Button
  Public WithEvents cmdPasteA As System.Windows.Forms.Button
  Public WithEvents txtKeyPartB9 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPartB8 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPartB7 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPartB6 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPartA9 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPartA8 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPartA7 As System.Windows.Forms.TextBox
  Public WithEvents txtKeyPartA6 As System.Windows.Forms.TextBox
  'NOTE: The following procedure is required by the Windows Form Designer
  'It can be modified using the Windows Form Designer.
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
    Me.frmEnterLicenseKey = New System.Windows.Forms.GroupBox
    Me.txtKeyPartB9 = New System.Windows.Forms.TextBox
    Me.txtKeyPartB8 = New System.Windows.Forms.TextBox
    Me.txtKeyPartB7 = New System.Windows.Forms.TextBox
    Me.txtKeyPartB6 = New System.Windows.Forms.TextBox
    Me.txtKeyPartA9 = New System.Windows.Forms.TextBox
    Me.txtKeyPartA8 = New System.Windows.Forms.TextBox
    Me.txtKeyPartA7 = New System.Windows.Forms.TextBox
    Me.txtKeyPartA6 = New System.Windows.Forms.TextBox
    Me.cmdPasteB = New System.Windows.Forms.Button
    Me.cmdPasteA = New System.Windows.Forms.Button
    Me.txtKeyPartB5 = New System.Windows.Forms.TextBox
    Me.txtKeyPartB4 = New System.Windows.Forms.TextBox
    Me.txtKeyPartB3 = New System.Windows.Forms.TextBox
    Me.txtKeyPartB2 = New System.Windows.Forms.TextBox
    Me.txtKeyPartB1 = New System.Windows.Forms.TextBox
    Me.lblEnterKeyB1 = New System.Windows.Forms.Label
    Me.txtKeyPartA5 = New System.Windows.Forms.TextBox
    Me.txtKeyPartA4 = New System.Windows.Forms.TextBox
    Me.txtKeyPartA3 = New System.Windows.Forms.TextBox
    Me.txtKeyPartA2 = New System.Windows.Forms.TextBox
    Me.txtKeyPartA1 = New System.Windows.Forms.TextBox
    Me.lblEnterKeyA1 = New System.Windows.Forms.Label
    Me.cmdPaste = New System.Windows.Forms.Button
    Me.txtKeyPart5 = New System.Windows.Forms.TextBox
    Me.txtKeyPart4 = New System.Windows.Forms.TextBox
    Me.txtKeyPart3 = New System.Windows.Forms.TextBox
    Me.txtKeyPart2 = New System.Windows.Forms.TextBox
    Me.txtKeyPart1 = New System.Windows.Forms.TextBox
    Me.lblEnterKey1 = New System.Windows.Forms.Label
    Me.lblEnterKey2 = New System.Windows.Forms.Label
    Me.txtAPIKey = New System.Windows.Forms.TextBox
    Me.txtUserName = New System.Windows.Forms.TextBox
    Me.lblPassword = New System.Windows.Forms.Label
    Me.optManualActivationEnter = New System.Windows.Forms.RadioButton
    Me.optManualActivationRequest = New System.Windows.Forms.RadioButton
    Me.optActivateInternet = New System.Windows.Forms.RadioButton
    Me.frmActivationType = New System.Windows.Forms.GroupBox
    Me.optActivateNoInternet = New System.Windows.Forms.RadioButton
    Me.cmdCopy = New System.Windows.Forms.Button
    Me.cmdCancel = New System.Windows.Forms.Button
    Me.cmdNext = New System.Windows.Forms.Button
    Me.frmUserIDAndPassword = New System.Windows.Forms.GroupBox
    Me.lblUserName = New System.Windows.Forms.Label
    Me.frmManualActivationType = New System.Windows.Forms.GroupBox
    Me.imgAbout = New System.Windows.Forms.PictureBox
    Me.frmActivationResults = New System.Windows.Forms.GroupBox
    Me.lblActivationResults = New System.Windows.Forms.Label
    Me.frmEnterLicenseKey.SuspendLayout()
    Me.frmActivationType.SuspendLayout()
    Me.frmUserIDAndPassword.SuspendLayout()
    Me.frmManualActivationType.SuspendLayout()
    CType(Me.imgAbout, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.frmActivationResults.SuspendLayout()
    Me.SuspendLayout()
    '
    'frmEnterLicenseKey
    '
    Me.frmEnterLicenseKey.BackColor = System.Drawing.SystemColors.Control
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartB9)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartB8)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartB7)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartB6)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartA9)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartA8)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartA7)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartA6)
    Me.frmEnterLicenseKey.Controls.Add(Me.cmdPasteB)
    Me.frmEnterLicenseKey.Controls.Add(Me.cmdPasteA)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartB5)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartB4)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartB3)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartB2)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartB1)
    Me.frmEnterLicenseKey.Controls.Add(Me.lblEnterKeyB1)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartA5)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartA4)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartA3)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartA2)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPartA1)
    Me.frmEnterLicenseKey.Controls.Add(Me.lblEnterKeyA1)
    Me.frmEnterLicenseKey.Controls.Add(Me.cmdPaste)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPart5)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPart4)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPart3)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPart2)
    Me.frmEnterLicenseKey.Controls.Add(Me.txtKeyPart1)
    Me.frmEnterLicenseKey.Controls.Add(Me.lblEnterKey1)
    Me.frmEnterLicenseKey.Controls.Add(Me.lblEnterKey2)
    Me.frmEnterLicenseKey.ForeColor = System.Drawing.SystemColors.ControlText
    Me.frmEnterLicenseKey.Location = New System.Drawing.Point(95, 14)
    Me.frmEnterLicenseKey.Name = "frmEnterLicenseKey"
    Me.frmEnterLicenseKey.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.frmEnterLicenseKey.Size = New System.Drawing.Size(542, 250)
    Me.frmEnterLicenseKey.TabIndex = 0
    Me.frmEnterLicenseKey.TabStop = False
    Me.frmEnterLicenseKey.Text = "enter lic key"
    '
    'txtKeyPartB9
    '
    Me.txtKeyPartB9.AcceptsReturn = True
    Me.txtKeyPartB9.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartB9.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartB9.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartB9.Location = New System.Drawing.Point(280, 205)
    Me.txtKeyPartB9.MaxLength = 5
    Me.txtKeyPartB9.Name = "txtKeyPartB9"
    Me.txtKeyPartB9.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartB9.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartB9.TabIndex = 18
    Me.txtKeyPartB9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPartB8
    '
    Me.txtKeyPartB8.AcceptsReturn = True
    Me.txtKeyPartB8.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartB8.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartB8.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartB8.Location = New System.Drawing.Point(196, 205)
    Me.txtKeyPartB8.MaxLength = 5
    Me.txtKeyPartB8.Name = "txtKeyPartB8"
    Me.txtKeyPartB8.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartB8.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartB8.TabIndex = 17
    Me.txtKeyPartB8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPartB7
    '
    Me.txtKeyPartB7.AcceptsReturn = True
    Me.txtKeyPartB7.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartB7.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartB7.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartB7.Location = New System.Drawing.Point(112, 205)
    Me.txtKeyPartB7.MaxLength = 5
    Me.txtKeyPartB7.Name = "txtKeyPartB7"
    Me.txtKeyPartB7.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartB7.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartB7.TabIndex = 16
    Me.txtKeyPartB7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPartB6
    '
    Me.txtKeyPartB6.AcceptsReturn = True
    Me.txtKeyPartB6.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartB6.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartB6.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartB6.Location = New System.Drawing.Point(28, 205)
    Me.txtKeyPartB6.MaxLength = 5
    Me.txtKeyPartB6.Name = "txtKeyPartB6"
    Me.txtKeyPartB6.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartB6.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartB6.TabIndex = 15
    Me.txtKeyPartB6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPartA9
    '
    Me.txtKeyPartA9.AcceptsReturn = True
    Me.txtKeyPartA9.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartA9.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartA9.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartA9.Location = New System.Drawing.Point(280, 121)
    Me.txtKeyPartA9.MaxLength = 5
    Me.txtKeyPartA9.Name = "txtKeyPartA9"
    Me.txtKeyPartA9.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartA9.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartA9.TabIndex = 8
    Me.txtKeyPartA9.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPartA8
    '
    Me.txtKeyPartA8.AcceptsReturn = True
    Me.txtKeyPartA8.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartA8.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartA8.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartA8.Location = New System.Drawing.Point(196, 121)
    Me.txtKeyPartA8.MaxLength = 5
    Me.txtKeyPartA8.Name = "txtKeyPartA8"
    Me.txtKeyPartA8.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartA8.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartA8.TabIndex = 7
    Me.txtKeyPartA8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPartA7
    '
    Me.txtKeyPartA7.AcceptsReturn = True
    Me.txtKeyPartA7.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartA7.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartA7.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartA7.Location = New System.Drawing.Point(112, 121)
    Me.txtKeyPartA7.MaxLength = 5
    Me.txtKeyPartA7.Name = "txtKeyPartA7"
    Me.txtKeyPartA7.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartA7.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartA7.TabIndex = 6
    Me.txtKeyPartA7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPartA6
    '
    Me.txtKeyPartA6.AcceptsReturn = True
    Me.txtKeyPartA6.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartA6.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartA6.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartA6.Location = New System.Drawing.Point(28, 121)
    Me.txtKeyPartA6.MaxLength = 5
    Me.txtKeyPartA6.Name = "txtKeyPartA6"
    Me.txtKeyPartA6.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartA6.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartA6.TabIndex = 5
    Me.txtKeyPartA6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'cmdPasteB
    '
    Me.cmdPasteB.BackColor = System.Drawing.SystemColors.Control
    Me.cmdPasteB.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdPasteB.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdPasteB.Location = New System.Drawing.Point(445, 175)
    Me.cmdPasteB.Name = "cmdPasteB"
    Me.cmdPasteB.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdPasteB.Size = New System.Drawing.Size(75, 23)
    Me.cmdPasteB.TabIndex = 19
    Me.cmdPasteB.Text = "Paste"
    Me.cmdPasteB.UseVisualStyleBackColor = False
    '
    'cmdPasteA
    '
    Me.cmdPasteA.BackColor = System.Drawing.SystemColors.Control
    Me.cmdPasteA.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdPasteA.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdPasteA.Location = New System.Drawing.Point(445, 91)
    Me.cmdPasteA.Name = "cmdPasteA"
    Me.cmdPasteA.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdPasteA.Size = New System.Drawing.Size(75, 23)
    Me.cmdPasteA.TabIndex = 9
    Me.cmdPasteA.Text = "Paste"
    Me.cmdPasteA.UseVisualStyleBackColor = False
    '
    'txtKeyPartB5
    '
    Me.txtKeyPartB5.AcceptsReturn = True
    Me.txtKeyPartB5.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartB5.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartB5.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartB5.Location = New System.Drawing.Point(364, 176)
    Me.txtKeyPartB5.MaxLength = 5
    Me.txtKeyPartB5.Name = "txtKeyPartB5"
    Me.txtKeyPartB5.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartB5.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartB5.TabIndex = 14
    Me.txtKeyPartB5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPartB4
    '
    Me.txtKeyPartB4.AcceptsReturn = True
    Me.txtKeyPartB4.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartB4.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartB4.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartB4.Location = New System.Drawing.Point(280, 176)
    Me.txtKeyPartB4.MaxLength = 5
    Me.txtKeyPartB4.Name = "txtKeyPartB4"
    Me.txtKeyPartB4.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartB4.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartB4.TabIndex = 13
    Me.txtKeyPartB4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPartB3
    '
    Me.txtKeyPartB3.AcceptsReturn = True
    Me.txtKeyPartB3.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartB3.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartB3.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartB3.Location = New System.Drawing.Point(196, 176)
    Me.txtKeyPartB3.MaxLength = 5
    Me.txtKeyPartB3.Name = "txtKeyPartB3"
    Me.txtKeyPartB3.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartB3.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartB3.TabIndex = 12
    Me.txtKeyPartB3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPartB2
    '
    Me.txtKeyPartB2.AcceptsReturn = True
    Me.txtKeyPartB2.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartB2.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartB2.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartB2.Location = New System.Drawing.Point(112, 176)
    Me.txtKeyPartB2.MaxLength = 5
    Me.txtKeyPartB2.Name = "txtKeyPartB2"
    Me.txtKeyPartB2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartB2.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartB2.TabIndex = 11
    Me.txtKeyPartB2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPartB1
    '
    Me.txtKeyPartB1.AcceptsReturn = True
    Me.txtKeyPartB1.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartB1.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartB1.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartB1.Location = New System.Drawing.Point(28, 176)
    Me.txtKeyPartB1.MaxLength = 5
    Me.txtKeyPartB1.Name = "txtKeyPartB1"
    Me.txtKeyPartB1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartB1.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartB1.TabIndex = 10
    Me.txtKeyPartB1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'lblEnterKeyB1
    '
    Me.lblEnterKeyB1.BackColor = System.Drawing.SystemColors.Control
    Me.lblEnterKeyB1.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblEnterKeyB1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblEnterKeyB1.Location = New System.Drawing.Point(28, 158)
    Me.lblEnterKeyB1.Name = "lblEnterKeyB1"
    Me.lblEnterKeyB1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblEnterKeyB1.Size = New System.Drawing.Size(412, 15)
    Me.lblEnterKeyB1.TabIndex = 35
    Me.lblEnterKeyB1.Text = "Site key:"
    '
    'txtKeyPartA5
    '
    Me.txtKeyPartA5.AcceptsReturn = True
    Me.txtKeyPartA5.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartA5.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartA5.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartA5.Location = New System.Drawing.Point(364, 92)
    Me.txtKeyPartA5.MaxLength = 5
    Me.txtKeyPartA5.Name = "txtKeyPartA5"
    Me.txtKeyPartA5.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartA5.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartA5.TabIndex = 4
    Me.txtKeyPartA5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPartA4
    '
    Me.txtKeyPartA4.AcceptsReturn = True
    Me.txtKeyPartA4.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartA4.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartA4.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartA4.Location = New System.Drawing.Point(280, 92)
    Me.txtKeyPartA4.MaxLength = 5
    Me.txtKeyPartA4.Name = "txtKeyPartA4"
    Me.txtKeyPartA4.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartA4.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartA4.TabIndex = 3
    Me.txtKeyPartA4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPartA3
    '
    Me.txtKeyPartA3.AcceptsReturn = True
    Me.txtKeyPartA3.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartA3.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartA3.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartA3.Location = New System.Drawing.Point(196, 92)
    Me.txtKeyPartA3.MaxLength = 5
    Me.txtKeyPartA3.Name = "txtKeyPartA3"
    Me.txtKeyPartA3.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartA3.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartA3.TabIndex = 2
    Me.txtKeyPartA3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPartA2
    '
    Me.txtKeyPartA2.AcceptsReturn = True
    Me.txtKeyPartA2.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartA2.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartA2.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartA2.Location = New System.Drawing.Point(112, 92)
    Me.txtKeyPartA2.MaxLength = 5
    Me.txtKeyPartA2.Name = "txtKeyPartA2"
    Me.txtKeyPartA2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartA2.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartA2.TabIndex = 1
    Me.txtKeyPartA2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPartA1
    '
    Me.txtKeyPartA1.AcceptsReturn = True
    Me.txtKeyPartA1.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPartA1.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPartA1.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPartA1.Location = New System.Drawing.Point(28, 92)
    Me.txtKeyPartA1.MaxLength = 5
    Me.txtKeyPartA1.Name = "txtKeyPartA1"
    Me.txtKeyPartA1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPartA1.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPartA1.TabIndex = 0
    Me.txtKeyPartA1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'lblEnterKeyA1
    '
    Me.lblEnterKeyA1.BackColor = System.Drawing.SystemColors.Control
    Me.lblEnterKeyA1.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblEnterKeyA1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblEnterKeyA1.Location = New System.Drawing.Point(28, 74)
    Me.lblEnterKeyA1.Name = "lblEnterKeyA1"
    Me.lblEnterKeyA1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblEnterKeyA1.Size = New System.Drawing.Size(412, 15)
    Me.lblEnterKeyA1.TabIndex = 29
    Me.lblEnterKeyA1.Text = "Site key:"
    '
    'cmdPaste
    '
    Me.cmdPaste.BackColor = System.Drawing.SystemColors.Control
    Me.cmdPaste.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdPaste.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdPaste.Location = New System.Drawing.Point(446, 119)
    Me.cmdPaste.Name = "cmdPaste"
    Me.cmdPaste.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdPaste.Size = New System.Drawing.Size(75, 23)
    Me.cmdPaste.TabIndex = 7
    Me.cmdPaste.Text = "Paste"
    Me.cmdPaste.UseVisualStyleBackColor = False
    '
    'txtKeyPart5
    '
    Me.txtKeyPart5.AcceptsReturn = True
    Me.txtKeyPart5.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPart5.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPart5.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPart5.Location = New System.Drawing.Point(364, 120)
    Me.txtKeyPart5.MaxLength = 5
    Me.txtKeyPart5.Name = "txtKeyPart5"
    Me.txtKeyPart5.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPart5.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPart5.TabIndex = 6
    Me.txtKeyPart5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPart4
    '
    Me.txtKeyPart4.AcceptsReturn = True
    Me.txtKeyPart4.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPart4.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPart4.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPart4.Location = New System.Drawing.Point(280, 120)
    Me.txtKeyPart4.MaxLength = 5
    Me.txtKeyPart4.Name = "txtKeyPart4"
    Me.txtKeyPart4.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPart4.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPart4.TabIndex = 5
    Me.txtKeyPart4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPart3
    '
    Me.txtKeyPart3.AcceptsReturn = True
    Me.txtKeyPart3.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPart3.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPart3.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPart3.Location = New System.Drawing.Point(196, 120)
    Me.txtKeyPart3.MaxLength = 5
    Me.txtKeyPart3.Name = "txtKeyPart3"
    Me.txtKeyPart3.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPart3.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPart3.TabIndex = 4
    Me.txtKeyPart3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPart2
    '
    Me.txtKeyPart2.AcceptsReturn = True
    Me.txtKeyPart2.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPart2.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPart2.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPart2.Location = New System.Drawing.Point(112, 120)
    Me.txtKeyPart2.MaxLength = 5
    Me.txtKeyPart2.Name = "txtKeyPart2"
    Me.txtKeyPart2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPart2.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPart2.TabIndex = 3
    Me.txtKeyPart2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtKeyPart1
    '
    Me.txtKeyPart1.AcceptsReturn = True
    Me.txtKeyPart1.BackColor = System.Drawing.SystemColors.Window
    Me.txtKeyPart1.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtKeyPart1.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtKeyPart1.Location = New System.Drawing.Point(28, 120)
    Me.txtKeyPart1.MaxLength = 5
    Me.txtKeyPart1.Name = "txtKeyPart1"
    Me.txtKeyPart1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtKeyPart1.Size = New System.Drawing.Size(75, 20)
    Me.txtKeyPart1.TabIndex = 2
    Me.txtKeyPart1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'lblEnterKey1
    '
    Me.lblEnterKey1.BackColor = System.Drawing.SystemColors.Control
    Me.lblEnterKey1.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblEnterKey1.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblEnterKey1.Location = New System.Drawing.Point(28, 46)
    Me.lblEnterKey1.Name = "lblEnterKey1"
    Me.lblEnterKey1.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblEnterKey1.Size = New System.Drawing.Size(407, 43)
    Me.lblEnterKey1.TabIndex = 23
    Me.lblEnterKey1.Text = "Enter site key"
    '
    'lblEnterKey2
    '
    Me.lblEnterKey2.BackColor = System.Drawing.SystemColors.Control
    Me.lblEnterKey2.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblEnterKey2.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblEnterKey2.Location = New System.Drawing.Point(28, 102)
    Me.lblEnterKey2.Name = "lblEnterKey2"
    Me.lblEnterKey2.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblEnterKey2.Size = New System.Drawing.Size(412, 15)
    Me.lblEnterKey2.TabIndex = 22
    Me.lblEnterKey2.Text = "Site key:"
    '
    'txtAPIKey
    '
    Me.txtAPIKey.AcceptsReturn = True
    Me.txtAPIKey.BackColor = System.Drawing.SystemColors.Window
    Me.txtAPIKey.Cursor = System.Windows.Forms.Cursors.IBeam
    Me.txtAPIKey.ForeColor = System.Drawing.SystemColors.WindowText
    Me.txtAPIKey.ImeMode = System.Windows.Forms.ImeMode.Disable
    Me.txtAPIKey.Location = New System.Drawing.Point(168, 65)
    Me.txtAPIKey.MaxLength = 0
    Me.txtAPIKey.Name = "txtAPIKey"
    Me.txtAPIKey.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
    Me.txtAPIKey.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.txtAPIKey.Size = New System.Drawing.Size(224, 20)
    Me.txtAPIKey.TabIndex = 9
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
    Me.txtUserName.Size = New System.Drawing.Size(224, 20)
    Me.txtUserName.TabIndex = 8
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
    Me.lblPassword.TabIndex = 18
    Me.lblPassword.Text = "username:"
    '
    'optManualActivationEnter
    '
    Me.optManualActivationEnter.BackColor = System.Drawing.SystemColors.Control
    Me.optManualActivationEnter.Cursor = System.Windows.Forms.Cursors.Default
    Me.optManualActivationEnter.ForeColor = System.Drawing.SystemColors.ControlText
    Me.optManualActivationEnter.Location = New System.Drawing.Point(19, 65)
    Me.optManualActivationEnter.Name = "optManualActivationEnter"
    Me.optManualActivationEnter.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.optManualActivationEnter.Size = New System.Drawing.Size(514, 24)
    Me.optManualActivationEnter.TabIndex = 16
    Me.optManualActivationEnter.TabStop = True
    Me.optManualActivationEnter.Text = "Option2"
    Me.optManualActivationEnter.UseVisualStyleBackColor = False
    '
    'optManualActivationRequest
    '
    Me.optManualActivationRequest.BackColor = System.Drawing.SystemColors.Control
    Me.optManualActivationRequest.Checked = True
    Me.optManualActivationRequest.Cursor = System.Windows.Forms.Cursors.Default
    Me.optManualActivationRequest.ForeColor = System.Drawing.SystemColors.ControlText
    Me.optManualActivationRequest.Location = New System.Drawing.Point(19, 37)
    Me.optManualActivationRequest.Name = "optManualActivationRequest"
    Me.optManualActivationRequest.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.optManualActivationRequest.Size = New System.Drawing.Size(514, 20)
    Me.optManualActivationRequest.TabIndex = 14
    Me.optManualActivationRequest.TabStop = True
    Me.optManualActivationRequest.Text = "Option1"
    Me.optManualActivationRequest.UseVisualStyleBackColor = False
    '
    'optActivateInternet
    '
    Me.optActivateInternet.BackColor = System.Drawing.SystemColors.Control
    Me.optActivateInternet.Checked = True
    Me.optActivateInternet.Cursor = System.Windows.Forms.Cursors.Default
    Me.optActivateInternet.ForeColor = System.Drawing.SystemColors.ControlText
    Me.optActivateInternet.Location = New System.Drawing.Point(19, 37)
    Me.optActivateInternet.Name = "optActivateInternet"
    Me.optActivateInternet.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.optActivateInternet.Size = New System.Drawing.Size(514, 20)
    Me.optActivateInternet.TabIndex = 10
    Me.optActivateInternet.TabStop = True
    Me.optActivateInternet.Text = "Option1"
    Me.optActivateInternet.UseVisualStyleBackColor = False
    '
    'frmActivationType
    '
    Me.frmActivationType.BackColor = System.Drawing.SystemColors.Control
    Me.frmActivationType.Controls.Add(Me.optActivateNoInternet)
    Me.frmActivationType.Controls.Add(Me.optActivateInternet)
    Me.frmActivationType.ForeColor = System.Drawing.SystemColors.ControlText
    Me.frmActivationType.Location = New System.Drawing.Point(95, 14)
    Me.frmActivationType.Name = "frmActivationType"
    Me.frmActivationType.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.frmActivationType.Size = New System.Drawing.Size(542, 250)
    Me.frmActivationType.TabIndex = 29
    Me.frmActivationType.TabStop = False
    Me.frmActivationType.Text = "How to activate your license?"
    '
    'optActivateNoInternet
    '
    Me.optActivateNoInternet.BackColor = System.Drawing.SystemColors.Control
    Me.optActivateNoInternet.Cursor = System.Windows.Forms.Cursors.Default
    Me.optActivateNoInternet.ForeColor = System.Drawing.SystemColors.ControlText
    Me.optActivateNoInternet.Location = New System.Drawing.Point(19, 65)
    Me.optActivateNoInternet.Name = "optActivateNoInternet"
    Me.optActivateNoInternet.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.optActivateNoInternet.Size = New System.Drawing.Size(514, 22)
    Me.optActivateNoInternet.TabIndex = 11
    Me.optActivateNoInternet.TabStop = True
    Me.optActivateNoInternet.Text = "Option2"
    Me.optActivateNoInternet.UseVisualStyleBackColor = False
    '
    'cmdCopy
    '
    Me.cmdCopy.BackColor = System.Drawing.SystemColors.Control
    Me.cmdCopy.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdCopy.Enabled = False
    Me.cmdCopy.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdCopy.Location = New System.Drawing.Point(96, 279)
    Me.cmdCopy.Name = "cmdCopy"
    Me.cmdCopy.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdCopy.Size = New System.Drawing.Size(104, 23)
    Me.cmdCopy.TabIndex = 33
    Me.cmdCopy.Text = "Copy"
    Me.cmdCopy.UseVisualStyleBackColor = False
    '
    'cmdCancel
    '
    Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
    Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdCancel.Location = New System.Drawing.Point(422, 279)
    Me.cmdCancel.Name = "cmdCancel"
    Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdCancel.Size = New System.Drawing.Size(104, 23)
    Me.cmdCancel.TabIndex = 26
    Me.cmdCancel.Text = "Cancel"
    Me.cmdCancel.UseVisualStyleBackColor = False
    '
    'cmdNext
    '
    Me.cmdNext.BackColor = System.Drawing.SystemColors.Control
    Me.cmdNext.Cursor = System.Windows.Forms.Cursors.Default
    Me.cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
    Me.cmdNext.Location = New System.Drawing.Point(534, 279)
    Me.cmdNext.Name = "cmdNext"
    Me.cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.cmdNext.Size = New System.Drawing.Size(104, 23)
    Me.cmdNext.TabIndex = 27
    Me.cmdNext.Text = "Next"
    Me.cmdNext.UseVisualStyleBackColor = False
    '
    'frmUserIDAndPassword
    '
    Me.frmUserIDAndPassword.BackColor = System.Drawing.SystemColors.Control
    Me.frmUserIDAndPassword.Controls.Add(Me.txtAPIKey)
    Me.frmUserIDAndPassword.Controls.Add(Me.txtUserName)
    Me.frmUserIDAndPassword.Controls.Add(Me.lblPassword)
    Me.frmUserIDAndPassword.Controls.Add(Me.lblUserName)
    Me.frmUserIDAndPassword.ForeColor = System.Drawing.SystemColors.ControlText
    Me.frmUserIDAndPassword.Location = New System.Drawing.Point(95, 14)
    Me.frmUserIDAndPassword.Name = "frmUserIDAndPassword"
    Me.frmUserIDAndPassword.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.frmUserIDAndPassword.Size = New System.Drawing.Size(542, 250)
    Me.frmUserIDAndPassword.TabIndex = 30
    Me.frmUserIDAndPassword.TabStop = False
    Me.frmUserIDAndPassword.Text = "user and pwd"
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
    Me.lblUserName.TabIndex = 17
    Me.lblUserName.Text = "username:"
    '
    'frmManualActivationType
    '
    Me.frmManualActivationType.BackColor = System.Drawing.SystemColors.Control
    Me.frmManualActivationType.Controls.Add(Me.optManualActivationRequest)
    Me.frmManualActivationType.Controls.Add(Me.optManualActivationEnter)
    Me.frmManualActivationType.ForeColor = System.Drawing.SystemColors.ControlText
    Me.frmManualActivationType.Location = New System.Drawing.Point(95, 14)
    Me.frmManualActivationType.Name = "frmManualActivationType"
    Me.frmManualActivationType.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.frmManualActivationType.Size = New System.Drawing.Size(542, 250)
    Me.frmManualActivationType.TabIndex = 28
    Me.frmManualActivationType.TabStop = False
    Me.frmManualActivationType.Text = "MAN ACT"
    '
    'imgAbout
    '
    Me.imgAbout.Cursor = System.Windows.Forms.Cursors.Default
    Me.imgAbout.Location = New System.Drawing.Point(14, 14)
    Me.imgAbout.Name = "imgAbout"
    Me.imgAbout.Size = New System.Drawing.Size(65, 248)
    Me.imgAbout.TabIndex = 34
    Me.imgAbout.TabStop = False
    '
    'frmActivationResults
    '
    Me.frmActivationResults.BackColor = System.Drawing.SystemColors.Control
    Me.frmActivationResults.Controls.Add(Me.lblActivationResults)
    Me.frmActivationResults.ForeColor = System.Drawing.SystemColors.ControlText
    Me.frmActivationResults.Location = New System.Drawing.Point(96, 14)
    Me.frmActivationResults.Name = "frmActivationResults"
    Me.frmActivationResults.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.frmActivationResults.Size = New System.Drawing.Size(542, 250)
    Me.frmActivationResults.TabIndex = 35
    Me.frmActivationResults.TabStop = False
    Me.frmActivationResults.Text = "results"
    '
    'lblActivationResults
    '
    Me.lblActivationResults.BackColor = System.Drawing.SystemColors.Control
    Me.lblActivationResults.Cursor = System.Windows.Forms.Cursors.Default
    Me.lblActivationResults.ForeColor = System.Drawing.SystemColors.ControlText
    Me.lblActivationResults.Location = New System.Drawing.Point(19, 28)
    Me.lblActivationResults.Name = "lblActivationResults"
    Me.lblActivationResults.RightToLeft = System.Windows.Forms.RightToLeft.No
    Me.lblActivationResults.Size = New System.Drawing.Size(505, 213)
    Me.lblActivationResults.TabIndex = 20
    '
    'frmActivationWizard
    '
    Me.AcceptButton = Me.cmdNext
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.cmdCancel
    Me.ClientSize = New System.Drawing.Size(649, 317)
    Me.Controls.Add(Me.frmUserIDAndPassword)
    Me.Controls.Add(Me.frmActivationResults)
    Me.Controls.Add(Me.cmdCopy)
    Me.Controls.Add(Me.cmdCancel)
    Me.Controls.Add(Me.cmdNext)
    Me.Controls.Add(Me.imgAbout)
    Me.Controls.Add(Me.frmEnterLicenseKey)
    Me.Controls.Add(Me.frmActivationType)
    Me.Controls.Add(Me.frmManualActivationType)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmActivationWizard"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = "frmActivationWizard2"
    Me.frmEnterLicenseKey.ResumeLayout(False)
    Me.frmEnterLicenseKey.PerformLayout()
    Me.frmActivationType.ResumeLayout(False)
    Me.frmUserIDAndPassword.ResumeLayout(False)
    Me.frmUserIDAndPassword.PerformLayout()
    Me.frmManualActivationType.ResumeLayout(False)
    CType(Me.imgAbout, System.ComponentModel.ISupportInitialize).EndInit()
    Me.frmActivationResults.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
#End Region
End Class
