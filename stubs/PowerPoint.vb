' Stand-in for the part of PowerPoint's object model (and Office's MsoTriState) that PlanPoint
' and DataPoint call. PowerPoint is a host program and is not rebuilt: this holds a presentation's
' slides and tags in memory, and behaves as PowerPoint does where the library relies on it: tag
' names are kept in upper case, adding an existing tag replaces its value, and the slide show's
' Next skips hidden slides. A caller builds a presentation with New Presentation(name, slides).

Namespace Microsoft.Office.Core
    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum
End Namespace

Namespace Microsoft.Office.Interop.PowerPoint

    Public Class Presentation
        Public ReadOnly Property FullName As String
        Public ReadOnly Property Slides As New Slides
        Public ReadOnly Property Tags As New Tags
        Public ReadOnly Property SlideShowWindow As SlideShowWindow

        Public Sub New(ByVal FullName As String, ByVal SlideCount As Integer)
            Me.FullName = FullName
            For i As Integer = 1 To SlideCount
                Slides.List.Add(New Slide)
            Next
            SlideShowWindow = New SlideShowWindow(Me)
        End Sub
    End Class

    Public Class Slides
        Implements IEnumerable
        Friend ReadOnly List As New List(Of Slide)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>Slides are numbered from 1, as in PowerPoint.</summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As Slide
            Get
                Return List(Index - 1)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class Slide
        Public ReadOnly Property Tags As New Tags
        Public ReadOnly Property SlideShowTransition As New SlideShowTransition
    End Class

    Public Class SlideShowTransition
        Public Property Hidden As Microsoft.Office.Core.MsoTriState = Microsoft.Office.Core.MsoTriState.msoFalse
    End Class

    Public Class Tags
        Private ReadOnly Names As New List(Of String)
        Private ReadOnly Values As New List(Of String)

        Public ReadOnly Property Count As Integer
            Get
                Return Names.Count
            End Get
        End Property

        Public Function Name(ByVal Index As Integer) As String
            Return Names(Index - 1)
        End Function

        Public Function Value(ByVal Index As Integer) As String
            Return Values(Index - 1)
        End Function

        Public Sub Add(ByVal Name As String, ByVal Value As String)
            Dim Index As Integer = Names.IndexOf(Name.ToUpperInvariant())
            If Index < 0 Then
                Names.Add(Name.ToUpperInvariant())
                Values.Add(Value)
            Else
                Values(Index) = Value
            End If
        End Sub

        Public Sub Delete(ByVal Name As String)
            Dim Index As Integer = Names.IndexOf(Name.ToUpperInvariant())
            If Index >= 0 Then
                Names.RemoveAt(Index)
                Values.RemoveAt(Index)
            End If
        End Sub
    End Class

    Public Class SlideShowWindow
        Public ReadOnly Property View As SlideShowView

        Friend Sub New(ByVal Presentation As Presentation)
            View = New SlideShowView(Presentation)
        End Sub
    End Class

    Public Class SlideShowView
        Private ReadOnly Presentation As Presentation
        Public Property CurrentShowPosition As Integer = 1

        Friend Sub New(ByVal Presentation As Presentation)
            Me.Presentation = Presentation
        End Sub

        ''' <summary>Moves the show to the next slide that is not hidden; at the end it stays.</summary>
        Public Sub [Next]()
            For i As Integer = CurrentShowPosition + 1 To Presentation.Slides.Count
                If Presentation.Slides(i).SlideShowTransition.Hidden = Microsoft.Office.Core.MsoTriState.msoFalse Then
                    CurrentShowPosition = i
                    Return
                End If
            Next
        End Sub
    End Class

End Namespace
