Imports System.ComponentModel
Imports CommonLibVB.AnalogClock

''' <summary>
''' Each case drives a Clock in one of two ways. Either it is hosted in a shown Form, so its timer
''' ticks, or it runs through PaintedClock with UpdateClock off, so nothing moves between calls.
''' Every pixel position checked below assumes the 200 by 200 size set in NewClock, which puts the
''' centre near (99, 99) and gives a face radius of about 100.
''' </summary>
Public Class ClockTests

    ' Paints the clock into a bitmap through its own OnPaint, as the form does.
    Private Class PaintedClock
        Inherits Clock
        ''' <summary>
        ''' Paints one frame on demand, with no window and no screen. The bitmap matches the
        ''' control's size and is cleared to White first, so any pixel the clock leaves unpainted
        ''' reads as White, which the ring check relies on.
        ''' </summary>
        Public Function Render() As Bitmap
            Dim bmp As New Bitmap(Width, Height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                ' OnPaint is protected, and PaintedClock can call it only because it inherits
                ' Clock. Passing ClientRectangle as the clip asks for the whole face to be
                ' painted.
                OnPaint(New System.Windows.Forms.PaintEventArgs(g, ClientRectangle))
            End Using
            Return bmp
        End Function
    End Class

    Private Shared Function NewClock() As PaintedClock
        ' UpdateClock is False, so the time is not advanced between setting properties and calling
        ' Render.
        Return New PaintedClock With {.Size = New Size(200, 200), .UpdateClock = False}
    End Function

    ''' <summary>
    ''' Runs the message loop on this thread so a Windows Forms timer's Tick can fire. It returns
    ''' after ms milliseconds or as soon as done gives True, polling every 20 ms. With a done that
    ''' is always False it waits the full time.
    ''' </summary>
    Private Shared Sub Pump(ms As Integer, done As Func(Of Boolean))
        Dim sw = Diagnostics.Stopwatch.StartNew()
        While sw.ElapsedMilliseconds < ms AndAlso Not done()
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    <Fact>
    Public Sub Clock_ShowsOffsetTimeTicksAndStops()
        Using f As New Form(), c As New Clock With {.Size = New Size(200, 200)}
            f.Controls.Add(c)
            c.UtcOffset = New TimeSpan(2, 0, 0)
            Dim shown As Date = c.Value
            ' With a +2 h offset, Value must lie within 2 s of UTC plus 2 hours.
            Assert.InRange((shown - Date.UtcNow.AddHours(2)).TotalSeconds, -2, 2)
            ' The hour hand turns 30 degrees per hour plus the share of the minutes, and the
            ' expected value is not reduced modulo 360. For example, 14:30 gives 30 × 14.5 = 435.
            ' The comparison is to 3 decimal places.
            Assert.Equal(CSng(30 * (shown.Hour + shown.Minute / 60)), c.HourHand.Angle, 3)
            ' The minute and second hands turn 6 degrees per unit. The minute hand ignores the
            ' seconds here, so 10:20:45 puts it at 120.
            Assert.Equal(CSng(6 * shown.Minute), c.MinuteHand.Angle)
            Assert.Equal(CSng(6 * shown.Second), c.SecondHand.Angle)

            Dim ticks As Integer = 0
            AddHandler c.TimeChanged, Sub(s, e) ticks += 1
            f.Show()
            ' The timer only runs once the form is shown. This waits up to 2.5 s for the first
            ' TimeChanged.
            Pump(2500, Function() ticks >= 1)
            Assert.True(ticks >= 1, "TimeChanged did not fire")
            Assert.NotEqual(shown, c.Value)
            Assert.Equal(CSng(6 * c.Value.Second), c.SecondHand.Angle)

            c.UpdateClock = False
            Dim stopped As Date = c.Value
            ticks = 0
            ' done never returns True, so this waits the whole 1.5 s. A running clock would tick
            ' in that time, so zero ticks and an unchanged Value show that UpdateClock = False
            ' stops it.
            Pump(1500, Function() False)
            Assert.Equal(0, ticks)
            Assert.Equal(stopped, c.Value)
        End Using
    End Sub

    <Fact>
    Public Sub Clock_SweepMotionAndFastUpdatesStillRaiseTimeChangedOnceASecond()
        Using f As New Form(), c As New Clock With {.Size = New Size(200, 200)}
            f.Controls.Add(c)
            ' 100 is among the accepted UpdateFrequency values; see the range checks at the end of
            ' this class.
            c.UpdateFrequency = 100
            c.SecondHand.Motion = HandMotion.Sweep
            Dim ticks As Integer = 0, angles As New List(Of Single)
            AddHandler c.TimeChanged, Sub(s, e) ticks += 1
            AddHandler c.SecondHandPainting, Sub(s, e) angles.Add(c.SecondHand.Angle)
            f.Show()
            Pump(1500, Function() False)
            ' About 15 updates happen in 1.5 s, yet TimeChanged may fire only once or twice. It is
            ' raised when the second changes, not on every update.
            Assert.InRange(ticks, 1, 2)
            ' In Sweep motion the second hand moves between whole seconds. This shows up as more
            ' than three distinct angles and at least one angle with a fractional part.
            Assert.True(angles.Distinct().Count() > 3, "the second hand did not sweep")
            Assert.Contains(angles, Function(a) a <> Math.Floor(a))
        End Using
    End Sub

    <Fact>
    Public Sub Clock_DrawsFrameMarkersAndBrushesAsSet()
        ' Each marker is 6 wide and 0.1 of the radius long, so on a 100 px radius it covers about
        ' the outer 10 px of the face.
        Using c = NewClock()
            c.FrameColor = Color.Red
            c.BorderStyle = BorderStyles.FixedSingle
            ' The hands follow the time of day and could cross the pixels looked at.
            c.HourHand.Visible = False : c.MinuteHand.Visible = False : c.SecondHand.Visible = False
            For Each m As Marker In c.BigMarkers.Items
                m.Width = 6
                m.RelativeLength = 0.1F
                m.Color = Color.Blue
            Next
            ' A painting handler's brush wins over the element's own colour.
            AddHandler c.BigMarkerPainting, Sub(s, e)
                                                 If CType(s, Marker).Name = "BigMarker6" Then e.Brush = Brushes.Lime
                                             End Sub
            Using bmp = c.Render()
                ' Column 0 is the left edge, where FixedSingle draws the frame in FrameColor.
                Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(0, 50).ToArgb())
                Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(99, 5).ToArgb())     ' 12 o'clock
                Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(194, 99).ToArgb())   ' 3 o'clock
                ' The handler's Lime brush applies only to the marker named BigMarker6, at the
                ' bottom. Every other marker keeps its Blue.
                Assert.Equal(Color.Lime.ToArgb(), bmp.GetPixel(99, 194).ToArgb())   ' 6 o'clock
            End Using

            ' Items(0) is the 12 o'clock marker and Items(3) the 3 o'clock one, as the pixel
            ' checks show.
            c.BigMarkers.Items(0).Visible = False
            c.BigMarkers.Items(3).Style = MarkerStyle.Ring
            Using bmp = c.Render()
                Assert.NotEqual(Color.Blue.ToArgb(), bmp.GetPixel(99, 5).ToArgb())
                ' A ring 10 across at 3 o'clock: hollow in the middle, blue on its edge.
                Assert.Equal(Color.White.ToArgb(), bmp.GetPixel(194, 99).ToArgb())
                ' The ring is 10 across, ending at the right edge near x 199. Its outline is at
                ' 199 - 10 = 189, while its middle at x 194 stays White.
                Assert.Equal(Color.Blue.ToArgb(), bmp.GetPixel(199 - 10, 99).ToArgb())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Clock_RoundFixedSingleDrawsTheSquareFrameAndNoRoundOne()
        Using c = NewClock()
            c.FrameColor = Color.Red
            c.HourHand.Visible = False : c.MinuteHand.Visible = False : c.SecondHand.Visible = False
            c.BorderStyle = BorderStyles.RoundFixedSingle
            Using bmp = c.Render()
                Assert.Equal(Color.Red.ToArgb(), bmp.GetPixel(0, 50).ToArgb())
                ' Across row 50, between the square frame's two edges at x 0 and 198, no pixel is
                ' Red. So no round frame is drawn.
                Assert.Equal(0, Enumerable.Range(1, 197).Count(Function(x) bmp.GetPixel(x, 50).ToArgb() = Color.Red.ToArgb()))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub Clock_ResizeRaisesTheResizeEvent()
        Using c = NewClock()
            Dim resized As Integer = 0
            AddHandler c.Resize, Sub(s, e) resized += 1
            ' Resizing from 200 to 120 raises Resize exactly once, and the symbols' ClockRadius
            ' becomes half the new width, 60.
            c.Size = New Size(120, 120)
            Assert.Equal(1, resized)
            Assert.Equal(60.0F, c.Symbols.ClockRadius)
        End Using
    End Sub

    <Fact>
    Public Sub Symbol_WithoutAParentTakesChanges()
        ' The Symbol is built on its own rather than taken from a Clock's collection. Its setters
        ' must still store the values.
        Using s As New Symbol(100, 0.82F, 90, 0, Point.Empty)
            s.Color = Color.Red
            s.Text = "XII"
            Assert.Equal(Color.Red, s.Color)
            Assert.Equal("XII", s.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Clock_RaisesPaintingAndPaintedEventsForEveryLayer()
        Using c = NewClock()
            Dim seen As New Dictionary(Of String, Integer)
            ' Counts events per name, starting at 0 for a name not yet seen.
            Dim note = Sub(n As String)
                           seen(n) = If(seen.ContainsKey(n), seen(n), 0) + 1
                       End Sub
            AddHandler c.BackgroundPaint, Sub(s, e) note("Background")
            AddHandler c.SmallMarkerPainting, Sub(s, e) note("SmallMarker")
            AddHandler c.SmallMarkersPainted, Sub(s, e) note("SmallMarkers")
            AddHandler c.BigMarkerPainting, Sub(s, e) note("BigMarker")
            AddHandler c.BigMarkersPainted, Sub(s, e) note("BigMarkers")
            AddHandler c.SymbolPainting, Sub(s, e) note("Symbol")
            AddHandler c.SymbolsPainted, Sub(s, e) note("Symbols")
            AddHandler c.HourHandPainting, Sub(s, e) note("Hour")
            AddHandler c.HourHandPainted, Sub(s, e) note("Hour")
            AddHandler c.MinuteHandPainting, Sub(s, e) note("Minute")
            AddHandler c.MinuteHandPainted, Sub(s, e) note("Minute")
            AddHandler c.SecondHandPainting, Sub(s, e) note("Second")
            AddHandler c.SecondHandPainted, Sub(s, e) note("Second")
            AddHandler c.CenterPointPainting, Sub(s, e) note("Center")
            AddHandler c.CenterPointPainted, Sub(s, e) note("Center")
            AddHandler c.FramePainting, Sub(s, e) note("Frame")
            AddHandler c.FramePainted, Sub(s, e) note("Frame")
            ' Hiding one small marker and one symbol leaves 59 of 60 and 11 of 12 to be painted.
            ' Per-item painting events fire only for visible items.
            c.SmallMarkers.Items(1).Visible = False
            c.Symbols.Items(2).Visible = False
            c.Render().Dispose()
            Assert.Equal(59, seen("SmallMarker"))
            Assert.Equal(12, seen("BigMarker"))
            Assert.Equal(11, seen("Symbol"))
            ' Each collection-level event fires once per paint, however many items it holds.
            For Each n In {"Background", "SmallMarkers", "BigMarkers", "Symbols"}
                Assert.Equal(1, seen(n))
            Next
            ' Painting and Painted are counted under one name, so 2 means each fired exactly once.
            For Each n In {"Hour", "Minute", "Second", "Center", "Frame"}
                Assert.Equal(2, seen(n))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Clock_ReportsElementChangesSoItRedraws()
        Using c = NewClock()
            Dim changed As New List(Of String)
            AddHandler c.ElementPropertyChanged, Sub(s, e) changed.Add(e.PropertyName)
            ' Symbols report before the first paint, and a style brings its own text.
            c.Symbols.Items(0).Style = SymbolStyle.Classic
            ' Setting a style replaces the text: Classic gives Roman numerals, Numeric gives
            ' digits.
            Assert.Equal("XII", c.Symbols.Items(0).Text)
            c.Symbols.Items(0).Style = SymbolStyle.Numeric
            Assert.Equal("12", c.Symbols.Items(0).Text)
            c.Center.Style = CenterStyle.Octagon
            c.HourHand.Style = HandStyle.Pointed
            ' Changes made after the first paint must still raise ElementPropertyChanged.
            c.Render().Dispose()
            c.BigMarkers.Items(0).Color = Color.Green
            c.SmallMarkers.Items(59).Width = 2
            ' "Value" entries are filtered out. What remains is four Style changes (two symbol
            ' styles, the centre and the hour hand), then Color and Width, in that order.
            Assert.Equal({"Style", "Style", "Style", "Style", "Color", "Width"}, changed.Where(Function(n) n <> "Value"))
        End Using
    End Sub

    <Fact>
    Public Sub Clock_RefusesWhatTheCodeRefuses()
        Using c = NewClock()
            ' 300 is rejected with ArgumentException, while 0 and 1001 fall outside the allowed
            ' range. 250 is accepted.
            Assert.Throws(Of ArgumentException)(Sub() c.UpdateFrequency = 300)
            Assert.Throws(Of ArgumentOutOfRangeException)(Sub() c.UpdateFrequency = 0)
            Assert.Throws(Of ArgumentOutOfRangeException)(Sub() c.UpdateFrequency = 1001)
            c.UpdateFrequency = 250
            Assert.Equal(250, c.UpdateFrequency)
            ' The offset may be at most 23 h either way, inclusive: ±23:00:01 throws, and
            ' -23:00:00 is taken and applied to Value.
            Assert.Throws(Of ArgumentOutOfRangeException)(Sub() c.UtcOffset = New TimeSpan(23, 0, 1))
            Assert.Throws(Of ArgumentOutOfRangeException)(Sub() c.UtcOffset = New TimeSpan(-23, 0, -1))
            c.UtcOffset = New TimeSpan(-23, 0, 0)
            Assert.InRange((c.Value - Date.UtcNow.AddHours(-23)).TotalSeconds, -2, 2)
            ' 7 is not a defined BorderStyles value.
            Assert.Throws(Of InvalidEnumArgumentException)(Sub() c.BorderStyle = CType(7, BorderStyles))
            ' New Marker(11) {} is a 12-element array, which the small-marker collection refuses.
            Assert.Throws(Of ArgumentException)(Sub() c.SmallMarkers.Items = New Marker(11) {})
            ' A width of 0.5 is too small and a relative length of 1.5 too large; both throw.
            Assert.Throws(Of ArgumentOutOfRangeException)(Sub() c.BigMarkers.Items(0).Width = 0.5F)
            Assert.Throws(Of ArgumentOutOfRangeException)(Sub() c.SmallMarkers.Items(0).RelativeLength = 1.5F)
        End Using
    End Sub

End Class
