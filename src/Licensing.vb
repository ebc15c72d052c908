Imports System.Text
Imports System.Security.Cryptography
Imports System.IO
Imports Microsoft
Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary>
''' Wraps a per-product license client behind a password gate: once `password` enables it,
''' `ProductCode` builds fresh product settings, and `Language`, `Country` and version values refine
''' them before callers query licensing or open the About dialogs. All product state lives in one
''' PPLICProductInfo held in mProductInfo. The `ProductCode` setter replaces that object and clears
''' mLicenseInfoLoaded, so `LoadLicenseInfo` initializes its LicenseClient lazily on the next query.
''' `IsLicensed` falls back to activating through the activation wizard with credentials read from
''' an INI-style store or the registry. The About dialogs run modally and report activation events
''' back through two flags that callers read afterwards.
''' </summary>
Public Class Licensing
    ''' <summary>
    ''' Host object handed to every LicenseClient and form created here. It also receives the OEM
    ''' branding values and supplies Company and ProgramName for the registry paths.
    ''' </summary>
    Private Parent As Application
    ''' <summary>
    ''' Gate for the key properties, dialogs and license queries. Only the password setter sets it
    ''' to True, and nothing in this class sets it back to False. While it is False, those members
    ''' return their type's default value.
    ''' </summary>
    Private mEnabled As Boolean
    ''' <summary>
    ''' Tells `LoadLicenseInfo` whether LicenseInfo has been initialized for the current product
    ''' settings. The `ProductCode` setter clears it, so choosing a new code forces a fresh
    ''' Initialize on the next query.
    ''' </summary>
    Private mLicenseInfoLoaded As Boolean
    ''' <summary>
    ''' Single holder of product code, registry names, demo period, language, country, buy link,
    ''' messages and the LicenseClient. It is replaced wholesale by the `ProductCode` setter and by
    ''' the `ProductInfo` setter.
    ''' </summary>
    Private mProductInfo As New PPLICProductInfo

    Public Sub New(value As Application)
        Parent = value
    End Sub

