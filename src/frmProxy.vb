''' <summary>
''' Proxy settings dialog of the subscription wizards. They fill these properties from
''' settings.INI, show it, and write them back when it returns OK.
''' </summary>
Public Class frmProxy

    ''' <summary>
    ''' Each property reads and writes its control directly and keeps no copy. A value set before
    ''' the dialog is shown is what it opens with, and a value read after it returns is whatever the
    ''' user left in the control.
    ''' </summary>
    Public Property UseProxy As Boolean
        Get
            Return chkUseProxy.Checked
        End Get
        Set(value As Boolean)
            chkUseProxy.Checked = value
        End Set
    End Property

    Public Property ProxyServer As String
        Get
            Return txtProxyServer.Text
        End Get
        Set(value As String)
            txtProxyServer.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The port is passed on as the text box holds it, and nothing here checks that it is a number.
    ''' </summary>
    Public Property ProxyPort As String
        Get
            Return txtProxyPort.Text
        End Get
        Set(value As String)
            txtProxyPort.Text = value
        End Set
    End Property

    Public Property ProxyAuthentication As Boolean
        Get
            Return chkProxyAuthentication.Checked
        End Get
        Set(value As Boolean)
            chkProxyAuthentication.Checked = value
        End Set
    End Property

    Public Property Username As String
        Get
            Return txtUsername.Text
        End Get
        Set(value As String)
            txtUsername.Text = value
        End Set
    End Property

    Public Property Password As String
        Get
            Return txtPassword.Text
        End Get
        Set(value As String)
            txtPassword.Text = value
        End Set
    End Property

End Class
