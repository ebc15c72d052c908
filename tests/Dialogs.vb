Imports System.Reflection

''' <summary>
''' Drives modal dialogs from a test: a WinForms timer, which ticks inside the dialog's own message
''' loop, hands the first visible form that is wanted to the test's action, so no test waits on a
''' modal box. A failure inside an action hides that form and is raised again by Rethrow.
''' </summary>
Module Dialogs
    Private Failure As Exception
    Private ReadOnly Watching As New List(Of Timer)

    Public Sub WhenShown(Of T As Form)(ByVal Action As Action(Of T))
        Watch(Function(F) TypeOf F Is T, Sub(F) Action(DirectCast(F, T)))
    End Sub

    ''' <summary>Answers the next message box, handing its text to Seen.</summary>
    Public Sub WhenMessage(ByVal Seen As Action(Of String))
        Watch(Function(F) F.GetType().Name = "MessageBoxForm",
              Sub(F)
                  Seen(CStr(F.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(F)))
                  F.Close()
              End Sub)
    End Sub

    Private Sub Watch(ByVal Wanted As Func(Of Form, Boolean), ByVal Action As Action(Of Form))
        Dim Started As Date = Now
        Dim Tick As New Timer With {.Interval = 20}
        Watching.Add(Tick)
        AddHandler Tick.Tick,
            Sub()
                Dim Found As Form = Windows.Forms.Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(F) F.Visible AndAlso Wanted(F))
                If Found Is Nothing Then
                    If (Now - Started).TotalSeconds > 30 Then Tick.Stop()
                    Return
                End If
                Tick.Stop()
                Try
                    Action(Found)
                Catch ex As Exception
                    If Failure Is Nothing Then Failure = ex
                    Found.Hide()
                End Try
            End Sub
        Tick.Start()
    End Sub

    ''' <summary>Closes what a failed test left open, so no later watch finds it.</summary>
    Public Sub CloseLeftoverForms()
        For Each F As Form In Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
            F.Close()
        Next
    End Sub

    ''' <summary>Shows a form as a caller does and lets its Load run.</summary>
    Public Sub Open(ByVal F As Form)
        F.Show()
        Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>Runs Action while a pending message box is answered, and returns its text.</summary>
    Public Function MessageOf(ByVal Action As Action) As String
        Dim Text As String = Nothing
        WhenMessage(Sub(T) Text = T)
        Action()
        Rethrow()
        Return Text
    End Function

    ''' <summary>Ends every watch still waiting, then raises what failed inside a dialog.</summary>
    Public Sub Rethrow()
        For Each Tick As Timer In Watching
            Tick.Stop()
        Next
        Watching.Clear()
        Dim Caught As Exception = Failure
        Failure = Nothing
        If Caught IsNot Nothing Then Throw New Exception("Failed inside a dialog: " & Caught.Message, Caught)
    End Sub
End Module