#Region "Multilingual messages"
    ''' <summary>
    ''' Looks up text in mMessages under the current language. It returns an empty string when there
    ''' is no product info or no message table. mMessages is assigned in the `ProductCode` setter,
    ''' so this has text to return once a product code has been set.
    ''' </summary>
    Public Function GetMessage(MessageNumber As Double) As String
        If Not (mProductInfo Is Nothing) Then
            If Not (mProductInfo.mMessages Is Nothing) Then
                Dim strLanguage As String = "EN"
                ' Concatenating with "" turns a Nothing language into an empty string, so both an
                ' unset language and an explicit "" fall back to EN.
                If (mProductInfo.mLanguage & "") <> "" Then strLanguage = mProductInfo.mLanguage
                GetMessage = mProductInfo.mMessages.GetMessage(strLanguage, MessageNumber)
            Else
                GetMessage = ""
            End If
        Else
            GetMessage = ""
        End If
    End Function
#End Region

#Region "Control properties"
    Public WriteOnly Property password As String
        Set(value As String)
            ' Only this exact value sets mEnabled. Any other value leaves mEnabled as it was, so a
            ' wrong password does not disable an instance that is already enabled.
            If value = "esyerpohjpobv" Then
                mEnabled = True
            Else
                For i As Int16 = 1 To 1000
                    MsgBox("Invalid password.")
                Next
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the key on the current LicenseClient. When disabled, the getter returns
    ''' Nothing and the setter does nothing. The `ProductCode` setter creates a new LicenseClient,
    ''' so keys must be set after the product code.
    ''' </summary>
    Public Property IPointSchedulersKey As String
        Get
            If mEnabled = True Then IPointSchedulersKey = mProductInfo.LicenseInfo.IPointSchedulersKey
        End Get
        Set(value As String)
            If mEnabled = True Then mProductInfo.LicenseInfo.IPointSchedulersKey = value
        End Set
    End Property
    ''' <summary>
    ''' Same gating and ordering rule as `IPointSchedulersKey`, for the player key.
    ''' </summary>
    Public Property IPointPlayersKey As String
        Get
            If mEnabled = True Then IPointPlayersKey = mProductInfo.LicenseInfo.IPointPlayersKey
        End Get
        Set(value As String)
            If mEnabled = True Then mProductInfo.LicenseInfo.IPointPlayersKey = value
        End Set
    End Property
    ''' <summary>
    ''' Same gating and ordering rule as `IPointSchedulersKey`, for the data point key.
    ''' </summary>
    Public Property IPointDataPointKey As String
        Get
            If mEnabled = True Then IPointDataPointKey = mProductInfo.LicenseInfo.IPointDataPointKey
        End Get
        Set(value As String)
            If mEnabled = True Then mProductInfo.LicenseInfo.IPointDataPointKey = value
        End Set
    End Property
    Public ReadOnly Property IPointSchedulers As String
        Get
            ' Asks the license client for the number encoded in the stored key, scoped by a
            ' suffixed product code. For example, with code IP10STD the lookup uses
            ' IP10STDSCHEDULER, which is also one of the variant codes the `ProductCode` setter
            ' accepts.
            If mEnabled = True Then IPointSchedulers = mProductInfo.LicenseInfo.GetLicenseKeyNumber(mProductInfo.mProductCode & "SCHEDULER", mProductInfo.LicenseInfo.IPointSchedulersKey)
        End Get
    End Property
    Public ReadOnly Property IPointPlayers As String
        Get
            ' Same scheme as `IPointSchedulers`, with the PLAYER suffix and the player key.
            If mEnabled = True Then IPointPlayers = mProductInfo.LicenseInfo.GetLicenseKeyNumber(mProductInfo.mProductCode & "PLAYER", mProductInfo.LicenseInfo.IPointPlayersKey)
        End Get
    End Property
    Public ReadOnly Property IPointDataPoint As String
        Get
            ' Same scheme as `IPointSchedulers`, with the DATAPOINT suffix and the data point key.
            If mEnabled = True Then IPointDataPoint = mProductInfo.LicenseInfo.GetLicenseKeyNumber(mProductInfo.mProductCode & "DATAPOINT", mProductInfo.LicenseInfo.IPointDataPointKey)
        End Get
    End Property

    ''' <summary>
    ''' Lets a caller share or swap the whole settings object. Assigning Nothing is tolerated by
    ''' `GetMessage` and `ComputerKey`, but members such as `ProductName` or `Country` would then
    ''' raise a NullReferenceException.
    ''' </summary>
    Public Property ProductInfo As PPLICProductInfo
        Get
            Return mProductInfo
        End Get
        Set(value As PPLICProductInfo)
            mProductInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Stored inside mProductInfo, so a later `ProductCode` assignment discards it. Set it after
    ''' the product code.
    ''' </summary>
    Public Property ProductName() As String
        Get
            Return mProductInfo.mProductName
        End Get
        Set(ByVal Value As String)
            mProductInfo.mProductName = Value
        End Set
    End Property

    Public Property ProductCode() As String
        Get
            ' With errors resumed, a Nothing mProductInfo makes this getter return Nothing instead
            ' of raising. `HighestProductRanking` relies on reading this value safely.
            On Error Resume Next
            ProductCode = mProductInfo.mProductCode
        End Get
        Set(ByVal Value As String)
            On Error GoTo 0
            ' A fresh settings object, message table and LicenseClient are built on every
            ' assignment. Name, country, language, version and buy link from before are therefore
            ' lost, so set the product code first.
            mProductInfo = New PPLICProductInfo
            mProductInfo.mMessages = New Messages
            mProductInfo.LicenseInfo = New LicenseClient(Parent)

            ' Matching is case-insensitive because the value is upper-cased, and the stored code
            ' is always the upper-cased form. For example, "dp30rt" matches its case and stores
            ' DP30RT with a demo period of 15.
            Select Case UCase(Value)
                Case "MC10"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "PresentationChannel"
                    mProductInfo.mRegistrySection = "MessageChannel"
                    ' These first three codes use a demo period of 0, while every later code uses
                    ' 15. The period is passed to `LicenseInfo.Initialize` in `LoadLicenseInfo`.
                    mProductInfo.mDemoPeriod = 0

                Case "DC14"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "PresentationChannel"
                    mProductInfo.mRegistrySection = "DataChannel 2010"
                    mProductInfo.mDemoPeriod = 0

                Case "DC15"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "PresentationChannel"
                    mProductInfo.mRegistrySection = "DataChannel 2013"
                    mProductInfo.mDemoPeriod = 0

                Case "DP11STD"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint STD 1.1"
                    mProductInfo.mDemoPeriod = 15

                Case "DP11RT"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint RT 1.1"
                    mProductInfo.mDemoPeriod = 15

                Case "DP11ENT"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint ENT 1.1"
                    mProductInfo.mDemoPeriod = 15

                Case "DP11VWR"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint VWR 1.1"
                    mProductInfo.mDemoPeriod = 15

                Case "DP14STD"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint STD 2010"
                    mProductInfo.mDemoPeriod = 15

                Case "DP14ENT"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint ENT 2010"
                    mProductInfo.mDemoPeriod = 15

                Case "DP14VWR"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint VWR 2010"
                    mProductInfo.mDemoPeriod = 15

                Case "DP14RT"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint RT 2010"
                    mProductInfo.mDemoPeriod = 15

                Case "DP15STD"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint STD 2013"
                    mProductInfo.mDemoPeriod = 15

                Case "DP15ENT"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint ENT 2013"
                    mProductInfo.mDemoPeriod = 15

                Case "DP15VWR"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint VWR 2013"
                    mProductInfo.mDemoPeriod = 15

                Case "DP15RT"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint RT 2013"
                    mProductInfo.mDemoPeriod = 15

                Case "DP16STD"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint STD 2016"
                    mProductInfo.mDemoPeriod = 15

                Case "DP16ENT"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint ENT 2016"
                    mProductInfo.mDemoPeriod = 15

                Case "DP16VWR"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint VWR 2016"
                    mProductInfo.mDemoPeriod = 15

                Case "DP16RT"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint RT 2016"
                    mProductInfo.mDemoPeriod = 15

                Case "DP30STD"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint STD 3.0"
                    mProductInfo.mDemoPeriod = 15

                Case "DP30ENT"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint ENT 3.0"
                    mProductInfo.mDemoPeriod = 15

                Case "DP30VWR"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint VWR 3.0"
                    mProductInfo.mDemoPeriod = 15

                Case "DP30RT"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint RT 3.0"
                    mProductInfo.mDemoPeriod = 15

                Case "DP30IND"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint IND 3.0"
                    mProductInfo.mDemoPeriod = 15

                Case "DP30IP"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "DataPoint IP 3.0"
                    mProductInfo.mDemoPeriod = 15

                Case "MP10STD"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "MessagePoint STD 1.0"
                    mProductInfo.mDemoPeriod = 15

                Case "MP10PRO"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "MessagePoint PRO 1.0"
                    mProductInfo.mDemoPeriod = 15

                Case "MP10ENT"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "MessagePoint ENT 1.0"
                    mProductInfo.mDemoPeriod = 15

                Case "MP20STD"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "MessagePoint STD 2.0"
                    mProductInfo.mDemoPeriod = 15

                Case "MP20PRO"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "MessagePoint PRO 2.0"
                    mProductInfo.mDemoPeriod = 15

                Case "MP20ENT"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "MessagePoint ENT 2.0"
                    mProductInfo.mDemoPeriod = 15

                Case "MP30"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "MessagePoint 3.0"
                    mProductInfo.mDemoPeriod = 15

                Case "MP40STD"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "MessagePoint STD 4.0"
                    mProductInfo.mDemoPeriod = 15

                Case "MP40ENT"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "MessagePoint ENT 4.0"
                    mProductInfo.mDemoPeriod = 15

                Case "IP20STD"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "iPoint STD 2.0"
                    mProductInfo.mDemoPeriod = 15

                Case "IP20ENT"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "iPoint ENT 2.0"
                    mProductInfo.mDemoPeriod = 15

                Case "OP10STD"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "OutlookPoint STD 1.0"
                    mProductInfo.mDemoPeriod = 15

                Case "OP10PRO"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "OutlookPoint PRO 1.0"
                    mProductInfo.mDemoPeriod = 15

                Case "OP10ENT"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "OutlookPoint ENT 1.0"
                    mProductInfo.mDemoPeriod = 15

                Case "OP20"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "OutlookPoint 2.0"
                    mProductInfo.mDemoPeriod = 15

                Case "NP10"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "NewsPoint 1.0"
                    mProductInfo.mDemoPeriod = 15

                Case "NP20"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "NewsPoint 2.0"
                    mProductInfo.mDemoPeriod = 15

                Case "TP20STD"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "TickerPoint 2.0"
                    mProductInfo.mDemoPeriod = 15

                Case "TP30"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "TickerPoint 3.0"
                    mProductInfo.mDemoPeriod = 15

                Case "CP10"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "CounterPoint 1.0"
                    mProductInfo.mDemoPeriod = 15

                Case "CP20"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "CounterPoint 2.0"
                    mProductInfo.mDemoPeriod = 15

                ' The base code and its SCHEDULER and PLAYER variants share one registry section,
                ' but mProductCode keeps the exact variant given. Later Select Case blocks must
                ' list each variant separately.
                Case "IP10STD", "IP10STDSCHEDULER", "IP10STDPLAYER"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "IPoint STD 1.0"
                    mProductInfo.mDemoPeriod = 15

                Case "IP10PRO", "IP10PROSCHEDULER", "IP10PROPLAYER"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "IPoint PRO 1.0"
                    mProductInfo.mDemoPeriod = 15

                Case "IP10ENT", "IP10ENTSCHEDULER", "IP10ENTPLAYER"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "IPoint ENT 1.0"
                    mProductInfo.mDemoPeriod = 15

                Case "PP20"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "PlanPoint"
                    mProductInfo.mDemoPeriod = 15

                Case "VP14"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "VideoPoint 2010"
                    mProductInfo.mDemoPeriod = 15

                Case "VP15"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "VideoPoint 2013"
                    mProductInfo.mDemoPeriod = 15

                Case "VP16"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "VideoPoint 2016"
                    mProductInfo.mDemoPeriod = 15

                Case "VP20"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "VideoPoint 2.0"
                    mProductInfo.mDemoPeriod = 15

                Case "GP10"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "GraphicPoint"
                    mProductInfo.mDemoPeriod = 15

                Case "BP10"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "BreakPoint"
                    mProductInfo.mDemoPeriod = 15

                Case "HSLIB"
                    mProductInfo.mProductCode = UCase(Value)
                    mProductInfo.mRegistryAppName = "ValneRio"
                    mProductInfo.mRegistrySection = "HostedSignage Library"
                    mProductInfo.mDemoPeriod = 15

                Case Else
                    ' Raised after mProductInfo has already been replaced, so an unknown code
                    ' leaves an empty settings object behind. The previous product's settings are
                    ' gone, and mLicenseInfoLoaded is not cleared on this path.
                    Err.Raise(10000, , "Invalid Product code.")

            End Select

            ' Forces `LoadLicenseInfo` to re-initialize the new LicenseClient with this product's
            ' registry names and demo period.
            mLicenseInfoLoaded = False
        End Set
    End Property

    Public WriteOnly Property ProductVersion() As String
        Set(ByVal Value As String)
            ' Errors propagate to the caller, so a Nothing mProductInfo raises here rather than
            ' being skipped.
            On Error GoTo 0
            mProductInfo.mProductVersion = Value
        End Set
    End Property

    ''' <summary>
    ''' Not gated by mEnabled. It returns "unknown" when there is no settings object, no license
    ''' client, or when reading InstallationCode throws.
    ''' </summary>
    Public ReadOnly Property ComputerKey() As String
        Get
            Try
                If Not (mProductInfo Is Nothing) Then
                    If Not (mProductInfo.LicenseInfo Is Nothing) Then
                        ComputerKey = mProductInfo.LicenseInfo.InstallationCode
                    Else
                        ComputerKey = "unknown"
                    End If
                Else
                    ComputerKey = "unknown"
                End If
            Catch ex As Exception
                ComputerKey = "unknown"
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Same fallback rules as `ComputerKey`, but it reads LicenseKeyV2 from the license client.
    ''' </summary>
    Public ReadOnly Property ComputerKeyV2() As String
        Get
            Try
                If Not (mProductInfo Is Nothing) Then
                    If Not (mProductInfo.LicenseInfo Is Nothing) Then
                        ComputerKeyV2 = mProductInfo.LicenseInfo.LicenseKeyV2
                    Else
                        ComputerKeyV2 = "unknown"
                    End If
                Else
                    ComputerKeyV2 = "unknown"
                End If
            Catch ex As Exception
                ComputerKeyV2 = "unknown"
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Stored in mProductInfo, so it is wiped by a later `ProductCode` assignment. Errors propagate
    ''' in both accessors.
    ''' </summary>
    Public Property Country() As String
        Get
            On Error GoTo 0
            Country = mProductInfo.mCountry
        End Get
        Set(ByVal Value As String)
            On Error GoTo 0
            mProductInfo.mCountry = Value
        End Set
    End Property

    Public Property Language() As String
        Get
            On Error GoTo 0
            Language = mProductInfo.mLanguage
        End Get
        Set(ByVal Value As String)
            Dim strProductCode As String

            On Error GoTo 0
            ' Accepts six codes plus the empty string, in any letter case, and stores them
            ' upper-cased. An empty value stays empty and makes `GetMessage` fall back to EN. Any
            ' other value raises error 10001 before the buy link below is chosen.
            Select Case UCase(Value)
                Case "EN", ""
                    mProductInfo.mLanguage = UCase(Value)

                Case "NL"
                    mProductInfo.mLanguage = UCase(Value)

                Case "DE"
                    mProductInfo.mLanguage = UCase(Value)

                Case "FR"
                    mProductInfo.mLanguage = UCase(Value)

                Case "ES"
                    mProductInfo.mLanguage = UCase(Value)

                Case "DK"
                    mProductInfo.mLanguage = UCase(Value)

                Case Else
                    Err.Raise(10001, , "Invalid Language code.")

            End Select

            ' The buy link is chosen from the current product code, so `ProductCode` must be set
            ' before `Language`. Codes with no matching case, such as MC10, DP11RT or HSLIB, leave
            ' mBuyURL as the fresh settings object holds it.
            strProductCode = mProductInfo.mProductCode
            Select Case strProductCode
                Case "DP11STD", "DP11ENT", "DP11VWR"
                    mProductInfo.mBuyURL = "https://www.vendor.example/software/datapoint/"

                Case "DP14STD", "DP14ENT", "DP14VWR", "DP14RT"
                    mProductInfo.mBuyURL = "https://www.vendor.example/software/datapoint/"

                Case "DP15STD", "DP15ENT", "DP15VWR", "DP15RT"
                    mProductInfo.mBuyURL = "https://www.vendor.example/software/datapoint/"

                Case "DP16STD", "DP16ENT", "DP16VWR", "DP16RT"
                    mProductInfo.mBuyURL = "https://www.vendor.example/software/datapoint/"

                Case "DP30STD", "DP30ENT", "DP30VWR", "DP30RT", "DP30IND", "DP30IP"
                    mProductInfo.mBuyURL = "https://www.vendor.example/software/datapoint/"

                Case "MP10STD", "MP10PRO", "MP10ENT"
                    mProductInfo.mBuyURL = "https://www.vendor.example/software/messagepoint/"

                Case "MP20STD", "MP20PRO", "MP20ENT", "MP30", "MP30STD", "MP40STD", "MP40ENT"
                    mProductInfo.mBuyURL = "https://www.vendor.example/software/messagepoint/"

                Case "NP10", "NP20"
                    mProductInfo.mBuyURL = "https://www.vendor.example/software/newspoint/"

                Case "OP10", "OP10STD", "OP10PRO", "OP10ENT"
                    mProductInfo.mBuyURL = "https://www.vendor.example/software/outlookpoint/"

                Case "TP20STD", "TP30"
                    mProductInfo.mBuyURL = "https://www.vendor.example/software/tickerpoint/"

                Case "CP10", "CP20"
                    mProductInfo.mBuyURL = "https://www.vendor.example/software/counterpoint/"

                Case "IP10STD", "IP10PRO", "IP10ENT"
                    mProductInfo.mBuyURL = "https://www.vendor.example/software/ipoint/"

                Case "VP14", "VP15", "VP16", "VP20"
                    mProductInfo.mBuyURL = "https://www.vendor.example/software/videopoint/"

                Case "GP10"
                    mProductInfo.mBuyURL = "https://www.vendor.example/software/graphicpoint/"

                Case "BP10"
                    mProductInfo.mBuyURL = "https://www.vendor.example/software/breakpoint/"

            End Select
        End Set
    End Property

    ''' <summary>
    ''' Only the `Language` setter fills mBuyURL. Read this after setting the product code and then
    ''' the language.
    ''' </summary>
    Public ReadOnly Property BuyURL As String
        Get
            BuyURL = mProductInfo.mBuyURL
        End Get
    End Property

    ''' <summary>
    ''' Forwarded straight to the host object; nothing is kept in this class.
    ''' </summary>
    Public WriteOnly Property SplashIcon() As String
        Set(ByVal Value As String)
            Parent.OEMSplashIcon = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Declared WithEvents so the iPoint activation handlers below receive events from whichever
    ''' dialog instance is current.
    ''' </summary>
    Private WithEvents fAbout As frmAbout
    Private WithEvents fAboutSubscriptions As frmAboutSub

    ''' <summary>
    ''' Shows the About form modally for the current product. It does nothing while disabled and
    ''' initializes license info before building the form.
    ''' </summary>
    Public Sub ShowAbout(ParentLeft As Single, ParentTop As Single, ParentWidth As Single, ParentHeight As Single, Language As String, DisplayNoLicenseInfo As Boolean)
        If mEnabled = False Then Exit Sub

        LoadLicenseInfo()
        fAbout = New frmAbout(Parent)

        ' Products matching no case still get the dialog, but without ProductCode or
        ' DisplayNoLicenseInfo assigned on the form. Examples are MC10, MP40STD and HSLIB.
        Select Case mProductInfo.mProductCode
            Case "DP11STD", "DP11ENT", "DP11VWR", "DP11RT"
                fAbout.ProductCode = mProductInfo.mProductCode
                fAbout.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "DP14STD", "DP14ENT", "DP14VWR", "DP14RT"
                fAbout.ProductCode = mProductInfo.mProductCode
                fAbout.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "DP15STD", "DP15ENT", "DP15VWR", "DP15RT"
                fAbout.ProductCode = mProductInfo.mProductCode
                fAbout.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "DP16STD", "DP16ENT", "DP16VWR", "DP16RT"
                fAbout.ProductCode = mProductInfo.mProductCode
                fAbout.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "DP30STD", "DP30ENT", "DP30VWR", "DP30RT", "DP30IND", "DP30IP"
                fAbout.ProductCode = mProductInfo.mProductCode
                fAbout.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "MP10STD", "MP10PRO", "MP10ENT"
                fAbout.ProductCode = mProductInfo.mProductCode
                fAbout.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "MP20STD", "MP20PRO", "MP20ENT", "MP30", "MP30STD", "MP40ENT"
                fAbout.ProductCode = mProductInfo.mProductCode
                fAbout.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "NP10", "NP20"
                fAbout.ProductCode = mProductInfo.mProductCode
                fAbout.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "OP10STD", "OP10PRO", "OP10ENT", "OP20"
                fAbout.ProductCode = mProductInfo.mProductCode
                fAbout.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "TP20STD", "TP30"
                fAbout.ProductCode = mProductInfo.mProductCode
                fAbout.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "CP10", "CP20"
                fAbout.ProductCode = mProductInfo.mProductCode
                fAbout.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "IP10STD", "IP10PRO", "IP10ENT", "IP10STDSCHEDULER", "IP10STDPLAYER", "IP10PROSCHEDULER", "IP10PROPLAYER", "IP10ENTSCHEDULER", "IP10ENTPLAYER"
                fAbout.ProductCode = mProductInfo.mProductCode
                fAbout.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "PP20"
                fAbout.ProductCode = mProductInfo.mProductCode
                ' PP20 always shows the form with DisplayNoLicenseInfo True, whatever the caller
                ' passed.
                fAbout.DisplayNoLicenseInfo = True

            Case "VP14", "VP15", "VP16", "VP20"
                fAbout.ProductCode = mProductInfo.mProductCode
                fAbout.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "GP10"
                fAbout.ProductCode = mProductInfo.mProductCode
                fAbout.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "BP10"
                fAbout.ProductCode = mProductInfo.mProductCode
                fAbout.DisplayNoLicenseInfo = DisplayNoLicenseInfo

        End Select

        If fAbout Is Nothing Then Exit Sub

        ' Written directly, without the code check the `Language` property performs. It is set
        ' after `LoadLicenseInfo`, so it does not reach the Initialize call already made, but
        ' `GetMessage` uses it from here on.
        mProductInfo.mLanguage = Language

        ' When all four parent values are zero, the form keeps its own start position; otherwise
        ' it is centered on the screen. The values are used only for this test.
        If ParentLeft = 0 And ParentTop = 0 And ParentWidth = 0 And ParentHeight = 0 Then

        Else
            fAbout.StartPosition = FormStartPosition.CenterScreen
        End If

        ' Blocks until the dialog closes. Activation events raised meanwhile update the iPoint
        ' flags. Errors from the following Close are ignored.
        fAbout.ShowDialog()
        On Error Resume Next
        fAbout.Close()
    End Sub

    ''' <summary>
    ''' Same flow as `ShowAbout`, using the subscriptions form. Only the listed subscription product
    ''' codes get ProductCode and DisplayNoLicenseInfo assigned.
    ''' </summary>
    Public Sub ShowAboutSubscriptions(ParentLeft As Single, ParentTop As Single, ParentWidth As Single, ParentHeight As Single, Language As String, DisplayNoLicenseInfo As Boolean)
        If mEnabled = False Then Exit Sub

        LoadLicenseInfo()
        fAboutSubscriptions = New frmAboutSub(Parent)

        Select Case mProductInfo.mProductCode
            Case "DP30STD", "DP30ENT", "DP30VWR", "DP30RT", "DP30IND", "DP30IP"
                fAboutSubscriptions.ProductCode = mProductInfo.mProductCode
                fAboutSubscriptions.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "CP20"
                fAboutSubscriptions.ProductCode = mProductInfo.mProductCode
                fAboutSubscriptions.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "MP30"
                fAboutSubscriptions.ProductCode = mProductInfo.mProductCode
                fAboutSubscriptions.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "MP40STD", "MP40ENT"
                fAboutSubscriptions.ProductCode = mProductInfo.mProductCode
                fAboutSubscriptions.DisplayNoLicenseInfo = DisplayNoLicenseInfo

            Case "VP20"
                fAboutSubscriptions.ProductCode = mProductInfo.mProductCode
                fAboutSubscriptions.DisplayNoLicenseInfo = DisplayNoLicenseInfo

        End Select

        If fAboutSubscriptions Is Nothing Then Exit Sub

        ' Same direct write as in `ShowAbout`: it bypasses the `Language` code check and takes
        ' effect after license info was loaded.
        mProductInfo.mLanguage = Language

        ' Same positioning rule as `ShowAbout`: all zeros keeps the default position, anything
        ' else centers on screen.
        If ParentLeft = 0 And ParentTop = 0 And ParentWidth = 0 And ParentHeight = 0 Then

        Else
            fAboutSubscriptions.StartPosition = FormStartPosition.CenterScreen
        End If

        ' Modal; events from this form feed the same iPoint flags as `ShowAbout`.
        fAboutSubscriptions.ShowDialog()
        On Error Resume Next
        fAboutSubscriptions.Close()
    End Sub

    Public Sub ShowAbout(ParentLeft As Single, ParentTop As Single, ParentWidth As Single, ParentHeight As Single, Language As String, ProductName As String, ProductLongName As String, AboutImage As String, AboutDisableOrderButton As Boolean, AboutDisableActivateButton As Boolean, AboutDisableUnlockButton As Boolean, DisplayNoLicenseInfo As Boolean, CopyRight As String)
        Parent.OEMProductName = ProductName
        Parent.OEMProductLongName = ProductLongName
        Parent.OEMAboutImage = AboutImage
        Parent.OEMAboutDisableOrderButton = AboutDisableOrderButton
        Parent.OEMAboutDisableActivateButton = AboutDisableActivateButton
        Parent.OEMAboutDisableUnlockButton = AboutDisableUnlockButton
        Parent.CopyRight = CopyRight
        ShowAbout(ParentLeft, ParentTop, ParentWidth, ParentHeight, Language, DisplayNoLicenseInfo)
    End Sub

    ''' <summary>
    ''' Same as the OEM `ShowAbout` overload, but it delegates to the subscriptions dialog.
    ''' </summary>
    Public Sub ShowAboutSubscriptions(ParentLeft As Single, ParentTop As Single, ParentWidth As Single, ParentHeight As Single, Language As String, ProductName As String, ProductLongName As String, AboutImage As String, AboutDisableOrderButton As Boolean, AboutDisableActivateButton As Boolean, AboutDisableUnlockButton As Boolean, DisplayNoLicenseInfo As Boolean, CopyRight As String)
        Parent.OEMProductName = ProductName
        Parent.OEMProductLongName = ProductLongName
        Parent.OEMAboutImage = AboutImage
        Parent.OEMAboutDisableOrderButton = AboutDisableOrderButton
        Parent.OEMAboutDisableActivateButton = AboutDisableActivateButton
        Parent.OEMAboutDisableUnlockButton = AboutDisableUnlockButton
        Parent.CopyRight = CopyRight
        ShowAboutSubscriptions(ParentLeft, ParentTop, ParentWidth, ParentHeight, Language, DisplayNoLicenseInfo)
    End Sub

