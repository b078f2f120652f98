''' <summary>
''' ScrollSlow, the slider that reports user moves at once and, once the user stops, after a delay.
''' </summary>
Public Class SliderTests

    Private Shared Function Slider(ByVal Log As List(Of String)) As VJControl.ScrollSlow
        Dim S As New VJControl.ScrollSlow
        AddHandler S.ValueChangedImmediate, Sub(V) Log.Add("now " & V)
        AddHandler S.ValueChanged, Sub(V) Log.Add("changed " & V)
        Return S
    End Function

    ''' <summary>
    ''' A drag of the thumb as Mono's scroll bar reports it: the value moves, then Scroll is raised
    ''' with ThumbTrack and the new value (Mono gives no old value).
    ''' </summary>
    Private Shared Sub Drag(ByVal S As VJControl.ScrollSlow, ByVal V As Integer)
        Dim B As HScrollBar = Priv(S, "_Bar")
        B.Value = V
        Run(B, "OnScroll", New ScrollEventArgs(ScrollEventType.ThumbTrack, V))
    End Sub

    Private Shared Sub Pump(ByVal Ms As Integer)
        WaitFor(Function() False, Ms / 1000)
    End Sub

    <Fact>
    Public Sub AValueSetFromCodeIsReportedAtOnce()
        Dim Log As New List(Of String), S As VJControl.ScrollSlow = Slider(Log)
        S.value = 40
        S.value = 40
        Assert.Equal({"now 40", "changed 40"}, Log)
    End Sub

    <Fact>
    Public Sub QuickMovesByTheUserAreReportedOnceAfterTheDelayWithTheLastValue()
        Dim Log As New List(Of String), S As VJControl.ScrollSlow = Slider(Log)
        S.delayValue = 400
        Drag(S, 10) : Pump(150) : Drag(S, 20) : Pump(150) : Drag(S, 30)
        Dim Still As Stopwatch = Stopwatch.StartNew()
        Assert.Equal({"now 10", "now 20", "now 30"}, Log)
        Assert.True(WaitFor(Function() Log.Count > 3, 3))
        Assert.InRange(Still.ElapsedMilliseconds, 350, 1000)
        Pump(600)
        Assert.Equal({"now 10", "now 20", "now 30", "changed 30"}, Log)
    End Sub

    <Fact>
    Public Sub TheUserReachesMaxAndCodeIsKeptBetweenMinAndMax()
        Dim Log As New List(Of String), S As VJControl.ScrollSlow = Slider(Log)
        S.Max = 255
        S.LargeChange = 75
        Run(Priv(S, "_Bar"), "OnKeyDown", New KeyEventArgs(Keys.End))
        Assert.Equal(255, S.value)
        Assert.Contains("now 255", Log)
        S.value = 300
        Assert.Equal(255, S.value)
        S.value = -5
        Assert.Equal(0, S.value)
    End Sub

End Class
