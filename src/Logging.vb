Option Explicit On

Public Class Logging
    ''' <summary>
    ''' Number of days of daily log files to keep. LogMessageToFile may replace it from the registry
    ''' on its first call, and uses it to choose which older files to delete.
    ''' </summary>
    Private _logdeletethreshold As Integer = 15
    Private _Company As String
    Private _ProgramName As String
    Private _Version As String = "Unknown version number"

    ''' <summary>
    ''' The cleanup in LogMessageToFile uses this prefix to recognise log files. LogFile builds
    ''' names from its own identical literal, so both must change together or old files will no
    ''' longer match.
    ''' </summary>
    Private Const LogfileName = "Logfile "

    Public Sub New(ByVal Company As String, ByVal ProgramName As String, ByVal Version As String)
        _Company = Company
        _ProgramName = ProgramName
        _Version = Version
    End Sub


    Public Property LogDeleteThreshold() As Integer
        Get
            LogDeleteThreshold = _logdeletethreshold
        End Get
        Set(value As Integer)
            ' Only negative values are refused. Zero is accepted and makes the cleanup delete
            ' every matching file dated before the current day's file.
            If value < 0 Then
                Throw New Exception("LogDeleteThreshold must be greater than 0.")
            End If
            _logdeletethreshold = value
        End Set
    End Property

    Public Function LogFolder() As String
        ' Folder under the user's application data. It ends with a backslash so that LogFile can
        ' append a file name directly, and LogMessageToFile creates it when it is missing.
        Return Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) & "\" & _Company & "\" & _ProgramName & "\"
    End Function

    Public Function LogFile() As String
        Dim LogFolderTemp As String
        LogFolderTemp = LogFolder()
        Dim LogfileName As String
        ' There is one file per calendar day, named from the year plus a zero-padded month and
        ' day, so month 3 day 5 gives a name ending in 0305. The fixed width makes the names sort
        ' in date order, and the cleanup comparison depends on that.
        LogfileName = "Logfile " & Now.Year & Format$(Now.Month, "00") & Format$(Now.Day, "00")
        Return LogFolderTemp & LogfileName & ".log"
    End Function

    Public Function WriteToEventLog(ByVal Entry As String, ByVal AppName As String, ByVal EventType As EventLogEntryType, ByVal LogName As String) As Boolean
        Try
            'Logs message in event log
            Dim objEventLog As New EventLog()
            ' A Static local in an instance method is kept per object, so the source check runs
            ' once per Logging instance. The flag is set before the check, so if creating the
            ' source throws, the outer Catch returns False and this instance never tries again.
            Static bCreatedEventLogSource As Boolean = False
            'Register the App as an Event Source
            If bCreatedEventLogSource = False Then
                bCreatedEventLogSource = True
                If Not EventLog.SourceExists(AppName) Then
                    EventLog.CreateEventSource(AppName, LogName)
                    objEventLog.Source = AppName
                    ' Mono's event log cannot change the overflow policy; the entry is logged all the same
                    Try
                        ' Lets the new log overwrite entries when it is full. Only
                        ' NotSupportedException is swallowed, so any other failure here still ends
                        ' the call with False.
                        objEventLog.ModifyOverflowPolicy(OverflowAction.OverwriteAsNeeded, 7)
                    Catch ex As NotSupportedException
                    End Try
                End If
            End If
            'Log the entry
            objEventLog.Source = AppName
            objEventLog.WriteEntry(Entry, EventType)
            ' Returns True only when WriteEntry completed. Every exception is absorbed and
            ' reported as False rather than thrown.
            WriteToEventLog = True
        Catch exp As Exception
            'Ignore error so that the process continues
            WriteToEventLog = False
        End Try
    End Function

    Public Sub LogMessageToFile(ByRef LogMsg As String)
        Try
            ' These are per-instance flags, so the registry is read once per Logging object. Later
            ' registry changes take effect only in a new instance.
            Static bRegistryRead As Boolean = False
            Static bLoggingDisabled As Boolean = False

            If bRegistryRead = False Then
                Dim regValue As Object
                ' Each of the three locations (machine-wide, user-wide and per-program for the
                ' user) can only switch logging off. A value of 1 in any of them disables logging,
                ' and nothing read later turns it back on. A missing value yields the default 0.
                regValue = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\ValneRio", "NoLogFiles", "0")
                If regValue = "1" Then bLoggingDisabled = True
                regValue = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ValneRio", "NoLogFiles", "0")
                If regValue = "1" Then bLoggingDisabled = True
                regValue = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ValneRio\" & _ProgramName, "NoLogFiles", "0")
                If regValue = "1" Then bLoggingDisabled = True
                'Dont forget to install the default branch (This is overwritten by the following if set)
                regValue = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\ValneRio", "NumberLogFiles", _logdeletethreshold)
                ' Later reads override earlier ones, so the per-program user value beats the
                ' user-wide one, which beats the machine-wide one. Passing the current threshold
                ' as the default leaves it unchanged when a value is absent.
                If regValue <> Nothing AndAlso regValue <> _logdeletethreshold Then _logdeletethreshold = CInt(regValue)
                'F23-62 Allow non-domain user to change registry setting (both action and message)
                regValue = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ValneRio", "NumberLogFiles", _logdeletethreshold)
                If regValue <> Nothing AndAlso regValue <> _logdeletethreshold Then _logdeletethreshold = CInt(regValue)
                'F23-62 Allow non-domain user to change registry setting (both action and message)
                regValue = My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\ValneRio\" & _ProgramName, "NumberLogFiles", _logdeletethreshold)
                If regValue <> Nothing AndAlso regValue <> _logdeletethreshold Then _logdeletethreshold = CInt(regValue)
                ' This is set only after every read has succeeded. If CInt throws on a non-numeric
                ' value, the Catch runs and the whole read is repeated on the next call.
                bRegistryRead = True
            End If

            If bLoggingDisabled = False Then
                Dim LogFolderTemp As String
                LogFolderTemp = LogFolder()

                ' Initialised once to the time of first use. The cleanup below runs once the clock
                ' has passed it and then pushes it a day ahead, so deletion happens at most once a
                ' day per instance.
                Static dtNextCleanUpDate As DateTime = Now
                ' Create log directory if it does not exist.
                If Not (System.IO.Directory.Exists(LogFolderTemp)) Then System.IO.Directory.CreateDirectory(LogFolderTemp)

                Static bReset As Boolean = True
                Static dtResetBeforeDayEnds As Date = New Date(2000, 1, 1)
                Dim iFile As Integer = FreeFile()
                ' The file is opened in shared append mode and closed after every message, so
                ' several instances or processes can add to the same day's file.
                FileOpen(iFile, LogFile(), OpenMode.Append, OpenAccess.Default, OpenShare.Shared)
                ' The fixed past starting date never equals Today. So the first message of an
                ' instance, and the first one after midnight, set bReset and get the header block,
                ' which then sits at the top of the new day's file.
                If dtResetBeforeDayEnds <> Today() Then
                    bReset = True
                    dtResetBeforeDayEnds = Today()
                End If
                If bReset Then
                    Dim myCI As New System.Globalization.CultureInfo(System.Globalization.CultureInfo.CurrentCulture.Name)
                    Dim tz As TimeZone = TimeZone.CurrentTimeZone
                    PrintLine(iFile, "")
                    PrintLine(iFile, "+-------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------")
                    PrintLine(iFile, "|   ")
                    PrintLine(iFile, "|   Current time:              " & Now.ToString & " (" & myCI.DateTimeFormat.ShortDatePattern.ToString & " " & tz.StandardName & " " & tz.DaylightName.ToString & ") ")
                    PrintLine(iFile, "|   Current time (UTC):        " & Date.UtcNow.ToString)
                    PrintLine(iFile, "|   Computer name:             " & My.Computer.Name)
                    PrintLine(iFile, "|   Operating system:          " & My.Computer.Info.OSFullName)
                    ' Bytes are divided by 1024 twice to give megabytes with two decimals; for
                    ' example, 8589934592 bytes prints 8192.00 MB.
                    PrintLine(iFile, "|   Total physical memory:     " & Format(My.Computer.Info.TotalPhysicalMemory / 1024 / 1024, "0.00") & " MB")
                    PrintLine(iFile, "|   Available physical memory: " & Format(My.Computer.Info.AvailablePhysicalMemory / 1024 / 1024, "0.00") & " MB")
                    PrintLine(iFile, "|   Culture:                   " & myCI.Name)
                    PrintLine(iFile, "|   Company name:              " & _Company)
                    PrintLine(iFile, "|   Product name:              " & _ProgramName)
                    PrintLine(iFile, "|   Version:                   " & _Version)
                    PrintLine(iFile, "|   Logfile name:              " & LogFile())
                    PrintLine(iFile, "|   ")
                    PrintLine(iFile, "+-------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------")
                    PrintLine(iFile, "")
                End If
                ' Each entry is one line: the local time, a tab, then the message.
                PrintLine(iFile, Now & vbTab & LogMsg)
                FileClose(iFile)
                'Delete any logs older than the log delete threshold (checked at most once a day).
                If dtNextCleanUpDate < Now Then
                    dtNextCleanUpDate = Now.AddDays(1)
                    Dim LastFilesLogDate As DateTime
                    ' The cutoff is the threshold number of days before now. With a threshold of
                    ' 15 and a current file ending 0320, the cutoff name ends 0305.
                    LastFilesLogDate = Now.AddDays(0 - _logdeletethreshold)
                    Dim LogfileNameTemp As String
                    LogfileNameTemp = LogfileName & LastFilesLogDate.Year & Format$(LastFilesLogDate.Month, "00") & Format$(LastFilesLogDate.Day, "00")
                    LogfileNameTemp = LogfileNameTemp.ToLower
                    For Each FileToDelete In System.IO.Directory.GetFiles(LogFolderTemp)
                        Dim NoExtFileName As String = System.IO.Path.GetFileNameWithoutExtension(FileToDelete.ToString.ToLower)
                        ' Names are compared as lowercase strings, and because the date part is
                        ' fixed-width, a smaller string means an earlier day. With the cutoff
                        ' above, 0304 is deleted and 0305 is kept. Any file in the folder with the
                        ' prefix qualifies, whatever its extension.
                        If NoExtFileName.StartsWith(LogfileName.ToLower) AndAlso NoExtFileName < LogfileNameTemp Then
                            System.IO.File.Delete(FileToDelete)
                        End If
                    Next
                End If
                ' Cleared only after the header and message were written, so a failure on the way
                ' leaves the header due on the next call.
                If bReset = True Then bReset = False
            End If
        Catch exp As Exception
            'Ignore error so that the process continues
            Try
                ' Failures are reported to the event log with the program name as the source. The
                ' inner Try discards any error there, so LogMessageToFile never throws to its
                ' caller.
                EventLog.WriteEntry(_ProgramName, "Failed to write to file " & LogFile() & ". Error returned = " & exp.Message, EventLogEntryType.Error)
            Catch exp2 As Exception
            End Try
        End Try
    End Sub

End Class
