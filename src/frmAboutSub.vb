Public Class frmAboutSub
    ''' <summary>
    ''' Set once by the constructor and read by every handler. The handlers run under On Error
    ''' Resume Next, so a failing statement is skipped and the following ones still run.
    ''' </summary>
    Private ParentObject As Application = Nothing

    Public Sub New(ByVal value As Application)
        InitializeComponent()
        ParentObject = value
        ' These ServicePointManager settings are process-wide, so they apply to every later
        ' request made through it in the application, not only to this form's.
        System.Net.ServicePointManager.Expect100Continue = True
        System.Net.ServicePointManager.SecurityProtocol = Net.SecurityProtocolType.Tls12
    End Sub

    ''' <summary>
    ''' Defaults to False, so frmAbout_Load shows the license controls unless the flag is set.
    ''' </summary>
    Private _DisplayNoLicenseInfo As Boolean
    Public Property DisplayNoLicenseInfo() As Boolean
        Get
            Return _DisplayNoLicenseInfo
        End Get
        Set(ByVal value As Boolean)
            _DisplayNoLicenseInfo = value
            ' The setter shows the five license controls when value is True. frmAbout_Load sets
            ' them again to Not the flag, so after a load the visibility comes from that handler.
            Me.frmLicensedTo.Visible = value
            Me.lblLicensedTo.Visible = value
            Me.cmdOrderLic.Visible = value
            Me.cmdActivate.Visible = value
            Me.cmdUnlockLic.Visible = value
        End Set
    End Property

    Public WriteOnly Property ProductCode() As String
        Set(ByVal value As String)
            ' There is no Case Else, so an unlisted code leaves the current image unchanged. For
            ' example, "CP20" loads the ImageList1 entry keyed "CPSUB".
            Select Case value
                Case "DP30STD", "DP30ENT", "DP30VWR", "DP30RT", "DP30IND", "DP30IP" : Me.imgAbout.Image = Me.ImageList1.Images.Item("DPSUB")
                Case "CP20" : Me.imgAbout.Image = Me.ImageList1.Images.Item("CPSUB")
                Case "MP30", "MP40STD", "MP40ENT" : Me.imgAbout.Image = Me.ImageList1.Images.Item("MPSUB")
                Case "TP20" : Me.imgAbout.Image = Me.ImageList1.Images.Item("TPSUB")
                Case "VP20" : Me.imgAbout.Image = Me.ImageList1.Images.Item("VPSUB")
            End Select
        End Set
    End Property

    Private Sub cmdActivate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdActivate.Click
        On Error Resume Next
        ' After the wizard the load handler is rerun so labels and button states match the
        ' reinitialised license. On Error Resume Next lets this refresh run even if the wizard
        ' call throws.
        AboutActivate(Me, ParentObject.Licensing.ProductInfo)
        frmAbout_Load(Me, New System.EventArgs())
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        On Error Resume Next
        Me.Hide()
    End Sub

    Private Sub cmdOrderLic_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOrderLic.Click
        On Error Resume Next
        ' Any failure to open the buy URL is silently ignored.
        Website.OpenInBrowser(ParentObject.Licensing.ProductInfo.mBuyURL)
    End Sub

    Private Sub cmdUnlockLic_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUnlockLic.Click
        On Error Resume Next
        AboutUnlock(Me, ParentObject.Licensing.ProductInfo)
        frmAbout_Load(Me, New System.EventArgs())
    End Sub

    Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        ' AboutLoad runs first and enables Activate or Unlock from the subscription state. The OEM
        ' flags below can only disable buttons, so an OEM disable always overrides AboutLoad's
        ' enabling.
        AboutLoad(ParentObject.Licensing.ProductInfo)
        ' An empty path keeps the image set by the designer or ProductCode. A path that is set but
        ' missing on disk hides the image box instead.
        If ParentObject.OEMAboutImage <> "" Then
            If IO.File.Exists(ParentObject.OEMAboutImage) Then
                imgAbout.Image = Image.FromFile(ParentObject.OEMAboutImage)
            Else
                imgAbout.Visible = False
            End If
        End If
        If ParentObject.OEMAboutDisableOrderButton Then cmdOrderLic.Enabled = False
        If ParentObject.OEMAboutDisableActivateButton Then cmdActivate.Enabled = False
        If ParentObject.OEMAboutDisableUnlockButton Then cmdUnlockLic.Enabled = False
        ' The form icon changes only when the OEM icon file exists; otherwise the current icon
        ' stays.
        If ParentObject.OEMSplashIcon <> "" Then
            If IO.File.Exists(ParentObject.OEMSplashIcon) Then
                Me.Icon = New Icon(ParentObject.OEMSplashIcon)
            End If
        End If
        If ParentObject.OEMAboutImage <> "" Then
            If IO.File.Exists(ParentObject.OEMAboutImage) Then
                imgAbout.Image = Image.FromFile(ParentObject.OEMAboutImage)
            Else
                imgAbout.Visible = False
            End If
        End If
        If ParentObject.OEMAboutDisableOrderButton Then cmdOrderLic.Enabled = False
        If ParentObject.OEMAboutDisableActivateButton Then cmdActivate.Enabled = False
        If ParentObject.OEMAboutDisableUnlockButton Then cmdUnlockLic.Enabled = False
        ' Applied last, so these visibility values decide the final state after every load or
        ' reload.
        Me.frmLicensedTo.Visible = Not DisplayNoLicenseInfo
        Me.lblLicensedTo.Visible = Not DisplayNoLicenseInfo
        Me.cmdOrderLic.Visible = Not DisplayNoLicenseInfo
        Me.cmdActivate.Visible = Not DisplayNoLicenseInfo
        Me.cmdUnlockLic.Visible = Not DisplayNoLicenseInfo
    End Sub

    ''' <summary>
    ''' Texts come from numbered messages in ProductInfo's language, and their "%s", "%n" and "%d"
    ''' placeholders are filled with Replace. For example, the caption is message 10000 with "%s"
    ''' replaced by OEMProductLongName.
    ''' </summary>
    Public Sub AboutLoad(ByRef ProductInfo As Library.PPLICProductInfo)
        On Error Resume Next
        Me.Text = Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10000), "%s", ParentObject.OEMProductLongName)
        ' Builds two lines: the long name, then message 10001, the version and the product code in
        ' parentheses.
        Me.lblProduct.Text = ParentObject.OEMProductLongName & vbCrLf & ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10001) & " " & ProductInfo.mProductVersion & " (" & ProductInfo.mProductCode & ")"
        Me.lblCopyRight.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10002)
        Me.lblCopyRight.Text = ParentObject.CopyRight
        ' The fallback text stays unless both ProductInfo and LicenseInfo are present.
        Me.LabelComputerKey.Text = "Computer key: unknown"
        If ProductInfo Is Nothing = False Then
            If ProductInfo.LicenseInfo Is Nothing = False Then
                Me.LabelComputerKey.Text = "Computer key: " & ProductInfo.LicenseInfo.LicenseKeyV2
            End If
        End If
        Me.lblWarning.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10003)
        Me.cmdOrderLic.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "Order")
        Me.cmdActivate.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "Activate")
        Me.cmdUnlockLic.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "Unlock")
        ' An active subscription takes priority. Otherwise the label shows the unlocked details,
        ' the running demo or the expired-demo message.
        Dim Subscriptions As New Subscriptions
        If Subscriptions.IsSubscriptionActive(ProductInfo.mProductCode, ProductInfo.LicenseInfo.LicenseKeyV2) Then
            Dim SubscriptionInfo As String
            Dim StoredAPIKey As String
            Dim StoredWooUserName As String
            Dim StoredSubscriptionType As String

            ' Values are read by license key and product code from section "Info". Nothing is
            ' turned into "" so the Split and the comparisons below work on a string.
            SubscriptionInfo = ReadIni(ProductInfo.LicenseInfo.LicenseKeyV2, ProductInfo.mProductCode, "Info", "U1Code")
            If SubscriptionInfo Is Nothing Then SubscriptionInfo = ""
            StoredAPIKey = ReadIni(ProductInfo.LicenseInfo.LicenseKeyV2, ProductInfo.mProductCode, "Info", "U2Code")
            If StoredAPIKey Is Nothing Then StoredAPIKey = ""
            StoredWooUserName = ""
            ' SubscriptionInfo is used only when it holds exactly two parts. For example, "AB|CD"
            ' gives StoredWooUserName "AB". Any other shape leaves it empty and omits message 11007.
            If SubscriptionInfo.Split(New Char() {CChar("|")}).Count = 2 Then
                StoredWooUserName = SubscriptionInfo.Split(New Char() {CChar("|")})(0)
                StoredSubscriptionType = SubscriptionInfo.Split(New Char() {CChar("|")})(1)
            End If

            ' The heading ends with a CrLf and each optional line begins with one, which leaves a
            ' blank line under the heading.
            Me.lblLicensedTo.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 11006) & vbCrLf
            If StoredWooUserName <> "" Then Me.lblLicensedTo.Text = Me.lblLicensedTo.Text & vbCrLf & Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 11007), "%s", StoredWooUserName)
            If StoredAPIKey <> "" Then Me.lblLicensedTo.Text = Me.lblLicensedTo.Text & vbCrLf & Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 11008), "%s", StoredAPIKey)
        Else
            ' Unlocked licenses show four lines: messages 10008, 10011 with
            ' PreviousInstallationCode, 10010 with LicenseKeyV2 and 10009 with UnlockCode(False).
            If ProductInfo.LicenseInfo.IsUnlocked Then
                Me.lblLicensedTo.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10008) & vbCrLf &
                    Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10011), "%s", ProductInfo.LicenseInfo.PreviousInstallationCode) & vbCrLf &
                    Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10010), "%s", ProductInfo.LicenseInfo.LicenseKeyV2) & vbCrLf &
                    Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10009), "%s", ProductInfo.LicenseInfo.UnlockCode(False))
            Else
                ' The comparison is inclusive, so the demo text still shows at exactly
                ' DemoEndDate. After that, message 10007 is shown instead.
                If Now <= ProductInfo.LicenseInfo.DemoEndDate Then
                    Dim Msg As String
                    Msg = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10006)
                    Msg = Replace(Msg, "%n", ProductInfo.LicenseInfo.DemoPeriod)
                    ' DemoEndDate is converted to a string by implicit conversion, so its format
                    ' follows the current culture.
                    Msg = Replace(Msg, "%d", ProductInfo.LicenseInfo.DemoEndDate)
                    Me.lblLicensedTo.Text = Msg
                Else
                    Me.lblLicensedTo.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10007)
                End If
            End If
        End If
        ' The subscription check runs again. With an active subscription only Unlock is enabled;
        ' otherwise only Activate is.
        If Subscriptions.IsSubscriptionActive(ProductInfo.mProductCode, ProductInfo.LicenseInfo.LicenseKeyV2) Then
            Me.cmdActivate.Enabled = False
            Me.cmdUnlockLic.Enabled = True
        Else
            Me.cmdActivate.Enabled = True
            Me.cmdUnlockLic.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' A new wizard is created on each call. It takes this form's ProductInfo, icon and image, and
    ''' opens only when TestAdminOk is True. Without that, the license is not reinitialised.
    ''' </summary>
    Public Sub AboutUnlock(ByRef Parent As Object, ByRef ProductInfo As Library.PPLICProductInfo)
        fUnlockSubscriptionWizard = New frmUnlockSubscriptionWizard(ParentObject)
        fUnlockSubscriptionWizard.ProductInfo = ProductInfo
        fUnlockSubscriptionWizard.StartPosition = FormStartPosition.CenterParent
        fUnlockSubscriptionWizard.Icon = Me.Icon
        fUnlockSubscriptionWizard.imgAbout.Image = Me.imgAbout.Image
        If fUnlockSubscriptionWizard.TestAdminOk = True Then
            fUnlockSubscriptionWizard.ShowDialog()
            ' The wizard ends hidden, not closed, and Mono gives its owner back only on Close.
            Me.Enabled = True
            With ProductInfo
                ' Initialize reloads the license state so the following frmAbout_Load shows what
                ' the wizard changed; the last argument is passed empty.
                .LicenseInfo.Initialize(.mLanguage, .mProductCode, .mRegistryAppName, .mRegistrySection, .mDemoPeriod, "")
            End With
        End If
    End Sub

    Public Sub AboutActivate(ByRef Parent As Object, ByRef ProductInfo As Library.PPLICProductInfo)
        ' Follows the same sequence as AboutUnlock, except for the Refresh before the admin test.
        fActivationSubscriptionWizard = New frmActivationSubscriptionWizard(ParentObject)
        fActivationSubscriptionWizard.ProductInfo = ProductInfo
        fActivationSubscriptionWizard.StartPosition = FormStartPosition.CenterParent
        fActivationSubscriptionWizard.Icon = Me.Icon
        fActivationSubscriptionWizard.imgAbout.Image = Me.imgAbout.Image
        fActivationSubscriptionWizard.Refresh()
        If fActivationSubscriptionWizard.TestAdminOk = True Then
            fActivationSubscriptionWizard.ShowDialog()
            ' The wizard ends hidden, not closed, and Mono gives its owner back only on Close.
            Me.Enabled = True
            With ProductInfo
                .LicenseInfo.Initialize(.mLanguage, .mProductCode, .mRegistryAppName, .mRegistrySection, .mDemoPeriod, "")
            End With
        End If
    End Sub

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below apply. Assigning a new wizard detaches the
    ''' handlers from the old instance and attaches them to the new one.
    ''' </summary>
    Private WithEvents fUnlockSubscriptionWizard As frmUnlockSubscriptionWizard
    Private WithEvents fActivationSubscriptionWizard As frmActivationSubscriptionWizard

    ''' <summary>
    ''' Raised only when the activation wizard raises its own iPointActivated.
    ''' </summary>
    Public Event iPointActivated()

#Disable Warning IDE1006 ' Benennungsstile
    Private Sub fActivationSubscriptionWizard_iPointActivated() Handles fActivationSubscriptionWizard.iPointActivated
#Enable Warning IDE1006 ' Benennungsstile
        RaiseEvent iPointActivated()
    End Sub
    ''' <summary>
    ''' Raised only when the unlock wizard raises its own iPointDeactivated.
    ''' </summary>
    Public Event iPointDeactivated()

    Private Sub fUnlockWizard_iPointDeactivated() Handles fUnlockSubscriptionWizard.iPointDeactivated
        RaiseEvent iPointDeactivated()
    End Sub
End Class
