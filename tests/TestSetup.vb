<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Joins the library as a calling add-in does, and clears what a test needs fresh.
''' </summary>
Module TestSetup
    Public Const Company As String = "ValneRio"

    Public Function NewApplication(ByVal ProductCode As String, Optional ByVal Language As String = "EN") As Application
        CloseLeftoverForms()
        Dim App As New Application(Company, "Test Program", "1.2.3.4")
        App.Licensing.password = "esyerpohjpobv"
        App.Licensing.ProductCode = ProductCode
        App.Licensing.ProductVersion = "1.2.3.4"
        App.Licensing.Language = Language
        Return App
    End Function

    ''' <summary>Removes a product's licence record, as on a machine that never ran it.</summary>
    Public Sub ForgetProduct(ByVal App As Application)
        Dim Info As PPLICProductInfo = App.Licensing.ProductInfo
        Dim Ini As New Reg2INI(Company)
        Ini.DeleteIni("Software\" & Info.mRegistryAppName & "\" & Info.mRegistrySection, Nothing)
    End Sub

    ''' <summary>
    ''' Runs Action with the default browser pointed (through xdg-open's BROWSER setting) at a
    ''' script that records the address, and returns the address it was asked to open.
    ''' </summary>
    Public Function BrowserOpens(ByVal Action As Action) As String
        Dim Record As String = Path.Combine(Path.GetTempPath(), "browser-" & Guid.NewGuid().ToString("N") & ".txt")
        Dim Browser As String = Record & ".sh"
        File.WriteAllText(Browser, "#!/bin/sh" & vbLf & "printf '%s' ""$1"" > """ & Record & """" & vbLf)
        Process.Start("chmod", "+x """ & Browser & """").WaitForExit()
        Environment.SetEnvironmentVariable("BROWSER", Browser)
        Action()
        For i As Integer = 1 To 100
            If File.Exists(Record) AndAlso New FileInfo(Record).Length > 0 Then Return File.ReadAllText(Record)
            Threading.Thread.Sleep(50)
        Next
        Return Nothing
    End Function

    ''' <summary>A product as on a machine that never ran it, its trial just started.</summary>
    Public Function FreshProduct(ByVal ProductCode As String) As Application
        Dim App As Application = NewApplication(ProductCode)
        ForgetProduct(App)
        App.Licensing.IsDemo()
        Return App
    End Function

    Public Function ErrorNumber(ByVal Action As Action) As Integer
        Try
            Action()
        Catch ex As Exception
            Return Err.Number
        End Try
        Return 0
    End Function
End Module
