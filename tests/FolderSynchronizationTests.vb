Imports ValneRio.IPoint

''' <summary>
''' FolderSynchronization against the iPoint server stand-in, which serves a folder the test makes.
''' </summary>
Public Class FolderSynchronizationTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder under the temp path, named by a fresh GUID, so runs
    ''' do not share files; Dispose deletes the whole tree.
    ''' </summary>
    Private ReadOnly Work As String = Path.Combine(Path.GetTempPath(), "sync-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly ServerRoot As String = Path.Combine(Work, "server")
    Private ReadOnly Local As String = Path.Combine(Work, "local")
    Private ReadOnly Connection As Guid = Guid.NewGuid()
    ''' <summary>
    ''' Collects every onMessage text; a concurrent queue lets the test poll it while the
    ''' synchronization adds to it.
    ''' </summary>
    Private ReadOnly Messages As New Concurrent.ConcurrentQueue(Of String)

    Public Sub New()
        ' Creates share\sub\deeper on the server side up front, so ServerFile can write into share
        ' and its subfolders without creating folders; the local folder is left for the
        ' synchronization or a test to create.
        Directory.CreateDirectory(Path.Combine(ServerRoot, "share", "sub", "deeper"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Work, True)
    End Sub

    ''' <summary>
    ''' Builds a synchronization of the server's \share folder into Local, gives the server object
    ''' and the synchronization the same connection ID, and records every message it raises.
    ''' </summary>
    Private Function NewSynchronization() As FolderSynchronization
        Dim Sync As New FolderSynchronization With {.Enabled = True, .RemoteFolder = "\share", .LocalFolder = Local,
                                                    .iPointServer = New Server(ServerRoot, Connection), .ConnectionID = Connection}
        AddHandler Sync.onMessage, Sub(Message, EventType) Messages.Enqueue(Message)
        Return Sync
    End Function

    Private Function ServerFile(ByVal Name As String, ByVal Size As Integer, ByVal Written As Date) As String
        Dim FileName As String = Path.Combine(ServerRoot, "share", Name)
        ' Content(Size - 1) declares Size bytes, e.g. 10 bytes for Size 10. Seeding Random with
        ' the size makes the bytes depend only on the size, so files of equal size get equal
        ' content and only their names and times tell them apart.
        Dim Content(Size - 1) As Byte
        Dim Random As New Random(Size)
        Random.NextBytes(Content)
        File.WriteAllBytes(FileName, Content)
        ' The UTC write time is set after the bytes, since writing them moves it; AssertSame later
        ' compares these times exactly.
        File.SetLastWriteTimeUtc(FileName, Written)
        Return FileName
    End Function

    ''' <summary>Runs one pass and waits until it has ended.</summary>
    Private Sub Pass(ByVal Sync As FolderSynchronization)
        Sync.SynchronizeFolder()
        Dim Waited As Integer = 0
        ' Polls every 50 ms for at most 20,000 ms, i.e. 400 polls; the assertion after the loop
        ' turns a pass that never ends into a failure instead of a hang.
        Do While Sync.SynchronizationRunning() AndAlso Waited < 20000
            Threading.Thread.Sleep(50)
            Waited += 50
        Loop
        Assert.False(Sync.SynchronizationRunning())
    End Sub

    ''' <summary>
    ''' A copy counts as the same only when both its bytes and its UTC last-write time match the
    ''' server file.
    ''' </summary>
    Private Sub AssertSame(ByVal ServerName As String, ByVal LocalName As String)
        Assert.Equal(File.ReadAllBytes(Path.Combine(ServerRoot, "share", ServerName)), File.ReadAllBytes(Path.Combine(Local, LocalName)))
        Assert.Equal(File.GetLastWriteTimeUtc(Path.Combine(ServerRoot, "share", ServerName)), File.GetLastWriteTimeUtc(Path.Combine(Local, LocalName)))
    End Sub

    <Fact>
    Public Sub ScheduleGivesTheNextBoundary()
        Dim Sync As FolderSynchronization = NewSynchronization()
        Directory.CreateDirectory(Local)
        Dim Steps As New Dictionary(Of enumSchedule, TimeSpan) From {
            {enumSchedule.Every1Minute, TimeSpan.FromMinutes(1)}, {enumSchedule.Every5Minutes, TimeSpan.FromMinutes(5)},
            {enumSchedule.Every15Minutes, TimeSpan.FromMinutes(15)}, {enumSchedule.Every30Minutes, TimeSpan.FromMinutes(30)},
            {enumSchedule.EveryHour, TimeSpan.FromHours(1)}, {enumSchedule.Every2Hours, TimeSpan.FromHours(2)},
            {enumSchedule.Every3Hours, TimeSpan.FromHours(3)}, {enumSchedule.Every6Hours, TimeSpan.FromHours(6)},
            {enumSchedule.Every12Hours, TimeSpan.FromHours(12)}}
        For Each Item As KeyValuePair(Of enumSchedule, TimeSpan) In Steps
            Sync.Schedule = Item.Key
            Sync.CalculateNextSynchronization()
            Dim NextRun As Date = Sync.NextSynchronization
            ' The next run must fall within one step from now and, per the next two checks, on a
            ' whole minute that is a multiple of the step since midnight: for Every15Minutes,
            ' 10:45 is 645 minutes and 645 Mod 15 = 0; for Every2Hours, 14:00 is 840 and 840 Mod
            ' 120 = 0.
            Assert.InRange(NextRun, Now, Now.Add(Item.Value))
            Assert.Equal(0, NextRun.Second)
            Assert.Equal(0L, CLng(NextRun.TimeOfDay.TotalMinutes) Mod CLng(Item.Value.TotalMinutes))
        Next

        Sync.Schedule = enumSchedule.RunOnce
        ' SynchronizeAt counts seconds after midnight: 7200 is 02:00, and the run is expected
        ' tomorrow at 02:00 within a millisecond, with that time announced in an onMessage text.
        Sync.SynchronizeAt = 7200
        Sync.CalculateNextSynchronization()
        Assert.Equal(Today.AddDays(1).AddHours(2), Sync.NextSynchronization, TimeSpan.FromMilliseconds(1))
        Assert.Contains("Next synchronization of the server folders at " & Sync.NextSynchronization, Messages)

        ' -3 * 86400 = -259,200 seconds lies outside any day; the test then expects a run about an
        ' hour from now, 59 to 61 minutes.
        Sync.SynchronizeAt = -3 * 86400
        Sync.CalculateNextSynchronization()
        Assert.InRange(Sync.NextSynchronization, Now.AddMinutes(59), Now.AddMinutes(61))

        ' With the local folder gone, the next run is expected at once or earlier.
        Directory.Delete(Local)
        Sync.CalculateNextSynchronization()
        Assert.True(Sync.NextSynchronization <= Now)

        ' A disabled synchronization is expected to report 31 December 9999, a date no timer
        ' reaches.
        Sync.Enabled = False
        Sync.CalculateNextSynchronization()
        Assert.Equal(New Date(9999, 12, 31), Sync.NextSynchronization)
    End Sub

    <Fact>
    Public Sub TheTimerMirrorsTheServerFolderWhenDue()
        ServerFile("a.txt", 100, #1/2/2020 10:00:00 AM#)
        ' Backslashes become the platform separator so the nested path works on any file system.
        ServerFile("sub\deeper\b.bin".Replace("\", Path.DirectorySeparatorChar), 200, #3/4/2021 11:00:00 AM#)
        ' The server file is made read-only; the local copy is later expected to carry the same
        ' flag.
        File.SetAttributes(Path.Combine(ServerRoot, "share", "a.txt"), FileAttributes.ReadOnly)
        Dim Sync As FolderSynchronization = NewSynchronization()
        Sync.CalculateNextSynchronization()
        ' Only the timer starts the pass here, after CalculateNextSynchronization has set a due
        ' time; the loop then waits up to about 20 seconds for the done message.
        Sync.StartTimer()
        Dim Waited As Integer = 0
        Do Until Messages.Contains("File synchronization done.") OrElse Waited > 20000
            Threading.Thread.Sleep(50)
            Waited += 50
        Loop
        Sync.StopTimer()
        Assert.Contains("File synchronization done.", Messages)
        AssertSame("a.txt", "a.txt")
        AssertSame(Path.Combine("sub", "deeper", "b.bin"), Path.Combine("sub", "deeper", "b.bin"))
        Assert.True(File.GetAttributes(Path.Combine(Local, "a.txt")).HasFlag(FileAttributes.ReadOnly))
        Assert.False(Sync.SynchronizationRunning())
        Assert.True(Sync.NextSynchronization > Now)
    End Sub

    <Fact>
    Public Sub EveryTimerPassIsFollowedByARealNextTime()
        ServerFile("a.txt", 10, #1/2/2020 10:00:00 AM#)
        Dim Sync As FolderSynchronization = NewSynchronization()
        Sync.StartTimer()
        For Passes As Integer = 1 To 8
            Dim Due As Date = Now
            ' Forcing NextSynchronization to now makes the timer due; the loop waits up to 3
            ' seconds while the value is still Due or the 9999 date, and each of the eight passes
            ' must then have moved it past Due and within an hour.
            Sync.NextSynchronization = Due
            Dim Waited As Integer = 0
            Do While (Sync.NextSynchronization = Due OrElse Sync.NextSynchronization = New Date(9999, 12, 31)) AndAlso Waited < 3000
                Threading.Thread.Sleep(20)
                Waited += 20
            Loop
            Assert.InRange(Sync.NextSynchronization, Due.AddTicks(1), Due.AddHours(1))
        Next
        Sync.StopTimer()
    End Sub

    <Fact>
    Public Sub AFailedCopyLetsGoOfTheLocalFile()
        Dim Held As String = ServerFile("held.txt", 10, #1/1/2020#)
        Dim Sync As FolderSynchronization = NewSynchronization()
        ' The server file is held open with FileShare.None for the whole first pass, so reading it
        ' fails and the pass is expected to report that file by name.
        Using New FileStream(Held, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            Pass(Sync)
        End Using
        Assert.Contains(Messages, Function(Message) Message.StartsWith("Synchronization of file ") AndAlso Message.Contains("held.txt failed"))
        ' Opening the local file exclusively throws if anything still holds a handle on it, so
        ' this shows the failed copy let go of it; the second pass, with the lock gone, must then
        ' copy the file.
        Using File.Open(Path.Combine(Local, "held.txt"), FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        End Using
        Pass(Sync)
        AssertSame("held.txt", "held.txt")
    End Sub

    <Fact>
    Public Sub APassCopiesChangesAndRemovesWhatTheServerDropped()
        ServerFile("keep.txt", 10, #1/1/2020#)
        Dim Changed As String = ServerFile("changed.txt", 10, #1/1/2020#)
        ServerFile("sub\gone.txt".Replace("\", Path.DirectorySeparatorChar), 10, #1/1/2020#)
        Dim Sync As FolderSynchronization = NewSynchronization()
        Pass(Sync)
        AssertSame("changed.txt", "changed.txt")

        ' Different content and a later time make changed.txt differ from its earlier copy.
        File.WriteAllText(Changed, "new content")
        File.SetLastWriteTimeUtc(Changed, #6/1/2022#)
        ' 98,427 bytes, three times 32,768 plus 123, so the size is not a multiple of 32,768.
        ServerFile("large.bin", 3 * 32768 + 123, #2/2/2022#)
        ' Dropping sub on the server must remove sub, with gone.txt, from the local side.
        Directory.Delete(Path.Combine(ServerRoot, "share", "sub"), True)
        ' The name climbs out of share, so this file lies beside the shared folder and not in it;
        ' the later check expects nothing written one level above Local.
        ServerFile("..\escape.txt", 10, #1/1/2020#)
        ' A file that exists only locally is expected to be removed by the pass.
        File.WriteAllText(Path.Combine(Local, "local only.txt"), "x")
        Pass(Sync)

        AssertSame("changed.txt", "changed.txt")
        AssertSame("large.bin", "large.bin")
        AssertSame("keep.txt", "keep.txt")
        Assert.False(Directory.Exists(Path.Combine(Local, "sub")))
        Assert.False(File.Exists(Path.Combine(Local, "local only.txt")))
        Assert.False(File.Exists(Path.Combine(Work, "escape.txt")))
        Assert.Contains("File synchronization done.", Messages)
    End Sub

End Class
