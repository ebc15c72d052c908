Imports ValneRio.Library.WooCommerceAPIS.LicenseHelper
Imports ValneRio.Library.WooCommerceAPIS.V3
Imports System.Globalization
Imports System.Net
''' <summary>
''' Decides whether a product's subscription is active on this computer, and activates or
''' deactivates it against the store. It caches the outcome in per-computer, per-product INI values.
''' A validity date in U3Code lets IsSubscriptionActive answer without a network call until that
''' date passes. After that it reads the stored user and subscription type (U1Code) and the API key
''' (U2Code), then maps product code and type to a store product ID through ProductID. It then asks
''' the store and moves the cached date forward on success. The three store-facing methods each call
''' CheckServerSideLicense first; that choice decides which store calls are made and whether a
''' capacity is stored in U4Code.
''' </summary>
Public Class Subscriptions

#Region "HelperActions"
    ''' <summary>
    ''' Holds the store address passed as the endpoint argument to every store call made in this
    ''' class.
    ''' </summary>
    Public Class HelperActions

        ''' <summary>
        ''' Endpoint for perform actions related to license like create, update, delete, validate etc.
        ''' </summary>
        Public Const WooCommStoreEndPoint As String = "https://store.example/"

    End Class

#End Region

#Region "Fields"

    ''' <summary>
    ''' Set only by the constructor that takes an Application; the parameterless constructor leaves
    ''' it Nothing.
    ''' </summary>
    Dim Parent As Application
    Dim mEnabled As Boolean

    Private mEncryptionPassword As String = "ENCRYPTION_PASSWORD_PLACEHOLDER"
    ''' <summary>
    ''' True when the product code seen by CheckServerSideLicense is one of the listed server-side
    ''' codes. It switches IsSubscriptionActive to the server-licence status call, and it makes
    ''' ActivateSubscription require a free server licence and store a capacity.
    ''' </summary>
    Private mServerSideLicense As Boolean = False
    ''' <summary>
    ''' Latches on the first CheckServerSideLicense call, so mServerSideLicense reflects only the
    ''' first product code this instance was asked about, even if later calls pass other codes.
    ''' </summary>
    Private mProductCodeSet As Boolean = False

#End Region

