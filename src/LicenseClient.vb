''' <summary>
''' License client to Host Application
''' </summary>
Friend Class LicenseClient

#Region " Private Declarations "

    ' Initiate the license control
    Private mProductCode As String
    Private mRegistryName As String
    Private mDemoPeriod As Double
    Private mSerialNumber As String

    ' Information from registry or dongle
    Private LICDemoStart As Date
    Private LICDemoEnd As Date
    Private LICLicenseStart As Date
    Private LICLicenseEnd As Date
    Private LICLicenseKey As String
    Private LICInstallationCode As String
    Private LICPath As String

    ' New information to write to registery
    Private NewDemoStart As Date
    Private NewDemoEnd As Date
    Private NewLicenseStart As Date
    Private NewLicenseEnd As Date
    Private NewLicenseKey As String
    Private NewInstallationCode As String
    Private NewPath As String

    Private Parent As Application

    Private mDongleChecked As Boolean
    Private mDongleValid As Boolean

    Private clsLicense As License                                   ' Reference to Full Source Application classes
    Public IPointSchedulersKey As String
    Public IPointPlayersKey As String

    Public IPointDataPointKey As String

#End Region

#Region " PPLIC Module "

    ''' <summary>
    ''' Initialize the license dll
    ''' </summary>
    ''' <param name="Language">Either DU or EN</param>
    ''' <param name="ProductCode">Product code</param>
    ''' <param name="RegistryName">Product registry directory</param>
    ''' <param name="RegistrySection">Part of the registry on Windows</param>
    ''' <param name="DemoPeriod">Aantal dagen uitproberen</param>
    ''' <param name="PartnerCode">Partner or Distributor Name Code</param>
    Public Function Initialize(Language As String, ProductCode As String, RegistryName As String, RegistrySection As String, DemoPeriod As Double, Optional ByRef PartnerCode As String = "")

        On Error GoTo 0

        ' Initialize the license control
        mProductCode = ProductCode
        ' Registry key path, for example "Name\Section".
        mRegistryName = RegistryName & "\" & RegistrySection
        mDemoPeriod = DemoPeriod

        LoadData()

    End Function

#End Region