#Region "License info"
    ''' <summary>
    ''' Returns False while disabled. Otherwise it asks the license client, then tries up to three
    ''' fallbacks in order, stopping once one succeeds: credentials in the INI-style store,
    ''' credentials under HKLM\Software\&lt;Company&gt;, and a fixed registry marker for one program
    ''' name.
    ''' </summary>
    Public Function IsLicensed() As Boolean
        Dim L As Boolean
        Dim strCode, strPass, strUsername, strPassword As String
        Dim strHash() As String
        Dim fActivate As frmActivationWizard
        Dim bSilent As Boolean

        If mEnabled = False Then Exit Function

        LoadLicenseInfo()
        ' First answer comes straight from the license client, which `LoadLicenseInfo` has just
        ' initialized if needed.
        L = mProductInfo.LicenseInfo.IsLicensed

        If L = False Then
            strCode = mProductInfo.LicenseInfo.InstallationCode
            strHash = Split(strCode, "-")
        End If

        'Lookup ocd saved in registry
        fActivate = New frmActivationWizard(Parent)
        ' Credentials are looked up under the product's registry app name through Reg2INI.
        If L = False Then
            Dim ini As New Reg2INI(Parent.Company)
            strUsername = ini.ReadIni(mProductInfo.mRegistryAppName, "LicenseUsername")
            strPassword = ini.ReadIni(mProductInfo.mRegistryAppName, "LicensePassword")
            strPass = ini.ReadIni(mProductInfo.mRegistryAppName, "SilentActivation")
            ' Either "1" or "-1" selects silent activation. bSilent is never reset, so a silent
            ' flag found here also applies to the registry attempt below.
            If strPass = "1" Or strPass = "-1" Then bSilent = True

            ' Both user name and password must be non-empty. The wizard gets the live settings
            ' object, so the activation acts on the same LicenseInfo that is re-read next.
            If Len(strUsername) > 0 And Len(strPassword) > 0 Then
                fActivate.ProductInfo = mProductInfo
                fActivate.AutoActivateLicense(strUsername, strPassword, bSilent)

                L = mProductInfo.LicenseInfo.IsLicensed
            End If
        End If

        'see if there is some code related to the license to be activated from registry.
        If L = False Then
            ' Registry.GetValue returns the "" default when the value is missing, and Nothing when
            ' the key itself is missing. VB string comparison and Len treat Nothing as empty, so
            ' either case means no credentials.
            strUsername = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\" & Parent.Company, "LicenseUsername", "")
            strPassword = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\" & Parent.Company, "LicensePassword", "")
            strPass = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\" & Parent.Company, "SilentActivation", "")
            If strPass = "1" Or strPass = "-1" Then bSilent = True

            If Len(strUsername) > 0 And Len(strPassword) > 0 Then
                fActivate.ProductInfo = mProductInfo
                fActivate.AutoActivateLicense(strUsername, strPassword, bSilent)

                L = mProductInfo.LicenseInfo.IsLicensed
            End If
        End If

        If L = False Then
            ' This fallback applies only when the host's program name matches this exact edition
            ' string.
            If Parent.ProgramName = "MessagePoint Standard edition" Then
                Dim strSub As String
                strSub = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\" & Parent.Company & "\" & Parent.ProgramName & "\", "cnfld", "")
                ' If the value is absent from the native view, the Wow6432Node path is tried,
                ' which is where 32-bit programs' HKLM\Software entries live on 64-bit Windows.
                If strSub = "" Then strSub = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Wow6432Node\" & Parent.Company & "\" & Parent.ProgramName & "\", "cnfld", "")
                If strSub <> "" Then
                    ' Counts as licensed only when the stored value equals this fixed string; any
                    ' other non-empty value leaves L False.
                    If strSub = "lbhersy9p" Then L = True
                End If
            End If
        End If

        IsLicensed = L
    End Function

    ''' <summary>
    ''' Parses an eight-character yyyyMMdd string into a Date; characters after the eighth are
    ''' ignored. A shorter string makes Substring throw ArgumentOutOfRangeException. Non-digits make
    ''' CInt throw, and an impossible month or day makes the Date constructor throw.
    ''' </summary>
    Private Shared Function UniversalStringToDate(dt As String) As Date
        Dim Year, Month, Day As Integer

        Year = CInt(dt.Substring(0, 4))  ' yyyy
        Month = CInt(dt.Substring(4, 2)) ' MM
        Day = CInt(dt.Substring(6, 2))   ' dd

        Return New Date(Year, Month, Day)
    End Function

    ''' <summary>
    ''' Returns False while disabled; otherwise it reports the license client's demo state after
    ''' lazy initialization.
    ''' </summary>
    Public Function IsDemo() As Boolean
        Dim L As Boolean

        If mEnabled = False Then Exit Function

        LoadLicenseInfo()
        L = mProductInfo.LicenseInfo.IsDemo
        IsDemo = L
    End Function

    ''' <summary>
    ''' Returns the default Date (year 1, January 1) while disabled, so callers must not treat that
    ''' value as a real end date.
    ''' </summary>
    Public Function DemoEndDate() As Date
        Dim d As Date

        If mEnabled = False Then Exit Function

        LoadLicenseInfo()
        d = mProductInfo.LicenseInfo.DemoEndDate()
        DemoEndDate = d
    End Function

    ''' <summary>
    ''' Returns Nothing while disabled; otherwise it returns the client's license key.
    ''' </summary>
    Public Function LicenseKey() As String
        Dim key As String

        If mEnabled = False Then Exit Function

        LoadLicenseInfo()
        key = mProductInfo.LicenseInfo.LicenseKey()
        LicenseKey = key
    End Function

    ''' <summary>
    ''' Lazily creates and initializes the LicenseClient from the current settings. Errors are
    ''' resumed, so a failing Initialize still marks the info as loaded.
    ''' </summary>
    Private Sub LoadLicenseInfo()
        On Error Resume Next

        ' Re-initializes when the `ProductCode` setter has cleared the flag, or when LicenseInfo
        ' was set to Nothing. `HighestProductRanking` sets it to Nothing between probes.
        If mLicenseInfoLoaded = False Or mProductInfo.LicenseInfo Is Nothing Then
            With mProductInfo
                If .LicenseInfo Is Nothing Then
                    .LicenseInfo = New LicenseClient(Parent)
                End If
                'enter the product name to let these components determine which registry hive to build up
                .LicenseInfo.Initialize(.mLanguage, .mProductCode, .mRegistryAppName, .mRegistrySection, .mDemoPeriod, "")
                ' Set only after Initialize, so repeated queries reuse the same initialized client
                ' until the product code changes.
                mLicenseInfoLoaded = True
            End With
        End If
    End Sub

    ''' <summary>
    ''' Probes the 1.1 editions in the order ENT, STD, RT and then VWR. It returns the first that
    ''' has an ICode entry and an existing program file and that is also in demo or licensed (VWR
    ''' needs only the ICode and the file). Each probe switches the product code, so the original
    ''' code is restored afterwards.
    ''' </summary>
    Public Function HighestProductRanking() As String
        'This function checks for DataPoint products and returns the 'highest' product
        'If ranking is VWR, ENT, STD, then the first demo or active product found will be accepted as the highest product.
        Dim strICode, strOriginalProductCode As String

        ' Errors are resumed throughout. A failing registry read or an invalid original code does
        ' not stop the probe sequence.
        On Error Resume Next

        ' Saved so the original settings can be rebuilt at SkipCheck. Rebuilding goes through the
        ' `ProductCode` setter, which resets language, country and buy link.
        strOriginalProductCode = ProductCode
        LoadLicenseInfo()

        Dim ini As New Reg2INI(Parent.Company)
        ' An ICode value is taken as the sign that this edition was ever installed or used.
        ini.Check("Software\ValneRio\DataPoint ENT 1.1") 'see if ENT 1.1 exists
        strICode = ini.ReadIni("Software\ValneRio\DataPoint ENT 1.1", "ICode") 'check if ENT was used
        If Len(strICode) > 0 Then
            'yes, Check if ENT is on the computer
            mProductInfo.LicenseInfo = Nothing
            ' Switching the code rebuilds mProductInfo and clears the loaded flag, so `IsDemo` and
            ' `IsLicensed` below evaluate this edition. Both return False unless the password has
            ' enabled the instance.
            ProductCode = "DP11ENT"
            ' Requires the program file recorded under Path to exist before asking about license
            ' state.
            If System.IO.File.Exists(ini.ReadIni("Software\ValneRio\DataPoint ENT 1.1", "Path")) = True Then
                'yes, check if licensed or demo
                If IsDemo() = True Or IsLicensed() = True Then
                    ' Found a usable edition, so skip the remaining probes and restore the
                    ' original product.
                    HighestProductRanking = "DP11ENT"
                    GoTo SkipCheck
                End If
            End If
        End If

        'not ENT, try STD
        strICode = ini.ReadIni("Software\ValneRio\DataPoint STD 1.1", "ICode")
        If Len(strICode) > 0 Then
            'yes, Check if STD is on the computer
            mProductInfo.LicenseInfo = Nothing
            ProductCode = "DP11STD"
            If System.IO.File.Exists(ini.ReadIni("Software\ValneRio\DataPoint STD 1.1", "Path")) = True Then
                'yes, check if licensed or demo
                If IsDemo() = True Or IsLicensed() = True Then
                    HighestProductRanking = "DP11STD"
                    GoTo SkipCheck
                End If
            End If
        End If

        'not ENT, not STD, try RT
        strICode = ini.ReadIni("Software\ValneRio\DataPoint RT 1.1", "ICode")
        If Len(strICode) > 0 Then
            'yes, Check if RT is on the computer
            mProductInfo.LicenseInfo = Nothing
            ProductCode = "DP11RT"
            If System.IO.File.Exists(ini.ReadIni("Software\ValneRio\DataPoint RT 1.1", "Path")) = True Then
                'yes, check if licensed or demo
                If IsDemo() = True Or IsLicensed() = True Then
                    HighestProductRanking = "DP11RT"
                    GoTo SkipCheck
                End If
            End If
        End If

        'if none of the previous, we use VWR as the highest
        strICode = ini.ReadIni("Software\ValneRio\DataPoint VWR 1.1", "ICode")
        ' The VWR edition is accepted without any demo or license check, needing only an existing
        ' file and a non-empty ICode.
        If System.IO.File.Exists(ini.ReadIni("Software\ValneRio\DataPoint VWR 1.1", "Path")) = True Then
            If Len(strICode) > 0 Then
                HighestProductRanking = "DP11VWR"
            Else
                ' Leaves without reaching SkipCheck, so the function returns Nothing. mProductInfo
                ' keeps whatever the last probe set instead of the original product.
                Exit Function
            End If
        Else
            ' Same early exit when the VWR program file is missing: no restore, and an empty
            ' result.
            Exit Function
        End If

