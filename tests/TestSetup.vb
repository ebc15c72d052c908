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

    Public Function ErrorNumber(ByVal Action As Action) As Integer
        Try
            Action()
        Catch ex As Exception
            Return Err.Number
        End Try
        Return 0
    End Function
End Module
