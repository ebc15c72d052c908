' Mirrors a folder on an IPoint server into a local folder on a schedule. Missing or outdated
' files are downloaded, and local files and subfolders with no server counterpart are deleted. The
' outer class holds the settings, computes the next due time and checks it from a one-second
' timer. When a run is due, it creates a clsSyncFolders instance, hands it the server, connection
' ID and both folders, and starts it. The nested class does the work on a BackgroundWorker,
' recursing through subfolders, then files, then single files, and retries each step up to three
' times. Its FolderSyncEnd event clears the outer reference, which doubles as the running flag,
' and triggers rescheduling; its messages are forwarded through the outer onMessage event.
Imports ValneRio.IPoint
Imports System.Threading
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Public Class FolderSynchronization

    ''' <summary>
    ''' Raised for progress and error messages, including those forwarded from the running sync
    ''' instance; every message raised in this file uses the Information entry type.
    ''' </summary>
    Public Event onMessage(ByVal Message As String, ByVal EventType As System.Diagnostics.EventLogEntryType)

    ''' <summary>
    ''' Set only while a run is in progress. SynchronizeFolder creates it and the FolderSyncEnd
    ''' handler sets it back to Nothing, so SynchronizationRunning reads it as the running flag.
    ''' </summary>
    Public WithEvents _syncfolders As clsSyncFolders
    ''' <summary>
    ''' Created by StartTimer and cleared by StopTimer; its Elapsed handler checks the due time once
    ''' per second.
    ''' </summary>
    WithEvents _tmrRun As System.Timers.Timer
    Private _iPointServer As IPoint.Server
    Private _ConnectionID As Guid

    Private _Enabled As Boolean = False
    Private _RemoteFolder As String = ""
    Private _LocalFolder As String = ""
    Private _Schedule As enumSchedule = enumSchedule.EveryHour
    ''' <summary>
    ''' Seconds after midnight, read only by the RunOnce schedule; for example 7200 schedules 02:00
    ''' on the following day.
    ''' </summary>
    Private _SynchronizeAt As Double
    ''' <summary>
    ''' 9999-12-31 means "not scheduled": the timer compares Now against this value, so no run
    ''' becomes due until CalculateNextSynchronization sets a real time.
    ''' </summary>
    Private _NextSynchronization As Date = New Date(9999, 12, 31)

    ''' <summary>
    ''' Performs one synchronization pass. A new instance is created for each run, and Server,
    ''' ConnectionID and both folders must be set before Start.
    ''' </summary>
    Public Class clsSyncFolders

        Private WithEvents BackgroundWorker1 As New System.ComponentModel.BackgroundWorker
        Private _server As IPoint.Server
        Private _connectionID As Guid
        Private _from As String = ""
        Private _to As String = ""
        ''' <summary>
        ''' Set by Abort and read only in SynchronizeFile, before each copy attempt.
        ''' </summary>
        Private _aborted As Boolean = False
        ''' <summary>
        ''' Each retry loop below makes up to MaxRetries attempts, sleeping RetrySleep milliseconds
        ''' between them; after the last failure it throws a new Exception that carries only the
        ''' message.
        ''' </summary>
        Private MaxRetries As Integer = 3
        Private RetrySleep As Integer = 100

        Event FolderSyncBegin()
        Event FolderSyncEnd()
        Event onMessage(ByVal Message As String, ByVal EventType As System.Diagnostics.EventLogEntryType)

        Property Server() As IPoint.Server
            Get
                Return _server
            End Get
            Set(ByVal value As IPoint.Server)
                _server = value
            End Set
        End Property

        Property ConnectionID() As Guid
            Get
                Return _connectionID
            End Get
            Set(value As Guid)
                _connectionID = value
            End Set
        End Property

        ''' <summary>
        ''' Paths are built by plain concatenation, so the setter guarantees a trailing backslash:
        ''' "D:\Data" becomes "D:\Data\". An empty value becomes "\", so the empty check in
        ''' SynchronizeFolder only catches a folder that was never set.
        ''' </summary>
        Property ServerSyncFolder As String
            Get
                Return _from
            End Get
            Set(ByVal value As String)
                _from = value
                If Not _from.EndsWith("\") Then _from = _from & "\"
            End Set
        End Property

        ''' <summary>
        ''' Same trailing-backslash rule; IsInsideLocalFolder and every local path below are built
        ''' from this value.
        ''' </summary>
        Property LocalSyncFolder As String
            Get
                Return _to
            End Get
            Set(ByVal value As String)
                _to = value
                If Not _to.EndsWith("\") Then _to = _to & "\"
            End Set
        End Property

        Public Sub Abort()
            _aborted = True
        End Sub

        ''' <summary>
        ''' RunWorkerAsync returns at once and the work runs on a pool thread. If it throws, for
        ''' example because the worker is still busy, the failure is only reported and
        ''' FolderSyncBegin is not raised.
        ''' </summary>
        Public Sub Start()
            Try
                RaiseEvent onMessage("Starting file synchronization in background.", EventLogEntryType.Information)
                BackgroundWorker1.RunWorkerAsync()
                RaiseEvent FolderSyncBegin()
            Catch ex As Exception
                RaiseEvent onMessage("Failed to start file synchronization: " & ex.Message, EventLogEntryType.Information)
            End Try
        End Sub

        ''' <summary>
        ''' Exceptions are caught here, so the worker always completes normally and
        ''' RunWorkerCompleted still raises FolderSyncEnd after a failed run.
        ''' </summary>
        Private Sub BackgroundWorker1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
            Try
                RaiseEvent onMessage("Synchronizing folder: " & _from, EventLogEntryType.Information)
                SynchronizeFolder(_from, True)
            Catch ex As Exception
                RaiseEvent onMessage("File synchronization failed: " & ex.Message, EventLogEntryType.Information)
            End Try
        End Sub

        Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
            Try
                RaiseEvent onMessage("File synchronization done.", EventLogEntryType.Information)
                ' The owner relies on this event to clear its reference and schedule the next run;
                ' without it no further run would start.
                RaiseEvent FolderSyncEnd()
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Mirrors one server folder into its local counterpart, recurses into every server
        ''' subfolder, then syncs this folder's files. FolderName stays the server root throughout,
        ''' and SubFolderName is the path below it, empty at the top level. Example: root "D:\Srv\"
        ''' with SubFolderName "A\B" gives server folder "D:\Srv\A\B" and local folder _to &amp;
        ''' "A\B".
        ''' </summary>
        Private Sub SynchronizeFolder(ByVal FolderName As String, ByVal IncludeSubFolders As Boolean, Optional ByVal SubFolderName As String = "")

            ' Does nothing, without any message, when the server or either folder was never set.
            If Server Is Nothing Then Exit Sub
            If _from = "" Then Exit Sub
            If _to = "" Then Exit Sub

            Dim ServerSubDirectory As IPoint.IODirectoryInfo = Nothing, ServerDirectory As IPoint.IODirectoryInfo
            Dim ClientSubFolderInfo As IO.DirectoryInfo, ServerSubFolderName As String, ClientSubFolderName As String
            Dim Retry As Integer = 0
            Try
                ' Holds the full paths of the existing local subfolders. Each one matched by a
                ' server subfolder is removed from the list, and whatever remains is deleted
                ' below.
                Dim ClientSubFolderList As New ArrayList
                For Retry = 0 To MaxRetries - 1
                    Try
                        ClientSubFolderList.Clear()
                        If SubFolderName = "" Then
                            ServerSubFolderName = FolderName
                            ClientSubFolderName = _to
                        Else
                            ServerSubFolderName = FolderName & SubFolderName
                            ClientSubFolderName = _to & SubFolderName
                        End If

                        ServerDirectory = Server.FolderInfo(_connectionID, ServerSubFolderName, False)
                        ' On the first call this also creates the local root itself.
                        If Not IO.Directory.Exists(ClientSubFolderName) Then
                            IO.Directory.CreateDirectory(ClientSubFolderName)
                        End If
                        Dim ClientDirectoryInfo As New IO.DirectoryInfo(ClientSubFolderName)
                        For Each ClientSubFolderInfo In ClientDirectoryInfo.GetDirectories
                            ClientSubFolderList.Add(ClientSubFolderInfo.FullName)
                        Next

                        ' At the top level ClientSubFolderName is _to, which ends in a backslash,
                        ' so the name is appended directly. Below that level the path has no
                        ' trailing separator, hence the extra "\" in the other branch.
                        For Each ServerSubDirectory In ServerDirectory.GetDirectories
                            If SubFolderName = "" Then
                                ' Server names that would resolve outside the local root, or to
                                ' the root itself, are skipped, so they are neither kept nor
                                ' synced.
                                If Not IsInsideLocalFolder(ClientSubFolderName & ServerSubDirectory.Name) Then Continue For
                                If ClientSubFolderList.Contains(IO.Path.GetFullPath(ClientSubFolderName & ServerSubDirectory.Name)) Then
                                    ClientSubFolderList.Remove(IO.Path.GetFullPath(ClientSubFolderName & ServerSubDirectory.Name))
                                End If

                                ' Both branches recurse, and only the flag passed down alternates,
                                ' so every server subfolder is descended. A failure inside a
                                ' subfolder is swallowed here, so its siblings still sync and this
                                ' attempt is not retried.
                                If IncludeSubFolders Then
                                    Try
                                        SynchronizeFolder(FolderName, False, ServerSubDirectory.Name)
                                    Catch ex As Exception
                                    End Try
                                Else
                                    Try
                                        SynchronizeFolder(FolderName, True, ServerSubDirectory.Name)
                                    Catch ex As Exception
                                    End Try
                                End If
                            Else
                                If Not IsInsideLocalFolder(ClientSubFolderName & "\" & ServerSubDirectory.Name) Then Continue For
                                If ClientSubFolderList.Contains(IO.Path.GetFullPath(ClientSubFolderName & "\" & ServerSubDirectory.Name)) Then
                                    ClientSubFolderList.Remove(IO.Path.GetFullPath(ClientSubFolderName & "\" & ServerSubDirectory.Name))
                                End If

                                If IncludeSubFolders Then
                                    Try
                                        SynchronizeFolder(FolderName, False, SubFolderName & "\" & ServerSubDirectory.Name)
                                    Catch ex As Exception
                                    End Try
                                Else
                                    Try
                                        SynchronizeFolder(FolderName, True, SubFolderName & "\" & ServerSubDirectory.Name)
                                    Catch ex As Exception
                                    End Try
                                End If
                            End If
                        Next

                        ' Local subfolders with no server counterpart are removed with all their
                        ' contents; a failed removal is ignored and the folder stays until a later
                        ' run.
                        If ClientSubFolderList.Count > 0 Then
                            For i As Integer = 0 To ClientSubFolderList.Count - 1
                                Try
                                    DirectoryDelete(ClientSubFolderList(i))
                                Catch ex As Exception
                                End Try
                            Next
                        End If
                        ' Files are handled after all deeper levels, so this folder's own files
                        ' are updated last.
                        SynchronizeFiles(ServerDirectory, SubFolderName)
                        Exit For
                    Catch ex As Exception
                        ' A retry repeats the whole folder, including recursive calls for
                        ' subfolders that were already synced.
                        If Retry = MaxRetries - 1 Then Throw New Exception(ex.Message)
                        Thread.Sleep(RetrySleep)
                    End Try
                Next
            Catch ex As Exception
                ' The rethrown exception reaches either the swallowing catch in the parent call or
                ' the DoWork handler.
                RaiseEvent onMessage("Synchronization of folder " & FolderName & SubFolderName & " failed: " & ex.Message, EventLogEntryType.Information)
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Makes the files of one local folder match the server listing dir. Local files absent on
        ''' the server are deleted first; then missing files are downloaded and changed ones
        ''' downloaded again.
        ''' </summary>
        Private Sub SynchronizeFiles(ByVal dir As IPoint.IODirectoryInfo, ByVal SubFolderName As String)
            Dim Retry As Integer = 0
            Try
                For Retry = 0 To MaxRetries - 1
                    Try
                        Dim ServerFile As IPoint.IOFileInfo, ClientFileName As String
                        ' Full paths of the current local files. Each one with a server file of
                        ' the same name is removed from the list, and the files that remain are
                        ' deleted.
                        Dim FileList As New ArrayList
                        Dim ClientSubFolderName As String

                        If SubFolderName = "" Then
                            ClientSubFolderName = _to
                        Else
                            ClientSubFolderName = _to & SubFolderName
                        End If

                        Dim info As New IO.DirectoryInfo(ClientSubFolderName)
                        Dim f As IO.FileInfo
                        For Each f In info.GetFiles
                            FileList.Add(f.FullName)
                        Next

                        For Each ServerFile In dir.GetFiles
                            If SubFolderName = "" Then
                                ClientFileName = _to & ServerFile.Name
                            Else
                                ClientFileName = _to & SubFolderName & "\" & ServerFile.Name
                            End If
                            ' FileInfo.FullName is a full path, so the built name is resolved with
                            ' GetFullPath before the comparison.
                            If FileList.Contains(IO.Path.GetFullPath(ClientFileName)) Then FileList.Remove(IO.Path.GetFullPath(ClientFileName))
                        Next

                        If FileList.Count > 0 Then
                            For i As Integer = 0 To FileList.Count - 1
                                Try
                                    If IO.File.Exists(FileList(i)) Then
                                        FileDelete(FileList(i))
                                    End If
                                Catch ex As Exception
                                End Try
                            Next
                        End If

                        ' The server listing is requested again for the copy pass, after the
                        ' deletions.
                        For Each ServerFile In dir.GetFiles
                            If SubFolderName = "" Then
                                ClientFileName = _to & ServerFile.Name
                            Else
                                ClientFileName = _to & SubFolderName & "\" & ServerFile.Name
                            End If
                            ' Skips server file names that would resolve outside the local root.
                            If Not IsInsideLocalFolder(ClientFileName) Then Continue For
                            If Not IO.File.Exists(ClientFileName) Then
                                Try
                                    SynchronizeFile(ServerFile, ClientFileName)
                                Catch ex As Exception
                                End Try
                            Else
                                Dim LastWriteTimeUTC = IO.File.GetLastWriteTimeUtc(ClientFileName)
                                ' A file is downloaded again when its last-write time falls on
                                ' another calendar day, or differs by more than one second on the
                                ' same day. Example: 10:00:00.6 against 10:00:00.0 differ by 0.6 s
                                ' and are left alone, while 23:59:59.9 against 00:00:00.2 on the
                                ' next day are copied.
                                If ServerFile.LastWriteTimeUTC <> LastWriteTimeUTC Then
                                    If ServerFile.LastWriteTimeUTC.Year <> LastWriteTimeUTC.Year Or ServerFile.LastWriteTimeUTC.Month <> LastWriteTimeUTC.Month Or ServerFile.LastWriteTimeUTC.Day <> LastWriteTimeUTC.Day Then
                                        Try
                                            SynchronizeFile(ServerFile, ClientFileName)
                                        Catch ex As Exception
                                        End Try
                                    Else
                                        If Math.Abs(ServerFile.LastWriteTimeUTC.Subtract(LastWriteTimeUTC).TotalSeconds) > 1 Then
                                            Try
                                                SynchronizeFile(ServerFile, ClientFileName)
                                            Catch ex As Exception
                                            End Try
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        Exit For
                    Catch ex As Exception
                        If Retry = MaxRetries - 1 Then Throw New Exception(ex.Message)
                        Thread.Sleep(RetrySleep)
                    End Try
                Next
            Catch ex As Exception
                RaiseEvent onMessage("Synchronization of files in folder " & _to & SubFolderName & " failed: " & ex.Message, EventLogEntryType.Information)
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Downloads one server file in chunks over a newly created local file, then copies the
        ''' server's times and attributes onto it. This lets SynchronizeFiles see matching times on
        ''' the next run.
        ''' </summary>
        Private Sub SynchronizeFile(ByVal f As IPoint.IOFileInfo, ByVal ClientFileName As String)

            Dim Retry As Integer = 0
            Dim transferredBytes As Integer = 0
            Dim BufferSize As Integer = &H8000

            ' Captured once before the retry loop, so every attempt applies the same values.
            Dim CreationTimeUTC As Date = f.CreationTimeUTC
            Dim LastAccessTimeUTC As Date = f.LastAccessTimeUTC
            Dim LastWriteTimeUTC As Date = f.LastWriteTimeUTC
            Dim attrib As IO.FileAttributes = f.Attributes
            Dim StatusWritten As Boolean = False
            Try
                For Retry = 0 To MaxRetries - 1
                    Try
                        ' Abort only raises FolderSyncEnd at this point; the current copy attempt
                        ' still proceeds.
                        If _aborted = True Then
                            RaiseEvent FolderSyncEnd()
                        End If
                        ' Limits the progress message to one per file, even when attempts are
                        ' retried.
                        If StatusWritten = False Then
                            RaiseEvent onMessage("Synchronizing file: " & ClientFileName, EventLogEntryType.Information)
                            StatusWritten = True
                        End If
                        If IO.File.Exists(ClientFileName) Then
                            ' A read-only attribute copied from the server would make the delete fail.
                            IO.File.SetAttributes(ClientFileName, IO.FileAttributes.Normal)
                            IO.File.Delete(ClientFileName)
                        End If
                        ' Each attempt copies the file from its start.
                        transferredBytes = 0
                        Using fs As New IO.FileStream(ClientFileName, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                            ' Each call asks for BufferSize bytes (&H8000, 32768) starting at
                            ' transferredBytes, so offsets run 0, 32768, 65536 and so on; an empty
                            ' array ends the loop.
                            Dim buffer As Byte()
                            Do
                                buffer = Server.GetFile(_connectionID, f.FullName, transferredBytes, BufferSize)
                                If buffer.Length = 0 Then
                                    ' Writes nothing; only non-empty chunks advance the offset.
                                    fs.Write(buffer, 0, 0)
                                Else
                                    fs.Write(buffer, 0, buffer.Length)
                                    transferredBytes += BufferSize
                                End If
                            Loop While buffer.Length <> 0
                        End Using
                        ' Times are set after the Using block has closed the stream, so the writes
                        ' cannot change them; the attributes are applied last.
                        IO.File.SetCreationTimeUtc(ClientFileName, CreationTimeUTC)
                        IO.File.SetLastAccessTimeUtc(ClientFileName, LastAccessTimeUTC)
                        IO.File.SetLastWriteTimeUtc(ClientFileName, LastWriteTimeUTC)
                        IO.File.SetAttributes(ClientFileName, attrib)
                        Exit For
                    Catch ex As Exception
                        If Retry = MaxRetries - 1 Then Throw New Exception(ex.Message)
                        Thread.Sleep(RetrySleep)
                    End Try
                Next
            Catch ex As Exception
                RaiseEvent onMessage("Synchronization of file " & _to & ClientFileName & " failed: " & ex.Message, EventLogEntryType.Information)
                Throw New Exception(ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' True only for a path strictly below _to after full resolution, compared without
        ''' regard to case. The trailing separator keeps "C:\SyncOld\x" from matching "C:\Sync".
        ''' The root itself and paths that cannot be resolved return False.
        ''' </summary>
        Private Function IsInsideLocalFolder(ByVal PathName As String) As Boolean
            Try
                Dim BaseFolder As String = IO.Path.GetFullPath(_to)
                If Not BaseFolder.EndsWith(IO.Path.DirectorySeparatorChar) Then BaseFolder = BaseFolder & IO.Path.DirectorySeparatorChar
                Dim FullPath As String = IO.Path.GetFullPath(PathName)
                Return FullPath.Length > BaseFolder.Length AndAlso FullPath.StartsWith(BaseFolder, StringComparison.OrdinalIgnoreCase)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Deletes a local folder tree after clearing every file's attributes. Failures are retried
        ''' and finally rethrown without raising a message.
        ''' </summary>
        Private Sub DirectoryDelete(ByVal DirectoryName As String)
            Dim Retry As Integer = 0
            Try
                For Retry = 0 To MaxRetries - 1
                    Try
                        ' Read-only files, as copied from the server, would make the delete fail.
                        For Each FileName As String In System.IO.Directory.GetFiles(DirectoryName, "*", IO.SearchOption.AllDirectories)
                            System.IO.File.SetAttributes(FileName, IO.FileAttributes.Normal)
                        Next
                        ' The recursive flag removes all subfolders and files in one call.
                        System.IO.Directory.Delete(DirectoryName, True)
                        Exit For
                    Catch ex As Exception
                        If Retry = MaxRetries - 1 Then Throw New Exception(ex.Message)
                        Thread.Sleep(RetrySleep)
                    End Try
                Next
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Deletes one local file after clearing its attributes.
        ''' </summary>
        Private Sub FileDelete(ByVal FileName As String)
            Dim Retry As Integer = 0
            Try
                For Retry = 0 To MaxRetries - 1
                    Try
                        ' Raised before each attempt, so it appears once per attempt and even when
                        ' the deletion then fails.
                        RaiseEvent onMessage("File " & FileName & " deleted.", EventLogEntryType.Information)
                        System.IO.File.SetAttributes(FileName, IO.FileAttributes.Normal)
                        System.IO.File.Delete(FileName)
                        Exit For
                    Catch ex As Exception
                        If Retry = MaxRetries - 1 Then Throw New Exception(ex.Message)
                        Thread.Sleep(RetrySleep)
                    End Try
                Next
            Catch ex As Exception
                RaiseEvent onMessage("Deletion of file " & FileName & " failed: " & ex.Message, EventLogEntryType.Information)
                Throw New Exception(ex.Message)
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' The new value is also passed to a run in progress. RemoteFolder and LocalFolder only reach
    ''' the next run, because they are copied when SynchronizeFolder creates the instance.
    ''' </summary>
    Property iPointServer As Server
        Get
            Return _iPointServer
        End Get
        Set(value As Server)
            _iPointServer = value
            If Not _syncfolders Is Nothing Then
                _syncfolders.Server = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The new value is passed to a running sync in the same way.
    ''' </summary>
    Property ConnectionID As Guid
        Get
            Return _ConnectionID
        End Get
        Set(ByVal value As Guid)
            _ConnectionID = value
            If Not _syncfolders Is Nothing Then
                _syncfolders.ConnectionID = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read by CalculateNextSynchronization and SynchronizeFolder; changing it does not reschedule
    ''' anything by itself.
    ''' </summary>
    Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(value As Boolean)
            _Enabled = value
        End Set
    End Property

    Property RemoteFolder() As String
        Get
            Return _RemoteFolder
        End Get
        Set(ByVal value As String)
            _RemoteFolder = value
        End Set
    End Property

    Property LocalFolder() As String
        Get
            Return _LocalFolder
        End Get
        Set(ByVal value As String)
            _LocalFolder = value
        End Set
    End Property

    Property Schedule() As enumSchedule
        Get
            Return _Schedule
        End Get
        Set(ByVal value As enumSchedule)
            _Schedule = value
        End Set
    End Property

    Property SynchronizeAt() As Double
        Get
            Return _SynchronizeAt
        End Get
        Set(ByVal value As Double)
            _SynchronizeAt = value
        End Set
    End Property

    Property NextSynchronization() As Date
        Get
            Return _NextSynchronization
        End Get
        Set(ByVal value As Date)
            _NextSynchronization = value
        End Set
    End Property

    ''' <summary>
    ''' Takes Now, rounds it down to the whole minute and moves it to the next boundary of the
    ''' schedule. Any statement that fails is skipped because of On Error Resume Next.
    ''' </summary>
    Sub CalculateNextSynchronization()
        On Error Resume Next
        Dim LastNextSynchronization As Date = NextSynchronization
        If _Enabled = True Then
            Dim Base As Date = Now
            Base = Base.AddMilliseconds(-Base.Millisecond)
            Base = Base.AddSeconds(-Base.Second)
            Select Case _Schedule
                Case enumSchedule.Every1Minute
                    _NextSynchronization = Base.AddMinutes(1)
                Case enumSchedule.Every5Minutes
                    ' VB Mod keeps the dividend's sign, so at 10:07 this adds (-7 Mod 5) + 5 = 3
                    ' minutes and gives 10:10. At exactly 10:10 it adds 5, so the result is always
                    ' a later boundary.
                    _NextSynchronization = Base.AddMinutes(-Base.Minute Mod 5 + 5)
                Case enumSchedule.Every15Minutes
                    _NextSynchronization = Base.AddMinutes(-Base.Minute Mod 15 + 15)
                Case enumSchedule.Every30Minutes
                    _NextSynchronization = Base.AddMinutes(-Base.Minute Mod 30 + 30)
                Case enumSchedule.EveryHour
                    Base = Base.AddMinutes(-Base.Minute)
                    _NextSynchronization = Base.AddHours(1)
                Case enumSchedule.Every2Hours
                    Base = Base.AddMinutes(-Base.Minute)
                    ' Same rounding in hours after the minutes are cleared: at 13:40 the base is
                    ' 13:00, and (-13 Mod 2) + 2 = 1 hour gives 14:00.
                    _NextSynchronization = Base.AddHours(-Base.Hour Mod 2 + 2)
                Case enumSchedule.Every3Hours
                    Base = Base.AddMinutes(-Base.Minute)
                    _NextSynchronization = Base.AddHours(-Base.Hour Mod 3 + 3)
                Case enumSchedule.Every6Hours
                    Base = Base.AddMinutes(-Base.Minute)
                    _NextSynchronization = Base.AddHours(-Base.Hour Mod 6 + 6)
                Case enumSchedule.Every12Hours
                    Base = Base.AddMinutes(-Base.Minute)
                    _NextSynchronization = Base.AddHours(-Base.Hour Mod 12 + 12)
                ' Midnight of the next day plus SynchronizeAt seconds; with 7200 the run is at
                ' 02:00 tomorrow.
                Case enumSchedule.RunOnce
                    Base = Base.AddMinutes(-Base.Minute)
                    Base = Base.AddHours(-Base.Hour)
                    Base = Base.AddDays(1)
                    _NextSynchronization = Base.AddSeconds(_SynchronizeAt)
            End Select
            ' Any time not in the future is replaced by one hour from now. This includes schedule
            ' values not handled above, which keep the previous value.
            If NextSynchronization <= Now Then
                _NextSynchronization = Now.AddMinutes(60)
            End If
            ' A missing local folder makes a run due at once, and that run creates the folder.
            If IO.Directory.Exists(_LocalFolder) = False Then
                _NextSynchronization = Now
            End If
            ' Raises a message only when the due time actually changed, so repeated calls with the
            ' same outcome stay quiet.
            If NextSynchronization <> LastNextSynchronization Then
                RaiseEvent onMessage("Next synchronization of the server folders at " & NextSynchronization, EventLogEntryType.Information)
            End If
        Else
            ' When disabled, the sentinel is restored so the timer never finds a run due.
            _NextSynchronization = New Date(9999, 12, 31)
        End If
    End Sub

    ''' <summary>
    ''' Starts a run only when none is in progress, the sync is enabled and both folders are set;
    ''' otherwise it does nothing.
    ''' </summary>
    Sub SynchronizeFolder()
        Try

            If _syncfolders Is Nothing Then
                If _Enabled = True AndAlso _RemoteFolder.Length > 0 And _LocalFolder.Length > 0 Then
                    _syncfolders = New clsSyncFolders
                    _syncfolders.Server = _iPointServer
                    _syncfolders.ConnectionID = _ConnectionID
                    _syncfolders.ServerSyncFolder = _RemoteFolder
                    _syncfolders.LocalSyncFolder = _LocalFolder
                    _syncfolders.Start()
                End If
            End If

        Catch ex As Exception
            Throw New Exception(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' True from the moment a run is created until FolderSyncEnd clears the reference.
    ''' </summary>
    Function SynchronizationRunning() As Boolean
        If _syncfolders Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Each call creates a new timer that ticks every second on pool threads.
    ''' </summary>
    Sub StartTimer()
        _tmrRun = New System.Timers.Timer
        With _tmrRun
            .AutoReset = True
            .Interval = 1000
            .Enabled = True
        End With
    End Sub

    Sub StopTimer()
        ' Clearing the WithEvents field detaches the Elapsed handler; disposing stops the timer.
        If _tmrRun IsNot Nothing Then _tmrRun.Dispose()
        _tmrRun = Nothing
    End Sub

    Private Sub _tmrRun_Elapsed(sender As Object, e As System.Timers.ElapsedEventArgs) Handles _tmrRun.Elapsed
        Try
            ' Stopping the timer inside the handler keeps ticks from overlapping while
            ' SynchronizeFolder runs; Finally restarts it.
            _tmrRun.Stop()
            If Now >= NextSynchronization Then
                ' The sentinel is set before starting the run, so later ticks do not start it
                ' again. A real due time is set only by CalculateNextSynchronization, which the
                ' FolderSyncEnd handler calls. If no run starts, for example when disabled,
                ' nothing becomes due until that method is called.
                _NextSynchronization = New Date(9999, 12, 31)
                SynchronizeFolder()
            End If
        Catch ex As Exception
        Finally
            _tmrRun.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the reference first lets the next due tick create a fresh instance; the schedule is
    ''' then recomputed from the current time.
    ''' </summary>
    Private Sub _syncfolders_FolderSyncEnd() Handles _syncfolders.FolderSyncEnd
        On Error Resume Next
        _syncfolders = Nothing
        CalculateNextSynchronization()
    End Sub

    ''' <summary>
    ''' Forwards messages from the running sync to this class's listeners.
    ''' </summary>
    Private Sub _syncfolders_onMessage(Message As String, EventType As EventLogEntryType) Handles _syncfolders.onMessage
        RaiseEvent onMessage(Message, EventType)
    End Sub

End Class
