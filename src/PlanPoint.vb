Imports PowerPoint = Microsoft.Office.Interop.PowerPoint
Imports Microsoft.Office.Core.MsoTriState

Public Class PlanPoint

    ''' <summary>
    ''' Tag name under which a slide's settings string is stored. Lookups compare the start of each
    ''' tag name with the upper-cased constant, so any tag whose name begins with PLANPOINT counts
    ''' as a match.
    ''' </summary>
    Private Const ccLongProductName = "PlanPoint"
    ''' <summary>
    ''' Used here only to reach Parent.Logging when ProcessSlide changes a slide's hidden flag.
    ''' </summary>
    Private Parent As Application

    ''' <summary>
    ''' Field delimiter of the settings string; ProcessSlide and NextHighPrioritySlide both split on
    ''' it.
    ''' </summary>
    Private separator As String = vbLf
    ''' <summary>
    ''' ProcessSlide sets this True when a slide has no settings or ends up visible. Nothing in this
    ''' class resets it, so the caller must clear it between passes.
    ''' </summary>
    Public OneVisible As Boolean
    ''' <summary>
    ''' ProcessSlide sets this True when a hidden slide with the next-show flag is made visible.
    ''' Nothing in this class resets it.
    ''' </summary>
    Public NewVisible As Boolean

    Public Sub New(ByVal Value As Application)
        Me.Parent = Value
    End Sub

    ''' <summary>
    ''' Returns True as soon as any slide carries a matching tag. Returns False when no slide has
    ''' one, including for a presentation with no slides.
    ''' </summary>
    Public Function PlanPointEnabled(Presentation As PowerPoint.Presentation) As Boolean

        Try

            For Each Slide As PowerPoint.Slide In Presentation.Slides
                ' The Tags collection is 1-based, so the loop runs from 1 to Count inclusive.
                For i As Int16 = 1 To Slide.Tags.Count
                    'list tags if any

                    If Left(Slide.Tags.Name(i), Len(ccLongProductName)) = UCase(ccLongProductName) Then
                        Return True
                    End If

                Next i
            Next

            Return False

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Same test limited to one slide. SlideIndex is 1-based, and an out-of-range index makes
    ''' Slides.Item raise an error that is thrown on.
    ''' </summary>
    Public Function PlanPointEnabled(Presentation As PowerPoint.Presentation, SlideIndex As Integer) As Boolean

        Try
            Dim Slide As PowerPoint.Slide

            Slide = Presentation.Slides.Item(SlideIndex)

            With Presentation.Slides.Item(SlideIndex)


                For i As Int16 = 1 To Slide.Tags.Count
                    'list tags if any

                    If Left(Slide.Tags.Name(i), Len(ccLongProductName)) = UCase(ccLongProductName) Then
                        Return True
                    End If

                Next i

            End With

            Return False

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Stores s as the slide's settings under the PlanPoint tag. An empty s adds no tag and leaves
    ''' any existing tag as it is; it only un-hides the slide.
    ''' </summary>
    Public Sub SetTag(Presentation As PowerPoint.Presentation, SlideIndex As Double, s As String)

        Try
            Dim Slide As PowerPoint.Slide

            Slide = Presentation.Slides.Item(SlideIndex)

            If Len(s) = 0 Then
                Slide.SlideShowTransition.Hidden = False
            Else
                Slide.Tags.Add(ccLongProductName, s)
            End If

            Slide = Nothing

        Catch ex As Exception

            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' Walks the tags from the highest index down, so deleting one does not shift the indexes still
    ''' to be visited. For example, with three tags and tag 2 deleted, index 1 is still the same
    ''' tag.
    ''' </summary>
    Public Sub RemoveTags(Presentation As PowerPoint.Presentation, SlideIndex As Double)

        Try
            Dim Tags As PowerPoint.Tags

            'slide vs slide.tags might be faster
            Tags = Presentation.Slides.Item(SlideIndex).Tags

            Dim TagsCount As Int16 = Tags.Count

            For i As Int16 = TagsCount To 1 Step -1
                'remove tags if any

                If Left(Tags.Name(i), Len(ccLongProductName)) = UCase(ccLongProductName) Then
                    Tags.Delete(Tags.Name(i))
                End If
            Next i

            Tags = Nothing

        Catch ex As Exception

            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' Returns the value of the first matching tag, or Nothing when the slide has none. Both
    ''' callers treat Nothing like an empty settings string.
    ''' </summary>
    Public Function SlideSettings(ByRef Presentation As PowerPoint.Presentation, SlideIndex As Integer) As String

        Try
            Dim Tags As PowerPoint.Tags

            Tags = Presentation.Slides.Item(SlideIndex).Tags

            Dim TagsCount As Integer = Tags.Count

            For i As Int16 = 1 To TagsCount

                If Left(Tags.Name(i), Len(ccLongProductName)) = UCase(ccLongProductName) Then
                    Return Tags.Value(i)
                End If

            Next i

            Tags = Nothing
            Return Nothing

        Catch ex As Exception

            Throw ex

        End Try

    End Function

    ''' <summary>
    ''' Decides from the slide's settings whether it should show now, then sets its Hidden flag to
    ''' match. The checks run in order: date range, optional time window, optional weekday, then the
    ''' Initial rule, and any failing check leaves Visible False.
    ''' </summary>
    Public Sub ProcessSlide(Presentation As PowerPoint.Presentation, SlideIndex As Integer, Settings As String, AsFirstRun As Boolean)

        ' With Resume Next, a missing or unconvertible field skips its assignment. The variable
        ' then keeps its default, False or the minimum Date.
        On Error Resume Next

        ' Field layout: 0–1 date limits, 2 CageIs, 3 CheckTime, 4–5 time limits, 6 EveryDay, 7
        ' DAY, 8–14 Monday to Sunday, 15 NextShowSlide, 16 Initial.
        Dim result() As String = Split(Settings, separator)
        Dim Initial As Boolean

        Dim Limit1 As Date
        Dim Limit2 As Date
        Dim CheckTime As Boolean
        Dim TimeLimit1 As Date
        Dim TimeLimit2 As Date
        Dim EveryDay As Boolean
        Dim DAY As Boolean
        Dim MONDAY As Boolean
        Dim TUESDAY As Boolean
        Dim WEDNESDAY As Boolean
        Dim THURSDAY As Boolean
        Dim FRIDAY As Boolean
        Dim SATURDAY As Boolean
        Dim SUNDAY As Boolean
        Dim CageIs As Boolean
        Dim NextShowSlide As Boolean
        Dim PlanItSlide As Boolean

        ' A slide without settings counts toward OneVisible, and its Hidden flag is left
        ' untouched.
        If Len(Settings) > 0 Then
            ' Numeric date fields are read as two digits of month, two of day and four of year,
            ' whatever the system culture.
            If IsNumeric(result(0)) = True Then
                'international compatibility. The dates in English OS DDMMYYYY and in US OS MMDDYYYY
                Dim mm As Integer = CInt(result(0).Substring(0, 2))
                Dim dd As Integer = CInt(result(0).Substring(2, 2))
                Dim yyyy As Integer = CInt(result(0).Substring(4, 4))
                Limit1 = New Date(yyyy, mm, dd)
                mm = CInt(result(1).Substring(0, 2))
                dd = CInt(result(1).Substring(2, 2))
                yyyy = CInt(result(1).Substring(4, 4))
                Limit2 = New Date(yyyy, mm, dd)
            Else
                'downward compatibility
                Limit1 = result(0)
                ' Text dates go through the implicit String-to-Date conversion, which follows the
                ' current culture.
                Limit2 = result(1)
            End If
            ' Flags use the implicit String-to-Boolean conversion, which accepts "True"/"False" or
            ' numbers, where any nonzero value is True.
            CageIs = result(2)
            CheckTime = result(3)
            TimeLimit1 = result(4)
            TimeLimit2 = result(5)
            EveryDay = result(6)
            DAY = result(7)
            MONDAY = result(8)
            TUESDAY = result(9)
            WEDNESDAY = result(10)
            THURSDAY = result(11)
            FRIDAY = result(12)
            SATURDAY = result(13)
            SUNDAY = result(14)
            NextShowSlide = result(15)
            Initial = result(16)

        Else

            OneVisible = True

            Exit Sub

        End If

        If (Len(Settings)) > 0 Then

            Dim Visible As Boolean

            ' Adding 86399 seconds moves Limit2 to 23:59:59 of its day, so the whole end day is
            ' inside the range. Both ends are inclusive.
            If (Now >= Limit1) _
            And (Now <= DateAdd(DateInterval.Second, 86399, Limit2)) _
                Then
                Visible = True
            End If

            If Visible = True Then
                If CheckTime = True Then 'additional criterium
                    ' Formatting and re-parsing both sides keeps only the time of day, so the date
                    ' parts are ignored. The start is inclusive and the end exclusive: a 09:00 to
                    ' 17:00 window shows at 09:00:00 but not at 17:00:00. A window whose end
                    ' precedes its start never matches.
                    If (CDate(Now.ToString("T")) >= CDate(Strings.Format(TimeLimit1, "long time"))) _
                        And (CDate(Now.ToString("T")) < CDate(Strings.Format(TimeLimit2, "long time"))) Then
                        Visible = True
                    Else
                        Visible = False
                    End If
                Else 'nothing to do extra
                    Visible = True
                End If
            End If

            If Visible = True Then
                If DAY = True Then
                    ' DayOfWeek runs from 0 for Sunday to 6 for Saturday. With DAY set, only
                    ' today's flag decides.
                    Select Case Now.DayOfWeek
                        Case 0 'sunday
                            Visible = SUNDAY
                        Case 1 'monday
                            Visible = MONDAY
                        Case 2 'tuesday
                            Visible = TUESDAY
                        Case 3 'wednesday
                            Visible = WEDNESDAY
                        Case 4 'thursday
                            Visible = THURSDAY
                        Case 5 'friday
                            Visible = FRIDAY
                        Case 6 'saturday
                            Visible = SATURDAY
                    End Select
                Else 'nothing to do extra
                    Visible = True
                End If
            End If

            If Visible = True Then
                If Initial = True Then 'additional criterium
                    ' String equality to the second. The skip applies only when the current second
                    ' equals the window start, or midnight when there is no time check.
                    If (CheckTime = True And _
                        Now.ToString("T") = TimeLimit1.ToString("T")) Or _
                       (CheckTime = False And _
                        Now.ToString("T") = CDate("#12:00:00 AM#").ToString("T")) Then
                        'skip condition, initial visibility will be solved during launch
                    Else

                        'is the start of the presentation ?, if yes, leave hidden = true, otherwise, set to hidden = false
                        If Presentation.Slides.Item(SlideIndex).SlideShowTransition.Hidden <> True Then
                            ' Outside that second, a slide that is currently shown gets Visible
                            ' False and is hidden below. A slide that is currently hidden keeps
                            ' Visible True and is shown.
                            Visible = False
                        End If

                    End If
                Else 'nothing to do extra
                End If
            End If

            If Visible = True Then
                OneVisible = True
                ' The flag is logged and PlanItSlide is set only when Hidden actually changes. An
                ' unchanged slide causes no log entry and no view change.
                If Presentation.Slides.Item(SlideIndex).SlideShowTransition.Hidden <> msoFalse Then
                    If NextShowSlide Then
                        NewVisible = True 'force next slide switch
                    End If
                    Me.Parent.Logging.LogMessageToFile("ProcessSlide set hidden indicator of slide " & SlideIndex & " to False")
                    Presentation.Slides.Item(SlideIndex).SlideShowTransition.Hidden = msoFalse 'in visual basic 0=msoFalse
                    PlanItSlide = True
                Else
                    'do nothing
                End If
            Else
                ' Hidden is an MsoTriState; comparing it with True works because True converts to
                ' -1, the value of msoTrue.
                If Presentation.Slides.Item(SlideIndex).SlideShowTransition.Hidden <> True Then
                    Me.Parent.Logging.LogMessageToFile("ProcessSlide set hidden indicator of slide " & SlideIndex & " to True")
                    Presentation.Slides.Item(SlideIndex).SlideShowTransition.Hidden = msoTrue
                    PlanItSlide = True
                Else
                    'do nothing
                End If
            End If
            ' On later runs, a change that leaves the slide on screen hidden moves the running
            ' show on to the next slide.
            If AsFirstRun = False Then
                If PlanItSlide = True Then
                    If Presentation.Slides.Item(Presentation.SlideShowWindow.View.CurrentShowPosition).SlideShowTransition.Hidden = True Then
                        Me.Parent.Logging.LogMessageToFile("ProcessSlide ResetSlide View.next")

                        Presentation.SlideShowWindow.View.Next()

                    Else
                        'do nothing
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns the 1-based index of a slide whose field 15 is exactly "1", or 0 when there is none.
    ''' Unlike ProcessSlide's Boolean conversion, "True" does not match here.
    ''' </summary>
    Public Function NextHighPrioritySlide(Presentation As PowerPoint.Presentation) As Int16
        On Error Resume Next

        Dim i As Integer
        Dim ActiveSlide As Integer
        Dim settings As String
        Dim result() As String
        Dim resultFound As Int16

        'Search after the current position.. 
        ActiveSlide = Presentation.SlideShowWindow.View.CurrentShowPosition
        ' The search starts at the current slide itself and then wraps from slide 1. Only the
        ' first hit is kept, so with the show on slide 4 of 6 and flags on slides 2 and 5, it
        ' returns 5.
        For i = ActiveSlide To Presentation.Slides.Count

            settings = SlideSettings(Presentation, i)
            result = Split(settings, separator)

            ' Slides without a tag give a single empty element after Split, so they fail this
            ' length check and are skipped.
            If result.Length >= 16 Then
                If result(15) = "1" Then
                    If resultFound = 0 Then resultFound = i
                Else

                End If
            End If

        Next

        'No slide found until the end of the presentation.
        'Continue search in the other direction.
        For i = 1 To ActiveSlide - 1

            settings = SlideSettings(Presentation, i)
            result = Split(settings, separator)

            If result.Length >= 16 Then
                If result(15) = "1" Then
                    If resultFound = 0 Then resultFound = i
                Else

                End If
            End If

        Next

        Return resultFound

    End Function

End Class
