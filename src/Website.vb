''' <summary>
''' Opens vendor web pages in the system browser: a company page, a support page chosen by product
''' code, and an update check carrying product code, language and version in its query. All of them
''' go through the shared OpenInBrowser, which chooses how to start the browser by platform.
''' </summary>
Public Class Website
    Dim Parent As Application
    Sub New(Value As Application)

        Me.Parent = Value

    End Sub
    Public Sub OpenCompanyWebsite(Optional url As String = "")

        On Error Resume Next
        ' An empty or omitted url falls back to the vendor home page, and On Error Resume Next
        ' ignores any error while opening.
        If url = "" Then
            OpenInBrowser("https://www.vendor.example")

        Else
            OpenInBrowser(url)

        End If


    End Sub
    Public Sub OpenSupportPage(ProductCode As String, Language As String, Version As String)
        Try

            Dim SupportURL As String = "https://www.vendor.example/support"



            ' Codes match exactly here, so "pp20" hits no case and keeps the default.
            Select Case ProductCode
                Case "PP20"
                    SupportURL = "https://www.vendor.example/support"
                Case "NP10", "NP20"

                    SupportURL = "https://www.vendor.example/support"
                Case "OP20"
                    SupportURL = "https://www.vendor.example/support"

            End Select


            ' This check runs after the Select Case, so any DP code overrides it, and ToUpper lets
            ' "dp20" match too.
            If ProductCode.ToUpper.StartsWith("DP") = True Then
                SupportURL = "https://www.vendor.example/docs/manuals/dp20/"


            End If


            OpenInBrowser(SupportURL)

        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    Public Sub CheckForUpdatesURL(ProductCode As String, Language As String, Version As String)
        Try
            ' For example, PP20, en and 2 give "?ProductCode=PP20&Language=en&Version=2".
            OpenInBrowser("https://users.vendor.example/versioncheck.aspx" & "?ProductCode=" & ProductCode & "&Language=" & Language & "&Version=" & Version)
        Catch ex As Exception
            Throw ex
        End Try

    End Sub
    ''' <summary>
    ''' Opens an address in the default browser. Mono's shell execute on Linux does not hand an
    ''' address on to xdg-open, so there xdg-open is started with it directly.
    ''' </summary>
    Friend Shared Sub OpenInBrowser(ByVal Address As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            ' The quotes keep an address containing spaces as one argument.
            System.Diagnostics.Process.Start("xdg-open", """" & Address & """")
        Else
            System.Diagnostics.Process.Start(Address)
        End If
    End Sub
End Class
