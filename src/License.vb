Option Strict Off
Option Explicit On

''' <summary>
''' Generates and checks 25-character keys built from a per-product secret and an installation code.
''' It also keeps each product's install record and unlock code under "Software\" plus the product
''' name, through Reg2INI. mSecretCode is shared state: LockProductCode or UnlockProductCode must
''' set it before CreateKey reads it. CreateLicenseKey and CreateUnlockKey always do the setting
''' first, and the validators go through them.
''' </summary>
Friend Class License
    ''' <summary>
    ''' Product name recorded by the two setters. Nothing shown in this class reads it back.
    ''' </summary>
    Private mProductCode As String
    ''' <summary>
    ''' Secret that the setters choose and CreateKey mixes into every key. When a product name
    ''' matches no Case, it keeps whatever value the previous call left, so the key then follows
    ''' that earlier product's secret.
    ''' </summary>
    Private mSecretCode As String

    Const VALID_CHARACTERS As String = "0123456789ABCDEFGHJKLMNPQRSTUVWXYZ"
    ''' <summary>
    ''' Only the count of ampersands is used; here it is 25, the number of key symbols. CreateKey
    ''' adds the dashes itself at fixed offsets, so this layout and those offsets must change
    ''' together.
    ''' </summary>
    Const DEFAULT_FORMAT As String = "&&&&&-&&&&&-&&&&&-&&&&&-&&&&&"
    ''' <summary>
    ''' Key for the four text ciphers below. If it is empty, each cipher returns its input
    ''' unchanged.
    ''' </summary>
    Const strPwd As String = "<ENCRYPTION_PASSWORD>"

    ''' <summary>
    ''' Supplies Company to every Reg2INI instance and OEMProductLongName as the title of error
    ''' messages.
    ''' </summary>
    Private Parent As Application

    Private Declare Function GetComputerName Lib "kernel32" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer

    ''' <summary>
    ''' Keeps the owning Application for registry access and message titles; the constructor does no
    ''' other work.
    ''' </summary>
    Sub New(ByVal Value As Application)
        Parent = Value
    End Sub
    ''' <summary>
    ''' Returns a nine-digit code as text, drawn again until it differs from OldInstallationCode.
    ''' The text is compared, so the caller must pass the old code in the same plain digit form.
    ''' </summary>
    Public Function NewInstallationCode(Optional ByVal OldInstallationCode As String = "") As String
        Dim varCode As Double
        ' Reseeds from the timer, so the fixed generator state left by the product-code setters
        ' does not make codes repeat.
        Randomize()
        varCode = Int(Rnd() * 1000000000)
        ' Requires at least 100000000 so the code always has exactly nine digits. For example, a
        ' draw of 0.0421 gives 42100000 and is rejected, while 0.5 gives 500000000 and is
        ' accepted.
        Do Until varCode >= 100000000 And CStr(varCode) <> OldInstallationCode
            varCode = Int(Rnd() * 1000000000)
        Loop
        ' Int leaves no fraction, so the Double converts to plain digits, for example 123456789
        ' becomes "123456789".
        Return varCode
    End Function

    ''' <summary>
    ''' Turns the machine name into a dashed 25-symbol code. The name serves as the program code, a
    ''' fixed string as the installation part, and 99 as the limit, so the same machine always gives
    ''' the same result.
    ''' </summary>
    Public Function EncryptedComputerName() As String
        Return CreateKey(Environment.MachineName, "<COMPUTER_NAME_SALT>", 99)
    End Function

    Public Function SerialNumber() As Integer
        ' Any failure in the volume query is swallowed, so the function then returns 0.
        On Error Resume Next

        Const MAX_FILENAME_LEN As Short = 255
        Dim VolumeSerialNumber As Integer
        Dim MaximumComponentLength As Integer
        Dim FileSystemFlags As Integer
        Dim VolumeNameBuffer As String
        Dim FileSystemNameBuffer As String
        Dim ayMyArray As Short

        ' Both buffers are filled with 255 null characters so the volume call has room to write
        ' names. Only the serial number is used afterwards.
        VolumeNameBuffer = New String(Chr(0), MAX_FILENAME_LEN)
        FileSystemNameBuffer = New String(Chr(0), MAX_FILENAME_LEN)

        ' The volume-name buffer length, 255, is passed in a Short variable.
        ayMyArray = Len(VolumeNameBuffer)

        GetVolumeInformation("C:\",
                             VolumeNameBuffer,
                             ayMyArray,
                             VolumeSerialNumber,
                             MaximumComponentLength,
                             FileSystemFlags,
                             FileSystemNameBuffer,
                             Len(FileSystemNameBuffer))

        ' The volume serial is returned as a signed Integer and can be negative; Abs keeps the
        ' result non-negative.
        SerialNumber = Math.Abs(VolumeSerialNumber)
    End Function

    ''' <summary>
    ''' Selects the lock secret for ProductCode, then derives the key from it and from
    ''' InstallationCode and Limited. Limited defaults to 99, and the same value must be given again
    ''' when the key is checked.
    ''' </summary>
    Public Function CreateLicenseKey(ByRef ProductCode As String, ByRef InstallationCode As String, Optional ByRef Limited As Double = 99) As String
        ' Must run before CreateKey, because the setter is what loads mSecretCode.
        LockProductCode = ProductCode
        Return CreateKey(mSecretCode, InstallationCode, Limited)
    End Function
    ''' <summary>
    ''' Same derivation as CreateLicenseKey, but with the unlock secret table, so one product and
    ''' installation code give two different keys.
    ''' </summary>
    Public Function CreateUnlockKey(ByRef ProductCode As String, ByRef InstallationCode As String, Optional ByRef Limited As Double = 99) As String
        UnlockProductCode = ProductCode
        Return CreateKey(mSecretCode, InstallationCode, Limited)
    End Function
    ''' <summary>
    ''' Rebuilds the expected key and compares. The result is False unless they match, because the
    ''' function value starts as False.
    ''' </summary>
    Public Function IsLicenseKeyValid(ByRef ProductCode As String, ByRef InstallationCode As String, ByRef LicenseKey As String, ByVal Limited As Double) As Boolean
        ' Both sides are lowercased. CreateKey only emits digits, uppercase letters and dashes, so
        ' a key typed in lowercase still matches.
        If LCase(LicenseKey) = LCase(CreateLicenseKey(ProductCode, InstallationCode, Limited)) Then IsLicenseKeyValid = True
    End Function
    ''' <summary>
    ''' Uses the default limit of 99, so an unlock key only validates if it was created with Limited
    ''' 99.
    ''' </summary>
    Public Function IsUnlockKeyValid(ByRef ProductCode As String, ByRef InstallationCode As String, ByRef UnlockKey As String) As Boolean
        If LCase(UnlockKey) = LCase(CreateUnlockKey(ProductCode, InstallationCode)) Then IsUnlockKeyValid = True
    End Function

    ''' <summary>
    ''' Maps a product name to its lock secret. It then reseeds the random generator from that
    ''' secret, so the generator's later state depends only on the secret. Names are matched
    ''' exactly, including case.
    ''' </summary>
    Private WriteOnly Property LockProductCode() As String
        Set(ByVal Value As String)
            Dim i As Integer
            Select Case Value
                Case "DP11STD"
                    mProductCode = "DP11STD"
                    mSecretCode = "<LOCK_SECRET_DP11STD>"
                Case "DP11RT"
                    mProductCode = "DP11RT"
                    mSecretCode = "<LOCK_SECRET_DP11RT>"
                Case "DP11ENT"
                    mProductCode = "DP11ENT"
                    mSecretCode = "<LOCK_SECRET_DP11ENT>"
                Case "DP11VWR"
                    mProductCode = "DP11VWR"
                    mSecretCode = "<LOCK_SECRET_DP11VWR>"
                Case "DP14STD"
                    mSecretCode = "<LOCK_SECRET_DP14STD>"
                Case "DP14ENT"
                    mSecretCode = "<LOCK_SECRET_DP14ENT>"
                Case "DP14VWR"
                    mSecretCode = "<LOCK_SECRET_DP14VWR>"
                Case "DP14RT"
                    mSecretCode = "<LOCK_SECRET_DP14RT>"
                Case "DP15STD"
                    mSecretCode = "<LOCK_SECRET_DP15STD>"
                Case "DP15ENT"
                    mSecretCode = "<LOCK_SECRET_DP15ENT>"
                Case "DP15VWR"
                    mSecretCode = "<LOCK_SECRET_DP15VWR>"
                Case "DP15RT"
                    mSecretCode = "<LOCK_SECRET_DP15RT>"
                Case "DP16STD"
                    mSecretCode = "<LOCK_SECRET_DP16STD>"
                Case "DP16ENT"
                    mSecretCode = "<LOCK_SECRET_DP16ENT>"
                Case "DP16VWR"
                    mSecretCode = "<LOCK_SECRET_DP16VWR>"
                Case "DP16RT"
                    mSecretCode = "<LOCK_SECRET_DP16RT>"
                Case "DP30IND"
                    mSecretCode = "<LOCK_SECRET_DP30IND>"
                Case "MP10STD"
                    mProductCode = "MP10STD"
                    mSecretCode = "<LOCK_SECRET_MP10STD>"
                Case "MP10PRO"
                    mProductCode = "MP10PRO"
                    mSecretCode = "<LOCK_SECRET_MP10PRO>"
                Case "MP10ENT"
                    mProductCode = "MP10ENT"
                    mSecretCode = "<LOCK_SECRET_MP10ENT>"
                Case "NP10"
                    mProductCode = "NP10"
                    mSecretCode = "<LOCK_SECRET_NP10>"
                Case "NP20"
                    mProductCode = "NP20"
                    mSecretCode = "<LOCK_SECRET_NP20>"
                Case "OP10STD"
                    mProductCode = "OP10STD"
                    mSecretCode = "<LOCK_SECRET_OP10STD>"
                Case "OP10PRO"
                    mProductCode = "OP10PRO"
                    mSecretCode = "<LOCK_SECRET_OP10PRO>"
                Case "OP10ENT"
                    mProductCode = "OP10ENT"
                    mSecretCode = "<LOCK_SECRET_OP10ENT>"
                Case "OP20"
                    mProductCode = "OP20"
                    mSecretCode = "<LOCK_SECRET_OP20>"
                Case "TP20STD"
                    mProductCode = "TP20STD"
                    mSecretCode = "<LOCK_SECRET_TP20STD>"
                Case "TP30"
                    mProductCode = "TP30"
                    mSecretCode = "<LOCK_SECRET_TP30>"
                Case "CP10"
                    mProductCode = "CP10"
                    mSecretCode = "<LOCK_SECRET_CP10>"
                Case "IP10STDSCHEDULER"
                    mProductCode = "IP10STDSCHEDULER"
                    mSecretCode = "<LOCK_SECRET_IP10STDSCHEDULER>"
                Case "IP10STDPLAYER"
                    mProductCode = "IP10STDPLAYER"
                    mSecretCode = "<LOCK_SECRET_IP10STDPLAYER>"
                Case "IP10PROSCHEDULER"
                    mProductCode = "IP10PROSCHEDULER"
                    mSecretCode = "<LOCK_SECRET_IP10PROSCHEDULER>"
                Case "IP10PROPLAYER"
                    mProductCode = "IP10PROPLAYER"
                    mSecretCode = "<LOCK_SECRET_IP10PROPLAYER>"
                Case "IP10ENTSCHEDULER"
                    mProductCode = "IP10ENTSCHEDULER"
                    mSecretCode = "<LOCK_SECRET_IP10ENTSCHEDULER>"
                Case "IP10ENTPLAYER"
                    mProductCode = "IP10ENTPLAYER"
                    mSecretCode = "<LOCK_SECRET_IP10ENTPLAYER>"
                Case "VP14"
                    mSecretCode = "<LOCK_SECRET_VP14>"
                Case "VP15"
                    mSecretCode = "<LOCK_SECRET_VP15>"
                Case "VP16"
                    mSecretCode = "<LOCK_SECRET_VP16>"
                Case "GP10"
                    mSecretCode = "<LOCK_SECRET_GP10>"
            End Select
            ' Rnd with a negative argument restarts the sequence from a fixed point, so the
            ' reseeding below starts from the same state every time.
            Randomize(Rnd(-1))
            For i = 1 To Len(mSecretCode)
                ' Folds each secret character's code into the seed, one after another. The final
                ' generator state therefore depends on every character and on their order.
                Randomize(Rnd(-Rnd() * Asc(Mid(mSecretCode, i, 1))))
            Next i
        End Set
    End Property
    ''' <summary>
    ''' Same mechanism as LockProductCode, but with the unlock table. This table also accepts
    ''' IP10STD, IP10PRO and IP10ENT, which the lock table does not list.
    ''' </summary>
    Private WriteOnly Property UnlockProductCode() As String
        Set(ByVal Value As String)
            Dim i As Integer
            Select Case Value
                Case "DP11STD"
                    mProductCode = "DP11STD"
                    mSecretCode = "<UNLOCK_SECRET_DP11STD>"
                Case "DP11RT"
                    mProductCode = "DP11RT"
                    mSecretCode = "<UNLOCK_SECRET_DP11RT>"
                Case "DP11ENT"
                    mProductCode = "DP11ENT"
                    mSecretCode = "<UNLOCK_SECRET_DP11ENT>"
                Case "DP11VWR"
                    mProductCode = "DP11VWR"
                    mSecretCode = "<UNLOCK_SECRET_DP11VWR>"
                Case "DP14STD"
                    mSecretCode = "<UNLOCK_SECRET_DP14STD>"
                Case "DP14ENT"
                    mSecretCode = "<UNLOCK_SECRET_DP14ENT>"
                Case "DP14VWR"
                    mSecretCode = "<UNLOCK_SECRET_DP14VWR>"
                Case "DP14RT"
                    mSecretCode = "<UNLOCK_SECRET_DP14RT>"
                Case "DP15STD"
                    mSecretCode = "<UNLOCK_SECRET_DP15STD>"
                Case "DP15ENT"
                    mSecretCode = "<UNLOCK_SECRET_DP15ENT>"
                Case "DP15VWR"
                    mSecretCode = "<UNLOCK_SECRET_DP15VWR>"
                Case "DP15RT"
                    mSecretCode = "<UNLOCK_SECRET_DP15RT>"
                Case "DP16STD"
                    mSecretCode = "<UNLOCK_SECRET_DP16STD>"
                Case "DP16ENT"
                    mSecretCode = "<UNLOCK_SECRET_DP16ENT>"
                Case "DP16VWR"
                    mSecretCode = "<UNLOCK_SECRET_DP16VWR>"
                Case "DP16RT"
                    mSecretCode = "<UNLOCK_SECRET_DP16RT>"
                Case "DP30IND"
                    mSecretCode = "<UNLOCK_SECRET_DP30IND>"
                Case "MP10STD"
                    mProductCode = "MP10PRO"
                    mSecretCode = "<UNLOCK_SECRET_MP10STD>"
                Case "MP10PRO"
                    mProductCode = "MP10PRO"
                    mSecretCode = "<UNLOCK_SECRET_MP10PRO>"
                Case "MP10ENT"
                    mProductCode = "MP10ENT"
                    mSecretCode = "<UNLOCK_SECRET_MP10ENT>"
                Case "NP10"
                    mProductCode = "NP10"
                    mSecretCode = "<UNLOCK_SECRET_NP10>"
                Case "NP20"
                    mProductCode = "NP20"
                    mSecretCode = "<UNLOCK_SECRET_NP20>"
                Case "OP10STD"
                    mProductCode = "OP10STD"
                    mSecretCode = "<UNLOCK_SECRET_OP10STD>"
                Case "OP10PRO"
                    mProductCode = "OP10PRO"
                    mSecretCode = "<UNLOCK_SECRET_OP10PRO>"
                Case "OP10ENT"
                    mProductCode = "OP10ENT"
                    mSecretCode = "<UNLOCK_SECRET_OP10ENT>"
                Case "OP20"
                    mProductCode = "OP20"
                    mSecretCode = "<UNLOCK_SECRET_OP20>"
                Case "TP20STD"
                    mProductCode = "TP20STD"
                    mSecretCode = "<UNLOCK_SECRET_TP20STD>"
                Case "TP30"
                    mProductCode = "TP30"
                    mSecretCode = "<UNLOCK_SECRET_TP30>"
                Case "CP10"
                    mProductCode = "CP10"
                    mSecretCode = "<UNLOCK_SECRET_CP10>"
                Case "IP10STD"
                    mProductCode = "IP10STD"
                    mSecretCode = "<UNLOCK_SECRET_IP10STD>"
                Case "IP10PRO"
                    mProductCode = "IP10PRO"
                    mSecretCode = "<UNLOCK_SECRET_IP10PRO>"
                Case "IP10ENT"
                    mProductCode = "IP10ENT"
                    mSecretCode = "<UNLOCK_SECRET_IP10ENT>"
                Case "IP10STDSCHEDULER"
                    mProductCode = "IP10STDSCHEDULER"
                    mSecretCode = "<UNLOCK_SECRET_IP10STDSCHEDULER>"
                Case "IP10STDPLAYER"
                    mProductCode = "IP10STDPLAYER"
                    mSecretCode = "<UNLOCK_SECRET_IP10STDPLAYER>"
                Case "IP10PROSCHEDULER"
                    mProductCode = "IP10PROSCHEDULER"
                    mSecretCode = "<UNLOCK_SECRET_IP10PROSCHEDULER>"
                Case "IP10PROPLAYER"
                    mProductCode = "IP10PROPLAYER"
                    mSecretCode = "<UNLOCK_SECRET_IP10PROPLAYER>"
                Case "IP10ENTSCHEDULER"
                    mProductCode = "IP10ENTSCHEDULER"
                    mSecretCode = "<UNLOCK_SECRET_IP10ENTSCHEDULER>"
                Case "IP10ENTPLAYER"
                    mProductCode = "IP10ENTPLAYER"
                    mSecretCode = "<UNLOCK_SECRET_IP10ENTPLAYER>"
                Case "VP14"
                    mProductCode = "VP14"
                    mSecretCode = "<UNLOCK_SECRET_VP14>"
                Case "VP15"
                    mProductCode = "VP15"
                    mSecretCode = "<UNLOCK_SECRET_VP15>"
                Case "VP16"
                    mProductCode = "VP16"
                    mSecretCode = "<UNLOCK_SECRET_VP16>"
                Case "GP10"
                    mProductCode = "GP10"
                    mSecretCode = "<UNLOCK_SECRET_GP10>"
            End Select
            ' Resets the sequence to a fixed start before folding in the unlock secret, as the
            ' lock setter does.
            Randomize(Rnd(-1))
            For i = 1 To Len(mSecretCode)
                Randomize(Rnd(-Rnd() * Asc(Mid(mSecretCode, i, 1))))
            Next i
        End Set
    End Property

    ''' <summary>
    ''' Builds 25 symbols from ProgramCode and from InstallationCode joined to Limited, then groups
    ''' them 5-5-5-5-5 with dashes. The same inputs always give the same key, and validation relies
    ''' on this.
    ''' </summary>
    Public Function CreateKey(ByRef ProgramCode As String, ByRef InstallationCode As String, ByRef Limited As Double) As String
        ' Errors are suppressed here, so bad input produces a short or empty result instead of an
        ' exception.
        On Error Resume Next
        Dim Step1 As String
        Dim Step2 As String
        Dim Step3 As String
        Dim Step4 As String
        Dim i As Short
        Dim RegNumber As Short
        Dim RegString As String

        ' For example, "123456789" with a limit of 99 gives "123456789-99", which is 12
        ' characters. CStr writes any fractional limit using the current culture's decimal
        ' separator.
        RegString = InstallationCode & "-" & CStr(Limited)
        ' Runs 25 times, once per ampersand in DEFAULT_FORMAT.
        For i = 1 To CountAmpersands(DEFAULT_FORMAT)
            ' "i Mod Len + 1" cycles through the characters starting at the second one. With "ABC"
            ' and i = 1, it takes position 2, "B".
            Step1 = Mid(ProgramCode, i Mod Len(ProgramCode) + 1, 1)
            ' Same cycling over RegString. With "123456789-99" and i = 1, it takes "2" (code 50).
            Step2 = Mid(RegString, i Mod Len(RegString) + 1, 1)
            ' Gives a value from 1 to 34. Continuing the example: (50*1*12+1) Mod 34 + 1 = 601 Mod
            ' 34 + 1 = 24.
            RegNumber = (Asc(Step2) * i * Len(RegString) + 1) Mod Len(VALID_CHARACTERS) + 1
            ' "B" (66) Xor 24 = 90. Both operands are below 256, so the result stays in the byte
            ' range.
            Step1 = Chr(Asc(Step1) Xor RegNumber)
            ' The second mask uses the program code length instead. With "ABC": (50*1*3+1) Mod 34
            ' + 1 = 151 Mod 34 + 1 = 16.
            RegNumber = (Asc(Step2) * i * Len(ProgramCode) + 1) Mod Len(VALID_CHARACTERS) + 1
            ' 90 Xor 16 = 74.
            Step1 = Chr(Asc(Step1) Xor RegNumber)
            ' Step3 is a String and holds the number as text; with Option Strict Off, Mid converts
            ' it back to a number. Continuing: (74 Xor 50) = 120, and 120 Mod 34 + 1 = 19.
            Step3 = (Asc(Step1) Xor Asc(Step2)) Mod Len(VALID_CHARACTERS) + 1
            ' Position 19 of VALID_CHARACTERS is "J", so the example key starts with J.
            Step4 = Step4 & Mid(VALID_CHARACTERS, Step3, 1)
        Next i
        ' The fixed offsets 0, 5, 10, 15 and 20 assume exactly 25 symbols, giving 29 characters
        ' including dashes. LoadData reads back exactly this length.
        CreateKey = Step4.Substring(0, 5) & "-" & Step4.Substring(5, 5) & "-" & Step4.Substring(10, 5) & "-" & Step4.Substring(15, 5) & "-" & Step4.Substring(20, 5)
    End Function
    ''' <summary>
    ''' Counts the "&amp;" characters in the format, which is 25 for DEFAULT_FORMAT. An empty string
    ''' gives 0.
    ''' </summary>
    Private Function CountAmpersands(ByVal FormatString As String) As Short
        On Error Resume Next
        Dim i As Short
        For i = 1 To Len(FormatString)
            If Mid(FormatString, i, 1) = "&" Then CountAmpersands = CountAmpersands + 1
        Next i
    End Function
    ''' <summary>
    ''' Reads the encrypted ICode value for Product and splits it into fixed-width fields. An older
    ''' character-based form of the value is first rewritten into the current digit form. Results
    ''' come back through the ByRef arguments; any error shows a message box and leaves the
    ''' remaining arguments as they were.
    ''' </summary>
    Public Function LoadData(ByVal Product As String, ByRef DemoStart As String, ByRef DemoEnd As String, ByRef LicenseStart As String, ByRef LicenseEnd As String, ByRef LicenseKey As String, ByRef InstallationCode As String, ByRef Path As String)
        On Error GoTo ErrorHandler
        Dim Readstring As String
        Dim WriteString As String
        'the code is already present in the registry (or at least it should be, if not, get out of here)
        Dim RegistryManager As New Reg2INI(Parent.Company)

        ' Called before each read or write on the product key in this class.
        RegistryManager.Check("Software\" & Product)
        Readstring = RegistryManager.ReadIni("Software\" & Product, "ICode")
        ' fix for change in code structure in 3.8.5.0, 3.8.6.0 and 3.8.7.0
        If Readstring <> "" Then
            ' EncryptText produces only digits, so a value that is not numeric must be in the
            ' older EncryptText1 form.
            If Not IsNumeric(Readstring) Then
                WriteString = DecryptText1(Readstring)
                ' Rewritten in the digit form and read back, so the conversion happens only once
                ' per stored value.
                RegistryManager.WriteIni("Software\" & Product, "ICode", EncryptText(WriteString))
                Readstring = RegistryManager.ReadIni("Software\" & Product, "ICode")
            End If
        End If
        ' Decrypting a value that is not made of digits throws, which jumps to the handler below.
        Readstring = DecryptText(Readstring)
        ' The layout matches the concatenation in WriteData: four 8-character date fields at
        ' offsets 1, 9, 17 and 25.
        DemoStart = Mid(Readstring, 1, 8)
        DemoEnd = Mid(Readstring, 9, 8)
        LicenseStart = Mid(Readstring, 17, 8)
        LicenseEnd = Mid(Readstring, 25, 8)
        ' 29 characters are taken: 25 key symbols plus 4 dashes, the length that CreateKey
        ' produces.
        LicenseKey = Mid(Readstring, 33, 29)
        ' Everything from position 62 onward is the installation code, up to 255 characters.
        InstallationCode = Mid(Readstring, 62, 255)
        Readstring = RegistryManager.ReadIni("Software\" & Product, "ICode")
        Path = Readstring
        Exit Function
ErrorHandler:
        ' Shows the error as a modal exclamation box with the product name as its title. The
        ' function value stays empty.
        MsgBox(Err().Description, MsgBoxStyle.Exclamation + MsgBoxStyle.ApplicationModal, Parent.OEMProductLongName)
    End Function
    ''' <summary>
    ''' Stores the four dates, the license key and the installation code as one encrypted ICode
    ''' string, and stores the executable location under Path. The field order must match the
    ''' offsets that LoadData reads.
    ''' </summary>
    Public Function WriteData(ByVal Product As String, ByVal DemoStart As Date, ByVal DemoEnd As Date, ByVal LicenseStart As Date, ByVal LicenseEnd As Date, ByVal LicenseKey As String, ByVal InstallationCode As String, ByVal Path As String)
        On Error GoTo ErrorHandler
        Dim tmpString As String
        Dim RegistryManager As New Reg2INI(Parent.Company)

        RegistryManager.Check("Software\" & Product)
        ' With no separators, LoadData can only split the string if each formatted date is 8
        ' characters and the key is 29.
        tmpString = GetFormatedDateString(DemoStart) & GetFormatedDateString(DemoEnd) & GetFormatedDateString(LicenseStart) & GetFormatedDateString(LicenseEnd) & LicenseKey & InstallationCode
        ' Each character becomes three digits, so the stored text is three times as long as the
        ' plain record.
        tmpString = EncryptText(tmpString)
        RegistryManager.WriteIni("Software\" & Product, "ICode", tmpString)

        tmpString = Path
        ' The value stored is the location of the running assembly, taken from reflection.
        RegistryManager.WriteIni("Software\" & Product, "Path", System.Reflection.Assembly.GetExecutingAssembly().Location)
        Exit Function

ErrorHandler:
        ' Errors are reported in a message box and not passed on to the caller.
        MsgBox(Err().Description, MsgBoxStyle.Exclamation, Parent.OEMProductLongName)
    End Function
    ''' <summary>
    ''' Stores the installation code under UICode and the unlock code under UCode, unencrypted.
    ''' Write errors are ignored.
    ''' </summary>
    Public Function WriteUnlockCode(ByVal Product As String, ByVal InstallationCode As String, ByVal UnlockCode As String)
        On Error Resume Next
        Dim RegistryManager As New Reg2INI(Parent.Company)

        RegistryManager.Check("Software\" & Product)
        RegistryManager.WriteIni("Software\" & Product, "UICode", InstallationCode)
        RegistryManager.WriteIni("Software\" & Product, "UCode", UnlockCode)
    End Function
    ''' <summary>
    ''' Checks write access by writing a TEST value, reading it back and deleting it. Returns "" on
    ''' success, otherwise the error text.
    ''' </summary>
    Public Function TestAdminOK() As String
        On Error GoTo Error_Renamed
        Dim Reg2 As New Reg2INI(Parent.Company)
        Reg2.WriteIni("TEST", "TEST", "TEST")
        ' A silent write that does not read back is turned into an explicit error, so the caller
        ' still gets a message.
        If Reg2.ReadIni("TEST", "TEST") <> "TEST" Then Err.Raise(vbObjectError + 1, , "Write permission denied.")
        Reg2.DeleteIni("TEST", "TEST")
        ' The Return skips the handler, so the success path never reaches the error label.
        Return ""
Error_Renamed:
        ' The description comes from either a Reg2INI failure or the raised "Write permission
        ' denied." error.
        TestAdminOK = Err().Description
    End Function
    ''' <summary>
    ''' Removes UICode and UCode, deleting each only when it currently holds a value. Errors are
    ''' ignored.
    ''' </summary>
    Public Function DeleteUnlockCode(ByVal Product As String)
        On Error Resume Next
        Dim tmpString As String
        Dim RegistryManager As New Reg2INI(Parent.Company)

        RegistryManager.Check("Software\" & Product)
        tmpString = RegistryManager.ReadIni("Software\" & Product, "UICode")
        If tmpString <> "" Then RegistryManager.DeleteIni("Software\" & Product, "UICode")
        tmpString = RegistryManager.ReadIni("Software\" & Product, "UCode")
        If tmpString <> "" Then RegistryManager.DeleteIni("Software\" & Product, "UCode")
    End Function

    ''' <summary>
    ''' Turns each character into three decimal digits: its code plus the matching key character's
    ''' code plus 437. Text that starts out as digits and contains only byte-range characters
    ''' therefore stays all digits.
    ''' </summary>
    Public Function EncryptText(ByRef strText As String)
        Dim charPwd As Short, [char] As Short, strTextOut As String
        If Len(strPwd) Then
            For [char] = 1 To Len(strText)
                charPwd = Asc(Mid(strText, [char], 1))
                ' The key index is (position Mod key length) + 1, so the first text character
                ' pairs with the key's second character, and the index wraps around.
                charPwd = charPwd + Asc(Mid(strPwd, ([char] Mod Len(strPwd)) + 1, 1))
                ' The offset 437 keeps the sum between 437 and 947 for byte-range input, so "000"
                ' always yields exactly three digits. For example, "A" (65) with key character "B"
                ' (66) gives 568.
                strTextOut = strTextOut & Format(charPwd + 437, "000")
            Next [char]
        Else
            strTextOut = strText
        End If
        EncryptText = strTextOut
    End Function

    ''' <summary>
    ''' Reverses EncryptText by reading the input three digits at a time. The input length should be
    ''' a multiple of three; a chunk that is not numeric raises an error.
    ''' </summary>
    Public Function DecryptText(ByRef strText As String)
        Dim charPwd As Short, [char] As Short, count As Short, strTextOut As String
        If Len(strPwd) Then
            ' count numbers the chunks 1, 2, 3 and so on, which matches the character position
            ' EncryptText used. The same key character is therefore subtracted.
            For [char] = 1 To Len(strText) Step 3
                count = count + 1
                charPwd = CType(Mid(strText, [char], 3), Short)
                charPwd = (charPwd - Asc(Mid(strPwd, (count Mod Len(strPwd)) + 1, 1)))
                ' Continuing the example: 568 - 66 - 437 = 65, giving "A". The And 255 keeps the
                ' code within a single byte.
                strTextOut = strTextOut & Chr((charPwd - 437) And 255)
            Next [char]
        Else
            strTextOut = strText
        End If
        DecryptText = strTextOut
    End Function
    ''' <summary>
    ''' Adds the key character's code to each character and keeps the low byte. The output has the
    ''' same length as the input and can contain any byte value.
    ''' </summary>
    Public Function EncryptText1(ByRef strText As String)
        Dim charPwd As Short, [char] As Short, strTextOut As String
        If Len(strPwd) Then
            For [char] = 1 To Len(strText)
                charPwd = Asc(Mid(strText, [char], 1))
                charPwd = charPwd + Asc(Mid(strPwd, ([char] Mod Len(strPwd)) + 1, 1))
                ' Wraps past 255. For example, 200 + 100 = 300, and 300 And 255 = 44.
                strTextOut = strTextOut & Chr(charPwd And 255)
            Next [char]
        Else
            strTextOut = strText
        End If
        EncryptText1 = strTextOut
    End Function
    ''' <summary>
    ''' Exact inverse of EncryptText1, with the same key positions. LoadData uses it only to read
    ''' the older stored form.
    ''' </summary>
    Public Function DecryptText1(ByRef strText As String)
        Dim charPwd As Short, [char] As Short, strTextOut As String
        If Len(strPwd) Then
            For [char] = 1 To Len(strText)
                charPwd = Asc(Mid(strText, [char], 1))
                charPwd = charPwd - Asc(Mid(strPwd, ([char] Mod Len(strPwd)) + 1, 1))
                ' Undoes the wrap. For example, 44 - 100 = -56, and -56 And 255 = 200, restoring
                ' the original character.
                strTextOut = strTextOut & Chr(charPwd And 255)
            Next [char]
        Else
            strTextOut = strText
        End If
        DecryptText1 = strTextOut
    End Function
    ''' <summary>
    ''' True when UICode holds any value; the stored codes are not checked here.
    ''' </summary>
    Public Function Unlocked(ByVal Product As String) As Boolean
        Dim Reg2 As New Reg2INI(Parent.Company)
        Reg2.Check("Software\" & Product)
        If Reg2.ReadIni("Software\" & Product, "UICode") <> "" Then Unlocked = True
    End Function
    ''' <summary>
    ''' Returns the stored UCode. When it is empty, the function value stays Nothing.
    ''' </summary>
    Public Function UnlockCode(ByVal Product As String) As String
        Dim Reg2 As New Reg2INI(Parent.Company)
        Dim RS As String
        Reg2.Check("Software\" & Product)
        RS = Reg2.ReadIni("Software\" & Product, "UCode")
        If RS <> "" Then UnlockCode = RS
    End Function
    ''' <summary>
    ''' Returns the installation code stored by WriteUnlockCode, or Nothing when none is stored.
    ''' </summary>
    Public Function PreviousInstallationCode(ByVal Product As String) As String
        Dim Reg2 As New Reg2INI(Parent.Company)
        Dim tmpString As String
        Reg2.Check("Software\" & Product)
        tmpString = Reg2.ReadIni("Software\" & Product, "UICode")
        If tmpString <> "" Then PreviousInstallationCode = tmpString
    End Function
    ''' <summary>
    ''' Maps a character to its code through an explicit table, so the result does not depend on the
    ''' system code page. Characters not in the table return 0.
    ''' </summary>
    Private Function MyAsc(ByVal ch As String) As Short
        On Error Resume Next
        ' Control characters below 32 are returned directly without going through the table.
        If Asc(ch) < 32 Then
            MyAsc = Asc(ch)
            Exit Function
        End If
        ' Select Case takes the first matching Case, so each character maps to the first code
        ' listed for it.
        Select Case ch
            Case " " : MyAsc = 32
            Case "!" : MyAsc = 33
            Case """" : MyAsc = 34
            Case "#" : MyAsc = 35
            Case "$" : MyAsc = 36
            Case "%" : MyAsc = 37
            Case "&" : MyAsc = 38
            Case "'" : MyAsc = 39
            Case "(" : MyAsc = 40
            Case ")" : MyAsc = 41
            Case "*" : MyAsc = 42
            Case "+" : MyAsc = 43
            Case "," : MyAsc = 44
            Case "-" : MyAsc = 45
            Case "." : MyAsc = 46
            Case "/" : MyAsc = 47
            Case "0" : MyAsc = 48
            Case "1" : MyAsc = 49
            Case "2" : MyAsc = 50
            Case "3" : MyAsc = 51
            Case "4" : MyAsc = 52
            Case "5" : MyAsc = 53
            Case "6" : MyAsc = 54
            Case "7" : MyAsc = 55
            Case "8" : MyAsc = 56
            Case "9" : MyAsc = 57
            Case ":" : MyAsc = 58
            Case ";" : MyAsc = 59
            Case "<" : MyAsc = 60
            Case "=" : MyAsc = 61
            Case ">" : MyAsc = 62
            Case "?" : MyAsc = 63
            Case "@" : MyAsc = 64
            Case "A" : MyAsc = 65
            Case "B" : MyAsc = 66
            Case "C" : MyAsc = 67
            Case "D" : MyAsc = 68
            Case "E" : MyAsc = 69
            Case "F" : MyAsc = 70
            Case "G" : MyAsc = 71
            Case "H" : MyAsc = 72
            Case "I" : MyAsc = 73
            Case "J" : MyAsc = 74
            Case "K" : MyAsc = 75
            Case "L" : MyAsc = 76
            Case "M" : MyAsc = 77
            Case "N" : MyAsc = 78
            Case "O" : MyAsc = 79
            Case "P" : MyAsc = 80
            Case "Q" : MyAsc = 81
            Case "R" : MyAsc = 82
            Case "S" : MyAsc = 83
            Case "T" : MyAsc = 84
            Case "U" : MyAsc = 85
            Case "V" : MyAsc = 86
            Case "W" : MyAsc = 87
            Case "X" : MyAsc = 88
            Case "Y" : MyAsc = 89
            Case "Z" : MyAsc = 90
            Case "[" : MyAsc = 91
            Case "\" : MyAsc = 92
            Case "]" : MyAsc = 93
            Case "^" : MyAsc = 94
            Case "_" : MyAsc = 95
            Case "`" : MyAsc = 96
            Case "a" : MyAsc = 97
            Case "b" : MyAsc = 98
            Case "c" : MyAsc = 99
            Case "d" : MyAsc = 100
            Case "e" : MyAsc = 101
            Case "f" : MyAsc = 102
            Case "g" : MyAsc = 103
            Case "h" : MyAsc = 104
            Case "i" : MyAsc = 105
            Case "j" : MyAsc = 106
            Case "k" : MyAsc = 107
            Case "l" : MyAsc = 108
            Case "m" : MyAsc = 109
            Case "n" : MyAsc = 110
            Case "o" : MyAsc = 111
            Case "p" : MyAsc = 112
            Case "q" : MyAsc = 113
            Case "r" : MyAsc = 114
            Case "s" : MyAsc = 115
            Case "t" : MyAsc = 116
            Case "u" : MyAsc = 117
            Case "v" : MyAsc = 118
            Case "w" : MyAsc = 119
            Case "x" : MyAsc = 120
            Case "y" : MyAsc = 121
            Case "z" : MyAsc = 122
            Case "{" : MyAsc = 123
            Case "|" : MyAsc = 124
            Case "}" : MyAsc = 125
            Case "~" : MyAsc = 126
            Case ChrW(127) : MyAsc = 127
            Case "€" : MyAsc = 128
            Case ChrW(129) : MyAsc = 129
            Case "‚" : MyAsc = 130
            Case "ƒ" : MyAsc = 131
            Case "„" : MyAsc = 132
            Case "…" : MyAsc = 133
            Case "†" : MyAsc = 134
            Case "‡" : MyAsc = 135
            Case "ˆ" : MyAsc = 136
            Case "‰" : MyAsc = 137
            Case "Š" : MyAsc = 138
            Case "‹" : MyAsc = 139
            Case "Œ" : MyAsc = 140
            Case ChrW(141) : MyAsc = 141
            Case "Ž" : MyAsc = 142
            Case ChrW(143) : MyAsc = 143
            Case ChrW(144) : MyAsc = 144
            Case "‘" : MyAsc = 145
            Case "’" : MyAsc = 146
            Case """" : MyAsc = 147
            Case """" : MyAsc = 148
            Case "•" : MyAsc = 149
            Case "–" : MyAsc = 150
            Case "—" : MyAsc = 151
            Case "˜" : MyAsc = 152
            Case "™" : MyAsc = 153
            Case "š" : MyAsc = 154
            Case "›" : MyAsc = 155
            Case "œ" : MyAsc = 156
            Case ChrW(157) : MyAsc = 157
            Case "ž" : MyAsc = 158
            Case "Ÿ" : MyAsc = 159
            Case ChrW(160) : MyAsc = 160
            Case "¡" : MyAsc = 161
            Case "¢" : MyAsc = 162
            Case "£" : MyAsc = 163
            Case "¤" : MyAsc = 164
            Case "¥" : MyAsc = 165
            Case "¦" : MyAsc = 166
            Case "§" : MyAsc = 167
            Case "¨" : MyAsc = 168
            Case "©" : MyAsc = 169
            Case "ª" : MyAsc = 170
            Case "«" : MyAsc = 171
            Case "¬" : MyAsc = 172
            Case ChrW(173) : MyAsc = 173
            Case "®" : MyAsc = 174
            Case "¯" : MyAsc = 175
            Case "°" : MyAsc = 176
            Case "±" : MyAsc = 177
            Case "²" : MyAsc = 178
            Case "³" : MyAsc = 179
            Case "´" : MyAsc = 180
            Case "µ" : MyAsc = 181
            Case "¶" : MyAsc = 182
            Case "·" : MyAsc = 183
            Case "¸" : MyAsc = 184
            Case "¹" : MyAsc = 185
            Case "º" : MyAsc = 186
            Case "»" : MyAsc = 187
            Case "¼" : MyAsc = 188
            Case "½" : MyAsc = 189
            Case "¾" : MyAsc = 190
            Case "¿" : MyAsc = 191
            Case "À" : MyAsc = 192
            Case "Á" : MyAsc = 193
            Case "Â" : MyAsc = 194
            Case "Ã" : MyAsc = 195
            Case "Ä" : MyAsc = 196
            Case "Å" : MyAsc = 197
            Case "Æ" : MyAsc = 198
            Case "Ç" : MyAsc = 199
            Case "È" : MyAsc = 200
            Case "É" : MyAsc = 201
            Case "Ê" : MyAsc = 202
            Case "Ë" : MyAsc = 203
            Case "Ì" : MyAsc = 204
            Case "Í" : MyAsc = 205
            Case "Î" : MyAsc = 206
            Case "Ï" : MyAsc = 207
            Case "Ð" : MyAsc = 208
            Case "Ñ" : MyAsc = 209
            Case "Ò" : MyAsc = 210
            Case "Ó" : MyAsc = 211
            Case "Ô" : MyAsc = 212
            Case "Õ" : MyAsc = 213
            Case "Ö" : MyAsc = 214
            Case "×" : MyAsc = 215
            Case "Ø" : MyAsc = 216
            Case "Ù" : MyAsc = 217
            Case "Ú" : MyAsc = 218
            Case "Û" : MyAsc = 219
            Case "Ü" : MyAsc = 220
            Case "Ý" : MyAsc = 221
            Case "Þ" : MyAsc = 222
            Case "ß" : MyAsc = 223
            Case "à" : MyAsc = 224
            Case "á" : MyAsc = 225
            Case "â" : MyAsc = 226
            Case "ã" : MyAsc = 227
            Case "ä" : MyAsc = 228
            Case "å" : MyAsc = 229
            Case "æ" : MyAsc = 230
            Case "ç" : MyAsc = 231
            Case "è" : MyAsc = 232
            Case "é" : MyAsc = 233
            Case "ê" : MyAsc = 234
            Case "ë" : MyAsc = 235
            Case "ì" : MyAsc = 236
            Case "í" : MyAsc = 237
            Case "î" : MyAsc = 238
            Case "ï" : MyAsc = 239
            Case "ð" : MyAsc = 240
            Case "ñ" : MyAsc = 241
            Case "ò" : MyAsc = 242
            Case "ó" : MyAsc = 243
            Case "ô" : MyAsc = 244
            Case "õ" : MyAsc = 245
            Case "ö" : MyAsc = 246
            Case "÷" : MyAsc = 247
            Case "ø" : MyAsc = 248
            Case "ù" : MyAsc = 249
            Case "ú" : MyAsc = 250
            Case "û" : MyAsc = 251
            Case "ü" : MyAsc = 252
            Case "ý" : MyAsc = 253
            Case "þ" : MyAsc = 254
            Case "ÿ" : MyAsc = 255
        End Select
    End Function
    ''' <summary>
    ''' Reverse table: a code from 0 to 255 becomes its character, regardless of the system code
    ''' page. Numbers above 255 return Nothing.
    ''' </summary>
    Private Function mychr(ByVal num As Short) As String
        On Error Resume Next
        ' Codes below 32 go straight to Chr, including negative values. Chr raises an error for
        ' those, and the error is swallowed.
        If num < 32 Then mychr = Chr(num) : Exit Function
        Select Case num
            Case 32 : mychr = " "
            Case 33 : mychr = "!"
            Case 34 : mychr = """"
            Case 35 : mychr = "#"
            Case 36 : mychr = "$"
            Case 37 : mychr = "%"
            Case 38 : mychr = "&"
            Case 39 : mychr = "'"
            Case 40 : mychr = "("
            Case 41 : mychr = ")"
            Case 42 : mychr = "*"
            Case 43 : mychr = "+"
            Case 44 : mychr = ","
            Case 45 : mychr = "-"
            Case 46 : mychr = "."
            Case 47 : mychr = "/"
            Case 48 : mychr = "0"
            Case 49 : mychr = "1"
            Case 50 : mychr = "2"
            Case 51 : mychr = "3"
            Case 52 : mychr = "4"
            Case 53 : mychr = "5"
            Case 54 : mychr = "6"
            Case 55 : mychr = "7"
            Case 56 : mychr = "8"
            Case 57 : mychr = "9"
            Case 58 : mychr = ":"
            Case 59 : mychr = ";"
            Case 60 : mychr = "<"
            Case 61 : mychr = "="
            Case 62 : mychr = ">"
            Case 63 : mychr = "?"
            Case 64 : mychr = "@"
            Case 65 : mychr = "A"
            Case 66 : mychr = "B"
            Case 67 : mychr = "C"
            Case 68 : mychr = "D"
            Case 69 : mychr = "E"
            Case 70 : mychr = "F"
            Case 71 : mychr = "G"
            Case 72 : mychr = "H"
            Case 73 : mychr = "I"
            Case 74 : mychr = "J"
            Case 75 : mychr = "K"
            Case 76 : mychr = "L"
            Case 77 : mychr = "M"
            Case 78 : mychr = "N"
            Case 79 : mychr = "O"
            Case 80 : mychr = "P"
            Case 81 : mychr = "Q"
            Case 82 : mychr = "R"
            Case 83 : mychr = "S"
            Case 84 : mychr = "T"
            Case 85 : mychr = "U"
            Case 86 : mychr = "V"
            Case 87 : mychr = "W"
            Case 88 : mychr = "X"
            Case 89 : mychr = "Y"
            Case 90 : mychr = "Z"
            Case 91 : mychr = "["
            Case 92 : mychr = "\"
            Case 93 : mychr = "]"
            Case 94 : mychr = "^"
            Case 95 : mychr = "_"
            Case 96 : mychr = "`"
            Case 97 : mychr = "a"
            Case 98 : mychr = "b"
            Case 99 : mychr = "c"
            Case 100 : mychr = "d"
            Case 101 : mychr = "e"
            Case 102 : mychr = "f"
            Case 103 : mychr = "g"
            Case 104 : mychr = "h"
            Case 105 : mychr = "i"
            Case 106 : mychr = "j"
            Case 107 : mychr = "k"
            Case 108 : mychr = "l"
            Case 109 : mychr = "m"
            Case 110 : mychr = "n"
            Case 111 : mychr = "o"
            Case 112 : mychr = "p"
            Case 113 : mychr = "q"
            Case 114 : mychr = "r"
            Case 115 : mychr = "s"
            Case 116 : mychr = "t"
            Case 117 : mychr = "u"
            Case 118 : mychr = "v"
            Case 119 : mychr = "w"
            Case 120 : mychr = "x"
            Case 121 : mychr = "y"
            Case 122 : mychr = "z"
            Case 123 : mychr = "{"
            Case 124 : mychr = "|"
            Case 125 : mychr = "}"
            Case 126 : mychr = "~"
            Case 127 : mychr = ChrW(127)
            Case 128 : mychr = "€"
            Case 129 : mychr = ChrW(129)
            Case 130 : mychr = "‚"
            Case 131 : mychr = "ƒ"
            Case 132 : mychr = "„"
            Case 133 : mychr = "…"
            Case 134 : mychr = "†"
            Case 135 : mychr = "‡"
            Case 136 : mychr = "ˆ"
            Case 137 : mychr = "‰"
            Case 138 : mychr = "Š"
            Case 139 : mychr = "‹"
            Case 140 : mychr = "Œ"
            Case 141 : mychr = ChrW(141)
            Case 142 : mychr = "Ž"
            Case 143 : mychr = ChrW(143)
            Case 144 : mychr = ChrW(144)
            Case 145 : mychr = "‘"
            Case 146 : mychr = "’"
            ' Codes 147 and 148 both return a straight double quote, the same character as code
            ' 34.
            Case 147 : mychr = """"
            Case 148 : mychr = """"
            Case 149 : mychr = "•"
            Case 150 : mychr = "–"
            Case 151 : mychr = "—"
            Case 152 : mychr = "˜"
            Case 153 : mychr = "™"
            Case 154 : mychr = "š"
            Case 155 : mychr = "›"
            Case 156 : mychr = "œ"
            Case 157 : mychr = ChrW(157)
            Case 158 : mychr = "ž"
            Case 159 : mychr = "Ÿ"
            Case 160 : mychr = ChrW(160)
            Case 161 : mychr = "¡"
            Case 162 : mychr = "¢"
            Case 163 : mychr = "£"
            Case 164 : mychr = "¤"
            Case 165 : mychr = "¥"
            Case 166 : mychr = "¦"
            Case 167 : mychr = "§"
            Case 168 : mychr = "¨"
            Case 169 : mychr = "©"
            Case 170 : mychr = "ª"
            Case 171 : mychr = "«"
            Case 172 : mychr = "¬"
            Case 173 : mychr = ChrW(173)
            Case 174 : mychr = "®"
            Case 175 : mychr = "¯"
            Case 176 : mychr = "°"
            Case 177 : mychr = "±"
            Case 178 : mychr = "²"
            Case 179 : mychr = "³"
            Case 180 : mychr = "´"
            Case 181 : mychr = "µ"
            Case 182 : mychr = "¶"
            Case 183 : mychr = "·"
            Case 184 : mychr = "¸"
            Case 185 : mychr = "¹"
            Case 186 : mychr = "º"
            Case 187 : mychr = "»"
            Case 188 : mychr = "¼"
            Case 189 : mychr = "½"
            Case 190 : mychr = "¾"
            Case 191 : mychr = "¿"
            Case 192 : mychr = "À"
            Case 193 : mychr = "Á"
            Case 194 : mychr = "Â"
            Case 195 : mychr = "Ã"
            Case 196 : mychr = "Ä"
            Case 197 : mychr = "Å"
            Case 198 : mychr = "Æ"
            Case 199 : mychr = "Ç"
            Case 200 : mychr = "È"
            Case 201 : mychr = "É"
            Case 202 : mychr = "Ê"
            Case 203 : mychr = "Ë"
            Case 204 : mychr = "Ì"
            Case 205 : mychr = "Í"
            Case 206 : mychr = "Î"
            Case 207 : mychr = "Ï"
            Case 208 : mychr = "Ð"
            Case 209 : mychr = "Ñ"
            Case 210 : mychr = "Ò"
            Case 211 : mychr = "Ó"
            Case 212 : mychr = "Ô"
            Case 213 : mychr = "Õ"
            Case 214 : mychr = "Ö"
            Case 215 : mychr = "×"
            Case 216 : mychr = "Ø"
            Case 217 : mychr = "Ù"
            Case 218 : mychr = "Ú"
            Case 219 : mychr = "Û"
            Case 220 : mychr = "Ü"
            Case 221 : mychr = "Ý"
            Case 222 : mychr = "Þ"
            Case 223 : mychr = "ß"
            Case 224 : mychr = "à"
            Case 225 : mychr = "á"
            Case 226 : mychr = "â"
            Case 227 : mychr = "ã"
            Case 228 : mychr = "ä"
            Case 229 : mychr = "å"
            Case 230 : mychr = "æ"
            Case 231 : mychr = "ç"
            Case 232 : mychr = "è"
            Case 233 : mychr = "é"
            Case 234 : mychr = "ê"
            Case 235 : mychr = "ë"
            Case 236 : mychr = "ì"
            Case 237 : mychr = "í"
            Case 238 : mychr = "î"
            Case 239 : mychr = "ï"
            Case 240 : mychr = "ð"
            Case 241 : mychr = "ñ"
            Case 242 : mychr = "ò"
            Case 243 : mychr = "ó"
            Case 244 : mychr = "ô"
            Case 245 : mychr = "õ"
            Case 246 : mychr = "ö"
            Case 247 : mychr = "÷"
            Case 248 : mychr = "ø"
            Case 249 : mychr = "ù"
            Case 250 : mychr = "ú"
            Case 251 : mychr = "û"
            Case 252 : mychr = "ü"
            Case 253 : mychr = "ý"
            Case 254 : mychr = "þ"
            Case 255 : mychr = "ÿ"
        End Select
    End Function
End Class