#Region "Constructors"

    ''' <summary>
    ''' These ServicePointManager settings are process-wide, so they affect every later HTTP request
    ''' in the application and limit it to TLS 1.2; the constructor taking an Application does not
    ''' set them.
    ''' </summary>
    Public Sub New()
        ServicePointManager.Expect100Continue = True
        ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
    End Sub

    Public Sub New(ByVal Value As Application)
        Parent = Value
    End Sub
    ''' <summary>
    ''' Does its work only on the first call per instance. The code is upper-cased before matching,
    ''' so a lower-case server code also matches. Codes not listed leave mServerSideLicense False.
    ''' </summary>
    Private Sub CheckServerSideLicense(ProductCode As String)
        If mProductCodeSet = False Then
            mProductCodeSet = True
            Select Case ProductCode.ToUpper
                Case "IP20STD"
                    mServerSideLicense = True
                Case "IP20ENT"
                    mServerSideLicense = True
                Case "MP40ENT"
                    mServerSideLicense = True
            End Select
        End If
    End Sub

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Returns True from the cached validity date when it is today or later; otherwise it asks the
    ''' store and extends the cache on success. Any exception, such as a malformed cached date or a
    ''' failed request, yields False instead of propagating.
    ''' </summary>
    Public Function IsSubscriptionActive(ProductCode As String, ComputerKey As String) As Boolean
        Try

            CheckServerSideLicense(ProductCode)
            Dim CheckSub As String = ReadIni(ComputerKey, ProductCode, "Info", "U3Code")
            ' A missing date becomes a fixed past date, so the check falls through to the online
            ' path instead of failing in ParseExact.
            If CheckSub Is Nothing Then CheckSub = "2010-01-01"
            ' A stored date equal to today still returns True with no network access; once that
            ' day has passed, the method continues to the store check below.
            If CDate(DateTime.ParseExact(CheckSub, "yyyy-MM-dd", CultureInfo.InvariantCulture)) >= Today() Then
                Return True
            End If
            ' U1Code holds "user|type" and U2Code the API key, both written by
            ' ActivateSubscription. The If(..., "") turns a missing value into an empty string, so
            ' Split and the key test below never see Nothing.
            Dim SubscriptionInfo As String = If(ReadIni(ComputerKey, ProductCode, "Info", "U1Code"), "")
            Dim StoredAPIKey As String = If(ReadIni(ComputerKey, ProductCode, "Info", "U2Code"), "")

            Dim StoredWooUserName As String = ""
            Dim StoredSubscriptionType As String = ""
            ' Only a value with exactly one separator is used. Anything else leaves user and type
            ' empty, so ProductID returns 0 and the method returns False without a store call.
            If SubscriptionInfo.Split("|").Count = 2 Then
                StoredWooUserName = SubscriptionInfo.Split("|")(0)
                StoredSubscriptionType = SubscriptionInfo.Split("|")(1)
            End If
            Dim StoredProductID As Integer = ProductID(ProductCode, StoredSubscriptionType)
            ' Needs both a known product ID and a stored key. After DeactivateSubscription the key
            ' is empty, so the method ends here with False.
            If StoredProductID > 0 And StoredAPIKey <> "" Then
                Dim UseProxy As Boolean
                ' Proxy settings come from the shared settings INI, not the per-product values. A
                ' missing or empty UseProxy or ProxyAuthentication stays False, and a missing or
                ' non-numeric port stays 0. The text is converted implicitly, so a value that does
                ' not convert throws and the Catch returns False.
                Dim value = IniSettingsReadIni("Proxy", "UseProxy")
                If value IsNot Nothing AndAlso value <> "" Then
                    UseProxy = value
                End If
                Dim ProxyServer As String = IniSettingsReadIni("Proxy", "ProxyServer")
                Dim ProxyPort As Integer

                value = IniSettingsReadIni("Proxy", "ProxyPort")
                If value IsNot Nothing AndAlso IsNumeric(value) Then
                    ProxyPort = value
                End If
                Dim ProxyAuthentication As Boolean

                value = IniSettingsReadIni("Proxy", "ProxyAuthentication")
                If value IsNot Nothing AndAlso value <> "" Then
                    ProxyAuthentication = value
                End If
                Dim ProxyUser As String = IniSettingsReadIni("Proxy", "Username")
                Dim ProxyPwd As String = IniSettingsReadIni("Proxy", "Password", True)

                ' Both branches cache the result the same way; they differ only in which store
                ' status call confirms the subscription.
                If mServerSideLicense = False Then

                    If GetSubscriptionStatus(StoredWooUserName, StoredAPIKey, StoredProductID, ComputerKey, HelperActions.WooCommStoreEndPoint, UseProxy, ProxyServer, ProxyPort, ProxyAuthentication, ProxyUser, ProxyPwd) Then

                        ' The offline period depends on the stored type: P caches ten years ahead,
                        ' Y fifteen days, and any other type, M included, three days. Example: a Y
                        ' subscription confirmed today is not sent to the store again until
                        ' fifteen days from now.
                        If StoredSubscriptionType = "P" Then
                            WriteSubscriptionState(ComputerKey, ProductCode, True, Today.AddYears(10))
                        ElseIf StoredSubscriptionType = "Y" Then
                            WriteSubscriptionState(ComputerKey, ProductCode, True, Today.AddDays(15))
                        Else
                            WriteSubscriptionState(ComputerKey, ProductCode, True, Today.AddDays(3))
                        End If
                        Return True
                    End If
                Else
                    Dim Count As Integer
                    If GetSubscriptionStatusServerLicense(StoredWooUserName, StoredAPIKey, StoredProductID, ComputerKey, HelperActions.WooCommStoreEndPoint, UseProxy, ProxyServer, ProxyPort, ProxyAuthentication, ProxyUser, ProxyPwd, Count) Then

                        If StoredSubscriptionType = "P" Then
                            WriteSubscriptionState(ComputerKey, ProductCode, True, Today.AddYears(10))
                        ElseIf StoredSubscriptionType = "Y" Then
                            WriteSubscriptionState(ComputerKey, ProductCode, True, Today.AddDays(15))
                        Else
                            WriteSubscriptionState(ComputerKey, ProductCode, True, Today.AddDays(3))
                        End If
                        Return True
                    End If
                End If


            End If

            ' Reached when no product ID or key is stored, or when the store does not confirm the
            ' subscription; the cached date is left unchanged.
            Return False

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only the validity date is persisted. On Error Resume Next makes a failed write pass
    ''' silently, so callers cannot tell whether the cache changed.
    ''' </summary>
    Private Sub WriteSubscriptionState(ComputerKey As String, ProductCode As String, OnlineActivation As Boolean, SubscriptionValidTo As Date)
        On Error Resume Next

        WriteIni(ComputerKey, ProductCode, "Info", "U3Code", SubscriptionValidTo.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture))

    End Sub

    ''' <summary>
    ''' Stores the server-licence capacity in U4Code for Capacity to read back; failures are
    ''' ignored.
    ''' </summary>
    Public Sub WriteCapacity(ComputerKey As String, ProductCode As String, OnlineActivation As Boolean, Capacity As Integer)
        On Error Resume Next

        WriteIni(ComputerKey, ProductCode, "Info", "U4Code", Capacity)

    End Sub

    ''' <summary>
    ''' Returns 0 when the value is missing, unreadable or not convertible: On Error Resume Next
    ''' skips the failed assignment and the earlier zero remains.
    ''' </summary>
    Public Function Capacity(ComputerKey As String, ProductCode As String) As Integer
        On Error Resume Next
        Capacity = 0

        Capacity = ReadIni(ComputerKey, ProductCode, "Info", "U4Code")

    End Function

    ''' <summary>
    ''' Clearing the API key makes IsSubscriptionActive return False before any store call. The date
    ''' 1000 days back also makes the cached check fail.
    ''' </summary>
    Private Sub StopSubscription(ComputerKey As String, ProductCode As String)
        On Error Resume Next

        WriteIni(ComputerKey, ProductCode, "Info", "U2Code", "")

        WriteIni(ComputerKey, ProductCode, "Info", "U3Code", Now.AddDays(-1000).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture))

    End Sub

    ''' <summary>
    ''' Tries the product's Y store ID first, then M, then P, moving on only when the store call
    ''' throws; a False result from the store writes nothing and ends the attempt. On success it
    ''' records the user with the type actually used, the key, and a past validity date. That past
    ''' date forces the next IsSubscriptionActive call to confirm online and set the real cache
    ''' date.
    ''' </summary>
    Public Sub ActivateSubscription(UserName As String, APIKey As String, ProductCode As String, ComputerKey As String)
        Try
            CheckServerSideLicense(ProductCode)
            ' An unknown product code, or one without a Y entry, gives 0, and the method returns
            ' without doing anything or raising an error.
            Dim StoredProductID As Integer = ProductID(ProductCode, "Y")
            If StoredProductID > 0 And APIKey <> "" Then

                Dim UseProxy As Boolean
                Dim value = IniSettingsReadIni("Proxy", "UseProxy")
                If value IsNot Nothing AndAlso value <> "" Then
                    UseProxy = value
                End If
                Dim ProxyServer As String = IniSettingsReadIni("Proxy", "ProxyServer")
                Dim ProxyPort As Integer

                value = IniSettingsReadIni("Proxy", "ProxyPort")
                If value IsNot Nothing AndAlso IsNumeric(value) Then
                    ProxyPort = value
                End If
                Dim ProxyAuthentication As Boolean

                value = IniSettingsReadIni("Proxy", "ProxyAuthentication")
                If value IsNot Nothing AndAlso value <> "" Then
                    ProxyAuthentication = value
                End If
                Dim ProxyUser As String = IniSettingsReadIni("Proxy", "Username")
                Dim ProxyPwd As String = IniSettingsReadIni("Proxy", "Password", True)

                ' Server-side products first ask whether a free server licence exists for this
                ' key. The MaxAllowedSubscriptions value left by that call is saved as capacity
                ' after a successful activation.
                If mServerSideLicense Then

                    Dim MaxAllowedSubscriptions As Integer

                    If IsServerLicenseFree(UserName, APIKey, StoredProductID, ComputerKey, HelperActions.WooCommStoreEndPoint, UseProxy, ProxyServer, ProxyPort, ProxyAuthentication, ProxyUser, ProxyPwd, MaxAllowedSubscriptions) Then

                        Try
                            If WooCommerceAPIS.LicenseHelper.ActivateSubscription(UserName, APIKey, StoredProductID, ComputerKey, HelperActions.WooCommStoreEndPoint, UseProxy, ProxyServer, ProxyPort, ProxyAuthentication, ProxyUser, ProxyPwd) Then
                                WriteIni(ComputerKey, ProductCode, "Info", "U1Code", UserName & "|Y")
                                WriteIni(ComputerKey, ProductCode, "Info", "U2Code", APIKey)
                                WriteSubscriptionState(ComputerKey, ProductCode, True, #1/1/2000#)
                                WriteCapacity(ComputerKey, ProductCode, True, MaxAllowedSubscriptions)
                            End If

                        Catch exY As Exception

                            Try
                                StoredProductID = ProductID(ProductCode, "M")
                                If StoredProductID > 0 And APIKey <> "" Then

                                    If WooCommerceAPIS.LicenseHelper.ActivateSubscription(UserName, APIKey, StoredProductID, ComputerKey, HelperActions.WooCommStoreEndPoint, UseProxy, ProxyServer, ProxyPort, ProxyAuthentication, ProxyUser, ProxyPwd) Then
                                        WriteIni(ComputerKey, ProductCode, "Info", "U1Code", UserName & "|M")
                                        WriteIni(ComputerKey, ProductCode, "Info", "U2Code", APIKey)
                                        WriteSubscriptionState(ComputerKey, ProductCode, True, #1/1/2000#)
                                        WriteCapacity(ComputerKey, ProductCode, True, MaxAllowedSubscriptions)
                                    End If

                                Else
                                    ' When the product has no M ID, the original Y error is
                                    ' rethrown into the next Catch, which then tries P. Example:
                                    ' MP40ENT has only a Y ID, so a failing Y call leads to M
                                    ' giving 0 and P giving 0, and the caller finally receives the
                                    ' Y exception.
                                    Throw exY
                                End If

                            Catch exM As Exception

                                Try
                                    StoredProductID = ProductID(ProductCode, "P")
                                    If StoredProductID > 0 And APIKey <> "" Then

                                        If WooCommerceAPIS.LicenseHelper.ActivateSubscription(UserName, APIKey, StoredProductID, ComputerKey, HelperActions.WooCommStoreEndPoint, UseProxy, ProxyServer, ProxyPort, ProxyAuthentication, ProxyUser, ProxyPwd) Then
                                            WriteIni(ComputerKey, ProductCode, "Info", "U1Code", UserName & "|P")
                                            WriteIni(ComputerKey, ProductCode, "Info", "U2Code", APIKey)
                                            WriteSubscriptionState(ComputerKey, ProductCode, True, #1/1/2000#)
                                            WriteCapacity(ComputerKey, ProductCode, True, MaxAllowedSubscriptions)
                                        End If

                                    Else
                                        Throw exY
                                    End If

                                Catch exP As Exception
                                    Throw exP
                                End Try

                            End Try

                        End Try

                    Else
                        ' Raised when no free server licence is reported; no INI values are
                        ' changed in that case.
                        Throw New Exception("The store has no free server licence of product " & StoredProductID & " for this API key.")
                    End If


                Else

                    ' Non-server products follow the same Y, M, P fallback but store no capacity.
                    Try
                        If WooCommerceAPIS.LicenseHelper.ActivateSubscription(UserName, APIKey, StoredProductID, ComputerKey, HelperActions.WooCommStoreEndPoint, UseProxy, ProxyServer, ProxyPort, ProxyAuthentication, ProxyUser, ProxyPwd) Then
                            WriteIni(ComputerKey, ProductCode, "Info", "U1Code", UserName & "|Y")
                            WriteIni(ComputerKey, ProductCode, "Info", "U2Code", APIKey)
                            WriteSubscriptionState(ComputerKey, ProductCode, True, #1/1/2000#)
                        End If

                    Catch exY As Exception

                        Try
                            StoredProductID = ProductID(ProductCode, "M")
                            If StoredProductID > 0 And APIKey <> "" Then

                                If WooCommerceAPIS.LicenseHelper.ActivateSubscription(UserName, APIKey, StoredProductID, ComputerKey, HelperActions.WooCommStoreEndPoint, UseProxy, ProxyServer, ProxyPort, ProxyAuthentication, ProxyUser, ProxyPwd) Then
                                    WriteIni(ComputerKey, ProductCode, "Info", "U1Code", UserName & "|M")
                                    WriteIni(ComputerKey, ProductCode, "Info", "U2Code", APIKey)
                                    WriteSubscriptionState(ComputerKey, ProductCode, True, #1/1/2000#)
                                End If

                            Else
                                Throw exY
                            End If

                        Catch exM As Exception

                            Try
                                StoredProductID = ProductID(ProductCode, "P")
                                If StoredProductID > 0 And APIKey <> "" Then

                                    If WooCommerceAPIS.LicenseHelper.ActivateSubscription(UserName, APIKey, StoredProductID, ComputerKey, HelperActions.WooCommStoreEndPoint, UseProxy, ProxyServer, ProxyPort, ProxyAuthentication, ProxyUser, ProxyPwd) Then
                                        WriteIni(ComputerKey, ProductCode, "Info", "U1Code", UserName & "|P")
                                        WriteIni(ComputerKey, ProductCode, "Info", "U2Code", APIKey)
                                        WriteSubscriptionState(ComputerKey, ProductCode, True, #1/1/2000#)
                                    End If

                                Else
                                    Throw exY
                                End If

                            Catch exP As Exception
                                Throw exP
                            End Try

                        End Try

                    End Try
                End If
            End If


        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Takes the product ID from the stored subscription type, so a missing or malformed U1Code
    ''' gives ID 0 and nothing happens. The UserName and APIKey passed in, not the stored ones, are
    ''' sent to the store.
    ''' </summary>
    Public Sub DeactivateSubscription(UserName As String, APIKey As String, ProductCode As String, ComputerKey As String)
        Try
            CheckServerSideLicense(ProductCode)
            Dim SubscriptionInfo As String = If(ReadIni(ComputerKey, ProductCode, "Info", "U1Code"), "")

            Dim StoredSubscriptionType As String = ""
            If SubscriptionInfo.Split("|").Count = 2 Then
                StoredSubscriptionType = SubscriptionInfo.Split("|")(1)
            End If
            Dim StoredProductID As Integer = ProductID(ProductCode, StoredSubscriptionType)
            If StoredProductID > 0 And APIKey <> "" Then

                Dim UseProxy As Boolean
                Dim value = IniSettingsReadIni("Proxy", "UseProxy")
                If value IsNot Nothing AndAlso value <> "" Then
                    UseProxy = value
                End If
                Dim ProxyServer As String = IniSettingsReadIni("Proxy", "ProxyServer")
                Dim ProxyPort As Integer

                value = IniSettingsReadIni("Proxy", "ProxyPort")
                If value IsNot Nothing AndAlso IsNumeric(value) Then
                    ProxyPort = value
                End If
                Dim ProxyAuthentication As Boolean

                value = IniSettingsReadIni("Proxy", "ProxyAuthentication")
                If value IsNot Nothing AndAlso value <> "" Then
                    ProxyAuthentication = value
                End If
                Dim ProxyUser As String = IniSettingsReadIni("Proxy", "Username")
                Dim ProxyPwd As String = IniSettingsReadIni("Proxy", "Password", True)

                ' Local state is cleared whenever this call returns without throwing, whatever it
                ' returns. If it throws, the stored key and date stay as they were and the
                ' exception reaches the caller.
                WooCommerceAPIS.LicenseHelper.DeActivateSubscription(UserName, APIKey, StoredProductID, ComputerKey, HelperActions.WooCommStoreEndPoint, UseProxy, ProxyServer, ProxyPort, ProxyAuthentication, ProxyUser, ProxyPwd)

                StopSubscription(ComputerKey, ProductCode)

            End If


        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Maps a product code and subscription type letter to a store product ID, comparing both
    ''' case-sensitively. A listed product with an unlisted type, such as MP30 with M or any product
    ''' with an empty type, leaves result at its default 0, which every caller treats as no product.
    ''' </summary>
    Private Function ProductID(ProductCode As String, SubscriptionType As String) As Integer
        Dim result As Integer
        Select Case ProductCode
            Case "DP30STD"
                Select Case SubscriptionType
                    Case "M"
                        result = 241518
                    Case "Y"
                        result = 241519
                End Select
            Case "DP30ENT"
                Select Case SubscriptionType
                    Case "M"
                        result = 242098
                    Case "Y"
                        result = 242099
                End Select
            Case "DP30IND"
                Select Case SubscriptionType
                    Case "M"
                        result = 242201
                    Case "Y"
                        result = 242202
                End Select

            Case "CP20"
                Select Case SubscriptionType
                    Case "Y"
                        result = 244966
                    Case "P"
                        result = 272069
                End Select

            Case "MP30"
                Select Case SubscriptionType
                    Case "Y"
                        result = 244986
                End Select

            Case "MP40STD"
                Select Case SubscriptionType
                    Case "Y"
                        result = 270154
                End Select

            Case "MP40ENT"
                Select Case SubscriptionType
                    Case "Y"
                        result = 270167
                End Select

            Case "VP20"
                Select Case SubscriptionType
                    Case "Y"
                        result = 244346
                End Select

            Case Else
                ' if product code not found get non-subscription product
                result = 0

        End Select


        Return result

    End Function

#End Region

End Class
