''' <summary>
''' Runs licence activation as a wizard whose pages are group boxes on one form: the Next button
''' reads which page is visible, hides it and shows the next one. Online activation sends the user's
''' credentials to an activation service and hands the returned key to ProductInfo.LicenseInfo.
''' Offline activation either shows an installation code to copy out or accepts a typed or pasted
''' key. Products whose code starts with "IP10" take two nine-part keys, one for a scheduler and one
''' for a player; every other product takes one five-part key. ProductInfo must be set before the
''' form loads, because Load and every handler read language, messages and licence data from it.
''' </summary>
Public Class frmActivationWizard

    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by the caller before Show. Load and the handlers use On Error Resume Next, so if this is
    ''' Nothing each failing statement is skipped instead of raising an error.
    ''' </summary>
    Public ProductInfo As PPLICProductInfo
    ''' <summary>
    ''' The Application passed to the constructor. It supplies the OEM product name used as the
    ''' title of every message box and the OEM registration e-mail, and it is passed to License when
    ''' an unlock code is deleted.
    ''' </summary>
    Private ParentObject As Application
    ''' <summary>
    ''' Raised only on the two-key path, after both keys have been stored in LicenseInfo, and before
    ''' the unlock code is deleted.
    ''' </summary>
    Public Event iPointActivated()

    Public Sub New(ByVal value As Application)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Stored before the form can be shown, so the handlers and validators always find it set.
        ParentObject = value
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        On Error Resume Next
        ' Hide keeps the instance alive, so its fields and the currently visible page remain as
        ' they were.
        Me.Hide()
    End Sub

    Private Sub cmdCopy_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCopy.Click
        On Error Resume Next
        ' For EN, NL and DE only the bare installation code is copied. For any other language the
        ' whole result text built by setRequestKeyInfo is copied, and that text already contains
        ' the code.
        Select Case ProductInfo.mLanguage
            Case "EN", "NL", "DE"
                ' Clearing first means the clipboard ends up empty if SetText then throws on an
                ' empty string. Resume Next swallows that error.
                System.Windows.Forms.Clipboard.Clear()
                System.Windows.Forms.Clipboard.SetText(ProductInfo.LicenseInfo.InstallationCode())
            Case Else
                System.Windows.Forms.Clipboard.Clear()
                System.Windows.Forms.Clipboard.SetText(lblActivationResults.Text)
        End Select

    End Sub

  ''' <summary>
  ''' Only the first visible page in this If/ElseIf order is handled per click. Paths: type →
  ''' credentials → results for online, or type → manual type → either results (request) or key
  ''' entry → results. On the results page Next reads "OK" and hides the form.
  ''' </summary>
  Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
    On Error Resume Next

    If frmActivationType.Visible Then
      frmActivationType.Visible = False
                    If optActivateInternet.Checked Then
                        frmUserIDAndPassword.Visible = True
                        ' Next is disabled and then SetNextControl turns it back on at once if
                        ' both credential boxes already hold text, as they do after Load has
                        ' filled them in.
                        cmdNext.Enabled = False
                        SetNextControl()
                    Else
                        frmManualActivationType.Visible = True
                    End If
                ElseIf frmManualActivationType.Visible Then
                    frmManualActivationType.Visible = False
                    If optManualActivationRequest.Checked Then
                        ' Builds the request instructions into the results label. Copy is enabled
                        ' only on this path, so the text it copies for most languages is this
                        ' message.
                        setRequestKeyInfo()
                        cmdNext.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "OK")
                        frmActivationResults.Visible = True
                        cmdCopy.Enabled = True
                    Else

                        ' On the single-key layout, SetControls enables Next only when the five
                        ' key boxes hold 25 characters in total.
                        frmEnterLicenseKey.Visible = True
                    End If
                ElseIf frmEnterLicenseKey.Visible Then
                    Dim valid As Boolean
                    If ProductInfo.mProductCode.Substring(0, 4) = "IP10" Then
                        ' And, not AndAlso, so both validators always run and each can show its
                        ' own error box before the result is combined.
                        valid = ValidKeyA() And ValidKeyB()
                        If valid Then
                            ' Stored in hyphen-joined form, for example nine parts "AAAAA" …
                            ' "IIIII" become "AAAAA-…-IIIII".
                            ProductInfo.LicenseInfo.IPointSchedulersKey = txtKeyPartA1.Text + "-" + txtKeyPartA2.Text + "-" + txtKeyPartA3.Text + "-" + txtKeyPartA4.Text + "-" + txtKeyPartA5.Text + "-" + txtKeyPartA6.Text + "-" + txtKeyPartA7.Text + "-" + txtKeyPartA8.Text + "-" + txtKeyPartA9.Text
                            ProductInfo.LicenseInfo.IPointPlayersKey = txtKeyPartB1.Text + "-" + txtKeyPartB2.Text + "-" + txtKeyPartB3.Text + "-" + txtKeyPartB4.Text + "-" + txtKeyPartB5.Text + "-" + txtKeyPartB6.Text + "-" + txtKeyPartB7.Text + "-" + txtKeyPartB8.Text + "-" + txtKeyPartB9.Text
                            ' RaiseEvent runs its handlers synchronously, so they finish before
                            ' the unlock code under "AppName\Section" is deleted.
                            RaiseEvent iPointActivated()
                            Dim testLic As New License(ParentObject)
                            testLic.DeleteUnlockCode(ProductInfo.mRegistryAppName + "\" + ProductInfo.mRegistrySection)
                        End If

                    Else
                        valid = ValidKey()
                    End If
                    ' On failure the page stays as it is. The validator has already shown the
                    ' reason.
                    If valid Then

                        frmEnterLicenseKey.Visible = False

                        lblActivationResults.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10180)
                        cmdNext.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "OK")
                        frmActivationResults.Visible = True

                    End If
                ElseIf frmUserIDAndPassword.Visible Then
                    cmdNext.Enabled = False
                    ' On failure ProductActivated has already shown a message, and the credentials
                    ' page stays visible so the user can retry.
                    If ProductActivated() Then
                        frmUserIDAndPassword.Visible = False

                        lblActivationResults.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10180)
                        cmdNext.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "OK")
                        frmActivationResults.Visible = True
                    End If
                    cmdNext.Enabled = True
                ElseIf frmActivationResults.Visible Then
                    Me.Hide()
                End If

  End Sub


  ''' <summary>
  ''' Fills template message 10160. %s1 becomes the product name. %s2 becomes message 10010 with its
  ''' %s replaced by the installation code. %s3 becomes an extra line for two-key products and
  ''' nothing for all others.
  ''' </summary>
  Private Sub setRequestKeyInfo()
    On Error Resume Next

        Dim str As String

        str = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10160)

        ' The template's built-in address is replaced only when the OEM supplies a non-empty one.
        If ParentObject.OEMLicenseRegistrationEmail <> "" Then
            str = Replace(str, "registrations@vendor.example", ParentObject.OEMLicenseRegistrationEmail)
        End If
        If ProductInfo.mProductCode.Substring(0, 4) = "IP10" Then


            str = Replace(str, "%s1", "iPoint Scheduler")
            str = Replace(str, "%s2", Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10010), "%s", ProductInfo.LicenseInfo.InstallationCode()))
            ' Both cases insert the same English sentence, so the language does not change the
            ' result here.
            Select Case ProductInfo.mLanguage
                Case "EN"
                    str = Replace(str, "%s3", vbCrLf + "Afterwards you repeat the same action for iPoint Player.")
                Case Else
                    str = Replace(str, "%s3", vbCrLf + "Afterwards you repeat the same action for iPoint Player.")
            End Select

        Else
            str = Replace(str, "%s1", ParentObject.OEMProductLongName)
            str = Replace(str, "%s2", Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10010), "%s", ProductInfo.LicenseInfo.InstallationCode()))


            ' Removed so that no literal "%s3" shows in the label.
            str = Replace(str, "%s3", "")

        End If


        lblActivationResults.Text = str


  End Sub

  ''' <summary>
  ''' Expects "XXXXX-XXXXX-XXXXX-XXXXX-XXXXX". Mid is 1-based, so the starts 1, 7, 13, 19 and 25
  ''' skip the hyphens at 6, 12, 18 and 24. Text shorter than 29 characters leaves the later boxes
  ''' short or empty, because Mid past the end returns "".
  ''' </summary>
  Private Sub cmdPaste_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPaste.Click
    On Error Resume Next
    ' Cleared first so that a short clipboard value does not leave fragments of an earlier key
    ' behind. Each assignment also fires TextChanged and so SetControls.
    txtKeyPart1.Text = ""
    txtKeyPart2.Text = ""
    txtKeyPart3.Text = ""
    txtKeyPart4.Text = ""
    txtKeyPart5.Text = ""

    Dim key As String
    key = System.Windows.Forms.Clipboard.GetText()
    txtKeyPart1.Text = Mid(key, 1, 5)
    txtKeyPart2.Text = Mid(key, 7, 5)
    txtKeyPart3.Text = Mid(key, 13, 5)
    txtKeyPart4.Text = Mid(key, 19, 5)
    txtKeyPart5.Text = Mid(key, 25, 5)
  End Sub

  ''' <summary>
  ''' Only the total length is checked. For example, 5+5+5+5+5 = 25 passes, and so would 6+4+5+5+5.
  ''' ValidKey later adds four hyphens, giving 29, and repeats the same length test.
  ''' </summary>
  Private Sub SetControls()
    On Error Resume Next
    Dim key As String
    key = txtKeyPart1.Text + txtKeyPart2.Text + txtKeyPart3.Text + txtKeyPart4.Text + txtKeyPart5.Text
    If Len(key) = 25 Then
      cmdNext.Enabled = True
    Else
      cmdNext.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' All five key boxes share this handler pattern, so Next tracks every edit in any of them.
  ''' </summary>
  Private Sub txtKeyPart1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtKeyPart1.TextChanged
    On Error Resume Next
    SetControls()
  End Sub

  Private Sub txtKeyPart2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtKeyPart2.TextChanged
    On Error Resume Next
    SetControls()
  End Sub

  Private Sub txtKeyPart3_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtKeyPart3.TextChanged
    On Error Resume Next
    SetControls()
  End Sub

  Private Sub txtKeyPart4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtKeyPart4.TextChanged
    On Error Resume Next
    SetControls()
  End Sub

  Private Sub txtKeyPart5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtKeyPart5.TextChanged
    On Error Resume Next
    SetControls()
  End Sub


  ''' <summary>
  ''' Fills every caption from the message table for ProductInfo.mLanguage, shows only the first
  ''' page, chooses the one-key or two-key layout, and pre-fills the credentials.
  ''' </summary>
  Private Sub PPLICfrmActivationWizard_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
    On Error Resume Next

    cmdCancel.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "CANCEL")
    cmdNext.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "NEXT")
    cmdPaste.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "PASTE")
    cmdPasteA.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "PASTE")
    cmdPasteB.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "PASTE")


    Me.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10100)

    frmActivationType.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10101)
    optActivateInternet.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10102)
    optActivateNoInternet.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10103)

    frmUserIDAndPassword.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10110)
    lblUserName.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10111)
    lblPassword.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10112)

    frmManualActivationType.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10150)
    optManualActivationRequest.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10151)
    optManualActivationEnter.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10152)

    frmEnterLicenseKey.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10170)
    lblEnterKey1.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10172)
    lblEnterKey2.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10171)

    frmActivationResults.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10190)

    ' Exactly one page must be visible at the start, because cmdNext_Click dispatches on the first
    ' visible page it finds.
    frmActivationType.Visible = True
    frmActivationResults.Visible = False
    frmManualActivationType.Visible = False
    frmUserIDAndPassword.Visible = False
    frmEnterLicenseKey.Visible = False
        ' These values from ProductInfo are replaced a few lines below by whatever ReadIni
        ' returns.
        txtUserName.Text = ProductInfo.mUsername
        txtAPIKey.Text = ProductInfo.mPassword

        ' Two-key products hide the five single-key boxes and their paste button. All other
        ' products hide both nine-box rows and their paste buttons, so only one layout is ever
        ' visible.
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
        Dim userName As String
        Dim password As String
        ' Both lookups use the installation code and the product code, with section "Info" and
        ' keys "U1Code" and "U2Code".
        userName = ReadIni(ProductInfo.LicenseInfo.InstallationCode(), ProductInfo.mProductCode, "Info", "U1Code")
        password = ReadIni(ProductInfo.LicenseInfo.InstallationCode(), ProductInfo.mProductCode, "Info", "U2Code")
        txtUserName.Text = userName
        txtAPIKey.Text = password
        ' Filling the credential boxes runs SetNextControl, which can disable Next; the first page always offers it.
        cmdNext.Enabled = True
    End Sub

  ''' <summary>
  ''' An empty string from LicenseInfo.TestAdminOK means success. Any other text is appended to
  ''' message 10300, shown, and the function returns False.
  ''' </summary>
  Public Function TestAdminOk() As Boolean
    Dim str As String
    str = ProductInfo.LicenseInfo.TestAdminOK()
    If str <> "" Then
            MsgBox(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10300) + str, MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
      TestAdminOk = False
    Else
      TestAdminOk = True
    End If
  End Function

  ''' <summary>
  ''' Five parts plus four hyphens must make 29 characters. Because And does not short-circuit,
  ''' EnterLicenseKey is called even when the length is wrong, and both tests must pass.
  ''' </summary>
  Private Function ValidKey() As Boolean
    On Error GoTo MyError

    Dim ActLicKey As String
    ActLicKey = txtKeyPart1.Text + "-" + txtKeyPart2.Text + "-" + txtKeyPart3.Text + "-" + txtKeyPart4.Text + "-" + txtKeyPart5.Text
    With ProductInfo.LicenseInfo
      If ((Len(ActLicKey) = 29) And (.EnterLicenseKey(ActLicKey))) Then
        ValidKey = True
      Else
                MsgBox(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10181), MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
        ValidKey = False
      End If
    End With
    Exit Function

