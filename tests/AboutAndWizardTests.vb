Imports System.Drawing

''' <summary>
''' Each test starts from FreshProduct, drives the forms by setting and clicking their controls as a
''' user would, and then checks the labels and the licence state.
''' </summary>
Public Class AboutAndWizardTests

    ''' <summary>
    ''' The wizard gets the product's info before Open. The subscription and unlock wizard tests
    ''' repeat these same two steps by hand.
    ''' </summary>
    Private Shared Function NewWizard(ByVal App As Application) As frmActivationWizard
        Dim W As New frmActivationWizard(App) With {.ProductInfo = App.Licensing.ProductInfo}
        Open(W)
        Return W
    End Function

    ''' <summary>Steps the activation wizard from its first page to manual key entry.</summary>
    Private Shared Sub ToKeyEntry(ByVal W As Object)
        ' W is typed Object so that these steps drive both frmActivationWizard and
        ' frmActivationSubscriptionWizard through late binding. Each form needs controls with
        ' these names, and a renamed control fails only when the test runs. The order is: no
        ' Internet, Next, manual entry, Next.
        W.optActivateNoInternet.Checked = True
        W.cmdNext.PerformClick()
        W.optManualActivationEnter.Checked = True
        W.cmdNext.PerformClick()
    End Sub

    <Fact>
    Public Sub AboutBoxShowsTheProductAndItsTrialAndOrderOpensTheBuyAddress()
        Dim App As Application = FreshProduct("DP30STD")
        Dim Product As String = "", Licence As String = "", Key As String = "", ActivateOn, UnlockOn As Boolean
        ' The handler copies the labels and button states into locals and closes the box itself,
        ' so ShowAbout can return and the asserts can run after it.
        WhenShown(Of frmAbout)(Sub(F)
                                   Product = F.lblProduct.Text
                                   Licence = F.lblLicensedTo.Text
                                   Key = F.LabelComputerKey.Text
                                   ActivateOn = F.cmdActivate.Enabled
                                   UnlockOn = F.cmdUnlockLic.Enabled
                                   F.cmdClose.PerformClick()
                               End Sub)
        App.Licensing.ShowAbout(0, 0, 0, 0, "EN", False)
        Rethrow()
        Assert.Equal("Test Program" & vbNewLine & "Version 1.2.3.4 (DP30STD)", Product)
        Assert.Equal("Computer key: " & App.Licensing.ComputerKey, Key)
        ' A fresh product is in its trial. The text names a 15-day period and the same DemoEndDate
        ' the licensing reports, turned into text by the default Date conversion.
        Assert.Equal("You can test this software for 15 days until " & App.Licensing.DemoEndDate() & ".", Licence)
        ' With no licence, the Activate button is on and the Unlock button is off.
        Assert.True(ActivateOn)
        Assert.False(UnlockOn)

        ' The address is the one the Order button opens for DP30STD.
        Assert.Equal("https://www.vendor.example/software/datapoint/",
                     BrowserOpens(Sub()
                                      WhenShown(Of frmAbout)(Sub(F)
                                                                 F.cmdOrderLic.PerformClick()
                                                                 F.cmdClose.PerformClick()
                                                             End Sub)
                                      App.Licensing.ShowAbout(0, 0, 0, 0, "EN", False)
                                      Rethrow()
                                  End Sub))
    End Sub

    <Fact>
    Public Sub AboutBoxTakesTheOEMValues()
        Dim App As Application = FreshProduct("DP30STD")
        Dim ImageFile As String = Path.Combine(Path.GetTempPath(), "oem-about.png")
        Dim IconFile As String = Path.Combine(Path.GetTempPath(), "oem-icon.ico")
        ' The 10 by 20 size lets the test tell the OEM image from the built-in one.
        Using B As New Bitmap(10, 20)
            B.Save(ImageFile, Imaging.ImageFormat.Png)
        End Using
        Using S As FileStream = File.Create(IconFile)
            SystemIcons.Question.Save(S)
        End Using
        ' The icon goes through Licensing.SplashIcon, not through the ShowAbout call. IconSet is
        ' true when the form's Icon is a different object from the one a new Form starts with.
        App.Licensing.SplashIcon = IconFile
        Dim Product As String = "", Copyright As String = "", ImageSize As Size, IconSet As Boolean, Enabled As New List(Of Boolean)
        WhenShown(Of frmAbout)(Sub(F)
                                   Product = F.lblProduct.Text
                                   Copyright = F.lblCopyRight.Text
                                   ImageSize = F.imgAbout.Image.Size
                                   IconSet = F.Icon IsNot (New Form).Icon
                                   Enabled.AddRange({F.cmdOrderLic.Enabled, F.cmdActivate.Enabled, F.cmdUnlockLic.Enabled})
                                   F.cmdClose.PerformClick()
                               End Sub)
        App.Licensing.ShowAbout(0, 0, 0, 0, "EN", "Partner", "Partner Point", ImageFile, True, True, True, False, "(c) Partner")
        Rethrow()
        ' StartsWith is used because the version line follows the name.
        Assert.StartsWith("Partner Point" & vbNewLine, Product)
        Assert.Equal("(c) Partner", Copyright)
        Assert.Equal(New Size(10, 20), ImageSize)
        Assert.True(IconSet)
        Assert.Equal({False, False, False}, Enabled)

    End Sub

    <Fact>
    Public Sub ActivateFromTheAboutBoxShowsTheManualRequestAndCopiesTheComputerKey()
        Dim App As Application = FreshProduct("DP30STD")
        Dim Request As String = "", Copied As String = ""
        ' The wizard handler is set up inside the about box handler, before cmdActivate opens the
        ' wizard, so it runs while the about box is still open. The about box is closed only after
        ' that.
        WhenShown(Of frmAbout)(Sub(A)
                                   WhenShown(Of frmActivationWizard)(Sub(W)
                                                                         W.optActivateNoInternet.Checked = True
                                                                         W.cmdNext.PerformClick()
                                                                         W.optManualActivationRequest.Checked = True
                                                                         W.cmdNext.PerformClick()
                                                                         ' The request page must carry the product name and
                                                                         ' the computer key, with every %s placeholder
                                                                         ' filled.
                                                                         Request = W.lblActivationResults.Text
                                                                         W.cmdCopy.PerformClick()
                                                                         ' Copy must put only the computer key on the
                                                                         ' clipboard, not the whole request text.
                                                                         Copied = Clipboard.GetText()
                                                                         W.cmdNext.PerformClick()
                                                                     End Sub)
                                   A.cmdActivate.PerformClick()
                                   A.cmdClose.PerformClick()
                               End Sub)
        App.Licensing.ShowAbout(0, 0, 0, 0, "EN", False)
        Rethrow()
        Assert.Contains("Test Program", Request)
        Assert.Contains("Your computer key is " & App.Licensing.ComputerKey, Request)
        Assert.DoesNotContain("%s", Request)
        Assert.Equal(App.Licensing.ComputerKey, Copied)
    End Sub

    <Fact>
    Public Sub AWrongKeyIsRefusedAndAShortOneCannotBeSent()
        Dim App As Application = FreshProduct("DP30STD")
        Dim W As frmActivationWizard = NewWizard(App)
        ToKeyEntry(W)
        Assert.True(W.frmEnterLicenseKey.Visible)
        ' Five parts of five letters each let Next run. ABCDE in every part is not a valid key, so
        ' the wizard shows "Invalid key." and stays on the key page without licensing the product.
        For Each Box As TextBox In {W.txtKeyPart1, W.txtKeyPart2, W.txtKeyPart3, W.txtKeyPart4, W.txtKeyPart5}
            Box.Text = "ABCDE"
        Next
        Assert.Equal("Invalid key.", MessageOf(Sub() W.cmdNext.PerformClick()))
        Assert.True(W.frmEnterLicenseKey.Visible)
        Assert.False(App.Licensing.IsLicensed())

        ' A last part of two letters turns Next off, so a short key cannot be sent.
        W.txtKeyPart5.Text = "AB"
        Assert.False(W.cmdNext.Enabled)
        W.Close()
    End Sub

    <Fact>
    Public Sub PastingAWholeKeyLetsTheSubscriptionWizardGoOn()
        Dim App As Application = FreshProduct("DP30STD")
        Dim W As New frmActivationSubscriptionWizard(App) With {.ProductInfo = App.Licensing.ProductInfo}
        Open(W)
        ToKeyEntry(W)
        ' A key pasted as five hyphen-joined groups is split across the five boxes. The last box
        ' gets UVWXY and Next comes on.
        Clipboard.SetText("ABCDE-FGHIJ-KLMNO-PQRST-UVWXY")
        W.cmdPaste.Select()
        W.cmdPaste.PerformClick()
        Assert.Equal("UVWXY", W.txtKeyPart5.Text)
        Assert.True(W.cmdNext.Enabled)
        W.Close()
    End Sub

    <Fact>
    Public Sub WizardStepsFollowTheChosenOptions()
        Dim App As Application = FreshProduct("DP30STD")
        Dim W As frmActivationWizard = NewWizard(App)
        Assert.True(W.frmActivationType.Visible)
        ' Internet activation leads to the user name and API key page, and Next stays off until
        ' both boxes are filled.
        W.optActivateInternet.Checked = True
        W.cmdNext.PerformClick()
        Assert.True(W.frmUserIDAndPassword.Visible)
        Assert.False(W.cmdNext.Enabled)
        W.txtUserName.Text = "user"
        W.txtAPIKey.Text = "secret"
        Assert.True(W.cmdNext.Enabled)
        W.Close()

        ' The second path needs a new wizard because the first one was closed. No Internet, then
        ' manual request, leads to the results page, and Next there ends the wizard and hides it.
        W = NewWizard(App)
        W.optActivateNoInternet.Checked = True
        W.cmdNext.PerformClick()
        Assert.True(W.frmManualActivationType.Visible)
        Assert.False(W.frmActivationType.Visible)
        W.optManualActivationRequest.Checked = True
        W.cmdNext.PerformClick()
        Assert.True(W.frmActivationResults.Visible)
        W.cmdNext.PerformClick()
        Assert.False(W.Visible)
        W.Close()
    End Sub

    <Fact>
    Public Sub IPointKeyEntryShowsTwoNinePartRows()
        ' For IP10STD the key entry shows two rows of nine boxes in place of the five-box row used
        ' for DP30STD.
        Dim W As frmActivationWizard = NewWizard(FreshProduct("IP10STD"))
        ToKeyEntry(W)
        Assert.True(W.txtKeyPartA9.Visible)
        Assert.True(W.txtKeyPartB9.Visible)
        Assert.False(W.txtKeyPart1.Visible)
        W.Close()
    End Sub

    <Fact>
    Public Sub ManualDeactivationShowsTheCodesAndGivesANewComputerKey()
        Dim App As Application = FreshProduct("DP30STD")
        ' The name is set so the deactivation text can be checked for it.
        App.Licensing.ProductName = "DataPoint"
        ' The old key is saved first because deactivating changes the computer key. The test
        ' checks both that the text shows the old key and that ComputerKey now differs.
        Dim OldKey As String = App.Licensing.ComputerKey
        Dim W As New frmUnlockWizard(App) With {.ProductInfo = App.Licensing.ProductInfo}
        Open(W)
        W.cmdNext.PerformClick()
        W.optDeactivateNoInternet.Checked = True
        W.cmdNext.PerformClick()
        Dim Result As String = W.lblDeactivationResults.Text
        W.Close()
        Assert.Contains("DataPoint", Result)
        Assert.Contains("Old computer key: " & OldKey, Result)
        Assert.Contains("Deactivation code: " & App.Licensing.ProductInfo.LicenseInfo.UnlockCode(False), Result)
        Assert.NotEqual(OldKey, App.Licensing.ComputerKey)
        Assert.True(App.Licensing.ProductInfo.LicenseInfo.IsUnlocked())
    End Sub

    <Fact>
    Public Sub AboutBoxTextFollowsTheLicenceState()
        Dim App As Application = FreshProduct("DP30STD")
        Dim Info As PPLICProductInfo = App.Licensing.ProductInfo
        Dim About As New frmAbout(App)
        ' AboutLoad is called directly, without showing the form, so the label can be checked
        ' after each change of state.
        About.AboutLoad(Info)
        Assert.StartsWith("You can test this software", About.lblLicensedTo.Text)

        Dim Record As New License(App)
        Dim Section As String = Info.mRegistryAppName & "\" & Info.mRegistrySection
        ' The record for the product's section is written with dates 30 and 15 days ago, and the
        ' expected text below is the one for an ended trial.
        Record.WriteData(Section, Now.AddDays(-30), Now.AddDays(-15), #1/1/2000#, #1/1/2000#, Space(29), Split(App.Licensing.ComputerKey, "-")(0), "")
        ' Initialize runs after WriteData so that LicenseInfo reads the new record before
        ' AboutLoad.
        Info.LicenseInfo.Initialize("EN", Info.mProductCode, Info.mRegistryAppName, Info.mRegistrySection, Info.mDemoPeriod)
        About.AboutLoad(Info)
        Assert.Equal("Your trial period is over. You can choose to buy a license key online or you can uninstall this program.", About.lblLicensedTo.Text)

        ' After UnlockApplication, the box reports the old key and offers activation again, not
        ' unlocking.
        Info.LicenseInfo.UnlockApplication()
        About.AboutLoad(Info)
        Assert.StartsWith("The previous license key is deactivated." & vbNewLine & "Old computer key: ", About.lblLicensedTo.Text)
        Assert.True(About.cmdActivate.Enabled)
        Assert.False(About.cmdUnlockLic.Enabled)
        About.Close()
    End Sub

End Class
