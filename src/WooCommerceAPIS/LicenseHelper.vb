' Talks to a WooCommerce API Manager endpoint over HTTP GET to check, activate and deactivate one
' license instance, and queries one fixed licensing URL for a single-key check. Each public method
' builds a query string, sets the process-wide certificate callback and sends the request through
' ServerAddress and WebRequest. It then reads the whole body as text and uses a substring test to
' decide whether Newtonsoft.Json deserializes it into ErrorResponse or
' ActionResponseServerLicense. In the four store methods the instance sent is the API key, a
' hyphen and the caller's unique key, so activate, status and deactivate must get the same pair to
' address one installation. Endpoint, key and proxy values arrive as parameters on every call.
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports Newtonsoft.Json


Namespace WooCommerceAPIS
Public Class LicenseHelper
    Public Shared Property UseProxy As Boolean

    Public Shared Property ProxyAddress As String

    Public Shared Property ProxyPort As Integer

    Public Shared Property ProxyAuthenticate As Boolean

    Public Shared Property ProxyUsername As String

    Public Shared Property ProxyPassword As String

    ''' <summary>
    ''' Get the license status
    ''' </summary>
    ''' <param name="email">email address</param>
    ''' <returns></returns>
    ''' <remarks>Creates a WebRequest to the WooCommerce API Manager: status</remarks>
    Public Shared Function GetSubscriptionStatus(ByVal email As String, ByVal productAPIKey As String, ByVal productId As String, ByVal uniqueKeyInstance As String,
                        ByVal wooCommStoreEndPoint As String, ByVal _useProxy As Boolean,
                        ByVal _proxyAddress As String,
                        ByVal _proxyPort As Integer,
                        ByVal _proxyAuthenticate As Boolean,
                        ByVal _proxyUsername As String,
                        ByVal _proxyPassword As String) As Boolean

        ' Returns True only when the parsed status_check is "active", and False for any other
        ' parsed status. An error body, or any network or parse failure, surfaces as an Exception
        ' carrying the original message.
        Dim result As String = String.Empty
        ' For example, endpoint E, key K, product 7 and instance abc give
        ' E?wc-api=wc-am-api&wc_am_action=status&api_key=K&product_id=7&instance=K-abc, so the
        ' endpoint must end where a query string may begin.
        Dim request As String = String.Format("{0}?wc-api=wc-am-api&wc_am_action=status&api_key={1}&product_id={2}&instance={3}",
        wooCommStoreEndPoint, productAPIKey, productId, productAPIKey & "-" & uniqueKeyInstance)

        ' Replaces the callback for every later HTTPS request in the process. It accepts a server
        ' certificate only when there are no SSL policy errors.
        ServicePointManager.ServerCertificateValidationCallback =
            Function(se As Object, cert As X509Certificate, chain As X509Chain, sslerror As SslPolicyErrors) sslerror = SslPolicyErrors.None

        ' ReSharper disable once SuspiciousTypeConversion.Global
        Dim httpWebReq As HttpWebRequest = DirectCast(WebRequest.Create(ServerAddress(request)), HttpWebRequest)
        ' Gzip-encoded bodies are decompressed before the reader sees them, so the JSON substring
        ' checks below work on plain text.
        httpWebReq.AutomaticDecompression = DecompressionMethods.GZip
        Try


            ' The proxy is built inside the Try, so a proxy address that does not parse raises a
            ' UriFormatException that the catch rethrows like any other failure.
            If _useProxy Then
                Dim myProxy As New WebProxy()
                ' The port is appended after a colon, so port 8080 adds ":8080". The address must
                ' therefore parse as an absolute URI once that is added, and must not already
                ' carry a port.
                Dim newUri As New Uri(_proxyAddress & ":" & _proxyPort.ToString())
                myProxy.Address = newUri
                If _proxyAuthenticate Then
                    ' Credentials are attached only when the authenticate flag is set; otherwise
                    ' the proxy is used without them.
                    myProxy.Credentials = New NetworkCredential(_proxyUsername, _proxyPassword)
                End If

                httpWebReq.Proxy = myProxy

            End If

            ' ReSharper disable once SuspiciousTypeConversion.Global
            Using webResponse As HttpWebResponse = DirectCast(httpWebReq.GetResponse(), HttpWebResponse)
                Using webStream As Stream = webResponse.GetResponseStream()

                    Using responseReader As StreamReader = New StreamReader(webStream)
                        ' ReadToEnd collects the whole body as one string. The Using blocks
                        ' dispose the reader, stream and response before any parsing starts.
                        result = responseReader.ReadToEnd()
                    End Using

                End Using
            End Using

            ' Only a body containing the literal text {"error" takes the error path; every other
            ' body is parsed as a status reply.
            If result IsNot Nothing AndAlso result.Trim().Contains("{""error""") Then
                Dim errResponse As ErrorResponse = JsonConvert.DeserializeObject(Of ErrorResponse)(result)
                ' ReSharper disable once NotResolvedInText
                Throw New Exception(errResponse.error & " Error Code: " & errResponse.code)
            Else
                If result IsNot Nothing Then
                    Dim response As ActionResponseServerLicense = JsonConvert.DeserializeObject(Of ActionResponseServerLicense)(result)
                    If response.status_check = "active" Then
                        Return True
                    Else

                        result = "Status: " & response.status_check & If(String.IsNullOrEmpty(response.activations_remaining), "", " Remaining: " & response.activations_remaining)
                    End If

                Else
                    ' ReSharper disable once NotResolvedInText
                    Throw New Exception("Unknown error: " & result)
                End If
            End If

            ' Reached for any parsed status other than "active".
            Return False

        Catch ex As Exception
            ' Every failure reaches callers as a plain Exception holding only the message text.
            ' This includes the exceptions thrown above and the WebException that GetResponse
            ' raises on HTTP error statuses.
            Throw New Exception(ex.Message)
        End Try


    End Function

    ''' <summary>
    ''' Get the license status
    ''' </summary>
    ''' <param name="email">email address</param>
    ''' <returns></returns>
    ''' <remarks>Creates a WebRequest to the WooCommerce API Manager: status</remarks>
    Public Shared Function GetSubscriptionStatusServerLicense(ByVal email As String, ByVal productAPIKey As String, ByVal productId As String, ByVal uniqueKeyInstance As String, ByVal wooCommStoreEndPoint As String, ByVal _useProxy As Boolean, ByVal _proxyAddress As String, ByVal _proxyPort As Integer, ByVal _proxyAuthenticate As Boolean, ByVal _proxyUsername As String, ByVal _proxyPassword As String, ByRef Capacity As Integer) As Boolean
        ' Returns True when the store answers the status query with a non-error body, and then
        ' sets Capacity from its data section. Capacity is reset first, so every False return,
        ' including the one from the catch, leaves it at 0.
        Capacity = 0
        Dim result As String = String.Empty
        ' Same status query as GetSubscriptionStatus, so the instance again has to be key, hyphen
        ' and unique key.
        Dim request As String = String.Format("{0}?wc-api=wc-am-api&wc_am_action=status&api_key={1}&product_id={2}&instance={3}", wooCommStoreEndPoint, productAPIKey, productId, productAPIKey & "-" & uniqueKeyInstance)

        ServicePointManager.ServerCertificateValidationCallback =
            Function(se As Object, cert As X509Certificate, chain As X509Chain, sslerror As SslPolicyErrors) sslerror = SslPolicyErrors.None

        ' ReSharper disable once SuspiciousTypeConversion.Global
        Dim httpWebReq As HttpWebRequest = DirectCast(WebRequest.Create(ServerAddress(request)), HttpWebRequest)
        httpWebReq.AutomaticDecompression = DecompressionMethods.GZip
        Try

            ' ReSharper disable once SuspiciousTypeConversion.Global
            Using webResponse As HttpWebResponse = DirectCast(httpWebReq.GetResponse(), HttpWebResponse)
                Using webStream As Stream = webResponse.GetResponseStream()
                    Using responseReader As StreamReader = New StreamReader(webStream)
                        result = responseReader.ReadToEnd()
                    End Using
                End Using
            End Using
            ' Here any occurrence of "error" in the body, whether in a key or a value, selects the
            ' error path. That path only records the text, then falls through to return False
            ' instead of throwing.
            If result IsNot Nothing AndAlso result.Trim().Contains("error") Then
                Dim errResponse As ErrorResponse = JsonConvert.DeserializeObject(Of ErrorResponse)(result)
                result = errResponse.error & " Error Code: " & errResponse.code
            ElseIf result IsNot Nothing Then

                Dim response As ActionResponseServerLicense = JsonConvert.DeserializeObject(Of ActionResponseServerLicense)(result)

                ' Capacity is total_activations plus activations_remaining; for example, 3 and 2
                ' give 5. If the reply has no data object, this line throws and the catch returns
                ' False with Capacity still 0.
                Capacity = response.data.total_activations + response.data.activations_remaining
                ' Any parsed non-error body returns True, because status_check is not consulted
                ' here.
                Return True
            Else
                Return False
            End If

            Return False

        Catch ex As Exception
            ' Failures are swallowed rather than rethrown, so callers only see False and a
            ' Capacity of 0.
            result = False
        End Try
        Return result

    End Function

    ''' <summary>
    ''' Get the license status
    ''' </summary>
    ''' <param name="email">email address</param>
    ''' <returns></returns>
    ''' <remarks>Creates a WebRequest to the WooCommerce API Manager: status</remarks>
    Public Shared Function IsServerLicenseFree(ByVal email As String, ByVal productAPIKey As String, ByVal productId As String, ByVal uniqueKeyInstance As String, ByVal wooCommStoreEndPoint As String, ByVal _useProxy As Boolean, ByVal _proxyAddress As String, ByVal _proxyPort As Integer, ByVal _proxyAuthenticate As Boolean, ByVal _proxyUsername As String, ByVal _proxyPassword As String, ByRef Capacity As Integer) As Boolean
        ' Returns True and sets Capacity only when every purchased activation is still remaining
        ' and the instance is not activated. Every other outcome, including error bodies and
        ' exceptions, returns False with Capacity 0.
        Capacity = 0

        Dim result As String = String.Empty
        Dim request As String = String.Format("{0}?wc-api=wc-am-api&wc_am_action=status&api_key={1}&product_id={2}&instance={3}", wooCommStoreEndPoint, productAPIKey, productId, productAPIKey & "-" & uniqueKeyInstance)

        ServicePointManager.ServerCertificateValidationCallback =
            Function(se As Object, cert As X509Certificate, chain As X509Chain, sslerror As SslPolicyErrors) sslerror = SslPolicyErrors.None

        ' ReSharper disable once SuspiciousTypeConversion.Global
        Dim httpWebReq As HttpWebRequest = DirectCast(WebRequest.Create(ServerAddress(request)), HttpWebRequest)
        httpWebReq.AutomaticDecompression = DecompressionMethods.GZip
        Try

            ' ReSharper disable once SuspiciousTypeConversion.Global
            Using webResponse As HttpWebResponse = DirectCast(httpWebReq.GetResponse(), HttpWebResponse)
                Using webStream As Stream = webResponse.GetResponseStream()

                    Using responseReader As StreamReader = New StreamReader(webStream)
                        result = responseReader.ReadToEnd()
                    End Using

                End Using
            End Using

            ' As in GetSubscriptionStatusServerLicense, the substring "error" anywhere in the body
            ' selects the error path, which ends in a False return.
            If result IsNot Nothing AndAlso result.Trim().Contains("error") Then
                Dim errResponse As ErrorResponse = JsonConvert.DeserializeObject(Of ErrorResponse)(result)
                result = errResponse.error & " Error Code: " & errResponse.code

            Else
                If result IsNot Nothing Then
                    Dim response As ActionResponseServerLicense = JsonConvert.DeserializeObject(Of ActionResponseServerLicense)(result)
                    ' All three conditions must hold. For example, purchased 5, remaining 5 and
                    ' activated False passes; purchased 5 with remaining 4 fails; and purchased 0
                    ' always fails.
                    If response.data.total_activations_purchased > 0 AndAlso
                       response.data.total_activations_purchased = response.data.activations_remaining AndAlso
                       Not response.data.activated Then
                        ' With the passing example above and total_activations 0, Capacity becomes
                        ' 5.
                        Capacity = response.data.total_activations + response.data.activations_remaining
                        Return True
                    Else

                        Return False
                    End If

                Else

                    Return False
                End If
            End If

            Return False

        Catch ex As Exception
            ' Exceptions, including a reply with no data object, end here and produce a False
            ' return.
            result = False
        End Try
        Return result

    End Function

    ''' <summary>
    ''' Makes a Browser Request to DeActivate the License
    ''' </summary>
    ''' <param name="email">email address</param>

    ''' <returns></returns>
    ''' <remarks>Creates a WebRequest to the WooCommerce API Manager: deactivate</remarks>
    Public Shared Function DeActivateSubscription(ByVal email As String, ByVal productAPIKey As String, ByVal productId As String, ByVal uniqueKeyInstance As String, ByVal wooCommStoreEndPoint As String, ByVal _useProxy As Boolean, ByVal _proxyAddress As String, ByVal _proxyPort As Integer, ByVal _proxyAuthenticate As Boolean, ByVal _proxyUsername As String, ByVal _proxyPassword As String) As Boolean


        ' Asks the store to release this instance and returns True when the reply says
        ' deactivated. A parsed reply without that flag returns False, and an error body or any
        ' failure throws.
        Dim result As String = String.Empty

        ' Unlike the other calls, the key goes in a licence_key parameter and request=deactivation
        ' is added. The instance must still match the key-hyphen-unique value used when
        ' activating.
        Dim request As String = String.Format("{0}?wc-api=wc-am-api&wc_am_action=deactivate&licence_key={1}&request=deactivation&product_id={2}&instance={3}", wooCommStoreEndPoint, productAPIKey, productId, productAPIKey & "-" & uniqueKeyInstance)

        ' ReSharper disable once SuspiciousTypeConversion.Global
        Dim httpWebReq As HttpWebRequest = DirectCast(WebRequest.Create(ServerAddress(request)), HttpWebRequest)
        ' The callback is set after the request object is created, but it is consulted during the
        ' TLS handshake inside GetResponse, so it still applies to this request.
        ServicePointManager.ServerCertificateValidationCallback =
            Function(se As Object, cert As X509Certificate, chain As X509Chain, sslerror As SslPolicyErrors) sslerror = SslPolicyErrors.None

        httpWebReq.AutomaticDecompression = DecompressionMethods.GZip
        Try
            If _useProxy Then
                Dim myProxy As New WebProxy()
                Dim newUri As New Uri(_proxyAddress & ":" & _proxyPort.ToString())
                myProxy.Address = newUri
                If _proxyAuthenticate Then
                    myProxy.Credentials = New NetworkCredential(_proxyUsername, _proxyPassword)
                End If

                httpWebReq.Proxy = myProxy

            End If

            ' ReSharper disable once SuspiciousTypeConversion.Global
            Using webResponse As HttpWebResponse = DirectCast(httpWebReq.GetResponse(), HttpWebResponse)
                Using webStream As Stream = webResponse.GetResponseStream()
                    Using responseReader As StreamReader = New StreamReader(webStream)
                        result = responseReader.ReadToEnd()
                    End Using
                End Using
            End Using
            ' The same literal {"error" test as the status check, so a body merely mentioning
            ' "error" elsewhere is parsed as a deactivation reply.
            If result IsNot Nothing AndAlso result.Trim().Contains("{""error""") Then
                Dim errResponse As ErrorResponse = JsonConvert.DeserializeObject(Of ErrorResponse)(result)
                ' ReSharper disable once NotResolvedInText
                Throw New Exception(errResponse.error & " Error Code: " & errResponse.code)
            ElseIf result IsNot Nothing Then
                Dim response As ActionResponseServerLicense = JsonConvert.DeserializeObject(Of ActionResponseServerLicense)(result)
                ' True only when the store confirms deactivated; any other parsed reply falls
                ' through to the False return.
                If response.deactivated Then
                    Return True
                Else
                    result = "De-Activated: " & response.deactivated

                End If

            Else
                ' ReSharper disable once NotResolvedInText
                Throw New Exception("Unknown error: " & result)
            End If

            Return False
        Catch ex As Exception
            ' ReSharper disable once NotResolvedInText
            Throw New Exception(ex.Message)
        End Try


    End Function


    ''' <summary>
    ''' Activates the license by making a WebRequest to the WooCommerce API Manager
    ''' </summary>
    ''' <param name="email">The email address.</param>

    ''' <returns></returns>
    ''' <remarks>Creates a WebRequest to the WooCommerce API Manager: activate</remarks>
    Public Shared Function ActivateSubscription(ByVal email As String, ByVal productAPIKey As String, ByVal productId As String, ByVal uniqueKeyInstance As String, ByVal wooCommStoreEndPoint As String, ByVal _useProxy As Boolean, ByVal _proxyAddress As String, ByVal _proxyPort As Integer, ByVal _proxyAuthenticate As Boolean, ByVal _proxyUsername As String, ByVal _proxyPassword As String) As Boolean
        ' Registers this instance with the store and either returns True or throws; no path
        ' returns False. Callers must therefore catch exceptions to learn that an activation
        ' failed.
        Dim result As String = String.Empty
        Dim request As String = String.Format("{0}?wc-api=wc-am-api&wc_am_action=activate&api_key={1}&product_id={2}&instance={3}", wooCommStoreEndPoint, productAPIKey, productId, productAPIKey & "-" & uniqueKeyInstance)

        ServicePointManager.ServerCertificateValidationCallback =
            Function(se As Object, cert As X509Certificate, chain As X509Chain, sslerror As SslPolicyErrors) sslerror = SslPolicyErrors.None

        ' ReSharper disable once SuspiciousTypeConversion.Global
        Dim httpWebReq As HttpWebRequest = DirectCast(WebRequest.Create(ServerAddress(request)), HttpWebRequest)
        httpWebReq.AutomaticDecompression = DecompressionMethods.GZip
        Try

            If _useProxy Then
                Dim myProxy As New WebProxy()
                Dim newUri As New Uri(_proxyAddress & ":" & _proxyPort.ToString())
                myProxy.Address = newUri
                If _proxyAuthenticate Then
                    myProxy.Credentials = New NetworkCredential(_proxyUsername, _proxyPassword)
                End If

                httpWebReq.Proxy = myProxy

            End If

            ' ReSharper disable once SuspiciousTypeConversion.Global
            Using webResponse As HttpWebResponse = DirectCast(httpWebReq.GetResponse(), HttpWebResponse)
                Using webStream As Stream = webResponse.GetResponseStream()
                    Using responseReader As StreamReader = New StreamReader(webStream)
                        result = responseReader.ReadToEnd()
                    End Using
                End Using
            End Using


            ' Any "error" substring sends the body to ErrorResponse. For example, error "Invalid
            ' key" with code 101 throws "Failed to activate license. Invalid key Error Code: 101".
            If result IsNot Nothing AndAlso result.Trim().Contains("error") Then
                Dim errResponse As ErrorResponse = JsonConvert.DeserializeObject(Of ErrorResponse)(result)
                result = errResponse.error & " Error Code: " & errResponse.code

                Throw New Exception("Failed to activate license. " & result)

            ElseIf result IsNot Nothing Then

                Dim response As ActionResponseServerLicense = JsonConvert.DeserializeObject(Of ActionResponseServerLicense)(result)
                ' The server's message is labelled Remaining here. A refused activation therefore
                ' throws, for example, "Failed to activate license. Activated: False Remaining: "
                ' followed by that message.
                result = "Activated: " & response.activated & " Remaining: " & response.message
                If response.activated Then
                    Return True
                Else

                    Throw New Exception("Failed to activate license. " & result)
                End If
            Else
                Throw New Exception("Unknown error: " & result)
            End If


        Catch ex As Exception
            ' The catch turns the throws above into new Exceptions with the same message, so the
            ' texts built here are exactly what callers receive.
            Throw New Exception(ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' IsSingleKeyActivation - License is free
    ''' </summary>
    ''' <param name="productId">the ProductId to check against</param>

    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsSingleKeyActivation(ByVal productId As String) As Boolean
        ' Queries the fixed licensing service for the product and returns True when the reply
        ' mentions true. Any exception is swallowed, and False is returned.
        Dim response As Boolean = False
        Dim result As String = String.Empty

        Try
            ' These assignments change ServicePointManager for the whole process. Once this has
            ' run, later requests from the other methods also use TLS 1.2 and Expect:
            ' 100-continue.
            ServicePointManager.Expect100Continue = True
            ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12

            ' The product id forms the last path segment of the fixed URL.
            Dim request As String = String.Format("https://licensing.example/apilicensing/issinglekeyactivation/{0}", productId)

            ServicePointManager.ServerCertificateValidationCallback =
                Function(se As Object, cert As X509Certificate, chain As X509Chain, sslerror As SslPolicyErrors) sslerror = SslPolicyErrors.None

            ' ReSharper disable once SuspiciousTypeConversion.Global
            Dim httpWebReq As HttpWebRequest = DirectCast(WebRequest.Create(ServerAddress(request)), HttpWebRequest)
            httpWebReq.AutomaticDecompression = DecompressionMethods.GZip
            ' ReSharper disable once SuspiciousTypeConversion.Global
            Using webResponse As HttpWebResponse = DirectCast(httpWebReq.GetResponse(), HttpWebResponse)
                Using webStream As Stream = webResponse.GetResponseStream()
                    Using responseReader As StreamReader = New StreamReader(webStream)
                        result = responseReader.ReadToEnd()


                        ' ToLower makes the test case-insensitive, so a body of True or TRUE gives
                        ' True, and a body without the word gives False.
                        response = result.ToLower().Contains("true")

                    End Using
                End Using
            End Using

        Catch e As Exception

            e.ToString()
        End Try
        ' Stays False when creating, sending or reading the request throws.
        Return response
    End Function

End Class
End Namespace