' Any runtime error becomes message 10999 with %s replaced by the error description, and the
' function returns False.
MyError:
    ActLicKey = Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10999), "%s", Err.Description)
        MsgBox(ActLicKey, MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
        ValidKey = False

    End Function

    ''' <summary>
    ''' LicenseInfo is shared state. It is re-initialized under the product code plus "SCHEDULER" so
    ''' that EnterLicenseKey checks the scheduler key, then re-initialized under the plain product
    ''' code so that later callers see the original setup.
    ''' </summary>
    Private Function ValidKeyA() As Boolean
        On Error GoTo MyError

        Dim ActLicKey As String
        ActLicKey = txtKeyPartA1.Text + "-" + txtKeyPartA2.Text + "-" + txtKeyPartA3.Text + "-" + txtKeyPartA4.Text + "-" + txtKeyPartA5.Text + "-" + txtKeyPartA6.Text + "-" + txtKeyPartA7.Text + "-" + txtKeyPartA8.Text + "-" + txtKeyPartA9.Text
        ' The key passed to EnterLicenseKey is the first five boxes joined with hyphens. This is
        ' the string the 29-character test measures.
        ActLicKey = txtKeyPartA1.Text + "-" + txtKeyPartA2.Text + "-" + txtKeyPartA3.Text + "-" + txtKeyPartA4.Text + "-" + txtKeyPartA5.Text
        With ProductInfo.LicenseInfo
            .Initialize(ProductInfo.mLanguage, ProductInfo.mProductCode + "SCHEDULER", ProductInfo.mRegistryAppName, ProductInfo.mRegistrySection, ProductInfo.mDemoPeriod, "")
            ' Both branches restore the plain-code initialization before returning.
            If ((Len(ActLicKey) = 29) And (.EnterLicenseKey(ActLicKey))) Then
                .Initialize(ProductInfo.mLanguage, ProductInfo.mProductCode, ProductInfo.mRegistryAppName, ProductInfo.mRegistrySection, ProductInfo.mDemoPeriod, "")
                ValidKeyA = True
            Else
                .Initialize(ProductInfo.mLanguage, ProductInfo.mProductCode, ProductInfo.mRegistryAppName, ProductInfo.mRegistrySection, ProductInfo.mDemoPeriod, "")
                MsgBox(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10181), MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
                ValidKeyA = False
            End If
        End With

        Exit Function

MyError:
        ActLicKey = Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10999), "%s", Err.Description)
        MsgBox(ActLicKey, MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
        ValidKeyA = False

    End Function

    ''' <summary>
    ''' Follows the same steps as ValidKeyA, using the player boxes and the "PLAYER" suffix.
    ''' </summary>
    Private Function ValidKeyB() As Boolean
        On Error GoTo MyError

        Dim ActLicKey As String
        ActLicKey = txtKeyPartB1.Text + "-" + txtKeyPartB2.Text + "-" + txtKeyPartB3.Text + "-" + txtKeyPartB4.Text + "-" + txtKeyPartB5.Text + "-" + txtKeyPartB6.Text + "-" + txtKeyPartB7.Text + "-" + txtKeyPartB8.Text + "-" + txtKeyPartB9.Text
        ActLicKey = txtKeyPartB1.Text + "-" + txtKeyPartB2.Text + "-" + txtKeyPartB3.Text + "-" + txtKeyPartB4.Text + "-" + txtKeyPartB5.Text
        With ProductInfo.LicenseInfo
            .Initialize(ProductInfo.mLanguage, ProductInfo.mProductCode + "PLAYER", ProductInfo.mRegistryAppName, ProductInfo.mRegistrySection, ProductInfo.mDemoPeriod, "")
            If ((Len(ActLicKey) = 29) And (.EnterLicenseKey(ActLicKey))) Then
                .Initialize(ProductInfo.mLanguage, ProductInfo.mProductCode, ProductInfo.mRegistryAppName, ProductInfo.mRegistrySection, ProductInfo.mDemoPeriod, "")
                ValidKeyB = True
            Else
                .Initialize(ProductInfo.mLanguage, ProductInfo.mProductCode, ProductInfo.mRegistryAppName, ProductInfo.mRegistrySection, ProductInfo.mDemoPeriod, "")
                MsgBox(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10181), MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
                ValidKeyB = False
            End If
        End With

        Exit Function

MyError:
        ActLicKey = Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10999), "%s", Err.Description)
        MsgBox(ActLicKey, MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
        ValidKeyB = False

    End Function

    ''' <summary>
    ''' Saves the typed credentials into ProductInfo, then requests a key per product from the
    ''' service and reads the first line of each reply. A reply must start with "FAILED: " or
    ''' "SUCCESS: ". A reply with neither prefix leaves the result at its default, False, and shows
    ''' no message.
    ''' </summary>
    Private Function ProductActivated() As Boolean
    Dim uri As String
    Dim licenseKey As String
    Dim iScheduler As Double
    Dim iPlayer As Double
        Try
            ProductInfo.mUsername = txtUserName.Text

            ProductInfo.mPassword = txtAPIKey.Text

            If ProductInfo.mProductCode.Substring(0, 4) <> "IP10" Then
            ' Only the user name and password are percent-escaped, for example "a&b" becomes
            ' "a%26b", so they cannot split the query. The product code and installation code are
            ' inserted as they are.
            uri = "https://activation.example/ActivateLicense.aspx?type=1&productcode=" & ProductInfo.mProductCode & "&username=" & System.Uri.EscapeDataString(txtUserName.Text) & "&password=" & System.Uri.EscapeDataString(txtAPIKey.Text) & "&computerid=" & ProductInfo.LicenseInfo.InstallationCode()
            Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            licenseKey = ValneRio_Users_Download(uri)
            ' Keeps the text before the first CR, for example "SUCCESS: KEY" & vbCrLf & "x"
            ' becomes "SUCCESS: KEY".
            If licenseKey.Contains(vbCrLf) Then
                licenseKey = licenseKey.Split(New Char() {vbCr})(0)
            End If
            Me.Cursor = System.Windows.Forms.Cursors.Default

            ' A reply shorter than eight characters makes Substring throw. The Catch below then
            ' shows message 10999 and returns False.
            If licenseKey.Substring(0, 8) = "FAILED: " Then
                licenseKey = licenseKey.Substring(8)
                MsgBox(Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10182), "%s", licenseKey), MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)

            ElseIf licenseKey.Substring(0, 9) = "SUCCESS: " Then
                ' "SUCCESS: " is nine characters, so the remainder is the key.
                licenseKey = licenseKey.Substring(9)

                ProductActivated = ProductInfo.LicenseInfo.EnterLicenseKey(licenseKey)

            End If
            Else
                ' The suffix becomes part of the product code in the query, for example "IP10"
                ' followed by the rest of the code and then "SCHEDULER".
                uri = "https://activation.example/ActivateLicense.aspx?type=1&productcode=" & ProductInfo.mProductCode & "SCHEDULER&username=" & System.Uri.EscapeDataString(txtUserName.Text) & "&password=" & System.Uri.EscapeDataString(txtAPIKey.Text) & "&computerid=" & ProductInfo.LicenseInfo.InstallationCode()
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                licenseKey = ValneRio_Users_Download(uri)
                If licenseKey.Contains(vbCrLf) Then
                    licenseKey = licenseKey.Split(New Char() {vbCr})(0)
                End If
                Me.Cursor = System.Windows.Forms.Cursors.Default

                If licenseKey.Substring(0, 8) = "FAILED: " Then
                    licenseKey = licenseKey.Substring(8)
                    MsgBox(Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10182), "%s", licenseKey), MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
                    ' A scheduler failure returns False before the player request is sent.
                    Exit Function
                ElseIf licenseKey.Substring(0, 9) = "SUCCESS: " Then
                    licenseKey = licenseKey.Substring(9)
                    ProductInfo.LicenseInfo.IPointSchedulersKey = licenseKey
                    ' Each key's number is kept so that success can be judged after both requests.
                    iScheduler = ProductInfo.LicenseInfo.GetLicenseKeyNumber(ProductInfo.mProductCode + "SCHEDULER", licenseKey)

                End If

                uri = "https://activation.example/ActivateLicense.aspx?type=1&productcode=" & ProductInfo.mProductCode & "PLAYER&username=" & System.Uri.EscapeDataString(txtUserName.Text) & "&password=" & System.Uri.EscapeDataString(txtAPIKey.Text) & "&computerid=" & ProductInfo.LicenseInfo.InstallationCode()
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                licenseKey = ValneRio_Users_Download(uri)
                If licenseKey.Contains(vbCrLf) Then
                    licenseKey = licenseKey.Split(New Char() {vbCr})(0)
                End If
                Me.Cursor = System.Windows.Forms.Cursors.Default

                If licenseKey.Substring(0, 8) = "FAILED: " Then
                    licenseKey = licenseKey.Substring(8)
                    MsgBox(Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10182), "%s", licenseKey), MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
                    Exit Function
                ElseIf licenseKey.Substring(0, 9) = "SUCCESS: " Then
                    licenseKey = licenseKey.Substring(9)
                    ProductInfo.LicenseInfo.IPointPlayersKey = licenseKey
                    iPlayer = ProductInfo.LicenseInfo.GetLicenseKeyNumber(ProductInfo.mProductCode + "PLAYER", licenseKey)

                End If



                ' Either key counts as success. For example, scheduler 0 and player 3 gives True.
                ' A reply with neither prefix leaves its number at 0.
                If iScheduler > 0 Or iPlayer > 0 Then
                    ProductActivated = True
                End If


                ' Mirrors the manual two-key path: the event fires first, then the unlock code is
                ' deleted.
                If ProductActivated Then
                    RaiseEvent iPointActivated()
                    Dim testLic As New License(ParentObject)
                    testLic.DeleteUnlockCode(ProductInfo.mRegistryAppName + "\" + ProductInfo.mRegistrySection)

                End If

            End If

        Catch ex As Exception
            ' The cursor is restored here because the exception may have skipped the reset after
            ' the download.
            Me.Cursor = System.Windows.Forms.Cursors.Default
            MsgBox(Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10999), "%s", ex.Message), MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
            ProductActivated = False
        End Try
  End Function

    ''' <summary>
    ''' Each credential box re-evaluates whether Next can be pressed.
    ''' </summary>
    Private Sub txtAPIKey_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtAPIKey.TextChanged
        SetNextControl()
    End Sub

    Private Sub txtUserName_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtUserName.TextChanged
        SetNextControl()
    End Sub
  ''' <summary>
  ''' Next is enabled only when both the user name and the API key are non-empty.
  ''' </summary>
  Private Sub SetNextControl()
    On Error Resume Next
    If Len(txtUserName.Text) > 0 And Len(txtAPIKey.Text) > 0 Then
      cmdNext.Enabled = True
    Else
      cmdNext.Enabled = False
    End If
  End Sub

    ''' <summary>
    ''' Performs single-key online activation without the wizard pages, using the given credentials.
    ''' When silent is True, no cursor change or message box is shown. The result is what
    ''' EnterLicenseKey returns, and False on failure or when the reply has no known prefix.
    ''' </summary>
    Public Function AutoActivateLicense(ByVal username As String, ByVal password As String, ByVal silent As Boolean) As Boolean
        Dim uri As String
        Dim licenseKey As String
        Try
            ProductInfo.mUsername = username

            ProductInfo.mPassword = password

            ' If(x, "") turns Nothing into an empty string, because Uri.EscapeDataString throws on
            ' Nothing.
            uri = "https://activation.example/ActivateLicense.aspx?type=1&productcode=" & ProductInfo.mProductCode & "&username=" & System.Uri.EscapeDataString(If(username, "")) & "&password=" & System.Uri.EscapeDataString(If(password, "")) & "&computerid=" & ProductInfo.LicenseInfo.InstallationCode()
            If Not silent Then Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
            licenseKey = ValneRio_Users_Download(uri)
            If licenseKey.Contains(vbCrLf) Then
                licenseKey = licenseKey.Split(New Char() {vbCr})(0)
            End If
            If Not silent Then Me.Cursor = System.Windows.Forms.Cursors.Default

            If licenseKey.Substring(0, 8) = "FAILED: " Then
                licenseKey = licenseKey.Substring(8)
                If Not silent Then MsgBox(Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10182), "%s", licenseKey), MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)

            ElseIf licenseKey.Substring(0, 9) = "SUCCESS: " Then
                licenseKey = licenseKey.Substring(9)

                ' Keeps the same order as ProductActivated: the reply is trimmed to one line, the
                ' prefix is stripped, and the key goes to EnterLicenseKey.
                AutoActivateLicense = ProductInfo.LicenseInfo.EnterLicenseKey(licenseKey)

            End If
        Catch ex As Exception
            If Not silent Then Me.Cursor = System.Windows.Forms.Cursors.Default
            licenseKey = Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10999), "%s", ex.Message)
            If Not silent Then MsgBox(licenseKey, MsgBoxStyle.Exclamation, ParentObject.OEMProductLongName)
            AutoActivateLicense = False
        End Try
    End Function

    ''' <summary>
    ''' Splits the clipboard text on hyphens into the nine scheduler boxes. With fewer than nine
    ''' pieces, the first missing index throws and Resume Next skips each such assignment, so those
    ''' boxes stay empty from the clearing above. Pieces beyond the ninth are ignored.
    ''' </summary>
    Private Sub cmdPasteA_Click(sender As Object, e As EventArgs) Handles cmdPasteA.Click
        On Error Resume Next
        txtKeyPartA1.Text = ""
        txtKeyPartA2.Text = ""
        txtKeyPartA3.Text = ""
        txtKeyPartA4.Text = ""
        txtKeyPartA5.Text = ""
        txtKeyPartA6.Text = ""
        txtKeyPartA7.Text = ""
        txtKeyPartA8.Text = ""
        txtKeyPartA9.Text = ""
        Dim key As String
        key = System.Windows.Forms.Clipboard.GetText()
        Dim sa() As String
        sa = key.Split("-"c)
        txtKeyPartA1.Text = sa(0)
        txtKeyPartA2.Text = sa(1)
        txtKeyPartA3.Text = sa(2)
        txtKeyPartA4.Text = sa(3)
        txtKeyPartA5.Text = sa(4)
        txtKeyPartA6.Text = sa(5)
        txtKeyPartA7.Text = sa(6)
        txtKeyPartA8.Text = sa(7)
        txtKeyPartA9.Text = sa(8)

    End Sub

    ''' <summary>
    ''' Same as cmdPasteA, but fills the nine player boxes.
    ''' </summary>
    Private Sub cmdPasteB_Click(sender As Object, e As EventArgs) Handles cmdPasteB.Click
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
        Dim key As String
        key = System.Windows.Forms.Clipboard.GetText()
        Dim sa() As String
        sa = key.Split("-"c)
        txtKeyPartB1.Text = sa(0)
        txtKeyPartB2.Text = sa(1)
        txtKeyPartB3.Text = sa(2)
        txtKeyPartB4.Text = sa(3)
        txtKeyPartB5.Text = sa(4)
        txtKeyPartB6.Text = sa(5)
        txtKeyPartB7.Text = sa(6)
        txtKeyPartB8.Text = sa(7)
        txtKeyPartB9.Text = sa(8)

    End Sub

End Class
