Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' Holds the path of one settings INI file, which the constructor picks once. It reads, writes and
''' deletes keys in that file through the Win32 profile-string calls. An empty path makes reads
''' return Nothing and writes do nothing.
''' </summary>
Public Class Reg2INI

    Private INIFolder As String
    Private INIFile As String

    Public Sub New(ByVal Company As String)
        Try
            ' The default location is a folder named after Company under the machine-wide
            ' application data folder. For Company "Acme" on a usual Windows install that is
            ' C:\ProgramData\Acme\Settings.INI.
            INIFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & Company
            INIFile = INIFolder & "\Settings.INI"

            Try
                Dim Value As String = IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly().Location)
                ' A site.xml file beside the running assembly moves the settings file into the
                ' assembly's own folder instead.
                If File.Exists(Value & "\site.xml") = True Then
                    INIFolder = Value
                    INIFile = Value & "\Settings.INI"
                End If
            Catch
                ' If the assembly location can't be read, the default location is restored.
                INIFolder = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & Company
                INIFile = INIFolder & "\Settings.INI"
            End Try

            ' The folder must exist before the profile calls can create the file inside it.
            If Directory.Exists(INIFolder) = False Then
                Directory.CreateDirectory(INIFolder)
            End If
            ' The settings file there, whatever the case of its name, as Windows finds it: other parts write settings.INI
            INIFile = If(Directory.GetFiles(INIFolder).FirstOrDefault(Function(Name) String.Equals(IO.Path.GetFileName(Name), "Settings.INI", StringComparison.OrdinalIgnoreCase)), INIFile)
        Catch ex As Exception
            ' Any failure here, for example no right to create the folder, leaves the path empty.
            ' The other members treat an empty path as "no settings file".
            INIFile = ""
        End Try
    End Sub

    ''' <summary>
    ''' Seeds the INI file from the registry only when the file doesn't exist yet. It copies ICode,
    ''' Path, Language and Country into a section named after the registry path string. If the file
    ''' already exists, nothing is read or written.
    ''' </summary>
    Public Sub Check(ByVal Path As String)
        On Error GoTo Err_generator
        Dim Value As String

        If File.Exists(INIFile) = False Then
            ' Registry.GetValue returns "" when the key exists but the value doesn't, and Nothing
            ' when the key itself is missing; WriteIni with Nothing removes the INI key rather
            ' than writing an empty one.
            Value = My.Computer.Registry.GetValue(("HKEY_LOCAL_MACHINE\" & Path), "ICode", "")
            WriteIni(Path, "ICode", Value)
            Value = My.Computer.Registry.GetValue(("HKEY_LOCAL_MACHINE\" & Path), "Path", "")
            WriteIni(Path, "Path", Value)
            Value = My.Computer.Registry.GetValue(("HKEY_LOCAL_MACHINE\" & Path), "Language", "")
            WriteIni(Path, "Language", Value)
            Value = My.Computer.Registry.GetValue(("HKEY_LOCAL_MACHINE\" & Path), "Country", "")
            WriteIni(Path, "Country", Value)
        End If
        Exit Sub

' After any error in the first pass, this pass runs with errors ignored. It takes ICode from
' HKEY_CURRENT_USER and the other three values from HKEY_LOCAL_MACHINE. If the first pass had
' already created the file, nothing more is written.
Err_generator:
        On Error Resume Next
        If INIFile.Length > 0 Then
            If File.Exists(INIFile) = False Then
                Value = My.Computer.Registry.GetValue(("HKEY_CURRENT_USER\" & Path), "ICode", "")
                WriteIni(Path, "ICode", Value)
                Value = My.Computer.Registry.GetValue(("HKEY_LOCAL_MACHINE\" & Path), "Path", "")
                WriteIni(Path, "Path", Value)
                Value = My.Computer.Registry.GetValue(("HKEY_LOCAL_MACHINE\" & Path), "Language", "")
                WriteIni(Path, "Language", Value)
                Value = My.Computer.Registry.GetValue(("HKEY_LOCAL_MACHINE\" & Path), "Country", "")
                WriteIni(Path, "Country", Value)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the value of Key in Section, or Nothing when the key is missing or empty or no file
    ''' path is set. Values are cut at 254 characters because the 255-character buffer includes the
    ''' terminating null.
    ''' </summary>
    Public Function ReadIni(ByRef Section As String, ByRef Key As String) As String
        If INIFile.Length > 0 Then
            Dim temp As String
            temp = Space(255)
            Dim size As Integer = GetPrivateProfileString(Section, Key, "", temp, 255, INIFile)
            ' size is the number of characters copied, so Left drops the padding spaces left over
            ' from Space(255).
            If Not size = 0 Then ReadIni = Microsoft.VisualBasic.Left(temp, size) : Exit Function
            ReadIni = Nothing
        Else
            ReadIni = Nothing
        End If
    End Function

    ''' <summary>
    ''' Creates the file or section as needed. Following the Win32 API, a Nothing Value removes the
    ''' key.
    ''' </summary>
    Public Sub WriteIni(ByRef Section As String, ByRef Key As String, ByRef Value As String)
        If INIFile.Length > 0 Then
            On Error GoTo Err_generator
            WritePrivateProfileString(Section, Key, Value, INIFile)
            Exit Sub
Err_generator:
            ' The first failure retries the same call once with error trapping off, so a second
            ' failure reaches the caller.
            On Error GoTo 0
            If INIFile.Length > 0 Then
                WritePrivateProfileString(Section, Key, Value, INIFile)
            Else
                Err.Raise(Err.Description)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Passing a null value to WritePrivateProfileString removes the key. A failure is retried
    ''' once, as in WriteIni.
    ''' </summary>
    Public Sub DeleteIni(ByRef Section As String, ByRef Key As String)
        If INIFile.Length > 0 Then
            On Error GoTo Err_generator
            WritePrivateProfileString(Section, Key, Nothing, INIFile)
            Exit Sub
Err_generator:
            On Error GoTo 0
            If INIFile.Length > 0 Then
                WritePrivateProfileString(Section, Key, Nothing, INIFile)
            End If
        End If
    End Sub

End Class
