''' <summary>
''' Drives the subscription dialogs by their buttons and checks what they show and what they store.
''' Each test starts from FreshProduct, so the product's trial has just begun and the licence text
''' reports 15 days. Handlers registered with WhenShown read a form's controls and click its buttons
''' when that form appears. They are nested in the order the dialogs open: the about box, then the
''' activation wizard, then the proxy form. Rethrow runs after each ShowAboutSubscriptions call and
''' before any assertion. The unlock wizard and the subscribe form are instead built directly and
''' opened with Open.
''' </summary>
Public Class SubscriptionDialogTests

    <Fact>
    Public Sub SubscriptionAboutBoxShowsTheProductAndItsTrial()
        Dim App As Application = FreshProduct("DP30STD")
        ' The handlers fill these variables; they are read only after the dialog has closed.
        Dim Product As String = "", Licence As String = "", Key As String = "", ActivateOn As Boolean
        WhenShown(Of frmAboutSub)(Sub(F)
                                      Product = F.lblProduct.Text
                                      Licence = F.lblLicensedTo.Text
                                      Key = F.LabelComputerKey.Text
                                      ActivateOn = F.cmdActivate.Enabled
                                      F.cmdClose.PerformClick()
                                  End Sub)
        App.Licensing.ShowAboutSubscriptions(0, 0, 0, 0, "EN", False)
        Rethrow()
        ' The product label puts the program name on its first line, then the version and the
        ' product code on the second.
        Assert.Equal("Test Program" & vbCrLf & "Version 1.2.3.4 (DP30STD)", Product)
        Assert.Equal("Computer key: " & App.Licensing.ComputerKeyV2, Key)
        Assert.StartsWith("You can test this software for 15 days", Licence)
        Assert.True(ActivateOn)

        WhenShown(Of frmAboutSub)(Sub(F)
                                      Product = F.lblProduct.Text
                                      F.cmdClose.PerformClick()
                                  End Sub)
        ' With the longer overload, the product label starts with the given partner product name
        ' instead of the program name.
        App.Licensing.ShowAboutSubscriptions(0, 0, 0, 0, "EN", "Partner", "Partner Point", "", False, False, False, False, "(c) Partner")
        Rethrow()
        Assert.StartsWith("Partner Point" & vbCrLf, Product)
    End Sub

    <Fact>
    Public Sub SubscriptionActivationManualRequestAndProxySettings()
        Dim App As Application = FreshProduct("DP30STD")
        Dim Request As String = "", Shown As New List(Of Object)
        ' Long enough that its encrypted form is longer than 254 characters.
        Dim Password As String = New String("p"c, 100)
        WhenShown(Of frmAboutSub)(Sub(A)
                                      WhenShown(Of frmActivationSubscriptionWizard)(
                                          Sub(W)
                                              ' The proxy handler is registered before ButtonProxy
                                              ' is clicked, so it is waiting when the form opens.
                                              ' The first pass saves the settings, and the second
                                              ' reads them back and cancels.
                                              WhenShown(Of frmProxy)(Sub(P)
                                                                         P.UseProxy = True
                                                                         P.ProxyServer = "http://proxy.test"
                                                                         P.ProxyPort = "3128"
                                                                         P.ProxyAuthentication = True
                                                                         P.Username = "proxyuser"
                                                                         P.Password = Password
                                                                         P.cmdOK.PerformClick()
                                                                     End Sub)
                                              W.ButtonProxy.PerformClick()
                                              WhenShown(Of frmProxy)(Sub(P)
                                                                         Shown.AddRange({P.UseProxy, P.ProxyServer, P.ProxyPort, P.ProxyAuthentication, P.Username, P.Password})
                                                                         P.cmdCancel.PerformClick()
                                                                     End Sub)
                                              W.ButtonProxy.PerformClick()
                                              ' No internet followed by a manual request leads to
                                              ' a page whose label holds the request text,
                                              ' including the computer key.
                                              W.optActivateNoInternet.Checked = True
                                              W.cmdNext.PerformClick()
                                              W.optManualActivationRequest.Checked = True
                                              W.cmdNext.PerformClick()
                                              Request = W.lblActivationResults.Text
                                              W.cmdNext.PerformClick()
                                          End Sub)
                                      A.cmdActivate.PerformClick()
                                      ' Closing the about box lets ShowAboutSubscriptions return.
                                      A.cmdClose.PerformClick()
                                  End Sub)
        App.Licensing.ShowAboutSubscriptions(0, 0, 0, 0, "EN", False)
        Rethrow()
        Assert.Contains("Your computer key is " & App.Licensing.ComputerKeyV2, Request)
        Assert.Equal(New Object() {True, "http://proxy.test", "3128", True, "proxyuser", Password}, Shown.ToArray())
        ' The proxy values are saved in the Proxy section of the settings: the port as entered,
        ' and the password in a form different from what was typed.
        Assert.Equal("3128", IniSettingsReadIni("Proxy", "ProxyPort"))
        Assert.NotEqual(Password, IniSettingsReadIni("Proxy", "Password"))
        IniSettingsWriteIni("Proxy", Nothing, Nothing, False)
    End Sub

    <Fact>
    Public Sub SubscriptionManualDeactivationShowsTheCodes()
        Dim App As Application = FreshProduct("DP30STD")
        Dim OldKey As String = App.Licensing.ComputerKey
        Dim W As New frmUnlockSubscriptionWizard(App) With {.ProductInfo = App.Licensing.ProductInfo}
        Open(W)
        W.cmdNext.PerformClick()
        ' Deactivating without internet shows the old key and the deactivation code, and
        ' afterwards the computer key differs from the old one.
        W.optDeactivateNoInternet.Checked = True
        W.cmdNext.PerformClick()
        Dim Result As String = W.lblDeactivationResults.Text
        W.Close()
        Assert.Contains("Old computer key: " & OldKey, Result)
        Assert.Contains("Deactivation code: " & App.Licensing.ProductInfo.LicenseInfo.UnlockCode(False), Result)
        Assert.NotEqual(OldKey, App.Licensing.ComputerKey)
    End Sub

    <Fact>
    Public Sub SubscribeScreenShowsTheLicenceText()
        Dim App As Application = FreshProduct("DP30STD")
        ' The subscribe form is given its product code directly and shows the trial text and the
        ' program name.
        Dim F As New frmSubscribe(App) With {.ProductCode = "DP30STD"}
        Open(F)
        Assert.StartsWith("You can test this software for 15 days", F.lblLicensedTo.Text)
        Assert.StartsWith("Test Program", F.lblProduct.Text)
        F.Close()
    End Sub

End Class
