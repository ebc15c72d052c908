' Deactivates a product license, either online through a subscription service using a user name
' and API key, or offline by unlocking locally and showing codes for the user to pass on. Four
' group boxes serve as wizard pages, and cmdNext_Click hides the current page and shows the next
' one: warning, then deactivation type, then either credentials or results. Load localizes every
' caption from ProductInfo.mMessages and shows only the warning page. Shown then replaces the
' credentials with values saved in the license ini. ProductInfo is read by nearly every handler,
' so it is set before the form loads.
Option Strict Off
Option Explicit On
Public Class frmUnlockSubscriptionWizard
#Region "Interfaces Def"
    ' Deactivation of iPoint
    Public Event iPointDeactivated()
#End Region

    ''' <summary>
    ''' Supplies the messages, language, product code, product name, stored credentials and license
    ''' object that the wizard reads.
    ''' </summary>
    Public ProductInfo As PPLICProductInfo
    Dim unlcode As String
	''' <summary>
	''' Its OEMProductLongName is used as the title of every message box raised here.
	''' </summary>
	Dim ParentObj As Application

	Public Sub New(ParentObject As Application)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ParentObj = ParentObject

        'Ensure that communications to the server are made over TLS 1.2 protocols
        System.Net.ServicePointManager.Expect100Continue = True
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		On Error Resume Next
		' Hiding keeps the form instance and its control state, so the caller can show it again.
		Me.Hide()
		
	End Sub
	
	Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
		
		On Error Resume Next
		Clipboard.Clear()
		Clipboard.SetText(lblDeactivationResults.Text)
		
	End Sub
	
	Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
		
		On Error Resume Next
		' Each branch tests the page that is visible now, so one click advances exactly one step.
		If frmWarning.Visible Then
			frmWarning.Visible = False
			frmDeactivationType.Visible = True
		ElseIf frmDeactivationType.Visible Then 
			frmDeactivationType.Visible = False
			' Next stays disabled until both credential boxes have text. SetNextControl checks
			' them at once, because the boxes may already be filled.
			If optDeactivateInternet.Checked = True Then
				frmUserIDAndPassword.Visible = True
				cmdNext.Enabled = False
				SetNextControl()
			Else
				' The offline path unlocks and fills the results right away. Next becomes OK, so
				' the following click reaches the last branch and hides the form.
				SetUnlockInfo()
				cmdNext.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "OK")
				frmDeactivationResults.Visible = True
				cmdCopy.Enabled = True
			End If

        ElseIf frmUserIDAndPassword.Visible Then

            ' Next is disabled during the blocking service call and re-enabled afterwards whatever
            ' the outcome. On failure the credentials page stays visible for another try.
            cmdNext.Enabled = False
            If ProductDeactivated() Then
                frmUserIDAndPassword.Visible = False
                lblDeactivationResults.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 12012)
                cmdNext.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "OK")
                frmDeactivationResults.Visible = True
            End If
            cmdNext.Enabled = True

        ElseIf frmDeactivationResults.Visible Then
            Me.Hide()
        End If
		
	End Sub

    ''' <summary>
    ''' UnlockApplication runs first, so the codes read afterwards reflect the unlocked state. The
    ''' placeholders in message 10260 are then filled: %s1 with a product name, %s2 with a key or
    ''' installation code, %s3 with the unlock code.
    ''' </summary>
    Private Sub SetUnlockInfo()
        'Sets the Unlock Info
        Dim Temp As String
		
		On Error Resume Next
		
		Call ProductInfo.LicenseInfo.UnlockApplication()

		Temp = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10260)
		' Product codes starting with "IP10" show LicenseKeyV2 instead of the previous
		' installation code. They also get a sentence telling the user to repeat the action for
		' the player.
		If (ProductInfo.mProductCode.Substring(0, 4) = "IP10") Then
			Temp = Replace(Temp, "%s1", "iPoint Scheduler")
			Temp = Replace(Temp, "%s2", Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10010), "%s", ProductInfo.LicenseInfo.LicenseKeyV2))
			Select Case ProductInfo.mLanguage
				Case "EN"
					Temp = Replace(Temp, "%s3", Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10009), "%s", ProductInfo.LicenseInfo.UnlockCode(False)) & vbCrLf & vbCrLf & "Afterwards you repeat the same action for iPoint Player. ")
				Case Else
					Temp = Replace(Temp, "%s3", Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10009), "%s", ProductInfo.LicenseInfo.UnlockCode(False)) & vbCrLf & vbCrLf & "Afterwards you repeat the same action for iPoint Player. ")
			End Select
		Else
			Temp = Replace(Temp, "%s1", ProductInfo.mProductName)
			Temp = Replace(Temp, "%s2", Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10011), "%s", ProductInfo.LicenseInfo.PreviousInstallationCode))
			Temp = Replace(Temp, "%s3", Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10009), "%s", ProductInfo.LicenseInfo.UnlockCode(False)))
		End If
        lblDeactivationResults.Text = Temp
		
	End Sub

    Private Sub PPLICfrmUnlockWizard_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        On Error Resume Next

        cmdCancel.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "CANCEL")
        cmdNext.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "NEXT")
        cmdCopy.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "COPY")

		Me.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 12000)
        frmWarning.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 12001)
        lblWarning.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 12002)
        frmDeactivationType.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 12003)
        optDeactivateInternet.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 12004)
        optDeactivateNoInternet.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 12005)
        frmUserIDAndPassword.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 12006)
        lblUserName.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 12007)
        lblPassword.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 12008)
        frmDeactivationResults.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10190)

        ' The wizard always starts on the warning page, with the other three pages hidden.
        frmWarning.Visible = True
        frmDeactivationType.Visible = False
        frmDeactivationResults.Visible = False
        frmUserIDAndPassword.Visible = False
		
		' These assignments raise the TextChanged handlers. Shown later overwrites both boxes with
		' the ini values.
		txtUserName.Text = ProductInfo.mUsername
		txtAPIKey.Text = ProductInfo.mPassword
		' Filling the credential boxes runs SetNextControl, which can disable Next; the first page always offers it.
		cmdNext.Enabled = True
		
	End Sub
	
	''' <summary>
	''' An empty string from LicenseInfo.TestAdminOK means success. Any other text is appended to
	''' message 10300 in a warning box, and the function returns False.
	''' </summary>
	Public Function TestAdminOk() As Boolean
		
		Dim Results As String
		Results = ProductInfo.LicenseInfo.TestAdminOK()
		If Results <> "" Then
            MsgBox(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10300) & Results, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ParentObj.OEMProductLongName)
			TestAdminOk = False
		Else
			TestAdminOk = True
		End If
		
	End Function

    ''' <summary>
    ''' Returns True only when DeactivateSubscription returns without throwing. The inner Catch
    ''' reports service or connection errors with message 12010, and the outer one reports anything
    ''' else with 10999. Both restore the cursor first.
    ''' </summary>
    Private Function ProductDeactivated() As Boolean

        Try


            'Cursor to the Hourglass
            Me.Cursor = Cursors.WaitCursor

            Dim ppSubscriptions As New Subscriptions()

            Try

                ' The service receives the typed credentials, not the saved ones, along with the
                ' product code and the V2 license key.
                ppSubscriptions.DeactivateSubscription(txtUserName.Text, txtAPIKey.Text, ProductInfo.mProductCode, ProductInfo.LicenseInfo.LicenseKeyV2())
                ProductDeactivated = True

            Catch ex As Exception
                'Connection to proxy or internet problem.
                Me.Cursor = Cursors.Default
                ProductDeactivated = False
                MsgBox(Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 12010), "%s", ex.Message), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ParentObj.OEMProductLongName)
            End Try

            'Cursor back to default
            Me.Cursor = Cursors.Default


        Catch ex As Exception
            'Whatever error has occured?
            Me.Cursor = Cursors.Default
            MsgBox(Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10999), "%s", ex.Message), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ParentObj.OEMProductLongName)
            ProductDeactivated = False

        End Try

    End Function

    Private Sub txtAPIKey_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAPIKey.TextChanged
		
		SetNextControl
		
	End Sub
	
	Private Sub txtUserName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUserName.TextChanged
		
		SetNextControl()
		
	End Sub

    ''' <summary>
    ''' Shared by both TextChanged handlers and the move to the credentials page. Next is enabled
    ''' only when neither box is empty.
    ''' </summary>
    Private Sub SetNextControl()
        '
        On Error Resume Next
        '
        If Len(txtUserName.Text) > 0 And Len(txtAPIKey.Text) > 0 Then
            cmdNext.Enabled = True
        Else
            cmdNext.Enabled = False
        End If
        '
    End Sub

    ''' <summary>
    ''' Runs after Load, so values read here take precedence over ProductInfo.mUsername and
    ''' mPassword. Missing ini entries become empty strings.
    ''' </summary>
    Private Sub frmUnlockSubscriptionWizard_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        '
        On Error Resume Next
        '
        'Restore credentials
        '
        Dim sCredentials As String
        Dim sUserName As String = ""
        Dim sAPIKey As String = ""
        sCredentials = ReadIni(ProductInfo.LicenseInfo.LicenseKeyV2(), ProductInfo.mProductCode, "Info", "U1Code")
        If sCredentials Is Nothing Then sCredentials = ""
        sAPIKey = ReadIni(ProductInfo.LicenseInfo.LicenseKeyV2(), ProductInfo.mProductCode, "Info", "U2Code")
        If sAPIKey Is Nothing Then sAPIKey = ""
        ' U1Code is split on "|", and the user name is taken only when there are exactly two
        ' parts. For example, "abc|def" gives "abc", while "abc" or "a|b|c" leaves the box blank.
        If sCredentials.Split("|"c).Count() = 2 Then
            sUserName = sCredentials.Split("|"c)(0)
        End If
        txtUserName.Text = sUserName
        txtAPIKey.Text = sAPIKey
        '
    End Sub

    Private Sub ButtonProxy_Click(sender As Object, e As EventArgs) Handles ButtonProxy.Click
        '
        On Error Resume Next
        '
        Dim frm As New frmProxy

        With frm

            Dim sTemp As Object

            ' Each setting is copied to the dialog only when present. UseProxy and
            ' ProxyAuthentication must also be non-empty, and ProxyPort must be numeric, so the
            ' dialog's defaults stay in place otherwise.
            sTemp = IniSettingsReadIni("Proxy", "UseProxy", False)
            If sTemp IsNot Nothing Then
                If sTemp <> "" Then
                    .UseProxy = sTemp
                End If
            End If

            .ProxyServer = IniSettingsReadIni("Proxy", "ProxyServer", False)
            sTemp = IniSettingsReadIni("Proxy", "ProxyPort", False)
            If sTemp IsNot Nothing Then
                If IsNumeric(sTemp) Then
                    .ProxyPort = sTemp
                End If
            End If

            sTemp = IniSettingsReadIni("Proxy", "ProxyAuthentication", False)
            If sTemp IsNot Nothing Then
                If sTemp <> "" Then
                    .ProxyAuthentication = sTemp
                End If
            End If

            .Username = IniSettingsReadIni("Proxy", "Username", False)
            .Password = IniSettingsReadIni("Proxy", "Password", True)

        End With

        ' Settings are written back only when the dialog closes with OK. Cancelling leaves the ini
        ' unchanged.
        If frm.ShowDialog() = DialogResult.OK Then

            With frm
                IniSettingsWriteIni("Proxy", "UseProxy", .UseProxy, False)
                IniSettingsWriteIni("Proxy", "ProxyServer", .ProxyServer, False)
                IniSettingsWriteIni("Proxy", "ProxyPort", .ProxyPort, False)
                IniSettingsWriteIni("Proxy", "ProxyAuthentication", .ProxyAuthentication, False)
                IniSettingsWriteIni("Proxy", "Username", .Username, False)
                IniSettingsWriteIni("Proxy", "Password", .Password, True)
            End With

        End If

        ' The modal dialog is disposed explicitly, because ShowDialog does not dispose it on
        ' close.
        frm.Dispose()
        frm = Nothing
        '
    End Sub

End Class
