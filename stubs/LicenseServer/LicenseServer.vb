' Stand-in for the vendor's licence servers: the activation and deactivation pages, the store's
' licence API and the licensing API, none of which can be reached here. It listens on 127.0.0.1 on
' the port it is given and refuses every request, in the reply format each caller reads, with a
' reason made from what the request asks for. It never grants a licence.
'
' Usage: LicenseServer.exe PORT [SETTINGSFILE]
' With a settings file (the library's settings.INI) it first points the library's [Servers]
' setting for each of those hosts at itself.
Imports System.Net
Imports System.Text

Module LicenseServer
    Private ReadOnly Hosts As String() = {"activation.example", "users.vendor.example", "store.example", "licensing.example"}

    Function Main(ByVal Args As String()) As Integer
        Dim BaseAddress As String = "http://127.0.0.1:" & CInt(Args(0))
        Dim Listener As New HttpListener
        Listener.Prefixes.Add(BaseAddress & "/")
        Listener.Start()
        If Args.Length > 1 Then
            For Each Host As String In Hosts
                WritePrivateProfileString("Servers", Host, BaseAddress, Args(1))
            Next
        End If
        Console.WriteLine("Licence server stand-in listening on " & BaseAddress & "/")
        Do
            Dim Context As HttpListenerContext = Listener.GetContext()
            Dim Reply As String = Refusal(Context.Request)
            If Reply Is Nothing Then
                Context.Response.StatusCode = 404
                Reply = "Not found"
            End If
            Dim Body As Byte() = Encoding.UTF8.GetBytes(Reply)
            Context.Response.ContentType = If(Reply.StartsWith("{"), "application/json", "text/plain")
            Context.Response.OutputStream.Write(Body, 0, Body.Length)
            Context.Response.Close()
        Loop
    End Function

    ''' <summary>The refusal for a request, or Nothing for an address no licence server has.</summary>
    Function Refusal(ByVal Request As HttpListenerRequest) As String
        Dim Query As Specialized.NameValueCollection = Request.QueryString
        Dim Page As String = Request.Url.AbsolutePath.ToLowerInvariant()
        If Page.Contains("/issinglekeyactivation/") Then
            Return "false"
        ElseIf Page.EndsWith("/activatelicense.aspx") Then
            Return "FAILED: No licence of " & Query("productcode") & " is registered to user " & Query("username") & "."
        ElseIf Page.EndsWith("/deactivatelicense.aspx") Then
            Return "FAILED: User " & Query("username") & " has no licence of " & Query("productcode") & " active on computer " & Query("computerid") & "."
        ElseIf Query("wc-api") = "wc-am-api" Then
            Dim Key As String = If(Query("api_key"), Query("licence_key"))
            Select Case Query("wc_am_action")
                Case "activate"
                    Return StoreError("The API key " & Key & " cannot activate product " & Query("product_id") & ".", 101)
                Case "status"
                    Return StoreError("No subscription of product " & Query("product_id") & " for the API key " & Key & ".", 102)
                Case "deactivate"
                    Return StoreError("Product " & Query("product_id") & " is not activated for instance " & Query("instance") & ".", 103)
            End Select
        End If
        Return Nothing
    End Function

    Private Function StoreError(ByVal Reason As String, ByVal Code As Integer) As String
        Return "{""error"":""" & Reason.Replace("\", "\\").Replace("""", "\""") & """,""code"":""" & Code & """}"
    End Function
End Module
