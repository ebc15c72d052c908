Option Strict On
Option Explicit On

''' <summary>
''' Keys are 17 digits: a 5-digit first part from the caller, two random 4-digit parts, and a final
''' 4-digit part. The final part's first digit is random, and its last three make the weighted digit
''' sum a multiple of MOD_NUMBER.
''' </summary>
Public Class Registration

    Public Sub New()

    End Sub
    '===================================================================
    '=
    '= Code to generate Key
    Private Const PART_LENGTH As Integer = 4
    Private Const PART1_LENGTH As Integer = 5
    ''' <summary>
    ''' 4 * 4 + 1 = 17, which is the 5-digit first part plus three 4-digit parts.
    ''' </summary>
    Private Const KEY_LENGTH As Integer = PART_LENGTH * 4 + 1
    Private Const SLEEP_INTERVAL As Integer = 1000
    ''' <summary>
    ''' The seventeen weights are the numbers 1 to 17, each used once. Several of these constants
    ''' also serve as character positions (10 to 16) in KeyOK and GetCheckSum, so changing a value
    ''' moves a position as well as a weight.
    ''' </summary>
    Private Const POS_01_MULTIPLIER As Integer = 17
    Private Const POS_02_MULTIPLIER As Integer = 12
    Private Const POS_03_MULTIPLIER As Integer = 10
    Private Const POS_04_MULTIPLIER As Integer = 8
    Private Const POS_05_MULTIPLIER As Integer = 4
    Private Const POS_06_MULTIPLIER As Integer = 15
    Private Const POS_07_MULTIPLIER As Integer = 7
    Private Const POS_08_MULTIPLIER As Integer = 5
    Private Const POS_09_MULTIPLIER As Integer = 3
    Private Const POS_10_MULTIPLIER As Integer = 13
    Private Const POS_11_MULTIPLIER As Integer = 11
    Private Const POS_12_MULTIPLIER As Integer = 6
    Private Const POS_13_MULTIPLIER As Integer = 2
    Private Const POS_14_MULTIPLIER As Integer = 16
    Private Const POS_15_MULTIPLIER As Integer = 14
    Private Const POS_16_MULTIPLIER As Integer = 9
    Private Const POS_17_MULTIPLIER As Integer = 1
    Private Const MOD_NUMBER As Int32 = 211


    ''' <summary>
    ''' Rejects a 4-character part that is not numeric, is one digit repeated, or is 1234 or 4321.
    ''' Surrounding spaces are trimmed first.
    ''' </summary>
    Private Function PartOK(ByVal sPart As String) As Boolean
        sPart = Trim$(sPart)
        If Len(sPart) <> PART_LENGTH Then
            PartOK = False
        ElseIf Not IsNumeric(sPart) Then
            PartOK = False
        ElseIf sPart = "0000" Or
               sPart = "1111" Or
               sPart = "2222" Or
               sPart = "3333" Or
               sPart = "4444" Or
               sPart = "5555" Or
               sPart = "6666" Or
               sPart = "7777" Or
               sPart = "8888" Or
               sPart = "9999" Or
               sPart = "1234" Or
               sPart = "4321" Then
            PartOK = False
        Else
            PartOK = True
        End If
    End Function

    ''' <summary>
    ''' Byte values 250 to 255 are drawn again so that only 0 to 249 remain. That gives each digit
    ''' exactly 25 of 250 outcomes, so Mod 10 adds no bias.
    ''' </summary>
    Private Shared Function RandomDigit() As Integer
        Dim buffer(0) As Byte
        Using rng As System.Security.Cryptography.RandomNumberGenerator = System.Security.Cryptography.RandomNumberGenerator.Create()
            Do
                rng.GetBytes(buffer)
            Loop While buffer(0) >= 250
        End Using
        Return buffer(0) Mod 10
    End Function

    Public Function GenerateKey(ByVal sPart1 As String) As String
        Dim sKey As String
        Dim sPart2 As String
        Dim sPart3 As String
        Dim sPart4 As String
        Dim iTens As Integer
        Dim lChecksum As Int32
        Dim lRemainder As Int32

        sPart1 = Trim$(sPart1)

        If Len(sPart1) <> PART1_LENGTH Then
            Err.Raise(vbObjectError + 512, Nothing, "Part 1 must be " & PART1_LENGTH & " characters")
        ElseIf Not IsNumeric(sPart1) Then
            Err.Raise(vbObjectError + 512, Nothing, "Part 1 must be numeric")
        Else
            ' The per-character loop rejects input that IsNumeric accepts but that holds
            ' non-digits, such as -1234, which CInt in GetCheckSum could not take one character at
            ' a time.
            For iTens = 1 To Len(sPart1)
                If Not IsNumeric(Mid$(sPart1, iTens, 1)) Then Err.Raise(vbObjectError + 512, Nothing, "Part 1 must be a whole positive numeric number")
            Next
        End If

01:
        ' Parts are redrawn until PartOK accepts them. The jump back from the final KeyOK check
        ' also lands here, which regenerates parts 2 to 4 while keeping part 1.
        sPart2 = ""
        For iTens = 1 To PART_LENGTH
            sPart2 &= CStr(RandomDigit())
        Next

        If Not PartOK(sPart2) Then
            GoTo 01
        End If

02:     sPart3 = ""
        For iTens = 1 To PART_LENGTH
            sPart3 &= CStr(RandomDigit())
        Next

        If Not PartOK(sPart3) Then
            GoTo 02
        End If

        sPart4 = CStr(RandomDigit())
        'Convert the part1, part2, part3, & part4 code into an integer
        Dim sKeyTemp As String = sPart1 & sPart2 & sPart3 & sPart4
        ' sKeyTemp has 14 digits, so GetCheckSum sums only the first 14 weighted positions. The
        ' shortfall to the next multiple of 211 lies from 1 to 211, and it is spread over
        ' positions 15, 16 and 17, which carry weights 14, 9 and 1.
        lChecksum = MOD_NUMBER - (GetCheckSum(sKeyTemp) Mod MOD_NUMBER)
        ' Example: a partial sum of 100 gives a shortfall of 111. 111 \ 14 = 7 leaves 13, and 13 \
        ' 9 = 1 leaves 4, so the digits are 7, 1 and 4, and 100 + 98 + 9 + 4 = 211.
        iTens = lChecksum \ POS_15_MULTIPLIER
        ' Capping at 9 keeps each position a single digit. For a shortfall of 211 the digits
        ' become 9, 9 and 4, since 126 + 81 + 4 = 211.
        If iTens > 9 Then iTens = 9
        sPart4 &= CStr(iTens)
        lRemainder = lChecksum - iTens * POS_15_MULTIPLIER
        iTens = lRemainder \ 9
        If iTens > 9 Then iTens = 9
        sPart4 &= CStr(iTens)
        iTens = CInt((lRemainder - iTens * 9) \ 1)
        sPart4 &= CStr(iTens)

        sKey = sPart1 & sPart2 & sPart3 & sPart4

        ' Validating the whole key again rejects cases where the computed final part is a
        ' forbidden pattern such as 7777.
        If Not KeyOK(sKey) Then
            GoTo 01
        End If

        GenerateKey = sKey
    End Function

    Public Function IsKeyOK(ByRef sKey As String) As Boolean
        'A short pause to stop hackers writing new key values tweaking the registry then reverting to stop it being copied
        Sleep(SLEEP_INTERVAL) 'Pause  for 1 seconds
        IsKeyOK = KeyOK(sKey)
    End Function

    Private Function KeyOK(ByVal sKey As String) As Boolean
        Dim sPart2 As String
        Dim sPart3 As String
        Dim sPart4 As String
        Dim iTens As Integer

        ' sKey is ByVal, so trimming here does not alter the string that IsKeyOK received by
        ' reference.
        sKey = Trim$(sKey)

        If Len(sKey) <> KEY_LENGTH Then
            KeyOK = False
        ElseIf Not IsNumeric(sKey) Then
            KeyOK = False
        Else
            For iTens = 1 To Len(sKey)
                ' Each character is checked because IsNumeric alone would accept a 17-character
                ' value containing a decimal point, and GetCheckSum needs plain digits.
                If Not IsNumeric(Mid$(sKey, iTens, 1)) Then Return False
            Next

            ' Parts 2, 3 and 4 start at positions 6, 10 and 14. Part 1 is not run through PartOK,
            ' so only the checksum constrains its digits.
            sPart2 = Mid$(sKey, PART1_LENGTH + 1, PART_LENGTH)
            sPart3 = Mid$(sKey, POS_03_MULTIPLIER, PART_LENGTH)
            sPart4 = Mid$(sKey, POS_15_MULTIPLIER, PART_LENGTH)
            If Not PartOK(sPart4) Then
                KeyOK = False
            ElseIf Not PartOK(sPart3) Then
                KeyOK = False
            ElseIf Not PartOK(sPart2) Then
                KeyOK = False
            ElseIf GetCheckSum(sKey) Mod MOD_NUMBER = 0 Then
                KeyOK = True
            Else
                KeyOK = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Sums each digit times its weight. CInt on a non-digit would throw, so callers check every
    ''' character first. The largest possible sum, 9 times 153, is 1377, well inside Int32.
    ''' </summary>
    Private Function GetCheckSum(ByRef sKey As String) As Int32
        Dim lCheckSum As Int32
        lCheckSum = 0

        'Convert part1, part2, & part3 code into an integer
        lCheckSum = lCheckSum + POS_01_MULTIPLIER * CInt(Mid$(sKey, 1, 1))
        lCheckSum = lCheckSum + POS_02_MULTIPLIER * CInt(Mid$(sKey, 2, 1))
        lCheckSum = lCheckSum + POS_03_MULTIPLIER * CInt(Mid$(sKey, 3, 1))
        lCheckSum = lCheckSum + POS_04_MULTIPLIER * CInt(Mid$(sKey, 4, 1))
        lCheckSum = lCheckSum + POS_05_MULTIPLIER * CInt(Mid$(sKey, 5, 1))
        lCheckSum = lCheckSum + POS_06_MULTIPLIER * CInt(Mid$(sKey, 6, 1))
        lCheckSum = lCheckSum + POS_07_MULTIPLIER * CInt(Mid$(sKey, 7, 1))
        lCheckSum = lCheckSum + POS_08_MULTIPLIER * CInt(Mid$(sKey, 8, 1))
        lCheckSum = lCheckSum + POS_09_MULTIPLIER * CInt(Mid$(sKey, 9, 1))
        lCheckSum = lCheckSum + POS_10_MULTIPLIER * CInt(Mid$(sKey, POS_03_MULTIPLIER, 1))
        lCheckSum = lCheckSum + POS_11_MULTIPLIER * CInt(Mid$(sKey, POS_11_MULTIPLIER, 1))
        lCheckSum = lCheckSum + POS_12_MULTIPLIER * CInt(Mid$(sKey, POS_02_MULTIPLIER, 1))
        lCheckSum = lCheckSum + POS_13_MULTIPLIER * CInt(Mid$(sKey, POS_10_MULTIPLIER, 1))
        lCheckSum = lCheckSum + POS_14_MULTIPLIER * CInt(Mid$(sKey, POS_15_MULTIPLIER, 1))
        ' Strings of any other length, such as the 14-digit draft in GenerateKey, get only the
        ' first 14 terms.
        If Len(sKey) = KEY_LENGTH Then
            lCheckSum = lCheckSum + POS_15_MULTIPLIER * CInt(Mid$(sKey, POS_06_MULTIPLIER, 1))
            lCheckSum = lCheckSum + POS_16_MULTIPLIER * CInt(Mid$(sKey, POS_14_MULTIPLIER, 1))
            lCheckSum = lCheckSum + POS_17_MULTIPLIER * CInt(Mid$(sKey, KEY_LENGTH, 1))
        End If
        GetCheckSum = lCheckSum

    End Function

End Class
