Option Strict Off
Option Explicit On
Partial Public Class frmAbout
	
    ''' <summary>
    ''' Source of the licensing data and OEM settings read on every load; it is set only in the
    ''' constructor, so it must be non-Nothing before Load runs.
    ''' </summary>
    Private ParentObject As Application
	''' <summary>
	''' Backing field that the Load handler reads again, so hidden license controls stay hidden
	''' after the reload that follows activate or unlock.
	''' </summary>
	Private _DisplayNoLicenseInfo As Boolean
	''' <summary>
	''' Declared WithEvents so the handlers at the end can pass wizard events on; each AboutUnlock
	''' or AboutActivate call replaces the instance.
	''' </summary>
	Private WithEvents fUnlockWizard As frmUnlockWizard
	Private WithEvents fActivationWizard As frmActivationWizard
	
	Public Event iPointActivated()
	Public Event iPointDeactivated()
	
	Sub New(ByVal value As Application)
        MyBase.New()
		InitializeComponent()
		ParentObject = value
	End Sub
	
	''' <summary>
	''' Returns the flag last assigned; False by default, so license controls start visible.
	''' </summary>
	Public Property DisplayNoLicenseInfo() As Boolean
		Get
			
			DisplayNoLicenseInfo = _DisplayNoLicenseInfo
			
		End Get
		Set(ByVal Value As Boolean)
			
			' Applies at once as well as on the next load, hiding the license frame, the label and
			' all three license buttons when True.
			_DisplayNoLicenseInfo = Value
			frmLicensedTo.Visible = Not Value
			lblLicensedTo.Visible = Not Value
			cmdOrderLic.Visible = Not Value
			cmdActivate.Visible = Not Value
			cmdUnlockLic.Visible = Not Value
			
		End Set
	End Property
	
    ''' <summary>
    ''' Picks the about image from ImageList1 by product code, e.g. "DP30IP" selects key "DP" and
    ''' "TP30" selects "TP"; an unlisted code leaves the image unchanged, and a later load may
    ''' replace it with the OEM image.
    ''' </summary>
    Public WriteOnly Property ProductCode() As String
        Set(ByVal Value As String)
            Select Case Value
                Case "DP11STD", "DP11ENT", "DP11VWR", "DP11RT"
                    imgAbout.Image = ImageList1.Images.Item("DP")
                Case "DP14STD", "DP14ENT", "DP14VWR", "DP14RT"
                    imgAbout.Image = ImageList1.Images.Item("DP")
                Case "DP15STD", "DP15ENT", "DP15VWR", "DP15RT"
                    imgAbout.Image = ImageList1.Images.Item("DP")
                Case "DP16STD", "DP16ENT", "DP16VWR", "DP16RT"
                    imgAbout.Image = ImageList1.Images.Item("DP")
                Case "DP17STD", "DP17ENT", "DP17VWR", "DP17RT"
                    imgAbout.Image = ImageList1.Images.Item("DP")
                Case "DP18STD", "DP18ENT", "DP18VWR", "DP18RT"
                    imgAbout.Image = ImageList1.Images.Item("DP")
                Case "DP19STD", "DP19ENT", "DP19VWR", "DP19RT"
                    imgAbout.Image = ImageList1.Images.Item("DP")
                Case "DP20STD", "DP20ENT", "DP20VWR", "DP20RT"
                    imgAbout.Image = ImageList1.Images.Item("DP")
                Case "DP30STD", "DP30ENT", "DP30VWR", "DP30RT", "DP30IND", "DP30IP"
                    imgAbout.Image = ImageList1.Images.Item("DP")
                Case "MP10STD", "MP10PRO", "MP10ENT"
                    imgAbout.Image = ImageList1.Images.Item("MP")
                Case "MP20STD", "MP20PRO", "MP20ENT"
                    imgAbout.Image = ImageList1.Images.Item("MP")
                Case "NP10", "NP20"
                    imgAbout.Image = ImageList1.Images.Item("NP")
                Case "OP10STD", "OP10PRO", "OP10ENT", "OP20"
                    imgAbout.Image = ImageList1.Images.Item("OP")
                Case "TP20STD", "TP30"
                    imgAbout.Image = ImageList1.Images.Item("TP")
                Case "CP10"
                    imgAbout.Image = ImageList1.Images.Item("CP")
                Case "PP20"
                    imgAbout.Image = ImageList1.Images.Item("PP")
                Case "IP10STD", "IP10PRO", "IP10ENT", "IP10STDSCHEDULER", "IP10STDPLAYER", "IP10PROSCHEDULER", "IP10PROPLAYER", "IP10ENTSCHEDULER", "IP10ENTPLAYER"
                    imgAbout.Image = ImageList1.Images.Item("IP")
                Case "VP14", "VP15", "VP16"
                    imgAbout.Image = ImageList1.Images.Item("VP")
                Case "GP10"
                    imgAbout.Image = ImageList1.Images.Item("GP")
                Case "BP10"
                    imgAbout.Image = ImageList1.Images.Item("BP")
            End Select
        End Set
    End Property
	
	''' <summary>
	''' With On Error Resume Next a failure inside the wizard does not stop the reload; calling the
	''' Load handler directly rebuilds labels and button states from the re-initialized license
	''' info.
	''' </summary>
	Private Sub cmdActivate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdActivate.Click
		On Error Resume Next
		
		AboutActivate(Me, ParentObject.Licensing.ProductInfo)
		Call frmAbout_Load(Me, New System.EventArgs())
	End Sub
	
	Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
		On Error Resume Next
		
		Me.Hide()
	End Sub
	
	''' <summary>
	''' Opens the purchase address held in the product info; any error is ignored.
	''' </summary>
	Private Sub cmdOrderLic_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOrderLic.Click
		On Error Resume Next
		
		Call Website.OpenInBrowser(ParentObject.Licensing.ProductInfo.mBuyURL)
	End Sub
	
	''' <summary>
	''' Same sequence as Activate, but through the unlock wizard.
	''' </summary>
	Private Sub cmdUnlockLic_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUnlockLic.Click
		On Error Resume Next
		
		
		AboutUnlock(Me, ParentObject.Licensing.ProductInfo)
		Call frmAbout_Load(Me, New System.EventArgs())
		
	End Sub
	
	''' <summary>
	''' Under On Error Resume Next each failing statement is skipped and the rest still run, so one
	''' bad OEM path cannot stop the dialog from loading.
	''' </summary>
	Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error Resume Next
		
        AboutLoad(ParentObject.Licensing.ProductInfo)

        ' An OEM image overrides the one chosen by ProductCode; a configured but missing file
        ' hides the picture instead of keeping the default, and an empty setting keeps the current
        ' image.
        If ParentObject.OEMAboutImage <> "" Then
            If System.IO.File.Exists(ParentObject.OEMAboutImage) Then
                imgAbout.Image = System.Drawing.Image.FromFile(ParentObject.OEMAboutImage)
            Else
                imgAbout.Visible = False
            End If
        End If
        ' These flags only disable buttons, never enable them, and run after AboutLoad has set
        ' Activate and Unlock enabled or disabled, so an OEM disable always wins.
        If ParentObject.OEMAboutDisableOrderButton Then
            cmdOrderLic.Enabled = False
        End If
        If ParentObject.OEMAboutDisableActivateButton Then
            cmdActivate.Enabled = False
        End If
        If ParentObject.OEMAboutDisableUnlockButton Then
            cmdUnlockLic.Enabled = False
        End If
				
		' The form icon changes only when the configured file exists; otherwise the existing icon
		' stays.
		If ParentObject.OEMSplashIcon <> "" Then
			If System.IO.File.Exists(ParentObject.OEMSplashIcon) Then
				Me.Icon = New System.Drawing.Icon(ParentObject.OEMSplashIcon)
			End If
		End If
		
		If ParentObject.OEMAboutImage <> "" Then
			If System.IO.File.Exists(ParentObject.OEMAboutImage) Then
				imgAbout.Image = System.Drawing.Image.FromFile(ParentObject.OEMAboutImage)
			Else
				imgAbout.Visible = False
			End If
		End If
		
		If ParentObject.OEMAboutDisableOrderButton Then
			cmdOrderLic.Enabled = False
		End If
		If ParentObject.OEMAboutDisableActivateButton Then
			cmdActivate.Enabled = False
		End If
		If ParentObject.OEMAboutDisableUnlockButton Then
			cmdUnlockLic.Enabled = False
		End If
		
		
		
		' Visibility is applied last, so hidden license controls stay hidden whatever their
		' Enabled state.
		frmLicensedTo.Visible = Not DisplayNoLicenseInfo
		lblLicensedTo.Visible = Not DisplayNoLicenseInfo
		cmdOrderLic.Visible = Not DisplayNoLicenseInfo
		cmdActivate.Visible = Not DisplayNoLicenseInfo
		cmdUnlockLic.Visible = Not DisplayNoLicenseInfo
	End Sub
	
	''' <summary>
	''' Builds every caption from localized messages looked up by language and numeric ID, replacing
	''' "%s", "%d" and "%n" placeholders with product and license values.
	''' </summary>
	Public Sub AboutLoad(ByRef ProductInfo As PPLICProductInfo)
		Dim Msg As String
		
		On Error Resume Next
		
		' Set the caption of this form.
		Me.Text = Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10000), "%s", ParentObject.OEMProductLongName)
		' Write the Product name on the form
		lblProduct.Text = ParentObject.OEMProductLongName & vbNewLine & ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10001) & " " & ProductInfo.mProductVersion & " (" & ProductInfo.mProductCode & ")"
		
		lblCopyRight.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10002)
		lblCopyRight.Text = ParentObject.CopyRight
		
		' This default remains when the product info or its license info is Nothing.
		LabelComputerKey.Text = "Computer key: unknown"
		If ProductInfo IsNot Nothing Then
			If ProductInfo.LicenseInfo IsNot Nothing Then
				LabelComputerKey.Text = "Computer key: " & ProductInfo.LicenseInfo.InstallationCode()
			End If
		End If
		
		lblWarning.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10003)
		
		cmdOrderLic.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "Order")
		cmdActivate.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "Activate")
		cmdUnlockLic.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "Unlock")
		
        ' Three cases: licensed, unlocked, or demo. For example, a license whose end date is later
        ' than 1 January 2000 gets a second line, message 10005 with "%d" replaced by that date;
        ' earlier end dates add no line.
        If ProductInfo.LicenseInfo.IsLicensed() Then
            lblLicensedTo.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10004)
            If ProductInfo.LicenseInfo.LicenseEndDate > #1/1/2000# Then
                Msg = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10005)
                Msg = Replace(Msg, "%d", ProductInfo.LicenseInfo.LicenseEndDate)
                lblLicensedTo.Text = lblLicensedTo.Text & vbNewLine & Msg
            End If
        ElseIf ProductInfo.LicenseInfo.IsUnlocked Then
            lblLicensedTo.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10008) & vbNewLine & _
            Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10011), "%s", ProductInfo.LicenseInfo.PreviousInstallationCode()) & vbNewLine & _
             Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10010), "%s", ProductInfo.LicenseInfo.InstallationCode()) & vbNewLine & _
            Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10009), "%s", ProductInfo.LicenseInfo.UnlockCode(False))
        Else
            ' During the demo, message 10006 gets the demo period for "%n" and the end date for
            ' "%d"; once the current time passes DemoEndDate, message 10007 is shown instead.
            If Now <= ProductInfo.LicenseInfo.DemoEndDate Then
                Msg = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10006)
                Msg = Replace(Msg, "%n", ProductInfo.LicenseInfo.DemoPeriod)
                Msg = Replace(Msg, "%d", ProductInfo.LicenseInfo.DemoEndDate)
                lblLicensedTo.Text = Msg
            Else
                lblLicensedTo.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10007)
            End If
        End If
		
		' Activate is offered only while not licensed, and Unlock only while licensed, so an
		' unlocked but unlicensed install can activate but not unlock again.
		If ProductInfo.LicenseInfo.IsLicensed Then
			cmdActivate.Enabled = False
			cmdUnlockLic.Enabled = True
		Else
			cmdActivate.Enabled = True
			cmdUnlockLic.Enabled = False
		End If
		
	End Sub
	
	''' <summary>
	''' Creates a fresh wizard sharing this form's icon and image and shows it modally only when
	''' TestAdminOk returns True; otherwise nothing happens and the license info is not
	''' re-initialized.
	''' </summary>
	Public Sub AboutUnlock(ByRef Parent As System.Object, ByRef ProductInfo As PPLICProductInfo)
		fUnlockWizard = New frmUnlockWizard(ParentObject)
		fUnlockWizard.ProductInfo = ProductInfo
		fUnlockWizard.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		fUnlockWizard.Icon = Me.Icon
		fUnlockWizard.imgAbout.Image = imgAbout.Image
		If fUnlockWizard.TestAdminOk() Then
			Call fUnlockWizard.ShowDialog()
			' The wizard ends hidden, not closed, and Mono gives its owner back only on Close.
			Me.Enabled = True
			
			With ProductInfo
				' Reloads license state using the product's language, code, registry names and
				' demo period, so the next AboutLoad reads what the wizard changed.
				Call .LicenseInfo.Initialize(.mLanguage, .mProductCode, .mRegistryAppName, .mRegistrySection, .mDemoPeriod, "")
			End With
		End If
		
	End Sub
	
	''' <summary>
	''' Mirrors AboutUnlock with the activation wizard; Refresh repaints it after its image is set
	''' and before the admin test.
	''' </summary>
	Public Sub AboutActivate(ByRef Parent As System.Object, ByRef ProductInfo As PPLICProductInfo)
		fActivationWizard = New frmActivationWizard(ParentObject)
		fActivationWizard.ProductInfo = ProductInfo
		fActivationWizard.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		fActivationWizard.Icon = Me.Icon
        fActivationWizard.imgAbout.Image = imgAbout.Image
        fActivationWizard.Refresh()
		If fActivationWizard.TestAdminOk() Then
			Call fActivationWizard.ShowDialog()
			' The wizard ends hidden, not closed, and Mono gives its owner back only on Close.
			Me.Enabled = True
			
			With ProductInfo
				Call .LicenseInfo.Initialize(.mLanguage, .mProductCode, .mRegistryAppName, .mRegistrySection, .mDemoPeriod, "")
			End With
		End If
	End Sub
	
	''' <summary>
	''' Lets code holding this form react to activation without reaching the wizard; only the
	''' activation wizard's activated event and the unlock wizard's deactivated event are passed on.
	''' </summary>
	Private Sub fActivationWizard_iPointActivated() Handles fActivationWizard.iPointActivated
		RaiseEvent iPointActivated()
	End Sub
	
	Private Sub fUnlockWizard_iPointDeactivated() Handles fUnlockWizard.iPointDeactivated
		RaiseEvent iPointDeactivated()
	End Sub
End Class