#Region " Public Functions "

    ''' <summary>
    ''' Make a class for licensing
    ''' </summary>
    ''' <param name="Value"></param>
    Public Sub New(Value As Application)

        Me.Parent = Value
        ' The constructor loads no data. Initialize must run before other members, because
        ' they rely on the product code and registry key set there.
        Me.clsLicense = New License(Value)

    End Sub

    Private Sub LoadData()

        ' A failing read or CDate leaves the affected field at its previous value, or at
        ' Date's default on first load.
        On Error Resume Next

        ' First the serial number of the big brother system.
        mSerialNumber = clsLicense.SerialNumber

        ' Load the file version
        Dim tDemoStart As String
        Dim tDemoEnd As String
        Dim tLicenseStart As String
        Dim tLicenseEnd As String
        Dim tPath As String
        clsLicense.LoadData(mRegistryName, tDemoStart, tDemoEnd, tLicenseStart, tLicenseEnd, LICLicenseKey, LICInstallationCode, tPath)

        If Left(mProductCode, 4) = "xxxxxxxxxxxxxxxxxxxxxxxxIP10" Then
            ' There is no trial key on purpose in this source application
        Else
            If tDemoStart = "" Then

                ' Neem de standaard de eerste keer op. Deze wordt naar de register geschreven
                NewInstallationCode = clsLicense.NewInstallationCode(mProductCode)
                NewDemoStart = Now
                ' The demo period is in days and may be fractional. With 30, the demo ends 30
                ' days from now at the same time of day.
                NewDemoEnd = NewDemoStart.AddDays(mDemoPeriod)
                ' Equal start and end of 2000-01-01 is the permanent-license marker tested in
                ' IsLicensed.
                NewLicenseStart = CDate("2000-01-01")
                NewLicenseEnd = CDate("2000-01-01")
                ' Twenty-nine spaces trim to "", so IsLicensed skips the key check until a
                ' real key is entered.
                NewLicenseKey = Space(29)
                NewPath = System.Reflection.Assembly.GetExecutingAssembly.Location

                ' Write default information in the register
                clsLicense.WriteData(mRegistryName, NewDemoStart, NewDemoEnd, NewLicenseStart, NewLicenseEnd, NewLicenseKey, NewInstallationCode, NewPath)

                ' Herdefinieren
                LoadData()

            Else

                ' Knip de datums eruit
                LICDemoStart = CDate("1/1/" & Mid(tDemoStart, 5, 4))
                ' The stored date is read as DDMMYYYY: the year comes from characters 5 to 8,
                ' then the day is added, then the month. For example, "15032024" gives
                ' 1/1/2024, plus 14 days is 15 Jan, plus 2 months is 15 Mar 2024. Starting
                ' from 1/1 keeps CDate independent of the culture's day/month order, and
                ' AddMonths clamps to the month's last day.
                LICDemoStart = LICDemoStart.AddDays(CDbl(Mid(tDemoStart, 1, 2)) - 1)
                LICDemoStart = LICDemoStart.AddMonths(CInt(CDbl(Mid(tDemoStart, 3, 2)) - 1))

                LICDemoEnd = CDate("1/1/" & Mid(tDemoEnd, 5, 4))
                LICDemoEnd = LICDemoEnd.AddDays(CDbl(Mid(tDemoEnd, 1, 2)) - 1)
                LICDemoEnd = LICDemoEnd.AddMonths(CInt(CDbl(Mid(tDemoEnd, 3, 2)) - 1))

                LICLicenseStart = CDate("1/1/" & Mid(tLicenseStart, 5, 4))
                LICLicenseStart = LICLicenseStart.AddDays(CDbl(Mid(tLicenseStart, 1, 2)) - 1)
                LICLicenseStart = LICLicenseStart.AddMonths(CInt(CDbl(Mid(tLicenseStart, 3, 2)) - 1))

                LICLicenseEnd = CDate("1/1/" & Mid(tLicenseEnd, 5, 4))
                LICLicenseEnd = LICLicenseEnd.AddDays(CDbl(Mid(tLicenseEnd, 1, 2)) - 1)
                LICLicenseEnd = LICLicenseEnd.AddMonths(CInt(CDbl(Mid(tLicenseEnd, 3, 2)) - 1))

            End If
        End If

    End Sub

    ''' <summary>
    ''' Check for a valid license
    ''' </summary>
    ''' <returns>Gelicencieerd? Ja of Nee.</returns>
    Public Function IsLicensed() As Boolean

        ' Errors propagate to the caller here, unlike the Resume Next members.
        On Error GoTo 0

        ' Not the code below is the only allowed to be called only
        ' to let you know that this base product code will in future no longer allow IF statements in other functions
        If Left(mProductCode, 4) = "IP10" Then

            Dim tIPointMaxPlayers As Short : tIPointMaxPlayers = 0
            ' Window OS
            If Me.IPointSchedulersKey <> "" Then
                ' The scheduler key is tried first. The player key is only read when the
                ' scheduler key yields 0. A number above 32767 does not fit the Short and
                ' raises an error, which propagates under On Error GoTo 0.
                tIPointMaxPlayers = Me.GetLicenseKeyNumber(mProductCode & "SCHEDULER", Me.IPointSchedulersKey)
            End If

            If tIPointMaxPlayers = 0 Then
                If Me.IPointPlayersKey <> "" Then
                    tIPointMaxPlayers = Me.GetLicenseKeyNumber(mProductCode & "PLAYER", Me.IPointPlayersKey)
                End If
            End If

            If tIPointMaxPlayers > 0 Then
                Return True
            End If

        Else

            Dim isOK As Boolean

            ' Get the status of the DONGLE
            If Not mDongleChecked Then
                ' If we did not check the hardware id's against the stored on then do it once
                ' It might already be the correct key pair so we do not have to read in all the settings
                mDongleValid = DataPointDongle()
                mDongleChecked = True
            End If

            IsLicensed = mDongleValid

            ' Er moet wel een productcode voor bestaan
            If IsLicensed = False AndAlso Not (Trim(mProductCode) = "" Or _
               Trim(LICInstallationCode) = "" Or _
               Trim(LICLicenseKey) = "") Then

                ' Check for a valid input
                Dim leeftijd As Short
                If IsLicensed = False Then
                    ' Test de oude a tm z
                    isOK = clsLicense.IsLicenseKeyValid(mProductCode, InstallationCode, LICLicenseKey, 99)
                    If isOK = False Then
                        ' Reeds kijken of de key overeen komst. 
                        For leeftijd = 1 To 98
                            ' Als de leeftijd ongelijk is dan deze test eerst
                            isOK = clsLicense.IsLicenseKeyValid(mProductCode, InstallationCode, LICLicenseKey, leeftijd)
                            If isOK = True Then Exit For

                        Next

                    End If

                    ' In de registry is nog geen toestemmi ngang gegeven.
                    If IsUnlocked() = False Then
                        ' De registry toestemmingsbewijs onderzoeken. In de registry is nog geen toestemmi ngang gegeven.
                        If isOK = True And (LICLicenseStart < Now And LICLicenseEnd > Now Or (LICLicenseStart = CDate("2000-01-01") And LICLicenseEnd = CDate("2000-01-01"))) Then
                            IsLicensed = True
                        End If

                    End If

                End If

                ' Check the block list for a granted license.
                If IsLicensed = True Then
                    ProcessBlockList()
                End If

            End If

        End If

    End Function

    ''' <summary>
    ''' Get the information if the unlock is made. So in the register
    ''' </summary>
    ''' <returns>The file is unlocked from the register.</returns>
    Public Function IsUnlocked() As Boolean

        ' Retrieve whether the product is unlocked through the register 
        Return clsLicense.Unlocked(mRegistryName)

    End Function

    ''' <summary>
    '''  Check to see if we are within demo time.
    ''' </summary>
    ''' <returns>IsDemo = True if within the demo period.</returns>
    Public Function IsDemo() As Boolean

        On Error GoTo 0

        ' Check to see if we are within demo time.
        If Not IsLicensed() Then
            ' This only holds when not licensed and now lies strictly inside the demo dates.
            ' Each call runs IsLicensed again, including the block list.
            If LICDemoStart < Now And LICDemoEnd > Now Then
                Return True
            End If
        End If

    End Function

    ''' <summary>
    ''' Determine the end date of the demo period.
    ''' </summary>
    ''' <returns>End date of the demo period.</returns>
    Public Function DemoEndDate() As Date

        Return LICDemoEnd

    End Function

    ''' <summary>
    ''' Determine the period of the demo.
    ''' </summary>
    ''' <returns>Period of the demo.</returns>
    Public Function DemoPeriod() As Double

        Return mDemoPeriod

    End Function

    ''' <summary>
    ''' Determine the end date of the license.
    ''' </summary>
    ''' <returns>End date of the license.</returns>
    Public Function LicenseEndDate() As Date

        Return LICLicenseEnd

    End Function

    ''' <summary>
    ''' Determine the InstallationCode
    ''' </summary>
    ''' <returns>Returns the installation Code of the user.</returns>
    Public Function InstallationCode() As String

        On Error Resume Next

        ' Make a new one if necessary
        If LICInstallationCode = "" Then
            LICInstallationCode = clsLicense.NewInstallationCode(mProductCode)
        End If

        If mSerialNumber Is Nothing Then
            mSerialNumber = clsLicense.SerialNumber
        End If

        ' The result has the form installation code, dash, serial number. Callers compare and
        ' block on this full form.
        Return LICInstallationCode & "-" & mSerialNumber

    End Function

    ''' <summary>
    ''' Determine the LicenseKey.
    ''' </summary>
    ''' <returns>Returns the license key of the user.</returns>
    Public Function LicenseKey() As String

        On Error Resume Next

        Return LICLicenseKey
    End Function

    ''' <summary>
    ''' Determine the LicenseKey.
    ''' </summary>
    ''' <returns>Returns the serial number of the system.</returns>
    Public Function LicenseKeyV2() As String

        On Error Resume Next

        Return clsLicense.SerialNumber

    End Function

    ''' <summary>
    ''' Generate the correct unlock code. This code is from a CRM CHS system.
    ''' </summary>
    ''' <returns>The unlock code.</returns>
    Public Function UnlockCode(Optional ByVal Investigate As Boolean = False) As String

        ' Uses: mProductCode, mRegistryName, ** LICInstallationCode
        On Error Resume Next

        If Investigate Then
            ' Investigate computes the expected tier-99 unlock key instead of reading the
            ' stored one.
            UnlockCode = clsLicense.CreateUnlockKey(mProductCode, InstallationCode, 99)
        Else
            UnlockCode = clsLicense.UnlockCode(mRegistryName)
        End If

    End Function

    ''' <summary>
    ''' Generate the correct unlock code. This code is from a CRM CHS system.
    ''' </summary>
    ''' <returns>The unlock code.</returns>
    Public Function UnlockCodeWithProductCode(ByVal ProductCode As String, ByVal InstallationCode As String, Optional ByVal Investigate As Boolean = False) As String

        ' Uses: mProductCode, mRegistryName, ** LICInstallationCode
        On Error Resume Next

        If Investigate Then
            UnlockCodeWithProductCode = clsLicense.CreateUnlockKey(ProductCode, InstallationCode, 99)
        Else
            ' Without Investigate, both parameters are ignored and the stored unlock code for
            ' this instance's registry key is returned.
            UnlockCodeWithProductCode = clsLicense.UnlockCode(mRegistryName)
        End If

    End Function

    ''' <summary>
    ''' For users who receive an unlock code by mail, or an old license code
    ''' The Unlock code only has to get unlocked. We then escape from the
    ''' function call with a true.
    ''' </summary>
    ''' <returns>A Valid Installation Code or an empty string.</returns>
    Public Function PreviousInstallationCode() As String

        On Error Resume Next

        ' The serial suffix is always appended, so the result is never an empty string.
        PreviousInstallationCode = clsLicense.PreviousInstallationCode(mRegistryName) & "-" & mSerialNumber

    End Function

    Public Function TestAdminOK() As String

        TestAdminOK = clsLicense.TestAdminOK

    End Function

    ''' <summary>
    ''' Put in the LicenseKey. Then the varLicenseEnd date is set.
    ''' </summary>
    ''' <param name="LicenseKey"></param>
    ''' <returns>Conform.</returns>
    Public Function EnterLicenseKey(ByVal LicenseKey As String) As Boolean

        On Error Resume Next

        ' Onderzoek de geldigheid van het sleutelkoppel.
        If clsLicense.IsLicenseKeyValid(mProductCode, InstallationCode, LicenseKey, 99) = True Then

            ' Set the path from the registry. 
            If Len(LICPath) = 0 Then
                LICPath = System.Reflection.Assembly.GetExecutingAssembly.Location
            End If

            ' Set the license dates to the permanent marker
            LICLicenseStart = CDate("2000-01-01")
            LICLicenseEnd = CDate("2000-01-01")

            ' Write the data to the registery.
            clsLicense.WriteData(mRegistryName, LICDemoStart, LICDemoEnd, LICLicenseStart, LICLicenseEnd, LicenseKey, LICInstallationCode, LICPath)

            ' Delete the unlock key
            clsLicense.DeleteUnlockCode(mRegistryName)

            ' Generate a new read
            LoadData()

            ' License granted.
            EnterLicenseKey = True

        Else

            ' Calculate the end date of a license. Determine it in a monthly main sequence.
            LICLicenseStart = Now
            ' The end date is one month plus ks months from now. For example, ks = 12 on 15
            ' Mar gives 15 Apr of the next year, which is 13 months.
            Dim EnddateMonth As Date = Now.AddMonths(1)
            Dim ks As Short

            ' The first tier that validates sets the duration. If none does, nothing is
            ' written and False is returned.
            For ks = 1 To 98

                ' Onderzoek de geldigheid van het sleutelkoppel.
                If clsLicense.IsLicenseKeyValid(mProductCode, InstallationCode, LicenseKey, ks) = True Then

                    ' Set the license date in months.
                    LICLicenseEnd = EnddateMonth.AddMonths(ks)

                    ' Write the data to the registery.
                    clsLicense.WriteData(mRegistryName, LICDemoStart, LICDemoEnd, LICLicenseStart, LICLicenseEnd, LicenseKey, LICInstallationCode, LICPath)

                    ' Delete the unlock key
                    clsLicense.DeleteUnlockCode(mRegistryName)

                    ' Generate a new read
                    LoadData()

                    ' License granted.
                    EnterLicenseKey = True

                    Exit For

                End If
            Next

        End If

    End Function

    ''' <summary>
    ''' Test LicenseKey onjuist bevonden. Hoe lang bestaat?
    ''' </summary>
    ''' <param name="LicenseKey">Software ID of the product.</param>
    Public Function GetLicenseKeyNumber(ByVal ProductCode As String, ByVal LicenseKey As String) As Double

        Dim clsRegistration As Registration
        Dim dblKenWaarde As Double

        On Error Resume Next

        Dim strNewKS As String = Left(LicenseKey, 29)
        If Len(strNewKS) > 0 Then

            ' It was not yet correct. This made new as the valid input key. 
            LicenseKey = Right(LicenseKey, Len(LicenseKey) - 30)
            LicenseKey = Replace(LicenseKey, "-", "")

            ' Compare the first 29 keys of the new and old entered key. 
            If LCase(strNewKS) = LCase(clsLicense.CreateLicenseKey(ProductCode, InstallationCode, 99)) Then

                ' Separate the first 5 as the number value.
                dblKenWaarde = CDbl(Left(LicenseKey, 5))

                ' Set the return to IsKeyOk
                GetLicenseKeyNumber = 0
                clsRegistration = New Registration()

                ' Enter the license key.
                If clsRegistration.IsKeyOK(LicenseKey) Then

                    ' Pass this number back to the caller.
                    GetLicenseKeyNumber = dblKenWaarde

                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Generate the correct unlock code. This code is from a CRM CHS system.
    ''' </summary>
    ''' <returns>The unlock code.</returns>
    Public Function UnlockApplication() As String

        On Error Resume Next

        ' Unlock
        UnlockApplication = clsLicense.CreateUnlockKey(mProductCode, InstallationCode, 99)
        ' The unlock code is stored against the current installation code, so this must run
        ' before that code is replaced below.
        clsLicense.WriteUnlockCode(mRegistryName, LICInstallationCode, UnlockApplication)

        ' Replace the installation code
        LICInstallationCode = clsLicense.NewInstallationCode("")

        ' Write the data to the registery.
        clsLicense.WriteData(mRegistryName, LICDemoStart, LICDemoEnd, LICLicenseStart, LICLicenseEnd, LICLicenseKey, LICInstallationCode, LICPath)

        ' Generate a new read
        LoadData()

    End Function

    Public Function DataPointDongle() As Boolean

        On Error GoTo L0
        ' Only DP11STD is checked for a dongle. Any error jumps to L0 and returns False.
        If mProductCode <> "DP11STD" Then
            Return False
        End If

        Dim clsSentinel, Protection
        Dim feature

        Dim HaspHashString As String = "YOUR_HASP_VENDOR_CODE"

        ' Kijk of er aan de poort wel een licentie aanwezig is
        clsSentinel = CreateObject("AKSHASP.HaspApplication")
        feature = clsSentinel.ProgNumDefaultFeature
        If Not IsNothing(feature) Then

            Protection = clsSentinel.hasp(feature)
            If Not (Protection Is Nothing) Then
                Dim result As Integer

                result = Protection.Login(HaspHashString)
                ' The Login return value is not inspected. Only IsLoggedIn decides.
                If Not Protection.IsLoggedIn Then
                    Exit Function
                End If
                DataPointDongle = True
            End If
        End If
        Exit Function

L0:

    End Function

    ''' <summary>
    '''  Proces the block list.
    ''' </summary>
    Private Sub ProcessBlockList()

        Dim lStop As Boolean

        On Error Resume Next

        ' COM-Library Callcenter * DATAPOINT only
        Select Case mProductCode
            Case "DP11ENT"

                ' The comparison uses the full code including the serial suffix.
                Select Case InstallationCode()

                    Case "172847926-339679440"

                        lStop = True

                End Select

        End Select

        ' In the block list.
        If lStop Then

            ' This is set by the function and excludes this code
            UnlockApplication()

        End If

    End Sub

#End Region

End Class
