''' <summary>
''' Starts the licence-server stand-in (stubs/LicenseServer) on a free port of this machine for a
''' test class, points the library's [Servers] setting in settings.INI at it, and stops it after.
''' </summary>
Public Class LicenceServerStandIn
    Implements IDisposable

    Public Shared ReadOnly Hosts As String() = {"activation.example", "users.vendor.example", "store.example", "licensing.example"}
    Public ReadOnly BaseAddress As String
    Private ReadOnly Server As Process

    Public Sub New()
        Dim Port As Integer = FreePort()
        BaseAddress = "http://127.0.0.1:" & Port
        Server = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LicenseServer.exe") & """ " & Port) With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Server.StandardOutput.ReadLine()
        PointServers(BaseAddress)
    End Sub

    Public Shared Sub PointServers(ByVal Address As String)
        For Each Host As String In Hosts
            IniSettingsWriteIni("Servers", Host, Address, False)
        Next
    End Sub

    Public Shared Function FreePort() As Integer
        Dim Listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Listener.Start()
        FreePort = CType(Listener.LocalEndpoint, Net.IPEndPoint).Port
        Listener.Stop()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill()
        Server.WaitForExit()
    End Sub
End Class
