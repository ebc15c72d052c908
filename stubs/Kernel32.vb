' Stand-in for the part of Windows' kernel32 the library calls (INI files, Sleep, the volume
' serial), written in VB because no Windows DLL can be had here. The functions keep kernel32's
' names and argument order, so the library's calls stay as written.
Imports System.IO
Imports System.Text

Public Module Kernel32

    Private ReadOnly IniLock As New Object
    Private ReadOnly IniEncoding As New UTF8Encoding(False)

    ''' <summary>
    ''' The file on this machine: backslashes become the system's separator and, since Windows
    ''' ignores case in file names, an existing file whose name differs only in case is the same.
    ''' </summary>
    Private Function LocalPath(ByVal FileName As String) As String
        Dim Local As String = FileName.Replace("\"c, Path.DirectorySeparatorChar)
        Dim Folder As String = Path.GetDirectoryName(Local)
        If Not File.Exists(Local) AndAlso Directory.Exists(Folder) Then
            For Each Existing As String In Directory.GetFiles(Folder)
                If String.Equals(Path.GetFileName(Existing), Path.GetFileName(Local), StringComparison.OrdinalIgnoreCase) Then Return Existing
            Next
        End If
        Return Local
    End Function

    Private Function ReadLines(ByVal FileName As String) As List(Of String)
        Try
            Return New List(Of String)(File.ReadAllLines(LocalPath(FileName), IniEncoding))
        Catch ex As Exception When TypeOf ex Is FileNotFoundException OrElse TypeOf ex Is DirectoryNotFoundException
            Return New List(Of String)
        End Try
    End Function

    Private Function SectionName(ByVal Line As String) As String
        Line = Line.Trim()
        If Line.StartsWith("[") AndAlso Line.IndexOf("]"c) > 0 Then Return Line.Substring(1, Line.IndexOf("]"c) - 1).Trim()
        Return Nothing
    End Function

    Private Function KeyName(ByVal Line As String) As String
        If Line.TrimStart().StartsWith(";") OrElse Line.IndexOf("="c) < 0 Then Return Nothing
        Return Line.Substring(0, Line.IndexOf("="c)).Trim()
    End Function

    ''' <summary>
    ''' Finds a section's header line and the line after its last line; -1 when it is missing.
    ''' </summary>
    Private Function FindSection(ByVal Lines As List(Of String), ByVal Section As String, ByRef EndLine As Integer) As Integer
        For i As Integer = 0 To Lines.Count - 1
            If String.Equals(SectionName(Lines(i)), Section, StringComparison.OrdinalIgnoreCase) Then
                EndLine = i + 1
                Do While EndLine < Lines.Count AndAlso SectionName(Lines(EndLine)) Is Nothing
                    EndLine += 1
                Loop
                Return i
            End If
        Next
        Return -1
    End Function

    Private Function FindKey(ByVal Lines As List(Of String), ByVal First As Integer, ByVal Last As Integer, ByVal Key As String) As Integer
        For i As Integer = First To Last - 1
            If String.Equals(KeyName(Lines(i)), Key, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Copies the key's value, or the default when the section or key is missing, into the
    ''' caller's buffer, cut to nSize - 1 characters and ended by a null character, and returns
    ''' the number of characters copied.
    ''' </summary>
    Public Function GetPrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByRef lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
        Dim Value As String = If(lpDefault, "")
        SyncLock IniLock
            Dim Lines As List(Of String) = ReadLines(lpFileName)
            Dim EndLine As Integer
            Dim Header As Integer = FindSection(Lines, lpApplicationName, EndLine)
            If Header >= 0 Then
                Dim Line As Integer = FindKey(Lines, Header + 1, EndLine, lpKeyName)
                If Line >= 0 Then Value = Lines(Line).Substring(Lines(Line).IndexOf("="c) + 1).Trim()
            End If
        End SyncLock
        If nSize <= 0 Then Return 0
        If Value.Length > nSize - 1 Then Value = Value.Substring(0, nSize - 1)
        Dim Buffer As String = If(lpReturnedString, "")
        lpReturnedString = Value & ChrW(0) & If(Buffer.Length > Value.Length + 1, Buffer.Substring(Value.Length + 1), "")
        Return Value.Length
    End Function

    ''' <summary>
    ''' Sets a key, deletes it when lpString is Nothing, or deletes the whole section when
    ''' lpKeyName is Nothing. The file and its folder are created as needed. Returns 1 on success.
    ''' </summary>
    Public Function WritePrivateProfileString(ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
        SyncLock IniLock
            Dim Lines As List(Of String) = ReadLines(lpFileName)
            Dim EndLine As Integer
            Dim Header As Integer = FindSection(Lines, lpApplicationName, EndLine)
            If lpKeyName Is Nothing Then
                If Header >= 0 Then Lines.RemoveRange(Header, EndLine - Header)
            Else
                Dim Line As Integer = If(Header >= 0, FindKey(Lines, Header + 1, EndLine, lpKeyName), -1)
                If lpString Is Nothing Then
                    If Line >= 0 Then Lines.RemoveAt(Line)
                ElseIf Line >= 0 Then
                    Lines(Line) = lpKeyName & "=" & lpString
                Else
                    If Header < 0 Then
                        Lines.Add("[" & lpApplicationName & "]")
                        EndLine = Lines.Count
                    End If
                    Lines.Insert(EndLine, lpKeyName & "=" & lpString)
                End If
            End If
            Dim FileName As String = LocalPath(lpFileName)
            Directory.CreateDirectory(Path.GetDirectoryName(FileName))
            File.WriteAllLines(FileName, Lines, IniEncoding)
        End SyncLock
        Return 1
    End Function

    Public Sub Sleep(ByVal dwMilliseconds As Integer)
        Threading.Thread.Sleep(dwMilliseconds)
    End Sub

    ''' <summary>
    ''' Gives the serial number of the volume: here the first 32 bits of the machine's id in
    ''' /etc/machine-id (made when the system is installed, as Windows makes a serial when a volume
    ''' is formatted). Returns 0 when it cannot be read, as kernel32 does on failure.
    ''' </summary>
    Public Function GetVolumeInformation(ByVal lpRootPathName As String, ByVal lpVolumeNameBuffer As String, ByVal nVolumeNameSize As Short, ByRef lpVolumeSerialNumber As Integer, ByRef lpMaximumComponentLength As Integer, ByRef lpFileSystemFlags As Integer, ByVal lpFileSystemNameBuffer As String, ByVal nFileSystemNameSize As Integer) As Integer
        Try
            Dim Id As String = File.ReadAllText(If(File.Exists("/etc/machine-id"), "/etc/machine-id", "/var/lib/dbus/machine-id")).Trim()
            lpVolumeSerialNumber = BitConverter.ToInt32(BitConverter.GetBytes(UInteger.Parse(Id.Substring(0, 8), Globalization.NumberStyles.HexNumber)), 0)
            lpMaximumComponentLength = 255
            lpFileSystemFlags = 0
            Return 1
        Catch ex As Exception
            Return 0
        End Try
    End Function

End Module
