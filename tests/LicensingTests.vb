Imports System.Text.RegularExpressions

Public Class LicensingTests

    <Fact>
    Public Sub ProductCodeSelectsItsRecordAndBuyAddress()
        ' The lowercase code still resolves to the upper-case ProductCode and its record, so the
        ' product lookup ignores case.
        Dim App As Application = NewApplication("dp30std")
        Dim Info As PPLICProductInfo = App.Licensing.ProductInfo
        Assert.Equal("DP30STD", App.Licensing.ProductCode)
        Assert.Equal("DataPoint STD 3.0", Info.mRegistrySection)
        Assert.Equal(15.0, Info.mDemoPeriod)
        Assert.Equal("https://www.vendor.example/software/datapoint/", App.Licensing.BuyURL)
        ' The demo period belongs to each product's record: MC10's is zero, while DP30STD's is 15
        ' days.
        Assert.Equal(0.0, NewApplication("MC10").Licensing.ProductInfo.mDemoPeriod)
    End Sub

    <Fact>
    Public Sub UnknownProductOrLanguageRaisesItsCodedError()
        Dim App As Application = NewApplication("DP30STD")
        ' ErrorNumber returns Err.Number from the exception the setter raises, or 0 if nothing was
        ' raised. An unknown product code gives 10000 and an unsupported language gives 10001.
        Assert.Equal(10000, ErrorNumber(Sub() App.Licensing.ProductCode = "XX99"))
        Assert.Equal(10001, ErrorNumber(Sub() App.Licensing.Language = "IT"))
    End Sub

    <Fact>
    Public Sub FirstUseStartsTheTrialAndLaterRunsReadItBack()
        Dim First As Application = NewApplication("DP30STD")
        ' Deleting the licence section makes this a first run on the machine, so IsDemo has to
        ' create the trial record.
        ForgetProduct(First)
        Assert.False(First.Licensing.IsLicensed())
        Assert.True(First.Licensing.IsDemo())
        Assert.Equal(Today.AddDays(15), First.Licensing.DemoEndDate())
        Assert.Matches(New Regex("^\d{9}-\d+$"), First.Licensing.ComputerKey)

        ' This second Application skips ForgetProduct, so it reads the stored record instead of
        ' starting a new trial; the key and end date must therefore match the first run's.
        Dim Second As Application = NewApplication("DP30STD")
        Assert.True(Second.Licensing.IsDemo())
        Assert.Equal(First.Licensing.ComputerKey, Second.Licensing.ComputerKey)
        Assert.Equal(First.Licensing.DemoEndDate(), Second.Licensing.DemoEndDate())
    End Sub

    <Fact>
    Public Sub TheLicenceRecordStaysInASettingsFileTheServerSettingMadeFirst()
        FreshProduct("DP30STD")
        Dim Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), Company)
        ' The settings file is matched without regard to case and is then moved aside, so Reg2INI
        ' must create a new one.
        Dim Existing As String = Directory.GetFiles(Folder).Single(Function(Name) Path.GetFileName(Name).ToUpperInvariant() = "SETTINGS.INI")
        File.Move(Existing, Existing & ".kept")
        Try
            ' Nothing answers on port 1 of the loopback address, so any server contact fails and
            ' the record can only come from the local file.
            LicenceServerStandIn.PointServers("http://127.0.0.1:1")
            Dim Ini As New Reg2INI(Company)
            Ini.WriteIni("Software\Test", "ICode", "A record")
            Ini.Check("Software\Test")
            Assert.Equal("A record", Ini.ReadIni("Software\Test", "ICode"))
        Finally
            File.Delete(Path.Combine(Folder, "settings.INI"))
            File.Move(Existing & ".kept", Existing)
        End Try
    End Sub

End Class
