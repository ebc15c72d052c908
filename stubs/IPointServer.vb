' Stand-in for the part of the iPoint server (ValneRio.IPoint) that FolderSynchronization calls.
' The real server is the maker's own and cannot be had here. This one serves a real folder of this
' machine, given by its caller, to the one connection it was given: it maps the server paths the
' library sends (with backslashes) into that folder and refuses any other connection.
Imports System.IO

Namespace ValneRio.IPoint

    Public Class Server
        Private ReadOnly Root As String
        Private ReadOnly Connection As Guid

        Public Sub New(ByVal Folder As String, ByVal Connection As Guid)
            Root = Path.GetFullPath(Folder)
            Me.Connection = Connection
        End Sub

        Public Function FolderInfo(ByVal ConnectionID As Guid, ByVal Folder As String, ByVal Flag As Boolean) As IODirectoryInfo
            Dim Local As New DirectoryInfo(LocalPath(ConnectionID, Folder))
            If Not Local.Exists Then Throw New DirectoryNotFoundException("The server has no folder " & Folder & ".")
            Return New IODirectoryInfo(Local, Folder.TrimEnd("\"c))
        End Function

        ''' <summary>Up to Length bytes of the file from Offset on; an empty array past its end.</summary>
        Public Function GetFile(ByVal ConnectionID As Guid, ByVal FullName As String, ByVal Offset As Integer, ByVal Length As Integer) As Byte()
            Using Stream As New FileStream(LocalPath(ConnectionID, FullName), FileMode.Open, FileAccess.Read)
                If Offset >= Stream.Length Then Return New Byte() {}
                Dim Part(CInt(Math.Min(Length, Stream.Length - Offset)) - 1) As Byte
                Stream.Position = Offset
                Dim Read As Integer = 0
                Do While Read < Part.Length
                    Read += Stream.Read(Part, Read, Part.Length - Read)
                Loop
                Return Part
            End Using
        End Function

        Private Function LocalPath(ByVal ConnectionID As Guid, ByVal ServerPath As String) As String
            If ConnectionID <> Connection Then Throw New UnauthorizedAccessException("Unknown connection " & ConnectionID.ToString() & ".")
            Dim Result As String = Root
            For Each Part As String In ServerPath.Split("\"c)
                If Part = "." OrElse Part = ".." Then Throw New UnauthorizedAccessException("The path " & ServerPath & " leaves the server's folder.")
                If Part <> "" Then Result = Path.Combine(Result, Part)
            Next
            Return Result
        End Function
    End Class

    Public Class IODirectoryInfo
        Private ReadOnly Local As DirectoryInfo
        Private ReadOnly ServerPath As String

        Friend Sub New(ByVal Local As DirectoryInfo, ByVal ServerPath As String)
            Me.Local = Local
            Me.ServerPath = ServerPath
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Local.Name
            End Get
        End Property

        Public Function GetDirectories() As IODirectoryInfo()
            Return Local.GetDirectories().Select(Function(D) New IODirectoryInfo(D, ServerPath & "\" & D.Name)).ToArray()
        End Function

        Public Function GetFiles() As IOFileInfo()
            Return Local.GetFiles().Select(Function(F) New IOFileInfo(F, ServerPath & "\" & F.Name)).ToArray()
        End Function
    End Class

    Public Class IOFileInfo
        Private ReadOnly Local As FileInfo

        Friend Sub New(ByVal Local As FileInfo, ByVal FullName As String)
            Me.Local = Local
            Me.FullName = FullName
        End Sub

        Public ReadOnly Property FullName As String

        Public ReadOnly Property Name As String
            Get
                Return Local.Name
            End Get
        End Property

        Public ReadOnly Property CreationTimeUTC As Date
            Get
                Return Local.CreationTimeUtc
            End Get
        End Property

        Public ReadOnly Property LastAccessTimeUTC As Date
            Get
                Return Local.LastAccessTimeUtc
            End Get
        End Property

        Public ReadOnly Property LastWriteTimeUTC As Date
            Get
                Return Local.LastWriteTimeUtc
            End Get
        End Property

        Public ReadOnly Property Attributes As FileAttributes
            Get
                Return Local.Attributes
            End Get
        End Property
    End Class

End Namespace
