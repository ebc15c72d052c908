Imports System.Reflection

''' <summary>
''' The remaining jobs: dongle, iPoint keys, editions, messages, iPoint events, web pages, logging,
''' event log, encryption, registration keys and INI settings.
''' </summary>
Public Class HelperJobTests

    <Fact>
    Public Sub DataPointWithoutADongleStaysInItsTrial()
        ' A fresh standard edition with no dongle is expected to be unlicensed yet in demo mode.
        Dim App As Application = FreshProduct("DP11STD")
        Assert.False(App.Licensing.IsLicensed())
        Assert.True(App.Licensing.IsDemo())
    End Sub

    <Fact>
    Public Sub IPointKeysKeepWhatIsSetAndUnissuedKeysCountNothing()
        Dim App As Application = FreshProduct("IP10STD")
        ' Each key setter is expected to keep its string exactly as given, while the matching
        ' counts stay "0" and the product stays unlicensed, as none of these keys was issued.
        App.Licensing.IPointSchedulersKey = "AAAAA-BBBBB-CCCCC-DDDDD-EEEEE-12345-6789012-34567"
        App.Licensing.IPointPlayersKey = "PLAYER-KEY"
        App.Licensing.IPointDataPointKey = "DATAPOINT-KEY"
        Assert.Equal("AAAAA-BBBBB-CCCCC-DDDDD-EEEEE-12345-6789012-34567", App.Licensing.IPointSchedulersKey)
        Assert.Equal("PLAYER-KEY", App.Licensing.IPointPlayersKey)
        Assert.Equal("DATAPOINT-KEY", App.Licensing.IPointDataPointKey)
        Assert.Equal("0", App.Licensing.IPointSchedulers)
        Assert.Equal("0", App.Licensing.IPointPlayers)
        Assert.Equal("0", App.Licensing.IPointDataPoint)
        Assert.False(App.Licensing.IsLicensed())
    End Sub

    <Fact>
    Public Sub HighestProductRankingPicksTheHighestEditionInItsTrial()
        Dim Enterprise As Application = FreshProduct("DP11ENT")
        Dim Standard As Application = FreshProduct("DP11STD")
        ' The caller's own code plays no part in the ranking: with both editions fresh, the
        ' enterprise one ranks highest, while the caller keeps its own product code.
        Dim Caller As Application = NewApplication("DP30STD")
        Assert.Equal("DP11ENT", Caller.Licensing.HighestProductRanking())
        Assert.Equal("DP30STD", Caller.Licensing.ProductCode)

        Dim Info As PPLICProductInfo = Enterprise.Licensing.ProductInfo
        Dim Record As New License(Enterprise)
        ' Writes a licence record for the enterprise edition under its registry path, with its
        ' first two dates 30 and 15 days back; after that the standard edition is expected to rank
        ' highest.
        Record.WriteData(Info.mRegistryAppName & "\" & Info.mRegistrySection, Now.AddDays(-30), Now.AddDays(-15), #1/1/2000#, #1/1/2000#, Space(29), "123456789", "")
        Assert.Equal("DP11STD", Caller.Licensing.HighestProductRanking())
        ' Both products are forgotten so their records do not sway the rankings other tests see.
        ForgetProduct(Enterprise)
        ForgetProduct(Standard)
    End Sub

    <Fact>
    Public Sub MessagesComeInSixLanguagesWithFallbacks()
        ' An application created with language DE answers message 10181 in German.
        Dim App As Application = NewApplication("DP30STD", "DE")
        Assert.Equal("Ungültiger Lizenzschlüssel.", App.Licensing.GetMessage(10181))
        Dim Texts As New Messages
        ' Each language code maps to its own text; IT has none of its own and is expected to fall
        ' back to the English one.
        Dim Expected As New Dictionary(Of String, String) From {
            {"EN", "Invalid key."}, {"NL", "De opgegeven licentie code is ongeldig."}, {"DE", "Ungültiger Lizenzschlüssel."},
            {"FR", "La clef de la licence est incorrecte. Merci de corriger."}, {"ES", "Clave inválida."}, {"DK", "Ugyldig nøgle."}, {"IT", "Invalid key."}}
        For Each Item As KeyValuePair(Of String, String) In Expected
            Assert.Equal(Item.Value, Texts.GetMessage(Item.Key, 10181))
        Next
        ' An unknown ID yields a not-defined text in the requested language, with the ID in it.
        Assert.Equal("Message ID 99999 not defined!", Texts.GetMessage("EN", 99999))
        Assert.Equal("Nachrichten ID 11000 nicht definiert!", Texts.GetMessage("DE", 11000))
        ' Button lookups ignore the case of the name, so next finds the Dutch text.
        Assert.Equal("Volgende", Texts.GetButtonText("NL", "next"))
        ' An unknown language falls back to English, where the Unlock button reads Deactivate.
        Assert.Equal("Deactivate", Texts.GetButtonText("XX", "Unlock"))
        ' A button name with no text gives the not-defined text with the name in upper case, CLOSE
        ' here.
        Assert.Equal("Message ID CLOSE not defined!", Texts.GetButtonText("EN", "Close"))
    End Sub

    ''' <summary>
    ''' No iPoint key can be entered or granted here, so the test raises the wizards' own events
    ''' from inside the dialogs, as a successful activation or deactivation does.
    ''' </summary>
    <Fact>
    Public Sub IPointEventsReachTheCallerThroughTheAboutBox()
        Dim App As Application = FreshProduct("IP10STD")
        ' Raise reads the private field Visual Basic keeps for an event, named after the event
        ' plus Event, and invokes its delegate with no arguments; if nothing has subscribed, the
        ' field is Nothing and the call throws, which the dialog watch records for Rethrow.
        Dim Raise As Action(Of Object, String) = Sub(Wizard, EventName) CType(Wizard.GetType().GetField(EventName & "Event", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Wizard), [Delegate]).DynamicInvoke()
        Dim Activated, Deactivated As Boolean
        ' The about box is modal, so this handler runs inside its message loop; each wizard watch
        ' is armed before the click that opens that wizard, since the click returns only once the
        ' wizard has closed.
        WhenShown(Of frmAbout)(Sub(A)
                                   WhenShown(Of frmActivationWizard)(Sub(W)
                                                                         Raise(W, "iPointActivated")
                                                                         W.cmdCancel.PerformClick()
                                                                     End Sub)
                                   A.cmdActivate.PerformClick()
                                   ' Read between the two wizards, so it sees the state after
                                   ' activation and before deactivation.
                                   Activated = App.Licensing.WasiPointActivated()
                                   WhenShown(Of frmUnlockWizard)(Sub(W)
                                                                     Raise(W, "iPointDeactivated")
                                                                     W.cmdCancel.PerformClick()
                                                                 End Sub)
                                   ' PerformClick does nothing on a disabled button, so the unlock
                                   ' button is enabled by hand.
                                   A.cmdUnlockLic.Enabled = True
                                   A.cmdUnlockLic.PerformClick()
                                   ' Closing the about box ends its modal loop and lets ShowAbout
                                   ' return.
                                   A.cmdClose.PerformClick()
                               End Sub)
        App.Licensing.ShowAbout(0, 0, 0, 0, "EN", False)
        ' Raises any failure caught inside the dialogs before the flags are checked.
        Rethrow()
        Assert.True(Activated)
        Assert.True(App.Licensing.WasiPointDeactivated())
        ' After the deactivation event, the product is expected to report itself deactivated and
        ' no longer activated.
        Assert.False(App.Licensing.WasiPointActivated())
    End Sub

    <Fact>
    Public Sub WebPagesOpenTheirAddresses()
        Dim Site As New Website(NewApplication("DP30STD"))
        ' Without an argument the company site is opened; with one, that address is opened as
        ' given.
        Assert.Equal("https://www.vendor.example", BrowserOpens(Sub() Site.OpenCompanyWebsite()))
        Assert.Equal("https://www.vendor.example/news", BrowserOpens(Sub() Site.OpenCompanyWebsite("https://www.vendor.example/news")))
        ' A lower-case product code is accepted; an unknown code such as NP10 falls back to the
        ' general support page.
        Assert.Equal("https://www.vendor.example/docs/manuals/dp20/", BrowserOpens(Sub() Site.OpenSupportPage("dp30std", "EN", "3.0")))
        Assert.Equal("https://www.vendor.example/support", BrowserOpens(Sub() Site.OpenSupportPage("NP10", "EN", "2.0")))
        ' The update check carries product code, language and version in its query string.
        Assert.Equal("https://users.vendor.example/versioncheck.aspx?ProductCode=DP30STD&Language=NL&Version=3.0.1",
                     BrowserOpens(Sub() Site.CheckForUpdatesURL("DP30STD", "NL", "3.0.1")))
    End Sub

    <Fact>
    Public Sub LogFileGetsAHeaderOnceADayAndOldLogsAreDeleted()
        ' A program name made unique by a GUID gives a log folder no other run has used.
        Dim Log As New Logging("ValneRio", "Log Test " & Guid.NewGuid().ToString("N"), "9.8.7")
        Directory.CreateDirectory(Log.LogFolder())
        ' Log names carry the date as yyyyMMdd; with default settings a 20-day-old log is expected
        ' to be deleted once logging runs and a 10-day-old one kept.
        Dim Old As String = Path.Combine(Log.LogFolder(), "Logfile " & Now.AddDays(-20).ToString("yyyyMMdd") & ".log")
        Dim Recent As String = Path.Combine(Log.LogFolder(), "Logfile " & Now.AddDays(-10).ToString("yyyyMMdd") & ".log")
        File.WriteAllText(Old, "old")
        File.WriteAllText(Recent, "recent")
        Log.LogMessageToFile("first message")
        Log.LogMessageToFile("second message")
        Dim Text As String = File.ReadAllText(Log.LogFile())
        ' Splitting on the version line and subtracting one counts its occurrences: two messages
        ' on one day must yield exactly one header.
        Assert.Equal(1, Split(Text, "|   Version:                   9.8.7").Length - 1)
        Assert.Contains(vbTab & "first message", Text)
        Assert.Contains(vbTab & "second message", Text)
        Assert.False(File.Exists(Old))
        Assert.True(File.Exists(Recent))
        ' A negative threshold is refused with an exception.
        Assert.Throws(Of Exception)(Sub() Log.LogDeleteThreshold = -1)
        Directory.Delete(Log.LogFolder(), True)
    End Sub

    <Fact>
    Public Sub LogSettingsInTheRegistryTurnLoggingOffOrKeepMoreLogs()
        Dim Program As String = "Log Test " & Guid.NewGuid().ToString("N")
        Dim Key As String = "HKEY_CURRENT_USER\Software\ValneRio\" & Program
        Try
            ' NoLogFiles set to 1 under the program's current-user key turns logging off for a
            ' Logging created afterwards, so no file appears.
            My.Computer.Registry.SetValue(Key, "NoLogFiles", "1")
            Dim Off As New Logging("ValneRio", Program, "1.0")
            Off.LogMessageToFile("not written")
            Assert.False(File.Exists(Off.LogFile()))

            My.Computer.Registry.SetValue(Key, "NoLogFiles", "0")
            ' NumberLogFiles set to 30 raises the threshold to 30 days, so a 20-day-old log
            ' survives.
            My.Computer.Registry.SetValue(Key, "NumberLogFiles", "30")
            Dim Kept As New Logging("ValneRio", Program, "1.0")
            Directory.CreateDirectory(Kept.LogFolder())
            Dim Older As String = Path.Combine(Kept.LogFolder(), "Logfile " & Now.AddDays(-20).ToString("yyyyMMdd") & ".log")
            File.WriteAllText(Older, "older")
            Kept.LogMessageToFile("written")
            Assert.True(File.Exists(Kept.LogFile()))
            Assert.True(File.Exists(Older))
            Assert.Equal(30, Kept.LogDeleteThreshold)
            Directory.Delete(Kept.LogFolder(), True)
        Finally
            ' The per-test registry key is removed even when an assertion fails.
            My.Computer.Registry.CurrentUser.DeleteSubKey("Software\ValneRio\" & Program)
        End Try
    End Sub

    <Fact>
    Public Sub EventLogReportsWhetherItWrote()
        Dim Log As New Logging("ValneRio", "Event Test", "1.0")
        Dim Source As String = "ValneRio Event Test " & Guid.NewGuid().ToString("N")
        Dim Entry As String = "An entry " & Guid.NewGuid().ToString("N")
        ' A source name made unique by a GUID does not exist yet; writing is still expected to
        ' succeed and the entry to appear in the Application log.
        Assert.False(EventLog.SourceExists(Source))
        Assert.True(Log.WriteToEventLog(Entry, Source, EventLogEntryType.Warning, "Application"))
        Assert.Contains(Entry, New EventLog("Application").Entries.Cast(Of EventLogEntry)().Select(Function(E) E.Message))
        ' With no source name, the call is expected to report False instead of throwing.
        Assert.False(New Logging("ValneRio", "Event Test", "1.0").WriteToEventLog("An entry", "", EventLogEntryType.Information, "Application"))
    End Sub

    <Fact>
    Public Sub EncryptionRoundTripsAndAWrongKeyFails()
        Dim Cipher As String = New AES("a secret").EncryptData("Hello, DataPoint")
        Assert.NotEqual("Hello, DataPoint", Cipher)
        Assert.Equal("Hello, DataPoint", New AES("a secret").DecryptData(Cipher))
        ' Decrypting with another key must throw; ThrowsAny accepts any exception type.
        Assert.ThrowsAny(Of Exception)(Function() New AES("another secret").DecryptData(Cipher))
    End Sub

    <Fact>
    Public Sub GeneratedRegistrationKeysAreAcceptedAndAChangedDigitIsNot()
        Dim Keys As New Registration
        ' A key made from five digits is 17 characters long and begins with those digits.
        Dim Key As String = Keys.GenerateKey("12345")
        Assert.Equal(17, Key.Length)
        Assert.StartsWith("12345", Key)
        Assert.True(Keys.IsKeyOK(Key))
        ' Replaces the last character with the next digit, wrapping 9 to 0, e.g. a final 4 becomes
        ' 5; the altered key must fail the check.
        Dim Changed As String = Key.Substring(0, 16) & CStr((CInt(Key.Substring(16)) + 1) Mod 10)
        Assert.False(Keys.IsKeyOK(Changed))
        ' A non-digit in the input raises a Visual Basic error whose number is vbObjectError +
        ' 512.
        Assert.Equal(vbObjectError + 512, ErrorNumber(Sub() Keys.GenerateKey("12A45")))
    End Sub

    <Fact>
    Public Sub INISettingsAreReadWrittenDeletedAndCopiedFromTheRegistry()
        Dim Company As String = "ValneRioTest" & Guid.NewGuid().ToString("N")
        Try
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\" & Company & "\Product", "ICode", "0123")
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\" & Company & "\Product", "Path", "/opt/product")
            My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\" & Company & "\Product", "Language", "NL")
            Dim Ini As New Reg2INI(Company)
            ' After Check, ReadIni is expected to return the values set in this registry section.
            Ini.Check("Software\" & Company & "\Product")
            Assert.Equal("0123", Ini.ReadIni("Software\" & Company & "\Product", "ICode"))
            ' Section and key names are matched without regard to case.
            Assert.Equal("/opt/product", Ini.ReadIni("software\" & Company & "\PRODUCT", "path"))
            Assert.Equal("NL", Ini.ReadIni("Software\" & Company & "\Product", "Language"))
            ' A name never set reads as Nothing.
            Assert.Null(Ini.ReadIni("Software\" & Company & "\Product", "Country"))

            Ini.WriteIni("Options", "Colour", "blue")
            ' A second write replaces the first value.
            Ini.WriteIni("Options", "Colour", "green")
            Assert.Equal("green", Ini.ReadIni("Options", "Colour"))
            Ini.DeleteIni("Options", "Colour")
            Assert.Null(Ini.ReadIni("Options", "Colour"))
        Finally
            My.Computer.Registry.LocalMachine.DeleteSubKeyTree("Software\" & Company)
            ' Removes the registry tree and the company's folder under the common application data
            ' folder, even when an assertion fails.
            Directory.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), Company), True)
        End Try
    End Sub

End Class
