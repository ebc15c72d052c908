Imports ValneRio.Library.WooCommerceAPIS

''' <summary>
''' The online paths, against the licence-server stand-in, which refuses every request.
''' </summary>
Public Class LicenceServerTests
    Implements IClassFixture(Of LicenceServerStandIn)
    ''' <summary>
    ''' Store endpoint constant from Subscriptions.HelperActions, passed to every direct
    ''' LicenseHelper call below.
    ''' </summary>
    Private Const Store As String = Subscriptions.HelperActions.WooCommStoreEndPoint
    Private ReadOnly StandIn As LicenceServerStandIn

    Public Sub New(ByVal StandIn As LicenceServerStandIn)
        Me.StandIn = StandIn
        ' xUnit builds one fixture for the class but a new test object per test, so each test
        ' re-points the [Servers] settings and a test that moved them elsewhere cannot leak into
        ' the next.
        LicenceServerStandIn.PointServers(StandIn.BaseAddress)
    End Sub

    ''' <summary>
    ''' Opens the activation wizard, picks activation over the internet, moves to the credentials
    ''' page and fills in a user name and key; the caller's next click on Next sends the request.
    ''' </summary>
    Private Shared Function OnlineWizard(ByVal App As Application) As frmActivationWizard
        Dim W As New frmActivationWizard(App) With {.ProductInfo = App.Licensing.ProductInfo}
        Open(W)
        W.optActivateInternet.Checked = True
        W.cmdNext.PerformClick()
        W.txtUserName.Text = "alice"
        W.txtAPIKey.Text = "wrong password"
        Return W
    End Function

    ''' <summary>
    ''' Clears the four cached values under Info for this product and computer key, so a test starts
    ''' with no subscription recorded.
    ''' </summary>
    Private Shared Sub ForgetSubscription(ByVal ProductCode As String, ByVal ComputerKey As String)
        For Each Key As String In {"U1Code", "U2Code", "U3Code", "U4Code"}
            WriteIni(ComputerKey, ProductCode, "Info", Key, Nothing)
        Next
    End Sub

    <Fact>
    Public Sub StoredCredentialsActivateSilentlyAndTheRefusalLeavesTheProductUnlicensed()
        Dim App As Application = FreshProduct("DP30STD")
        Dim Ini As New Reg2INI(Company)
        ' Starts True so the assertions show that IsLicensed really returned False.
        Dim Licensed As Boolean = True
        Try
            ' With credentials stored in the INI settings, IsLicensed is expected to try an online
            ' activation, and the refusal arrives as a message box that MessageOf answers and
            ' returns.
            Ini.WriteIni("ValneRio", "LicenseUsername", "alice")
            Ini.WriteIni("ValneRio", "LicensePassword", "secret")
            Assert.Equal("Problem while activating your license. No licence of DP30STD is registered to user alice.",
                         MessageOf(Sub() Licensed = App.Licensing.IsLicensed()))
            Assert.False(Licensed)

            ' With SilentActivation on, the same refusal shows no box, so MessageOf returns
            ' Nothing, and the product still stays unlicensed.
            Ini.WriteIni("ValneRio", "SilentActivation", "1")
            Assert.Null(MessageOf(Sub() Licensed = App.Licensing.IsLicensed()))
            Assert.False(Licensed)
        Finally
            ' The INI values are removed even when an assertion fails, so later tests do not find
            ' stored credentials.
            Ini.DeleteIni("ValneRio", "LicenseUsername")
            Ini.DeleteIni("ValneRio", "LicensePassword")
            Ini.DeleteIni("ValneRio", "SilentActivation")
        End Try

        ' Credentials under the machine-wide registry key are expected to be used the same way,
        ' naming bob in the refusal.
        Const Machine As String = "HKEY_LOCAL_MACHINE\Software\ValneRio"
        Try
            My.Computer.Registry.SetValue(Machine, "LicenseUsername", "bob")
            My.Computer.Registry.SetValue(Machine, "LicensePassword", "secret")
            Assert.Equal("Problem while activating your license. No licence of DP30STD is registered to user bob.",
                         MessageOf(Sub() Licensed = App.Licensing.IsLicensed()))
            Assert.False(Licensed)
        Finally
            ' Deletes only the two values, leaving the key itself in place.
            My.Computer.Registry.LocalMachine.OpenSubKey("Software\ValneRio", True).DeleteValue("LicenseUsername")
            My.Computer.Registry.LocalMachine.OpenSubKey("Software\ValneRio", True).DeleteValue("LicensePassword")
        End Try
    End Sub

    <Fact>
    Public Sub OnlineActivationShowsTheRefusalAndStaysOnTheCredentials()
        Dim App As Application = FreshProduct("DP30STD")
        Dim W As frmActivationWizard = OnlineWizard(App)
        ' The refusal text names product and user; the wizard is expected to stay on its
        ' credentials page so they can be corrected.
        Assert.Equal("Problem while activating your license. No licence of DP30STD is registered to user alice.",
                     MessageOf(Sub() W.cmdNext.PerformClick()))
        Assert.True(W.frmUserIDAndPassword.Visible)
        W.Close()
        Assert.False(App.Licensing.IsLicensed())

        W = OnlineWizard(FreshProduct("IP10STD"))
        ' For this product the request is expected to name IP10STDSCHEDULER rather than the
        ' product code itself.
        Assert.Equal("Problem while activating your license. No licence of IP10STDSCHEDULER is registered to user alice.",
                     MessageOf(Sub() W.cmdNext.PerformClick()))
        W.Close()
    End Sub

    <Fact>
    Public Sub OnlineDeactivationShowsTheRefusal()
        Dim App As Application = FreshProduct("DP30STD")
        Dim W As New frmUnlockWizard(App) With {.ProductInfo = App.Licensing.ProductInfo}
        Open(W)
        ' The first Next leaves the opening page; the option chosen on the next page makes the
        ' later request go over the internet.
        W.cmdNext.PerformClick()
        W.optDeactivateInternet.Checked = True
        W.cmdNext.PerformClick()
        W.txtUserName.Text = "alice"
        W.txtPassword.Text = "secret"
        ' The deactivation refusal names the user, the product and this computer's ComputerKey.
        Assert.Equal("Problem while deactivating your license. User alice has no licence of DP30STD active on computer " & App.Licensing.ComputerKey & ".",
                     MessageOf(Sub() W.cmdNext.PerformClick()))
        Assert.True(W.frmUserIDAndPassword.Visible)
        W.Close()
    End Sub

    <Fact>
    Public Sub OnlineSubscriptionWizardsShowTheStoresRefusal()
        Dim App As Application = FreshProduct("DP30STD")
        ' Subscriptions are cached per product under ComputerKeyV2; clearing first makes the
        ' refusal path start from an empty cache.
        Dim Key As String = App.Licensing.ComputerKeyV2
        ForgetSubscription("DP30STD", Key)
        Dim W As New frmActivationSubscriptionWizard(App) With {.ProductInfo = App.Licensing.ProductInfo}
        Open(W)
        W.optActivateInternet.Checked = True
        W.cmdNext.PerformClick()
        W.txtUserName.Text = "alice"
        W.txtAPIKey.Text = "KEY1"
        Assert.Equal("Problem while activating your license. Failed to activate license. The API key KEY1 cannot activate product 241519. Error Code: 101",
                     MessageOf(Sub() W.cmdNext.PerformClick()))
        W.Close()
        ' A refused activation must leave the product inactive and cache no user.
        Assert.False(New Subscriptions().IsSubscriptionActive("DP30STD", Key))
        Assert.Null(ReadIni(Key, "DP30STD", "Info", "U1Code"))

        ' Seeds the cache as if KEY1 had been activated for alice; the unlock wizard is expected
        ' to read the API key back from U2Code.
        WriteIni(Key, "DP30STD", "Info", "U1Code", "alice|Y")
        WriteIni(Key, "DP30STD", "Info", "U2Code", "KEY1")
        Dim U As New frmUnlockSubscriptionWizard(App) With {.ProductInfo = App.Licensing.ProductInfo}
        Open(U)
        U.cmdNext.PerformClick()
        U.optDeactivateInternet.Checked = True
        U.cmdNext.PerformClick()
        Assert.Equal("KEY1", U.txtAPIKey.Text)
        ' The refusal names the instance as the API key, a hyphen and the computer key; StartsWith
        ' allows further text after it.
        Assert.StartsWith("Problem while deactivating your subscription. Product 241519 is not activated for instance KEY1-" & Key & ".",
                          MessageOf(Sub() U.cmdNext.PerformClick()))
        U.Close()
        ForgetSubscription("DP30STD", Key)
    End Sub

    <Fact>
    Public Sub SubscriptionStateFollowsTheCacheAndTheStore()
        Dim Key As String = NewApplication("DP30STD").Licensing.ComputerKeyV2
        Dim Subscription As New Subscriptions()
        ForgetSubscription("DP30STD", Key)
        Assert.False(Subscription.IsSubscriptionActive("DP30STD", Key))

        ' A U3Code of today counts as active; yesterday's counts as inactive even with user and
        ' key cached.
        WriteIni(Key, "DP30STD", "Info", "U3Code", Today.ToString("yyyy-MM-dd"))
        Assert.True(Subscription.IsSubscriptionActive("DP30STD", Key))

        WriteIni(Key, "DP30STD", "Info", "U3Code", Today.AddDays(-1).ToString("yyyy-MM-dd"))
        WriteIni(Key, "DP30STD", "Info", "U1Code", "alice|Y")
        WriteIni(Key, "DP30STD", "Info", "U2Code", "KEY1")
        Assert.False(Subscription.IsSubscriptionActive("DP30STD", Key))

        ' Capacity is written and read back per computer key and product: 7 in, 7 out.
        Subscription.WriteCapacity(Key, "DP30STD", True, 7)
        Assert.Equal(7, Subscription.Capacity(Key, "DP30STD"))

        ' A refused activation with KEY2 leaves the cached KEY1 untouched, and so does the failed
        ' deactivation after it.
        Dim Refusal As Exception = Record.Exception(Sub() Subscription.ActivateSubscription("alice", "KEY2", "DP30STD", Key))
        Assert.Contains("The API key KEY2 cannot activate product 241519.", Refusal.Message)
        Assert.Equal("KEY1", ReadIni(Key, "DP30STD", "Info", "U2Code"))

        Assert.ThrowsAny(Of Exception)(Sub() Subscription.DeactivateSubscription("alice", "KEY1", "DP30STD", Key))
        Assert.Equal("KEY1", ReadIni(Key, "DP30STD", "Info", "U2Code"))
        ForgetSubscription("DP30STD", Key)

        ' For MP40ENT the refusal is about a free server licence; it is expected as an exception,
        ' with nothing cached.
        Dim ServerLicence As New Subscriptions()
        Assert.Equal("The store has no free server licence of product 270167 for this API key.",
                     Record.Exception(Sub() ServerLicence.ActivateSubscription("alice", "KEY3", "MP40ENT", Key)).Message)
        Assert.Null(ReadIni(Key, "MP40ENT", "Info", "U2Code"))
        Assert.False(ServerLicence.IsSubscriptionActive("MP40ENT", Key))
    End Sub

    <Fact>
    Public Sub StoreLicenceAPIReadsTheStoresRefusal()
        ' Calls LicenseHelper directly with the store endpoint; each refusal comes back as an
        ' exception whose text carries the store's error code.
        Dim Status As Exception = Record.Exception(Sub() LicenseHelper.GetSubscriptionStatus("alice", "KEY1", "241519", "pc", Store, False, "", 0, False, "", ""))
        Assert.Equal("No subscription of product 241519 for the API key KEY1. Error Code: 102", Status.Message)
        ' Capacity goes in as 5 and is expected back as 0 after the refusal, so the call writes it
        ' even when it fails.
        Dim Capacity As Integer = 5
        Assert.False(LicenseHelper.GetSubscriptionStatusServerLicense("alice", "KEY1", "270167", "pc", Store, False, "", 0, False, "", "", Capacity))
        Assert.Equal(0, Capacity)
        Capacity = 5
        Assert.False(LicenseHelper.IsServerLicenseFree("alice", "KEY1", "270167", "pc", Store, False, "", 0, False, "", "", Capacity))
        Assert.Equal(0, Capacity)
        Assert.Equal("Failed to activate license. The API key KEY1 cannot activate product 241519. Error Code: 101",
                     Record.Exception(Sub() LicenseHelper.ActivateSubscription("alice", "KEY1", "241519", "pc", Store, False, "", 0, False, "", "")).Message)
        Assert.Equal("Product 241519 is not activated for instance KEY1-pc. Error Code: 103",
                     Record.Exception(Sub() LicenseHelper.DeActivateSubscription("alice", "KEY1", "241519", "pc", Store, False, "", 0, False, "", "")).Message)
        Assert.False(LicenseHelper.IsSingleKeyActivation("241519"))
    End Sub

    <Fact>
    Public Sub RepliesThatAreNeitherAnswerNorReachableAreReported()
        Dim App As Application = FreshProduct("DP30STD")
        Try
            ' Points only the activation host at a path whose reply the client fails to parse; the
            ' wizard is expected to show the resulting error and stay on its credentials page.
            IniSettingsWriteIni("Servers", "activation.example", StandIn.BaseAddress & "/apilicensing/issinglekeyactivation", False)
            Dim W As frmActivationWizard = OnlineWizard(App)
            Assert.Equal("Error encountered: Index and length must refer to a location within the string." & vbLf & "Parameter name: length",
                         MessageOf(Sub() W.cmdNext.PerformClick()))
            Assert.True(W.frmUserIDAndPassword.Visible)
            W.Close()

            ' A port that was free a moment ago, so no server is expected to answer and the
            ' request fails, again shown after Error encountered.
            LicenceServerStandIn.PointServers("http://127.0.0.1:" & LicenceServerStandIn.FreePort())
            W = OnlineWizard(App)
            Assert.StartsWith("Error encountered: ", MessageOf(Sub() W.cmdNext.PerformClick()))
            W.Close()
            ' The same unreachable server makes GetSubscriptionStatus throw and
            ' IsSingleKeyActivation report False.
            Assert.NotNull(Record.Exception(Sub() LicenseHelper.GetSubscriptionStatus("alice", "KEY1", "241519", "pc", Store, False, "", 0, False, "", "")))
            Assert.False(LicenseHelper.IsSingleKeyActivation("241519"))
        Finally
            ' Restores the fixture's address even when an assertion fails, so later tests reach
            ' the server again.
            LicenceServerStandIn.PointServers(StandIn.BaseAddress)
        End Try
        ' None of the failed attempts may leave the product licensed.
        Assert.False(App.Licensing.IsLicensed())
    End Sub

End Class
