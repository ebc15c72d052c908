''' <summary>
''' Tracks open PowerPoint presentations by their full path name and checks whether a presentation
''' carries a marker tag. Presentations stores one Presentation wrapper per presentation in a
''' Collection keyed by FullName, and lookups return that wrapper. Presentation scans the wrapped
''' presentation's tags for a name that starts with the marker text.
''' </summary>
Public Class DataPoint
    Private Parent As Application

    Public Sub New(ByVal Value As Application)
        Parent = Value
    End Sub

    Public Class Presentations
        Private _Presentations As New Collection

        Public Sub Add(ByVal Value As PowerPoint.Presentation)
            Dim objPresentation As New DataPoint.Presentation(Value)
            ' Collection.Add throws if this FullName key is already stored, so adding the same
            ' presentation twice fails.
            _Presentations.Add(objPresentation, Value.FullName)

        End Sub

        Public Sub Remove(ByVal Value As PowerPoint.Presentation)
            ' Removing a presentation that was never added is silently ignored.
            If _Presentations.Contains(Value.FullName) = True Then
                _Presentations.Remove(Value.FullName)
            End If
        End Sub

        Default Public ReadOnly Property Item(ByVal FullName As String) As DataPoint.Presentation
            Get
                Return _Presentations.Item(FullName)
            End Get
        End Property
    End Class

    Public Class Presentation
        Private _Presentation As PowerPoint.Presentation
        Public Sub New(ByVal Value As PowerPoint.Presentation)
            _Presentation = Value
        End Sub

        Public Function DataPointEnabled() As Boolean
            Dim intItem As Short
            Dim TagCount As Short
            Dim ReturnValue As Boolean
            Try
                TagCount = _Presentation.Tags.Count
                ' Tags are indexed from 1, so with zero tags the loop never runs and the result
                ' stays False.
                For intItem = 1 To TagCount
                    ' Only the first Len characters are compared, so a tag named "TAKE-OFF
                    ' VERSION2" also matches.
                    If Left$(_Presentation.Tags.Name(intItem), Len("TAKE-OFF VERSION")) = UCase("TAKE-OFF VERSION") Then
                        ReturnValue = True
                        Exit For
                    End If
                Next

            Catch ex As Exception
                Throw ex
            End Try
            Return ReturnValue
        End Function
    End Class
End Class
