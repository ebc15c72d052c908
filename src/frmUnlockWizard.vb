''' <summary>
''' Walks the user through releasing a product license, showing one group box at a time: a warning,
''' a choice of deactivation method, a credentials page for the online route and a results page.
''' cmdNext_Click moves between pages by testing which box is visible, so it relies on only one
''' being visible at a time, as the Load handler arranges. The online route calls
''' ProductDeactivated, which contacts the license server and unlocks locally on success. The
''' offline route calls SetUnlockInfo, which unlocks locally and shows codes for the user to copy.
''' ProductInfo must be assigned before the form loads, since every caption and code comes from it.
''' </summary>
Public Class frmUnlockWizard

    ''' <summary>
    ''' Supplies the language, messages, credentials and license object for the whole form. The
    ''' caller assigns it after construction and before the form is shown.
    ''' </summary>
    Public ProductInfo As PPLICProductInfo
    Private unlcode As String

    ''' <summary>
    ''' Used only for the caption of the message boxes this form raises.
    ''' </summary>
    Private ParentObj As Application

    ''' <summary>
    ''' Raised only on the IP10 route, after the player part has been deactivated on the server and
    ''' unlocked locally.
    ''' </summary>
    Public Event iPointDeactivated()

    Public Sub New(ParentObject As Application)
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ParentObj = ParentObject

    End Sub

    Private Sub cmdCancel_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdCancel.Click
        On Error Resume Next

        Me.Hide()

        Return

    End Sub

    ''' <summary>
    ''' Copies the results text, such as the offline unlock codes, so the user can paste it
    ''' elsewhere.
    ''' </summary>
    Private Sub cmdCopy_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdCopy.Click
        On Error Resume Next

        Clipboard.Clear()
        Clipboard.SetText(lblDeactivationResults.Text)

        Return

    End Sub

    ''' <summary>
    ''' Pages are tested in display order, so each click advances exactly one step. The offline
    ''' choice skips the credentials page. On the results page the same button closes the form.
    ''' </summary>
    Private Sub cmdNext_Click(eventSender As Object, eventArgs As EventArgs) Handles cmdNext.Click
        On Error Resume Next

        If frmWarning.Visible = True Then

            frmWarning.Visible = False
            frmDeactivationType.Visible = True

        ElseIf frmDeactivationType.Visible = True Then

            frmDeactivationType.Visible = False

            If optDeactivateInternet.Checked = True Then

                frmUserIDAndPassword.Visible = True
                ' Next starts disabled here, and SetNextControl then enables it only if both
                ' credential boxes already hold text, for example when they were prefilled on
                ' load.
                cmdNext.Enabled = False
                SetNextControl()

            Else

                SetUnlockInfo()

                cmdNext.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "OK")

                frmDeactivationResults.Visible = True
                cmdCopy.Enabled = True

            End If

        ElseIf frmUserIDAndPassword.Visible = True Then

            ' Disabled during the server requests so a second click cannot start another
            ' deactivation. It is enabled again afterwards whatever the outcome, so a failed
            ' attempt stays on the credentials page and can be retried.
            cmdNext.Enabled = False

            If ProductDeactivated() Then

                frmUserIDAndPassword.Visible = False

                lblDeactivationResults.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10280)

                cmdNext.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "OK")

                frmDeactivationResults.Visible = True

            End If

            cmdNext.Enabled = True

        ElseIf frmDeactivationResults.Visible = True Then

            Me.Hide()

        End If

        Return

    End Sub

    ''' <summary>
    ''' Unlocks locally first, then fills the results template 10260, whose %s1, %s2 and %s3
    ''' placeholders take the product name, an installation code message and an unlock code message.
    ''' </summary>
    Private Sub SetUnlockInfo()
        On Error Resume Next

        Dim s As String

        ' The return value is ignored here; the codes shown below are read from LicenseInfo
        ' afterwards.
        ProductInfo.LicenseInfo.UnlockApplication()

        s = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10260)

        ' IP10 codes show the current InstallationCode and add a sentence telling the user to
        ' repeat the action for the player. Other products show PreviousInstallationCode instead.
        If ProductInfo.mProductCode.Substring(0, 4) = "IP10" Then

            s = Replace(s, "%s1", "iPoint Scheduler")
            s = Replace(s, "%s2", Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10010), "%s", ProductInfo.LicenseInfo.InstallationCode))

            Select Case ProductInfo.mLanguage
                Case "EN"
                    s = Replace(s, "%s3", Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10009), "%s", ProductInfo.LicenseInfo.UnlockCode(False)) & vbNewLine & vbNewLine & "Afterwards you repeat the same action for iPoint Player. ")
                Case Else
                    s = Replace(s, "%s3", Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10009), "%s", ProductInfo.LicenseInfo.UnlockCode(False)) & vbNewLine & vbNewLine & "Afterwards you repeat the same action for iPoint Player. ")
            End Select

        Else

            s = Replace(s, "%s1", ProductInfo.mProductName)
            s = Replace(s, "%s2", Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10011), "%s", ProductInfo.LicenseInfo.PreviousInstallationCode))
            s = Replace(s, "%s3", Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10009), "%s", ProductInfo.LicenseInfo.UnlockCode(False)))

        End If

        lblDeactivationResults.Text = s

        Return

    End Sub

    Private Sub PPLICfrmUnlockWizard_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
        On Error Resume Next

        cmdCancel.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "CANCEL")
        cmdNext.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "NEXT")
        cmdCopy.Text = ProductInfo.mMessages.GetButtonText(ProductInfo.mLanguage, "COPY")

        Me.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10200)
        frmWarning.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10201)
        lblWarning.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10202)

        frmDeactivationType.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10211)
        optDeactivateInternet.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10212)
        optDeactivateNoInternet.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10213)

        frmUserIDAndPassword.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10110)
        lblUserName.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10111)
        lblPassword.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10112)

        frmDeactivationResults.Text = ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10190)

        'First frame is visible.  Next is frmUserIDAndPassword for Internet or frmDeactivationResults for non-Internet
        frmWarning.Visible = True
        frmDeactivationType.Visible = False
        frmDeactivationResults.Visible = False
        frmUserIDAndPassword.Visible = False

        txtUserName.Text = ProductInfo.mUsername
        txtPassword.Text = ProductInfo.mPassword
        ' Filling the credential boxes runs SetNextControl, which can disable Next; the first page always offers it.
        cmdNext.Enabled = True

        Return

    End Sub

    ''' <summary>
    ''' LicenseInfo.TestAdminOK returns an empty string when the check passes; any other text is
    ''' appended to message 10300 and shown as a warning.
    ''' </summary>
    Function TestAdminOk() As Boolean

        Dim s As String

        s = ProductInfo.LicenseInfo.TestAdminOK()

        If s <> "" Then
            MsgBox(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10300) & s, MsgBoxStyle.Exclamation, ParentObj.OEMProductLongName)
            TestAdminOk = False
        Else
            TestAdminOk = True
        End If

    End Function

    ''' <summary>
    ''' Returns True only when the server reports SUCCESS and the local UnlockApplication call then
    ''' returns non-empty text; otherwise the function keeps its default of False.
    ''' </summary>
    Private Function ProductDeactivated() As Boolean

        Dim s As String

        Try

            ' The typed credentials are stored back into ProductInfo before any request, so they
            ' are kept even if deactivation fails.
            ProductInfo.mUsername = txtUserName.Text
            ProductInfo.mPassword = txtPassword.Text

            If ProductInfo.mProductCode.Substring(0, 4) <> "IP10" Then

                ' Only the user name and password are escaped; the product code, installation code
                ' and unlock code are added as they are.
                Dim strURL = "https://users.vendor.example/DeactivateLicense.aspx?type=1" _
                    & "&productcode=" & ProductInfo.mProductCode _
                    & "&username=" & Uri.EscapeDataString(txtUserName.Text) _
                    & "&password=" & Uri.EscapeDataString(txtPassword.Text) _
                    & "&computerid=" & ProductInfo.LicenseInfo.InstallationCode _
                    & "&unlockcode=" & ProductInfo.LicenseInfo.UnlockCode(True)

                Me.Cursor = Cursors.WaitCursor

                s = ValneRio_Users_Download(strURL)

                ' Keeps only the first line of the reply. For example, "SUCCESS: x" followed by CR
                ' LF and more text becomes "SUCCESS: x".
                If s.Contains(vbNewLine) Then
                    s = s.Split(ControlChars.Cr)(0)
                End If
                Me.Cursor = Cursors.Default

                ' A reply shorter than eight characters makes Substring throw, and the Catch block
                ' then reports it with message 10999.
                If s.Substring(0, 8) = "FAILED: " Then

                    s = s.Substring(8)

                    MsgBox(Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10282), "%s", s), vbOKOnly Or vbExclamation, ParentObj.OEMProductLongName)

                ElseIf s.Substring(0, 9) = "SUCCESS: " Then

                    s = s.Substring(9)
                    s = s.Substring(0, Len(s) - 2)

                    ' The text left after the prefix does not decide the result; success depends
                    ' on the local unlock returning text.
                    If Len(ProductInfo.LicenseInfo.UnlockApplication()) > 0 Then
                        ProductDeactivated = True
                    End If

                End If

            Else

                ' IP10 products are released as two server licenses, the code with SCHEDULER and
                ' then with PLAYER appended, both sent with the current InstallationCode as the
                ' computer id.
                Dim iPointProductCode As String
                iPointProductCode = ProductInfo.LicenseInfo.InstallationCode
                Dim strURL As String
                Dim productCodeWithSuffix As String
                'scheduler first
                productCodeWithSuffix = ProductInfo.mProductCode + "SCHEDULER"
                strURL = "https://users.vendor.example/DeactivateLicense.aspx?type=1" _
                    & "&productcode=" & productCodeWithSuffix _
                    & "&username=" & Uri.EscapeDataString(txtUserName.Text) _
                    & "&password=" & Uri.EscapeDataString(txtPassword.Text) _
                    & "&computerid=" & iPointProductCode _
                    & "&unlockcode=" & ProductInfo.LicenseInfo.UnlockCodeWithProductCode(productCodeWithSuffix, iPointProductCode, True)

                Me.Cursor = Cursors.WaitCursor

                s = ValneRio_Users_Download(strURL)

                If s.Contains(vbNewLine) Then
                    s = s.Split(ControlChars.Cr)(0)
                End If
                Me.Cursor = Cursors.Default

                If s.Substring(0, 8) = "FAILED: " Then

                    s = s.Substring(8)
                    s = s.Substring(0, Len(s) - 2)

                    MsgBox(Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10282), "%s", s), vbOKOnly Or vbExclamation, ParentObj.OEMProductLongName)

                ElseIf s.Substring(0, 9) = "SUCCESS: " Then

                    s = s.Substring(9)
                    s = s.Substring(0, Len(s) - 2)

                    If Len(ProductInfo.LicenseInfo.UnlockApplication()) > 0 Then
                        ProductDeactivated = True
                        'deactivate key is only saved to reg, 
                        ProductInfo.LicenseInfo.IPointSchedulersKey = ""
                    End If
                End If

                ' The player request is sent whatever the scheduler request returned, so the
                ' function returns True if either part succeeds.
                productCodeWithSuffix = ProductInfo.mProductCode + "PLAYER"
                strURL = "https://users.vendor.example/DeactivateLicense.aspx?type=1" _
                    & "&productcode=" & productCodeWithSuffix _
                    & "&username=" & Uri.EscapeDataString(txtUserName.Text) _
                    & "&password=" & Uri.EscapeDataString(txtPassword.Text) _
                    & "&computerid=" & iPointProductCode _
                    & "&unlockcode=" & ProductInfo.LicenseInfo.UnlockCodeWithProductCode(productCodeWithSuffix, iPointProductCode, True)

                Me.Cursor = Cursors.WaitCursor

                s = ValneRio_Users_Download(strURL)

                If s.Contains(vbNewLine) Then
                    s = s.Split(ControlChars.Cr)(0)
                End If
                Me.Cursor = Cursors.Default

                If s.Substring(0, 8) = "FAILED: " Then

                    s = s.Substring(8)

                    MsgBox(Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10282), "%s", s), vbOKOnly Or vbExclamation, ParentObj.OEMProductLongName)

                ElseIf s.Substring(0, 9) = "SUCCESS: " Then

                    s = s.Substring(9)
                    s = s.Substring(0, Len(s) - 2)

                    If Len(ProductInfo.LicenseInfo.UnlockApplication()) > 0 Then
                        ProductDeactivated = True
                        'deactivate key is only saved to reg, 
                        RaiseEvent iPointDeactivated()
                        ' Cleared after the event is raised, so handlers of iPointDeactivated
                        ' still see the previous player key.
                        ProductInfo.LicenseInfo.IPointPlayersKey = ""
                    End If
                End If

            End If

        Catch ex As Exception

            ' The exception may arrive while the wait cursor is showing, so the cursor is restored
            ' before the message box.
            Me.Cursor = Cursors.Default
            MsgBox(Replace(ProductInfo.mMessages.GetMessage(ProductInfo.mLanguage, 10999), "%s", ex.Message), vbOKOnly Or vbExclamation, ParentObj.OEMProductLongName)
            ProductDeactivated = False

        End Try

    End Function

    Private Sub txtPassword_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles txtPassword.TextChanged

        SetNextControl()

    End Sub

    Private Sub txtUserName_TextChanged(eventSender As Object, eventArgs As EventArgs) Handles txtUserName.TextChanged

        SetNextControl()

    End Sub

    ''' <summary>
    ''' Next is enabled only while both the user name and the password are non-empty.
    ''' </summary>
    Private Sub SetNextControl()
        On Error Resume Next

        If Len(Me.txtUserName.Text) > 0 And Len(Me.txtPassword.Text) > 0 Then
            cmdNext.Enabled = True
        Else
            cmdNext.Enabled = False
        End If

        Return

    End Sub

End Class
