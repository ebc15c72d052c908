' What a calling add-in does: create the Application, enable the licensing, pick the product and
' read the licence state, then show the about box.
Module Program
    Sub Main()
        Dim App As New ValneRio.Library.Application("ValneRio", "DataPoint", "3.0.0.0")
        With App.Licensing
            .password = "esyerpohjpobv"
            .ProductCode = "DP30STD"
            .ProductVersion = "3.0.0.0"
            .Language = "EN"
            Console.WriteLine("IsLicensed:  " & .IsLicensed())
            Console.WriteLine("IsDemo:      " & .IsDemo())
            Console.WriteLine("DemoEndDate: " & .DemoEndDate().ToString("yyyy-MM-dd HH:mm"))
            Console.WriteLine("ComputerKey: " & .ComputerKey)
            .ShowAbout(0, 0, 0, 0, "EN", False)
        End With
    End Sub
End Module