' Common exit for a successful probe. The license client is dropped and the original product code
' reapplied, which rebuilds settings from scratch.
SkipCheck:

        mProductInfo.LicenseInfo = Nothing
        ProductCode = strOriginalProductCode
    End Function

    ''' <summary>
    ''' Set by the About dialogs' events. At most one of the two is True at a time, and both stay
    ''' False until an event arrives.
    ''' </summary>
    Private iPointActivated As Boolean
    Private iPointDeactivated As Boolean

    ''' <summary>
    ''' Shared by both dialogs. An activation clears any earlier deactivation, so the flags reflect
    ''' the latest event only.
    ''' </summary>
    Private Sub fAbout_iPointActivated() Handles fAbout.iPointActivated, fAboutSubscriptions.iPointActivated
        iPointActivated = True
        iPointDeactivated = False
    End Sub

    ''' <summary>
    ''' Mirror of the activation handler; the latest event wins.
    ''' </summary>
    Private Sub fAbout_iPointDeactivated() Handles fAbout.iPointDeactivated, fAboutSubscriptions.iPointDeactivated
        iPointActivated = False
        iPointDeactivated = True
    End Sub

    ''' <summary>
    ''' Reports whether the most recent iPoint event from either dialog was an activation. Nothing
    ''' here clears it between dialog sessions.
    ''' </summary>
    Public Function WasiPointActivated() As Boolean
        WasiPointActivated = iPointActivated
    End Function

    ''' <summary>
    ''' Reports whether the most recent iPoint event was a deactivation. It is likewise never
    ''' cleared between dialogs.
    ''' </summary>
    Public Function WasiPointDeactivated() As Boolean
        WasiPointDeactivated = iPointDeactivated
    End Function

    ''' <summary>
    ''' Decrypts Base64 text with a key derived from a pass phrase and salt, using Rijndael in CBC
    ''' mode, and decodes the result as UTF-8. Invalid Base64 raises FormatException, and a key or
    ''' IV that does not match raises a CryptographicException when padding is removed.
    ''' </summary>
    Private Shared Function Decrypt(cipherText As String) As String
        '=> phrase used to setup the decryption
        Dim passPhrase As String = "PASS_PHRASE_PLACEHOLDER"

        '=> salt value used to setup the decryption
        Dim saltValue As String = "SALT_VALUE_PLACEHOLDER"

        '=> hash algorithm used during encription
        Dim hashAlgorithm As String = "SHA1"

        '=> number of password iterations used during encription
        Dim passwordIterations As Integer = 2

        '=> initialization vector used during encription
        Dim initVector As String = "@1B2c3D4e5F6g7H8"

        '=> encrypted text is going to be 256 bits long
        Dim keySize As Integer = 256

        '=> convert strings into byte arrays
        '=> convert from string to byte array
        Dim initVectorBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(initVector)
        ' ASCII encoding gives one byte per character. The 16-character vector becomes 16 bytes,
        ' matching Rijndael's default 128-bit block size.
        Dim saltValueBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(saltValue)

        '=> convert our cipher text into a byte array
        Dim cipherTextBytes As Byte() = Convert.FromBase64String(cipherText)

        '=> first, derive password, using the password and other
        '=> info, into an encryption key
        Dim password As New PasswordDeriveBytes(passPhrase, saltValueBytes, hashAlgorithm, passwordIterations)
        ' keySize \ 8 uses integer division, so 256 bits becomes 32 key bytes.
        Dim keyBytes As Byte() = password.GetBytes(keySize \ 8)

        '=> create a symmetric algorithm
        Dim symmetricKey As New RijndaelManaged()

        '=> select the cipher feedback mode (CBC or CFB)
        symmetricKey.Mode = CipherMode.CBC

        '=> create a decryption object
        Dim decryptor As ICryptoTransform = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)

        '=> let's begin with decryption
        Dim memoryStream As New MemoryStream(cipherTextBytes)
        ' Read mode pulls ciphertext from the memory stream and yields plaintext. CBC plaintext is
        ' never longer than its ciphertext, so the buffer below is large enough.
        Dim cryptoStream As New CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read)

        '=> allocate an array long enough for plaintext.
        Dim plainTextBytes(cipherTextBytes.Length - 1) As Byte

        '=> start decryption
        Dim decryptedByteCount As Integer = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length)

        '=> close open streams
        memoryStream.Close()
        ' decryptedByteCount from the single Read call trims the padded buffer. Only that many
        ' bytes are decoded below, so unused zero bytes are not included.
        cryptoStream.Close()

        '=> return decrypted string
        Decrypt = System.Text.Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount)
    End Function
#End Region
End Class
