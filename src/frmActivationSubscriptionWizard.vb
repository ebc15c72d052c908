' Runs a paged license-activation wizard in which several group panels share one form, and
' whichever panel is visible is the current step. The Next handler reads that visible panel, hides
' it and shows the next one, so Load must first leave only the activation-type panel visible.
' Online activation sends the user name, API key, product code and computer key to a subscription
' service. Manual activation either shows a request text for the user to send on, or validates
' typed keys through the shared ProductInfo.LicenseInfo object. Product codes starting with "IP10"
' use two nine-box key sets; all other codes use one five-box key.
Option Strict Off
Option Explicit On
Imports System.Windows.Forms

Public Class frmActivationSubscriptionWizard
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by the caller before the form is shown, because Load and nearly every handler read it
    ''' without a null check; LicenseInfo is one shared object that the key validators re-initialize
    ''' in turn.
    ''' </summary>
    Public ProductInfo As PPLICProductInfo
    ''' <summary>
    ''' The Application object from the constructor; it supplies the OEM product name used as the
    ''' message box title, the optional OEM registration email, and the argument for License.
    ''' </summary>
    Dim ParentObject As Application

    ''' <summary>
    ''' Raised only on the "IP10" manual path, after both the A and B key sets validate and before
    ''' the unlock code is deleted.
    ''' </summary>
    Public Event iPointActivated()

    Public Sub New(ByVal value As Application)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ParentObject = value

        ' ServicePointManager settings are process-wide, so TLS 1.2 and Expect: 100-continue apply
        ' to every later web request in the process, not just this wizard's.
        System.Net.ServicePointManager.Expect100Continue = True
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12

    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Under On Error Resume Next a clipboard failure is skipped silently and the button simply
    ''' does nothing.
    ''' </summary>
    Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
        On Error Resume Next
        'Copy the resultes to the clibboard
        Select Case ProductInfo.mLanguage

            ' For these three languages only the raw computer key is copied. Any other language
            ' copies the whole request text shown in the results label.
            Case "EN", "NL", "DE"
                System.Windows.Forms.Clipboard.Clear()
                System.Windows.Forms.Clipboard.SetText(ProductInfo.LicenseInfo.LicenseKeyV2())

            Case Else
                System.Windows.Forms.Clipboard.Clear()
                System.Windows.Forms.Clipboard.SetText(lblActivationResults.Text)
        End Select
    End Sub

    ''' <summary>
    ''' The flow is: activation type, then either credentials, online activation and results, or the
    ''' manual type page. The manual type page leads either to request text on the results page or
    ''' to key entry, validation and results. Next on the results page hides the form. The If/ElseIf
    ''' order matters only because exactly one panel should be visible at a time.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
        On Error Resume Next

        'Where am I in the wizard?
        If frmActivationType.Visible = True Then


            'User is on method to activate page. So, if activation with internet then show the user name and API key page
            'If not then show the enter manual key
            frmActivationType.Visible = False
            ' Next is disabled first, and SetNextControl then turns it back on at once if the user
            ' name and API key are already prefilled.
            If optActivateInternet.Checked = True Then
                'User is going to activate  with the internet
                frmUserIDAndPassword.Visible = True
                cmdNext.Enabled = False
                SetNextControl()
            Else
                'Show the enter key form
                frmManualActivationType.Visible = True
            End If

        ElseIf frmManualActivationType.Visible = True Then

            'User is at how to activate page
            frmManualActivationType.Visible = False
            ' The request branch shows the results panel with the request text and enables Copy.
            ' It does not validate any key.
            If optManualActivationRequest.Checked = True Then

                setRequestKeyInfo()

                '---------------------------------------------------------------------------------------------
                ' Show the request key info to the user

                cmdNext.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "OK")
                frmActivationResults.Visible = True
                cmdCopy.Enabled = True

            Else

                frmEnterLicenseKey.Visible = True

            End If

        ElseIf Me.frmEnterLicenseKey.Visible = True Then
            '------------------------------------------------------------
            'Enter the code provided by the suppier
            '------------------------------------------------------------

            Dim IsValidKey As Boolean

            ' The first four characters of the product code choose the key layout. "IP10" needs
            ' both A and B sets to pass, and because VB And does not short-circuit, both
            ' validators run and each can show its own error box.
            If ProductInfo.mProductCode.Substring(0, 4) = "IP10" Then
                IsValidKey = ValidKeyA() And ValidKeyB()
                If IsValidKey Then
                    ' The nine boxes are rejoined with dashes and stored on LicenseInfo. For
                    ' example, parts "a" to "i" become "a-b-c-d-e-f-g-h-i".
                    ProductInfo.LicenseInfo.IPointSchedulersKey = txtKeyPartA1.Text & "-" & txtKeyPartA2.Text & "-" & txtKeyPartA3.Text & "-" & txtKeyPartA4.Text & "-" & txtKeyPartA5.Text & "-" & txtKeyPartA6.Text & "-" & txtKeyPartA7.Text & "-" & txtKeyPartA8.Text & "-" & txtKeyPartA9.Text
                    ProductInfo.LicenseInfo.IPointPlayersKey = txtKeyPartB1.Text & "-" & txtKeyPartB2.Text & "-" & txtKeyPartB3.Text & "-" & txtKeyPartB4.Text & "-" & txtKeyPartB5.Text & "-" & txtKeyPartB6.Text & "-" & txtKeyPartB7.Text & "-" & txtKeyPartB8.Text & "-" & txtKeyPartB9.Text
                    RaiseEvent iPointActivated()
                    'We need to delete the unlock code
                    Dim Lics As New License(ParentObject)
                    ' The unlock code is removed from the registry path formed as AppName\Section.
                    Lics.DeleteUnlockCode(ProductInfo.mRegistryAppName & "\" & ProductInfo.mRegistrySection)
                End If
            Else
                IsValidKey = ValidKey()
            End If

            ' On failure the key panel stays visible, so the user can correct the key and press
            ' Next again. The validators have already shown the reason.
            If IsValidKey = True Then
                'Close the screen
                Me.frmEnterLicenseKey.Visible = False

                lblActivationResults.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10180)
                cmdNext.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "OK")
                frmActivationResults.Visible = True
            End If

        ElseIf frmUserIDAndPassword.Visible = True Then

            cmdNext.Enabled = False
            ' On failure ProductActivated has already shown a message, and the credentials panel
            ' stays visible so the user can retry.
            If ProductActivated() Then
                frmUserIDAndPassword.Visible = False
                lblActivationResults.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 12011)
                cmdNext.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "OK")
                frmActivationResults.Visible = True
            End If
            cmdNext.Enabled = True

        ElseIf frmActivationResults.Visible = True Then

            Me.Hide()

        End If
    End Sub

    ''' <summary>
    ''' Builds the manual-request text from template 10160. %s1 becomes a product name, %s2 becomes
    ''' message 10010 with its own %s replaced by the computer key, and %s3 becomes an extra line or
    ''' nothing.
    ''' </summary>
    Private Sub setRequestKeyInfo()
        On Error Resume Next

        Dim ActMsg As String
        ActMsg = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10160)

        'If the OEM reg email is set then, replace the default email with the oem's
        If ParentObject.OEMLicenseRegistrationEmail <> "" Then
            ' The default registration address in the template is swapped for the OEM address only
            ' when the OEM address is non-empty.
            ActMsg = Replace(ActMsg, "registrations@vendor.example", ParentObject.OEMLicenseRegistrationEmail)
        End If

        If ProductInfo.mProductCode.Substring(0, 4) = "IP10" Then
            ActMsg = Replace(ActMsg, "%s1", "iPoint Scheduler")
            ' The inner Replace acts on message 10010 alone, so its "%s" never touches the %s1 or
            ' %s3 markers in ActMsg.
            ActMsg = Replace(ActMsg, "%s2", Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10010), "%s", CType(ProductInfo.LicenseInfo.LicenseKeyV2(), String)))
            Select Case ProductInfo.mLanguage
                Case "EN"
                    ActMsg = Replace(ActMsg, "%s3", vbNewLine + "Afterwards you repeat the same action for iPoint Player.")
                Case Else
                    ActMsg = Replace(ActMsg, "%s3", vbNewLine + "Afterwards you repeat the same action for iPoint Player.")
            End Select

        Else
            ActMsg = Replace(ActMsg, "%s1", ParentObject.OEMProductLongName)
            ActMsg = Replace(ActMsg, "%s2", Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10010), "%s", CType(ProductInfo.LicenseInfo.LicenseKeyV2(), String)))
            ' %s3 is cleared so the raw marker does not appear in the text shown for non-"IP10"
            ' products.
            ActMsg = Replace(ActMsg, "%s3", "")
        End If


        lblActivationResults.Text = ActMsg
    End Sub

    ''' <summary>
    ''' Clears the five key boxes, then fills them from the clipboard.
    ''' </summary>
    Private Sub cmdPaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPaste.Click
        On Error Resume Next
        'remove any user key
        txtKeyPart1.Text = ""
        txtKeyPart2.Text = ""
        txtKeyPart3.Text = ""
        txtKeyPart4.Text = ""
        txtKeyPart5.Text = ""

        'Paste the users private key from the clibboard

        Dim ClipBoardText As String
        ClipBoardText = Clipboard.GetText()

        ' Mid takes five characters starting at 1, 7, 13, 19 and 25, which skips the dashes at 6,
        ' 12, 18 and 24. For example, "AAAAA-BBBBB-CCCCC-DDDDD-EEEEE" fills the boxes with AAAAA
        ' to EEEEE. Shorter clipboard text leaves the later boxes empty.
        txtKeyPart1.Text = Mid(ClipBoardText, 1, 5)
        txtKeyPart2.Text = Mid(ClipBoardText, 7, 5)
        txtKeyPart3.Text = Mid(ClipBoardText, 13, 5)
        txtKeyPart4.Text = Mid(ClipBoardText, 19, 5)
        txtKeyPart5.Text = Mid(ClipBoardText, 25, 5)

    End Sub

    ''' <summary>
    ''' Enables Next only when the typed key text is exactly 25 characters long. That is five boxes
    ''' of five characters each, with no dashes typed. The check works off whichever control has
    ''' focus.
    ''' </summary>
    Private Sub SetControls()
        On Error Resume Next

        Dim Name As String
        Dim EnteredText As String

        Name = Me.ActiveControl.Name

        If (Name = "txtKeyPart1") Or (Name = "txtKeyPart2") Or (Name = "txtKeyPart3") Or (Name = "txtKeyPart4") Or (Name = "txtKeyPart5") Or (Name = "cmdPaste") Then
            EnteredText = txtKeyPart1.Text & txtKeyPart2.Text & txtKeyPart3.Text & txtKeyPart4.Text & txtKeyPart5.Text
        ElseIf (Name = "txtUserName") Then
            ' If focus is on any control not listed above, EnteredText stays empty, its length is
            ' 0, and Next is disabled.
            EnteredText = txtUserName.Text
        End If

        If Len(EnteredText) = 25 Then cmdNext.Enabled = True Else cmdNext.Enabled = False


    End Sub

    ''' <summary>
    ''' Each of the five key-box handlers re-runs the same length check after every edit.
    ''' </summary>
    Private Sub txtKeyPart1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtKeyPart1.TextChanged
        On Error Resume Next
        Call SetControls()
    End Sub

    Private Sub txtKeyPart2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtKeyPart2.TextChanged
        On Error Resume Next
        Call SetControls()
    End Sub

    Private Sub txtKeyPart3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtKeyPart3.TextChanged
        On Error Resume Next
        Call SetControls()
    End Sub

    Private Sub txtKeyPart4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtKeyPart4.TextChanged
        On Error Resume Next
        Call SetControls()
    End Sub

    Private Sub txtKeyPart5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtKeyPart5.TextChanged
        On Error Resume Next
        Call SetControls()
    End Sub

    ''' <summary>
    ''' Fills every caption from the message tables in the current language, shows only the first
    ''' panel, and prefills the credentials. It then hides whichever key layout, one set or two,
    ''' does not match the product code. Any failure is skipped silently because of On Error Resume
    ''' Next.
    ''' </summary>
    Private Sub PPLICfrmActivationWizard_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        '--------------------------------------------------------------------------
        'Set the captions
        '--------------------------------------------------------------------------


        cmdCancel.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "CANCEL")
        cmdNext.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "NEXT")
        cmdPaste.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "PASTE")
        cmdPasteA.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "PASTE")
        cmdPasteB.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "PASTE")

        Me.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10100)

        ' User is going how to activate the software
        frmActivationType.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10101)
        optActivateInternet.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10102)
        optActivateNoInternet.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10103)

        ' User is asked for user name and API Kkey
        frmUserIDAndPassword.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 11003)
        lblUserName.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10111)
        lblPassword.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 11000)
        lblProductCode.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 11001)
        lblComputerKey.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 11002)
        lblMoreInfo.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 11004)
        ButtonVisitAPIKeys.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 11005)
        TextBoxProductCode.Text = ProductInfo.mProductCode
        ' The computer key is shown read-only on the credentials page so the user can see what
        ' will be sent with the activation.
        TextBoxComputerKey.Text = ProductInfo.LicenseInfo.LicenseKeyV2()

        ' Manual activation of the product
        frmManualActivationType.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10150)
        optManualActivationRequest.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10151)
        optManualActivationEnter.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10152)

        ' User is going enter an activation code.
        frmEnterLicenseKey.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10170)
        lblEnterKey1.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10172)
        lblEnterKey2.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10171)

        ' Activation results
        frmActivationResults.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10190)

        ' Only show the fisrt Itab
        frmActivationType.Visible = True
        ' Every other panel is hidden here because cmdNext_Click finds the current step by
        ' checking which panel is visible.
        frmActivationResults.Visible = False
        frmManualActivationType.Visible = False
        frmUserIDAndPassword.Visible = False
        frmEnterLicenseKey.Visible = False

        '---------------------------------------------------------------------------
        ' Preset some of the datafields
        '---------------------------------------------------------------------------
        txtUserName.Text = ProductInfo.mUsername
        txtAPIKey.Text = ProductInfo.mPassword
        ' Filling the credential boxes runs SetNextControl, which can disable Next; the first page always offers it.
        cmdNext.Enabled = True

        ' For "IP10" codes the single five-box key row and its paste button are hidden. For all
        ' other codes the two nine-box rows and their paste buttons are hidden.
        If ProductInfo.mProductCode.Substring(0, 4) = "IP10" Then
            lblEnterKey2.Visible = False
            txtKeyPart1.Visible = False
            txtKeyPart2.Visible = False
            txtKeyPart3.Visible = False
            txtKeyPart4.Visible = False
            txtKeyPart5.Visible = False
            lblEnterKeyA1.Text = "iPoint Scheduler"
            lblEnterKeyB1.Text = "iPoint Player"
            cmdPaste.Visible = False
        Else
            lblEnterKeyA1.Visible = False
            txtKeyPartA1.Visible = False
            txtKeyPartA2.Visible = False
            txtKeyPartA3.Visible = False
            txtKeyPartA4.Visible = False
            txtKeyPartA5.Visible = False
            txtKeyPartA6.Visible = False
            txtKeyPartA7.Visible = False
            txtKeyPartA8.Visible = False
            txtKeyPartA9.Visible = False
            cmdPasteA.Visible = False
            lblEnterKeyB1.Visible = False
            txtKeyPartB1.Visible = False
            txtKeyPartB2.Visible = False
            txtKeyPartB3.Visible = False
            txtKeyPartB4.Visible = False
            txtKeyPartB5.Visible = False
            txtKeyPartB6.Visible = False
            txtKeyPartB7.Visible = False
            txtKeyPartB8.Visible = False
            txtKeyPartB9.Visible = False
            cmdPasteB.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' An empty string from LicenseClient.TestAdminOK means the check passed. Any other text is
    ''' appended to message 10300 and shown, and the function returns False.
    ''' </summary>
    Function TestAdminOk() As Boolean
        Dim Lic As LicenseClient

        Dim TempStr As String
        'Test if we have rights to write to the registry
        Lic = ProductInfo.LicenseInfo
        TempStr = Lic.TestAdminOK()
        If Not TempStr = "" Then
            MsgBox(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10300) & TempStr, MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
            TestAdminOk = False
        Else
            TestAdminOk = True
        End If
    End Function

    ''' <summary>
    ''' Joins the five boxes with dashes and requires a total length of 29, which is 25 key
    ''' characters plus four dashes. The key is then handed to EnterLicenseKey. Because And is not
    ''' short-circuiting, EnterLicenseKey is called even when the length is wrong.
    ''' </summary>
    Private Function ValidKey() As Boolean
        'Does the activation code work

        On Error GoTo EndError

        Dim TempStr As String
        Dim IsOk As Boolean
        'Enable one activation key validation
        TempStr = txtKeyPart1.Text & "-" & txtKeyPart2.Text & "-" & txtKeyPart3.Text & "-" & txtKeyPart4.Text & "-" & txtKeyPart5.Text

        With ProductInfo.LicenseInfo
            If (Len(TempStr) = 29) And (.EnterLicenseKey(TempStr)) Then
                ValidKey = True
            Else
                MsgBox(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10181), MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
                ValidKey = False
            End If
        End With

        Exit Function

EndError:
        ' Any exception is reported by putting its description into message 10999, and the
        ' function returns False.
        TempStr = Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10999), "%s", Err.Description)
        MsgBox(TempStr, MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
        ValidKey = False
    End Function

    ''' <summary>
    ''' Validates the A key set against a variant of the product whose code is the product code plus
    ''' "SCHEDULER". The shared LicenseInfo is re-initialized for that variant before the check.
    ''' </summary>
    Private Function ValidKeyA() As Boolean
        'Does the activation code work

        On Error GoTo EndError

        Dim TempStr As String
        Dim IsOk As Boolean
        'Enable one activation key validation
        TempStr = txtKeyPartA1.Text & "-" & txtKeyPartA2.Text & "-" & txtKeyPartA3.Text & "-" & txtKeyPartA4.Text & "-" & txtKeyPartA5.Text & "-" & txtKeyPartA6.Text & "-" & txtKeyPartA7.Text & "-" & txtKeyPartA8.Text & "-" & txtKeyPartA9.Text

        TempStr = txtKeyPartA1.Text & "-" & txtKeyPartA2.Text & "-" & txtKeyPartA3.Text & "-" & txtKeyPartA4.Text & "-" & txtKeyPartA5.Text

        With ProductInfo.LicenseInfo

            'First we need to test the licens key as weview
            .Initialize(ProductInfo.mLanguage, ProductInfo.mProductCode & "SCHEDULER", ProductInfo.mRegistryAppName, ProductInfo.mRegistrySection, ProductInfo.mDemoPeriod, "")

            If (Len(TempStr) = 29) And (.EnterLicenseKey(TempStr)) Then
                ' LicenseInfo is re-initialized with the plain product code on both the success
                ' and failure branches, so later calls see the base product again.
                .Initialize(ProductInfo.mLanguage, ProductInfo.mProductCode, ProductInfo.mRegistryAppName, ProductInfo.mRegistrySection, ProductInfo.mDemoPeriod, "")
                ValidKeyA = True
            Else
                .Initialize(ProductInfo.mLanguage, ProductInfo.mProductCode, ProductInfo.mRegistryAppName, ProductInfo.mRegistrySection, ProductInfo.mDemoPeriod, "")
                MsgBox(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10181), MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
                ValidKeyA = False
            End If
        End With

        Exit Function

EndError:
        TempStr = Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10999), "%s", Err.Description)
        MsgBox(TempStr, MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
        ValidKeyA = False
    End Function

    ''' <summary>
    ''' Works like ValidKeyA, but checks the B boxes against the product code plus "PLAYER".
    ''' </summary>
    Private Function ValidKeyB() As Boolean
        'Does the activation code work

        On Error GoTo EndError

        Dim TempStr As String
        Dim IsOk As Boolean
        'Enable one activation key validation
        TempStr = txtKeyPartB1.Text & "-" & txtKeyPartB2.Text & "-" & txtKeyPartB3.Text & "-" & txtKeyPartB4.Text & "-" & txtKeyPartB5.Text & "-" & txtKeyPartB6.Text & "-" & txtKeyPartB7.Text & "-" & txtKeyPartB8.Text & "-" & txtKeyPartB9.Text

        TempStr = txtKeyPartB1.Text & "-" & txtKeyPartB2.Text & "-" & txtKeyPartB3.Text & "-" & txtKeyPartB4.Text & "-" & txtKeyPartB5.Text

        With ProductInfo.LicenseInfo

            'First we need to test the licens key as weview
            .Initialize(ProductInfo.mLanguage, ProductInfo.mProductCode & "PLAYER", ProductInfo.mRegistryAppName, ProductInfo.mRegistrySection, ProductInfo.mDemoPeriod, "")

            If (Len(TempStr) = 29) And (.EnterLicenseKey(TempStr)) Then
                ' Restores the base product initialization on both branches, matching ValidKeyA.
                .Initialize(ProductInfo.mLanguage, ProductInfo.mProductCode, ProductInfo.mRegistryAppName, ProductInfo.mRegistrySection, ProductInfo.mDemoPeriod, "")
                ValidKeyB = True
            Else
                .Initialize(ProductInfo.mLanguage, ProductInfo.mProductCode, ProductInfo.mRegistryAppName, ProductInfo.mRegistrySection, ProductInfo.mDemoPeriod, "")
                MsgBox(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10181), MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
                ValidKeyB = False
            End If
        End With

        Exit Function

