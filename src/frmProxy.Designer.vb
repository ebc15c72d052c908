<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProxy
    Inherits System.Windows.Forms.Form

    Friend WithEvents chkUseProxy As System.Windows.Forms.CheckBox
    Friend WithEvents lblProxyServer As System.Windows.Forms.Label
    Friend WithEvents txtProxyServer As System.Windows.Forms.TextBox
    Friend WithEvents lblProxyPort As System.Windows.Forms.Label
    Friend WithEvents txtProxyPort As System.Windows.Forms.TextBox
    Friend WithEvents chkProxyAuthentication As System.Windows.Forms.CheckBox
    Friend WithEvents lblUsername As System.Windows.Forms.Label
    Friend WithEvents txtUsername As System.Windows.Forms.TextBox
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkUseProxy = New System.Windows.Forms.CheckBox()
        Me.lblProxyServer = New System.Windows.Forms.Label()
        Me.txtProxyServer = New System.Windows.Forms.TextBox()
        Me.lblProxyPort = New System.Windows.Forms.Label()
        Me.txtProxyPort = New System.Windows.Forms.TextBox()
        Me.chkProxyAuthentication = New System.Windows.Forms.CheckBox()
        Me.lblUsername = New System.Windows.Forms.Label()
        Me.txtUsername = New System.Windows.Forms.TextBox()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.chkUseProxy.Location = New System.Drawing.Point(12, 12)
        Me.chkUseProxy.Size = New System.Drawing.Size(260, 20)
        Me.chkUseProxy.Text = "Use a proxy server"
        Me.lblProxyServer.Location = New System.Drawing.Point(12, 42)
        Me.lblProxyServer.Size = New System.Drawing.Size(80, 20)
        Me.lblProxyServer.Text = "Server:"
        Me.txtProxyServer.Location = New System.Drawing.Point(100, 40)
        Me.txtProxyServer.Size = New System.Drawing.Size(172, 20)
        Me.lblProxyPort.Location = New System.Drawing.Point(12, 68)
        Me.lblProxyPort.Size = New System.Drawing.Size(80, 20)
        Me.lblProxyPort.Text = "Port:"
        Me.txtProxyPort.Location = New System.Drawing.Point(100, 66)
        Me.txtProxyPort.Size = New System.Drawing.Size(60, 20)
        Me.chkProxyAuthentication.Location = New System.Drawing.Point(12, 96)
        Me.chkProxyAuthentication.Size = New System.Drawing.Size(260, 20)
        Me.chkProxyAuthentication.Text = "Proxy needs authentication"
        Me.lblUsername.Location = New System.Drawing.Point(12, 126)
        Me.lblUsername.Size = New System.Drawing.Size(80, 20)
        Me.lblUsername.Text = "Username:"
        Me.txtUsername.Location = New System.Drawing.Point(100, 124)
        Me.txtUsername.Size = New System.Drawing.Size(172, 20)
        Me.lblPassword.Location = New System.Drawing.Point(12, 152)
        Me.lblPassword.Size = New System.Drawing.Size(80, 20)
        Me.lblPassword.Text = "Password:"
        Me.txtPassword.Location = New System.Drawing.Point(100, 150)
        Me.txtPassword.Size = New System.Drawing.Size(172, 20)
        Me.txtPassword.UseSystemPasswordChar = True
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Location = New System.Drawing.Point(116, 186)
        Me.cmdOK.Size = New System.Drawing.Size(75, 23)
        Me.cmdOK.Text = "OK"
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(197, 186)
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.Text = "Cancel"
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(284, 221)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.chkUseProxy, Me.lblProxyServer, Me.txtProxyServer, Me.lblProxyPort, Me.txtProxyPort, Me.chkProxyAuthentication, Me.lblUsername, Me.txtUsername, Me.lblPassword, Me.txtPassword, Me.cmdOK, Me.cmdCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Proxy settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
