Imports System.IO
Imports System.Net

Module modStreams

    ''' <summary>
    ''' Downloads the page at s, or at the address that ServerAddress substitutes for it. The body
    ''' is read as ASCII and returned with its HTML removed by StripTags.
    ''' </summary>
    Public Function ValneRio_Users_Download(ByVal s As String) As String
        Dim HttpWReq As HttpWebRequest
        Dim HttpWResp As HttpWebResponse
        Dim PageRespStr As String

        Try
            ' These are process-wide settings. Every later ServicePointManager-based request in
            ' the process also gets TLS 1.2 only.
            System.Net.ServicePointManager.Expect100Continue = True
            System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
            HttpWReq = WebRequest.Create(New System.Uri(ServerAddress(s)))
            ' Uses the system default proxy with the current Windows credentials so that an
            ' authenticating proxy accepts the request.
            HttpWReq.Proxy = WebProxy.GetDefaultProxy()
            HttpWReq.Proxy.Credentials = CredentialCache.DefaultCredentials
            HttpWResp = HttpWReq.GetResponse
            ' The ASCII decoder turns every non-ASCII byte into '?', so only ASCII text from the
            ' server comes through intact.
            Dim sr As StreamReader = New StreamReader(HttpWResp.GetResponseStream(), System.Text.Encoding.ASCII)

            Dim result As String = sr.ReadToEnd()
            PageRespStr = StripTags(result)
            sr.Close()

            ValneRio_Users_Download = PageRespStr
        Catch ex As Exception
            ' Any failure reaches the caller, including an HTTP error status, which GetResponse
            ' raises as WebException.
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' The address to ask instead of Address when settings.INI names a base address for its host
    ''' in the [Servers] section (for example store.example=http://127.0.0.1:8765); otherwise
    ''' Address itself.
    ''' </summary>
    Public Function ServerAddress(ByVal Address As String) As String
        ' Address must be an absolute URI; a relative or malformed string throws
        ' UriFormatException here.
        Dim Target As New System.Uri(Address)
        Dim BaseAddress As String = IniSettingsReadIni("Servers", Target.Host)
        If BaseAddress = "" Then Return Address
        Return BaseAddress.TrimEnd("/"c) & Target.PathAndQuery
    End Function

    ''' <summary>
    ''' Turns HTML into plain text. It decodes a fixed set of named and numeric entities, drops
    ''' every other entity and every tag, and trims trailing whitespace while keeping leading
    ''' whitespace. Nothing in gives Nothing out.
    ''' </summary>
    Public Function StripTags(ByVal HTML As String) As String
        ' Removes tags from passed HTML
        If HTML Is Nothing Then
            StripTags = Nothing
            Exit Function
        End If
        ' The listed entities must be replaced before the catch-all removal below, which would
        ' otherwise delete them.
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&nbsp;", " ", Text.RegularExpressions.RegexOptions.IgnoreCase) 'unescape html text
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&bull;", " * ", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&lsaquo;", "<", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&rsaquo;", ">", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&trade;", "(tm)", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&frasl;", "/", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&copy;", "(c)", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&reg;", "(r)", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&reg;", "(r)", Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Decimal references 224 to 239 map to the lowercase Latin letters à to ï. Any other
        ' numeric reference falls through to the catch-all removal.
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#224;", "à", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#225;", "á", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#226;", "â", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#227;", "ã", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#228;", "ä", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#229;", "å", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#230;", "æ", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#231;", "ç", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#232;", "è", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#233;", "é", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#234;", "ê", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#235;", "ë", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#236;", "ì", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#237;", "í", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#238;", "î", Text.RegularExpressions.RegexOptions.IgnoreCase)
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&#239;", "ï", Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Removes & followed by any 2 to 6 characters and a semicolon. For example "&amp;" and
        ' "&#8217;" disappear entirely rather than becoming "&" or an apostrophe.
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "&(.{2,6});", String.Empty, Text.RegularExpressions.RegexOptions.IgnoreCase) 'strip all other escaped HTML	
        ' Each tag match ends at the first '>', so a '>' inside an attribute value ends the tag
        ' early and leaves the rest as text.
        HTML = System.Text.RegularExpressions.Regex.Replace(HTML, "<[^>]*>", "")
        StripTags = HTML.TrimEnd
    End Function
End Module
