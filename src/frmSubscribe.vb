''' <summary>
''' Shows product details and license status for the Application passed to the constructor. On Load,
''' AboutLoad fills captions and license text from the licensing product info, then OEM settings
''' from the Application replace the image and icon and can disable buttons, then license controls
''' are hidden if DisplayNoLicenseInfo is set. Errors are suppressed with On Error Resume Next, so a
''' failing statement is skipped and the rest still run. Closing hides the form instead of disposing
''' it, so the same instance can be shown again.
''' </summary>
Public Class frmSubscribe

    ''' <summary>
    ''' Read only in the Load handler, so it must be set before the form is first shown to have any
    ''' effect.
    ''' </summary>
    Public DisplayNoLicenseInfo As Boolean
    Dim ParentObject As Application

    Public Sub New(ByVal value As Application)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Must be assigned before Load runs, since the Load handler and AboutLoad both read
        ' licensing data and OEM settings through it.
        ParentObject = value
    End Sub

    Public WriteOnly Property ProductCode() As String
        Set(ByVal Value As String)
            ' Shows the image stored under the "DP" key in ImageList1.
            imgAbout.Image = ImageList1.Images.Item("DP")
        End Set
    End Property

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        On Error Resume Next
        ' Hiding keeps the instance and its control state for a later Show.
        Me.Hide()
    End Sub

    Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' A missing image file or bad icon path skips only that statement; the remaining
        ' customizations still apply.
        On Error Resume Next

        ' Runs before the OEM flags, so those flags can turn off buttons that AboutLoad enabled.
        AboutLoad(ParentObject.Licensing.ProductInfo)

        If ParentObject.OEMAboutImage <> "" Then
            imgAbout.Image = Image.FromFile(ParentObject.OEMAboutImage)
        End If
        If ParentObject.OEMAboutDisableOrderButton = True Then
            cmdOrderLic.Enabled = False
        End If
        If ParentObject.OEMAboutDisableActivateButton = True Then
            cmdActivate.Enabled = False
        End If
        If ParentObject.OEMAboutDisableUnlockButton = True Then
            cmdUnlockLic.Enabled = False
        End If
        If ParentObject.OEMSplashIcon <> "" Then
            Me.Icon = New System.Drawing.Icon(ParentObject.OEMSplashIcon)
        End If
        If ParentObject.OEMAboutImage <> "" Then
            imgAbout.Image = Image.FromFile(ParentObject.OEMAboutImage)
        End If
        If ParentObject.OEMAboutDisableOrderButton = True Then
            cmdOrderLic.Enabled = False
        End If
        If ParentObject.OEMAboutDisableActivateButton = True Then
            cmdActivate.Enabled = False
        End If
        If ParentObject.OEMAboutDisableUnlockButton = True Then
            cmdUnlockLic.Enabled = False
        End If

        ' Hiding these controls takes effect whatever Enabled state was set above.
        If DisplayNoLicenseInfo = True Then
            frmLicensedTo.Visible = False
            lblLicensedTo.Visible = False
            cmdOrderLic.Visible = False
            cmdActivate.Visible = False
            cmdUnlockLic.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Texts come from numbered messages in ProductInfo.mLanguage; placeholders %s, %d and %n are
    ''' filled in with Replace.
    ''' </summary>
    Public Sub AboutLoad(ByRef ProductInfo As PPLICProductInfo)
        On Error Resume Next
        Dim Msg As String

        Me.Text = Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10000), "%s", ParentObject.OEMProductLongName)
        ' Gives two lines, e.g. the long name, then message 10001, the version and the product
        ' code in parentheses.
        lblProduct.Text = ParentObject.OEMProductLongName & vbCrLf & ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10001) & " " & ProductInfo.mProductVersion & " (" & ProductInfo.mProductCode & ")"
        lblCopyRight.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10002)
        lblCopyRight.Text = ParentObject.CopyRight
        lblWarning.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10003)
        cmdOrderLic.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "Order")
        cmdActivate.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "Activate")
        cmdUnlockLic.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "Unlock")

        If ProductInfo.LicenseInfo.IsLicensed Then
            lblLicensedTo.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10004)
            ' End dates on or before 1/1/1991 are treated as no expiry, so message 10005 with the
            ' date is appended only for later dates.
            If ProductInfo.LicenseInfo.LicenseEndDate > CDate("1/1/1991") Then
                Msg = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10005)
                Msg = Replace(Msg, "%d", ProductInfo.LicenseInfo.LicenseEndDate)
                lblLicensedTo.Text = lblLicensedTo.Text & vbCrLf & Msg
            End If
        Else
            ' Unlocked but not licensed: lists message 10008 and then the previous installation
            ' code, the installation code and the unlock code, one per line.
            If ProductInfo.LicenseInfo.IsUnlocked() Then
                lblLicensedTo.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10008) & vbCrLf
                lblLicensedTo.Text = lblLicensedTo.Text & Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10011), "%s", ProductInfo.LicenseInfo.PreviousInstallationCode()) & vbCrLf
                lblLicensedTo.Text = lblLicensedTo.Text & Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10010), "%s", ProductInfo.LicenseInfo.InstallationCode()) & vbCrLf
                lblLicensedTo.Text = lblLicensedTo.Text & Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10009), "%s", ProductInfo.LicenseInfo.UnlockCode(False))
            Else
                ' While the demo runs, message 10006 gets the period for %n and the end date for
                ' %d; after it, message 10007 is shown.
                If Now <= ProductInfo.LicenseInfo.DemoEndDate Then
                    Msg = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10006)
                    Msg = Replace(Msg, "%n", ProductInfo.LicenseInfo.DemoPeriod())
                    Msg = Replace(Msg, "%d", ProductInfo.LicenseInfo.DemoEndDate())
                    lblLicensedTo.Text = Msg
                Else
                    lblLicensedTo.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10007)
                End If
            End If
        End If

        ' A licensed product can be unlocked but not activated; otherwise the reverse.
        If ProductInfo.LicenseInfo.IsLicensed() Then
            cmdActivate.Enabled = False
            cmdUnlockLic.Enabled = True
        Else
            cmdActivate.Enabled = True
            cmdUnlockLic.Enabled = False
        End If

    End Sub

End Class