EndError:
        TempStr = Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10999), "%s", Err.Description)
        MsgBox(TempStr, MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
        ValidKeyB = False
    End Function

    ''' <summary>
    ''' Calls the subscription service with the user name, API key, product code and computer key.
    ''' If the call returns normally, activation is treated as successful.
    ''' </summary>
    Private Function ProductActivated() As Boolean
        'Activate the product with your Api Key and Subscriptionlicens code
        Try

            ' The wait cursor is shown while the call blocks the UI thread. It is reset on the
            ' success path and in both Catch blocks.
            Cursor = System.Windows.Forms.Cursors.WaitCursor

            Dim SubScriptionClient As New Subscriptions
            Try
                SubScriptionClient.ActivateSubscription(txtUserName.Text, txtAPIKey.Text, ProductInfo.mProductCode, ProductInfo.LicenseInfo.LicenseKeyV2)
                ProductActivated = True
            Catch ex As Exception
                Cursor = System.Windows.Forms.Cursors.Default
                ProductActivated = False
                MsgBox(Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10182), "%s", ex.Message), MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
            End Try

            Cursor = System.Windows.Forms.Cursors.Default

        Catch ex As Exception
            Me.Cursor = System.Windows.Forms.Cursors.Default
            MsgBox(Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10999), "%s", ex.Message), MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
            ProductActivated = False
        End Try

    End Function
    ''' <summary>
    ''' Each edit of either credential box re-checks whether Next may be enabled.
    ''' </summary>
    Private Sub txtAPIKey_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAPIKey.TextChanged
        SetNextControl()
    End Sub

    Private Sub txtUserName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUserName.TextChanged
        SetNextControl()
    End Sub

    ''' <summary>
    ''' Next is enabled only when both the user name and the API key are non-empty. Whitespace
    ''' counts as content.
    ''' </summary>
    Private Sub SetNextControl()
        On Error Resume Next

        If (Len(txtUserName.Text) > 0) And (Len(txtAPIKey.Text) > 0) Then
            cmdNext.Enabled = True
        Else
            cmdNext.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Clears the nine A boxes, then splits the clipboard text on "-". For example,
    ''' "1-2-3-4-5-6-7-8-9" fills A1 to A9.
    ''' </summary>
    Private Sub cmdPasteA_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPasteA.Click
        On Error Resume Next
        'remove any user key
        txtKeyPartA1.Text = ""
        txtKeyPartA2.Text = ""
        txtKeyPartA3.Text = ""
        txtKeyPartA4.Text = ""
        txtKeyPartA5.Text = ""
        txtKeyPartA6.Text = ""
        txtKeyPartA7.Text = ""
        txtKeyPartA8.Text = ""
        txtKeyPartA9.Text = ""

        'Paste the users private key from the clibboard

        Dim ClipBoardText As String
        ClipBoardText = Clipboard.GetText()

        Dim ClipBoardWords As String()
        ClipBoardWords = ClipBoardText.Split("-")

        ' If the split gives fewer than nine parts, the missing indexes throw, Resume Next skips
        ' those lines, and the remaining boxes stay empty. Parts beyond the ninth are ignored.
        txtKeyPartA1.Text = ClipBoardWords(0)
        txtKeyPartA2.Text = ClipBoardWords(1)
        txtKeyPartA3.Text = ClipBoardWords(2)
        txtKeyPartA4.Text = ClipBoardWords(3)
        txtKeyPartA5.Text = ClipBoardWords(4)
        txtKeyPartA6.Text = ClipBoardWords(5)
        txtKeyPartA7.Text = ClipBoardWords(6)
        txtKeyPartA8.Text = ClipBoardWords(7)
        txtKeyPartA9.Text = ClipBoardWords(8)
    End Sub


    ''' <summary>
    ''' Same as cmdPasteA_Click, but for the B boxes.
    ''' </summary>
    Private Sub cmdPasteB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPasteB.Click
        On Error Resume Next

        txtKeyPartB1.Text = ""
        txtKeyPartB2.Text = ""
        txtKeyPartB3.Text = ""
        txtKeyPartB4.Text = ""
        txtKeyPartB5.Text = ""
        txtKeyPartB6.Text = ""
        txtKeyPartB7.Text = ""
        txtKeyPartB8.Text = ""
        txtKeyPartB9.Text = ""

        'Paste the users private key from the clibboard
        Dim ClipBoardText As String
        ClipBoardText = Clipboard.GetText()

        Dim ClipBoardWords As String()
        ClipBoardWords = ClipBoardText.Split("-")

        txtKeyPartB1.Text = ClipBoardWords(0)
        txtKeyPartB2.Text = ClipBoardWords(1)
        txtKeyPartB3.Text = ClipBoardWords(2)
        txtKeyPartB4.Text = ClipBoardWords(3)
        txtKeyPartB5.Text = ClipBoardWords(4)
        txtKeyPartB6.Text = ClipBoardWords(5)
        txtKeyPartB7.Text = ClipBoardWords(6)
        txtKeyPartB8.Text = ClipBoardWords(7)
        txtKeyPartB9.Text = ClipBoardWords(8)
    End Sub

    ''' <summary>
    ''' Opens the fixed account API-keys page in the user's browser. Errors are ignored.
    ''' </summary>
    Private Sub ButtonVisitAPIKeys_Click(sender As Object, e As EventArgs) Handles ButtonVisitAPIKeys.Click
        On Error Resume Next

        Dim OpenUrl As String = "https://www.vendor.example/my-account/api-keys/"

        Website.OpenInBrowser(OpenUrl)


    End Sub

    ''' <summary>
    ''' Loads the proxy settings from the INI "Proxy" section into a proxy dialog, and writes all
    ''' six values back only if the user presses OK. The final Boolean argument is True only for
    ''' Password, on both read and write.
    ''' </summary>
    Private Sub ButtonProxy_Click(sender As Object, e As EventArgs) Handles ButtonProxy.Click
        On Error Resume Next

        Dim objProxy As New frmProxy
        With objProxy
            Dim val As Object
            val = IniSettingsReadIni("Proxy", "UseProxy", False)
            If val IsNot Nothing Then
                ' UseProxy is set only for a non-empty stored value, so a missing entry leaves the
                ' dialog's default in place.
                If val <> "" Then .UseProxy = CBool(val)
            End If
            .ProxyServer = IniSettingsReadIni("Proxy", "ProxyServer", False)
            val = IniSettingsReadIni("Proxy", "ProxyPort", False)
            If val IsNot Nothing Then
                ' The port is applied only when the stored value is numeric, and it is passed to
                ' the dialog as a string.
                If IsNumeric(val) Then .ProxyPort = CStr(val)
            End If
            val = IniSettingsReadIni("Proxy", "ProxyAuthentication", False)
            If val IsNot Nothing Then
                If val <> "" Then .ProxyAuthentication = CBool(val)
            End If
            .Username = IniSettingsReadIni("Proxy", "Username", False)
            .Password = IniSettingsReadIni("Proxy", "Password", True)
        End With

        If objProxy.ShowDialog() = Windows.Forms.DialogResult.OK Then
            IniSettingsWriteIni("Proxy", "UseProxy", CStr(objProxy.UseProxy), False)
            IniSettingsWriteIni("Proxy", "ProxyServer", objProxy.ProxyServer, False)
            IniSettingsWriteIni("Proxy", "ProxyPort", objProxy.ProxyPort, False)
            IniSettingsWriteIni("Proxy", "ProxyAuthentication", CStr(objProxy.ProxyAuthentication), False)
            IniSettingsWriteIni("Proxy", "Username", objProxy.Username, False)
            IniSettingsWriteIni("Proxy", "Password", objProxy.Password, True)
        End If

        ' The dialog is disposed after use whatever result it returned.
        objProxy.Dispose()
        objProxy = Nothing

    End Sub

End Class
