''' <summary>
''' PlanPoint and DataPoint on presentations built with the PowerPoint stand-in. Every schedule is
''' made relative to now, so no test depends on the day or the hour it runs.
''' </summary>
Public Class PresentationTests
    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own PP20 Application and
    ''' PlanPoint.
    ''' </summary>
    Private ReadOnly App As Application = NewApplication("PP20")
    Private ReadOnly Plan As New PlanPoint(App)

    ''' <summary>A slide's PlanPoint setting, in the order ProcessSlide reads its fields.</summary>
    Private Shared Function Setting(ByVal FirstDay As Date, ByVal LastDay As Date, Optional ByVal TimeFrom As String = Nothing, Optional ByVal TimeTo As String = Nothing,
                                    Optional ByVal OffDay As DayOfWeek? = Nothing, Optional ByVal NextSlide As Boolean = False, Optional ByVal Initial As Boolean = False,
                                    Optional ByVal PlainDates As Boolean = False) As String
        ' PlainDates switches to the ISO form, so the tests cover both date forms that
        ' ProcessSlide accepts.
        Dim DateForm As String = If(PlainDates, "yyyy-MM-dd", "MMddyyyy")
        ' Fields, in order: first day, last day, a fixed "0", a time-window flag that is "1" only
        ' when TimeFrom is given, the start time, the end time, a fixed "1", and a weekday-rule
        ' flag.
        Dim Fields As New List(Of String) From {FirstDay.ToString(DateForm), LastDay.ToString(DateForm), "0", If(TimeFrom Is Nothing, "0", "1"),
                                                 If(TimeFrom, "00:00:00"), If(TimeTo, "23:59:59"), "1", If(OffDay.HasValue, "1", "0")}
        ' The seven day flags run from Monday to Sunday. Each is "1" except the off day, which is
        ' "0", and with no OffDay all seven are "1".
        For Each Day As DayOfWeek In {DayOfWeek.Monday, DayOfWeek.Tuesday, DayOfWeek.Wednesday, DayOfWeek.Thursday, DayOfWeek.Friday, DayOfWeek.Saturday, DayOfWeek.Sunday}
            Fields.Add(If(OffDay.HasValue AndAlso OffDay.Value = Day, "0", "1"))
        Next
        ' The NextSlide and Initial flags come last, giving 17 lines joined by line feeds (8 + 7 +
        ' 2).
        Fields.Add(If(NextSlide, "1", "0"))
        Fields.Add(If(Initial, "1", "0"))
        Return String.Join(vbLf, Fields)
    End Function

    Private Function Hidden(ByVal Presentation As PowerPoint.Presentation, ByVal SlideSetting As String, Optional ByVal StartHidden As Boolean = False) As Boolean
        ' The starting hidden state is set explicitly, so the result shows what ProcessSlide
        ' decided rather than what an earlier call left behind.
        Presentation.Slides(1).SlideShowTransition.Hidden = If(StartHidden, MsoTriState.msoTrue, MsoTriState.msoFalse)
        Plan.ProcessSlide(Presentation, 1, SlideSetting, True)
        Return Presentation.Slides(1).SlideShowTransition.Hidden = MsoTriState.msoTrue
    End Function

    <Fact>
    Public Sub PlanPointTagsMarkAndDescribeSlides()
        Dim Deck As New PowerPoint.Presentation("deck.pptx", 3)
        Dim Week As String = Setting(Today, Today.AddDays(7))
        ' A deck with no tagged slide is not enabled. A single tag on slide 2 enables the deck and
        ' slide 2, but not slide 1.
        Assert.False(Plan.PlanPointEnabled(Deck))
        Plan.SetTag(Deck, 2, Week)
        Assert.True(Plan.PlanPointEnabled(Deck))
        Assert.True(Plan.PlanPointEnabled(Deck, 2))
        Assert.False(Plan.PlanPointEnabled(Deck, 1))
        Assert.Equal(Week, Plan.SlideSettings(Deck, 2))
        Assert.Null(Plan.SlideSettings(Deck, 1))

        Deck.Slides(3).SlideShowTransition.Hidden = MsoTriState.msoTrue
        ' An empty tag clears a hidden flag set beforehand and does not count as enabling the
        ' slide.
        Plan.SetTag(Deck, 3, "")
        Assert.Equal(MsoTriState.msoFalse, Deck.Slides(3).SlideShowTransition.Hidden)
        Assert.False(Plan.PlanPointEnabled(Deck, 3))

        ' Removing the deck's only tag returns it to not enabled.
        Plan.RemoveTags(Deck, 2)
        Assert.False(Plan.PlanPointEnabled(Deck))
    End Sub

    <Fact>
    Public Sub ProcessSlideShowsASlideInsideItsScheduleAndLogsIt()
        Dim Deck As New PowerPoint.Presentation("deck.pptx", 2)
        ' The window from yesterday to tomorrow covers now, so the hidden slide is shown,
        ' OneVisible becomes True and the change is written to the log.
        Assert.False(Hidden(Deck, Setting(Today.AddDays(-1), Today.AddDays(1)), StartHidden:=True))
        Assert.True(Plan.OneVisible)
        Assert.Contains("ProcessSlide set hidden indicator of slide 1 to False", File.ReadAllText(App.Logging.LogFile()))
    End Sub

    <Fact>
    Public Sub ScheduleRulesHideSlidesOutsideThem()
        Dim Deck As New PowerPoint.Presentation("deck.pptx", 2)
        ' A window lying wholly in the future or wholly in the past hides the slide, in either
        ' date form.
        Assert.True(Hidden(Deck, Setting(Today.AddDays(1), Today.AddDays(2))))
        Assert.True(Hidden(Deck, Setting(Today.AddDays(-3), Today.AddDays(-1))))
        Assert.False(Hidden(Deck, Setting(Today.AddDays(-1), Today.AddDays(1), PlainDates:=True), StartHidden:=True))
        Assert.True(Hidden(Deck, Setting(Today.AddDays(-3), Today.AddDays(-1), PlainDates:=True)))

        ' The chosen window sits in the other half of the day from now, so the date matches but
        ' the time never does. For example, at 15:20 the window is 00:00 to 01:00 and the slide
        ' hides.
        Dim Outside As String() = If(Now.Hour < 12, {"23:00:00", "23:59:59"}, {"00:00:00", "01:00:00"})
        Assert.True(Hidden(Deck, Setting(Today, Today, Outside(0), Outside(1))))
        Assert.False(Hidden(Deck, Setting(Today, Today, "00:00:00", "23:59:59"), StartHidden:=True))

        ' When today's weekday is flagged off, the slide hides even though the date matches.
        ' Flagging tomorrow's weekday instead leaves the slide shown.
        Assert.True(Hidden(Deck, Setting(Today, Today, OffDay:=Today.DayOfWeek)))
        Assert.False(Hidden(Deck, Setting(Today, Today, OffDay:=Today.AddDays(1).DayOfWeek), StartHidden:=True))

        Plan.OneVisible = False
        ' An empty setting leaves the hidden slide hidden here, yet OneVisible still becomes True.
        Assert.True(Hidden(Deck, "", StartHidden:=True))
        Assert.True(Plan.OneVisible)
    End Sub

    <Fact>
    Public Sub InitialNextSlideAndTheRunningShow()
        Dim Deck As New PowerPoint.Presentation("deck.pptx", 3)
        Dim Running As String = Setting(Today.AddDays(-1), Today.AddDays(1), Initial:=True)
        ' With Initial set, the same in-window setting hides a slide that starts shown and shows
        ' one that starts hidden, so the outcome follows the starting state.
        Assert.True(Hidden(Deck, Running))
        Assert.False(Hidden(Deck, Running, StartHidden:=True))

        Plan.NewVisible = False
        ' An in-window NextSlide setting shows the slide and sets NewVisible.
        Assert.False(Hidden(Deck, Setting(Today.AddDays(-1), Today.AddDays(1), NextSlide:=True), StartHidden:=True))
        Assert.True(Plan.NewVisible)

        ' Slide 2 is hidden and the show sits on slide 1. Processing slide 1 with a future window
        ' and False moves the running show to 3, past the hidden slide.
        Deck.Slides(2).SlideShowTransition.Hidden = MsoTriState.msoTrue
        Deck.SlideShowWindow.View.CurrentShowPosition = 1
        Plan.ProcessSlide(Deck, 1, Setting(Today.AddDays(1), Today.AddDays(2)), False)
        Assert.Equal(3, Deck.SlideShowWindow.View.CurrentShowPosition)
    End Sub

    <Fact>
    Public Sub NextHighPrioritySlideSearchesFromTheShowPositionThenFromTheStart()
        Dim Deck As New PowerPoint.Presentation("deck.pptx", 4)
        ' Slides 2 and 4 carry NextSlide. Searching from position 3 finds 4, and once slide 4's
        ' tag is removed the search wraps to slide 2.
        Plan.SetTag(Deck, 1, Setting(Today, Today))
        Plan.SetTag(Deck, 2, Setting(Today, Today, NextSlide:=True))
        Plan.SetTag(Deck, 4, Setting(Today, Today, NextSlide:=True))
        Deck.SlideShowWindow.View.CurrentShowPosition = 3
        Assert.Equal(4S, Plan.NextHighPrioritySlide(Deck))
        Plan.RemoveTags(Deck, 4)
        Assert.Equal(2S, Plan.NextHighPrioritySlide(Deck))
    End Sub

    <Fact>
    Public Sub DataPointKeepsPresentationsByFullNameAndReadsTheirTag()
        ' Presentations are looked up by full name, and the "Take-Off Version" tag is what
        ' DataPointEnabled reports on.
        Dim Open As New DataPoint.Presentations
        Dim Plain As New PowerPoint.Presentation("/decks/plain.pptx", 1)
        Dim Linked As New PowerPoint.Presentation("/decks/linked.pptx", 1)
        Linked.Tags.Add("Take-Off Version", "3.0")
        Open.Add(Plain)
        Open.Add(Linked)
        Assert.False(Open("/decks/plain.pptx").DataPointEnabled())
        Assert.True(Open("/decks/linked.pptx").DataPointEnabled())
        Open.Remove(Plain)
        ' Removing the same deck a second time does not throw, but looking it up afterwards does.
        Open.Remove(Plain)
        Assert.ThrowsAny(Of Exception)(Function() Open("/decks/plain.pptx"))
    End Sub

End Class
