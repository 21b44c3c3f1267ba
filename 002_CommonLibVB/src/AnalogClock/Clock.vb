' Draws an analog clock as a Windows Forms user control that shows the current UTC time shifted by
' a configurable offset. Each UpdateTimer tick calls UpdateTime, which samples the clock into
' _dateTime and turns it into numeric values for the three hands. UpdateTime does not repaint by
' itself; the control repaints through Refresh calls such as the one in Element_PropertyChanged,
' which runs whenever a child element reports a property change. OnPaint draws the children in a
' fixed back-to-front order and raises before and after events around each one. SetClockData and
' OnResize keep the square drawing area and radius in step with the control size and push the
' radius to every child.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Text

Namespace AnalogClock
''' <summary>
''' DefaultBindingProperty makes UtcOffset the property that simple data binding targets, and the
''' debugger display shows the last sampled time from Value.
''' </summary>
<DefaultProperty("Name"),
DefaultEvent("TimeChanged"),
ToolboxBitmap(GetType(Clock), "clock.bmp"),
DefaultBindingProperty("UtcOffset"),
Description("Displays analog clock."),
DebuggerDisplay("DateTime = {Value}")>
Public Class Clock
    Inherits UserControl

    ''' <summary>
    ''' A full circle in radians, 2π ≈ 6.2832, for callers that convert a fraction of a turn into an
    ''' angle for GetPoint.
    ''' </summary>
    Public Const TwoPI As Double = Math.PI + Math.PI

    ''' <summary>
    ''' These flag bits are tested with And, both for the control's region in SetClockRegion and for
    ''' the outline drawn in OnFramePaint.
    ''' </summary>
    Private _borderStyle As BorderStyles
    ''' <summary>
    ''' The drawing square has its top-left corner at (0,0) and a side equal to the smaller of Width
    ''' and Height; SetClockData recomputes it.
    ''' </summary>
    Private _rect As RectangleF
    ''' <summary>
    ''' Holds the time from the most recent UpdateTime call, not a live value; the Value property
    ''' exposes it.
    ''' </summary>
    Private _dateTime As Date
    Private _frameColor As Color = Color.Black
    ''' <summary>
    ''' Half the side of _rect, passed to every child element as its ClockRadius.
    ''' </summary>
    Private _radius As Single
    ''' <summary>
    ''' Added to UtcNow in UpdateTime; the UtcOffset setter limits it to ±23 hours.
    ''' </summary>
    Private _utcOffset As TimeSpan
    Private _myMatrix As New Matrix

#Region " Private Children "

    ''' <summary>
    ''' The WithEvents declarations let the Handles clauses further down subscribe to each child's
    ''' PropertyChanged and ElementPainting events with no explicit wiring.
    ''' </summary>
    Private WithEvents _center As Center
    Private WithEvents _hourHand As Hand
    Private WithEvents _bigMarkers As BigMarkers
    Private WithEvents _minuteHand As Hand
    Private WithEvents _smallMarkers As SmallMarkers
    Private WithEvents _secondHand As Hand
    Private WithEvents _symbols As Symbols

#End Region

#Region " Events "

    'Event declarations
    <Category("Property Changed"),
    Description("Occurs when the clock's time changed.")>
    Public Event TimeChanged As EventHandler
    ''' <summary>
    ''' UtcChanged fires only after the new offset has been stored and UpdateTime has resampled the
    ''' time.
    ''' </summary>
    <Category("Property Changed"),
    Description("Occurs when the clock's utc changed.")>
    Public Event UtcChanged As EventHandler
    <Category("Property Changed"),
    Description("Occurs when the clock update changed.")>
    Public Event UpdateClockChanged As EventHandler
    <Category("Property Changed"),
    Description("Occurs when the clock's element property changed.")>
    Public Event ElementPropertyChanged As PropertyChangedEventHandler
    <Category("Property Changed"),
    Description("Occurs when the clock's frame color changed.")>
    Public Event FrameColorChanged As EventHandler
    <Category("Property Changed"),
    Description("Occurs when the clock's border style changed.")>
    Public Event BorderStyleChanged As EventHandler
    <Category("Property Changed"),
    Description("Occurs when the clock's utc changed.")>
    Public Event UpdateFrequencyChanged As EventHandler

    ''' <summary>
    ''' BackgroundPaint is the first thing raised in OnPaint, so a handler's drawing sits underneath
    ''' every clock element.
    ''' </summary>
    <Category("Appearance"),
    Description("Occurs when the clock's background needs repainting.")>
    Public Event BackgroundPaint As PaintEventHandler
    ''' <summary>
    ''' SmallMarkerPainting, BigMarkerPainting and SymbolPainting are forwarded from the children's
    ''' own ElementPainting events, so they fire whenever those children raise them during their
    ''' Paint calls.
    ''' </summary>
    <Category("Appearance"),
    Description("Occurs when the clock's small marker object needs repainting.")>
    Public Event SmallMarkerPainting As EventHandler(Of PaintEventArgs)
    <Category("Appearance"),
    Description("Occurs when the clock's small marker objects had been painted.")>
    Public Event SmallMarkersPainted As PaintEventHandler
    <Category("Appearance"),
    Description("Occurs when the clock's big marker object needs repainting.")>
    Public Event BigMarkerPainting As EventHandler(Of PaintEventArgs)
    <Category("Appearance"),
    Description("Occurs when the clock's big marker objects had been painted.")>
    Public Event BigMarkersPainted As PaintEventHandler
    <Category("Appearance"),
    Description("Occurs when the clock's frame needs repainting.")>
    Public Event FramePainting As PaintEventHandler
    <Category("Appearance"),
    Description("Occurs when the clock's frame had been painted.")>
    Public Event FramePainted As PaintEventHandler
    <Category("Appearance"),
    Description("Occurs when the clock's symbol objects needs repainting.")>
    Public Event SymbolPainting As EventHandler(Of PaintEventArgs)
    <Category("Appearance"),
    Description("Occurs when the clock's symbol objects had been painted.")>
    Public Event SymbolsPainted As PaintEventHandler
    ''' <summary>
    ''' For the hands and the center, the Painting event fires just before the element draws itself,
    ''' and the Painted event fires right after it.
    ''' </summary>
    <Category("Appearance"),
    Description("Occurs when the clock's hour-hand object needs repainting.")>
    Public Event HourHandPainting As EventHandler(Of PaintEventArgs)
    <Category("Appearance"),
    Description("Occurs when the clock's hour-hand object had been painted.")>
    Public Event HourHandPainted As PaintEventHandler
    <Category("Appearance"),
    Description("Occurs when the clock's minute-hand object needs repainting.")>
    Public Event MinuteHandPainting As EventHandler(Of PaintEventArgs)
    <Category("Appearance"),
    Description("Occurs when the clock's minute-hand had object been painted.")>
    Public Event MinuteHandPainted As PaintEventHandler
    <Category("Appearance"),
    Description("Occurs when the clock's second-hand object needs repainting.")>
    Public Event SecondHandPainting As EventHandler(Of PaintEventArgs)
    <Category("Appearance"),
    Description("Occurs when the clock's second-hand object had been painted.")>
    Public Event SecondHandPainted As PaintEventHandler
    <Category("Appearance"),
    Description("Occurs when the clock's center object needs repainting.")>
    Public Event CenterPointPainting As EventHandler(Of PaintEventArgs)
    <Category("Appearance"),
    Description("Occurs when the clock's center object had been painted.")>
    Public Event CenterPointPainted As PaintEventHandler

#End Region

#Region " Properties "

    <Category("Elements"),
    Description("Represents clock's hour hand object."),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property HourHand() As Hand
        Get
            Return _hourHand
        End Get
    End Property

    <Category("Elements"),
    Description("Represents clock's minute hand object."),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property MinuteHand() As Hand
        Get
            Return _minuteHand
        End Get
    End Property

    <Category("Elements"),
    Description("Represents clock's second hand object."),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property SecondHand() As Hand
        Get
            Return _secondHand
        End Get
    End Property

    <Category("Elements"),
    Description("Represents clock's center point object."),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Center() As Center
        Get
            Return _center
        End Get
    End Property

    <Category("Elements"),
    Description("Represents clock's big (hour) markers object."),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property BigMarkers() As BigMarkers
        Get
            Return _bigMarkers
        End Get
    End Property

    <Category("Elements"),
    Description("Represents clock's small (minute/second) markers object."),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property SmallMarkers() As SmallMarkers
        Get
            Return _smallMarkers
        End Get
    End Property

    <Category("Elements"),
    Description("Represents clock's symbols object."),
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public ReadOnly Property Symbols() As Symbols
        Get
            Return _symbols
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the clock's Coordinated Universal Time (UTC) offset.
    ''' </summary>
    ''' <value>The clock's UTC offset.</value>
    <DefaultValue(GetType(TimeSpan), "00:00:00"),
    Bindable(True),
    Category("Behavior"),
    Description("Indicates the clock's Coordinated Universal Time (UTC) offset."),
    RefreshProperties(RefreshProperties.Repaint)>
    Public Property UtcOffset() As TimeSpan
        Get
            Return _utcOffset
        End Get
        Set(ByVal Value As TimeSpan)
            If _utcOffset <> Value Then
                ' 828,000,000,000 ticks is 23 hours (23 × 36,000,000,000 ticks per hour).
                ' Validation runs only when the value differs from the current one, so assigning
                ' the same value again never throws.
                If Value.Ticks < -828000000000L OrElse Value.Ticks > 828000000000L Then
                    Throw New ArgumentOutOfRangeException("value", Value, "The value must be in the range -23:00:00 to 23:00:00.")
                End If
                _utcOffset = Value
                ' The time is resampled at once so that Value and the hand values reflect the new
                ' offset even while the timer is stopped.
                UpdateTime()
                OnUtcChanged(New EventArgs)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the clock's frame color.
    ''' </summary>
    ''' <value>The frame color.</value>
    <DefaultValue(GetType(Color), "Black"),
    Bindable(True),
    Category("Appearance"),
    Description("Indicates the clock's frame color.")>
    Public Property FrameColor() As Color
        Get
            Return _frameColor
        End Get
        Set(ByVal Value As Color)
            If _frameColor <> Value Then
                _frameColor = Value
                ' Refresh repaints synchronously, so the new frame color is already drawn when
                ' FrameColorChanged handlers run.
                Refresh()
                OnFrameColorChanged(New EventArgs)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets a value that indicates whether the clock is updated and running.
    ''' </summary>
    ''' <value>true if the clock is updated and running; false if the clock should not be updated.</value>
    <DefaultValue(True),
    Bindable(True),
    Category("Behavior"),
    Description("Indicates whether the clock is updated and running.")>
    Public Property UpdateClock() As Boolean
        Get
            ' Running state is stored only in the timer's Enabled flag and has no separate field.
            Return UpdateTimer.Enabled
        End Get
        Set(ByVal Value As Boolean)
            If Not UpdateTimer.Enabled.Equals(Value) Then
                UpdateTimer.Enabled = Value
                ' Resampling on every toggle means the hands jump to the current time when the
                ' clock resumes, instead of showing the time at which it stopped.
                UpdateTime()
                OnUpdateClockChanged(New EventArgs)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the clock's border style.
    ''' </summary>
    <DefaultValue(GetType(BorderStyles), "None"),
    Bindable(True),
    Category("Appearance"),
    Description("The clock's border style")>
    Public Property BorderStyle() As BorderStyles
        Get
            Return _borderStyle
        End Get
        Set(ByVal Value As BorderStyles)
            If Value <> _borderStyle Then
                ' Enum.IsDefined accepts only values that match a declared member exactly, so a
                ' combination of flags is allowed only if BorderStyles names that combined value.
                If [Enum].IsDefined(GetType(BorderStyles), Value) Then
                    _borderStyle = Value
                    ' The region has to be rebuilt because the Round bit decides between a
                    ' circular and a square clip of the control.
                    SetClockRegion()
                    Refresh()
                    OnBorderStyleChanged(New EventArgs)
                Else
                    Throw New InvalidEnumArgumentException("value", CInt(Value), GetType(BorderStyles))
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the clock's update frequency (in milliseconds).
    ''' </summary>
    ''' <value>The update frequency (in milliseconds).</value>
    <DefaultValue(1000),
    Bindable(True),
    Category("Behavior"),
    Description("Indicates the clock's update frequency (in milliseconds).")>
    Public Property UpdateFrequency() As Integer
        Get
            Return UpdateTimer.Interval
        End Get
        Set(ByVal Value As Integer)
            If Value > 1000 OrElse Value < 1 Then
                Throw New ArgumentOutOfRangeException("value", Value, "The value should be in the range 1 to 1000.")
            Else
                ' The interval must split one second evenly. For example, 8 gives 1000/8 = 125
                ' with remainder 0 and is accepted, while 3 gives 1000 − 3×333 = 1 and throws. The
                ' event is raised even when the new interval equals the old one.
                If Math.IEEERemainder(1000, Value) = 0 Then
                    ' The remainder should be zero
                    UpdateTimer.Interval = Value
                    OnUpdateFrequencyChanged(New EventArgs)
                Else
                    ' The message lists every divisor of 1000 in the range 1 to 1000, one per
                    ' line.
                    Dim sb As New StringBuilder
                    sb.AppendLine("The value must divide 1000 without a remainder.")
                    sb.AppendLine("Example:")
                    sb.AppendLine("1")
                    sb.AppendLine("2")
                    sb.AppendLine("4")
                    sb.AppendLine("5")
                    sb.AppendLine("8")
                    sb.AppendLine("10")
                    sb.AppendLine("20")
                    sb.AppendLine("25")
                    sb.AppendLine("40")
                    sb.AppendLine("50")
                    sb.AppendLine("100")
                    sb.AppendLine("125")
                    sb.AppendLine("200")
                    sb.AppendLine("250")
                    sb.AppendLine("500")
                    sb.Append("1000")
                    Throw New ArgumentException(sb.ToString())
                End If
            End If
        End Set
    End Property

    <Category("Behavior")>
    Public ReadOnly Property Value() As Date
        Get
            Return _dateTime
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property Rectangle() As RectangleF
        Get
            Return _rect
        End Get
    End Property

    <Browsable(False)>
    Public ReadOnly Property Radius() As Double
        Get
            ' The Single field is widened to Double on return.
            Return _radius
        End Get
    End Property

#End Region

#Region " Public Instance Constructors "

    Public Sub New()
        InitializeComponent()
        ' The size is computed before the children are created so that each one is constructed
        ' with the current radius.
        SetClockData()
        _center = New Center(_radius, 0.03F)
        _hourHand = New Hand("HourHand", _radius, 0.65F, 5.0F, 0.2F, 30)
        _minuteHand = New Hand("MinuteHand", _radius, 0.8F, 5.0F, 0.2F, 6)
        _secondHand = New Hand("SecondHand", _radius, 0.9F, 1.0F, 0.2F, 6)
        _bigMarkers = New BigMarkers(_radius, 0.06F)
        _smallMarkers = New SmallMarkers(_radius, 0.03F)
        _symbols = New Symbols(_radius, 0.82F, New Point(1, 1))

        ' The first sample happens here, and because of the Static sentinel in UpdateTime it also
        ' raises TimeChanged once during construction.
        UpdateTime()
    End Sub

#End Region

#Region " Public Shared Methods "

    ''' <summary>
    ''' Converts a polar offset into screen coordinates. Y grows downward on screen, so the sine
    ''' term is subtracted: angle 0 points right and π/2 points up. For example, start (100,100),
    ''' angle π/2 and radius 50 give (100, 50).
    ''' </summary>
    Public Shared Function GetPoint(ByVal startPoint As PointF,
                                    ByVal angle As Double,
                                    ByVal radius As Single) As PointF
        Dim y As Single = CSng(startPoint.Y - Math.Sin(angle) * radius)
        Dim x As Single = CSng(startPoint.X + Math.Cos(angle) * radius)

        Return New PointF(x, y)
    End Function

#End Region

#Region " Protected Instance Methods "

    Private Sub UpdateTime()
        ' The offset is added in ticks to UtcNow, so the local time zone of the machine plays no
        ' part in the result.
        _dateTime = Date.UtcNow.AddTicks(_utcOffset.Ticks)
        ' Static in an instance method keeps one value per Clock instance across calls. The
        ' initial −1 never equals a real second (0–59), so the first call always raises
        ' TimeChanged.
        Static seconds As Integer = -1

        ' *** Calculate each clock element's value: ***

        ' Calculate Second-hand value:
        If (Me._secondHand.Motion = HandMotion.Step) OrElse UpdateFrequency = 1000 Then
            ' For clocks with Tick Motion Second-hand, use only the seconds component
            _secondHand.Value = _dateTime.Second
        Else
            ' For clocks with Sweep Motion Second-hand, use both the seconds and milliseconds components
            _secondHand.Value = _dateTime.Second + _dateTime.Millisecond / 1000
        End If

        ' Calculate Minute-hand value:
        If Me.MinuteHand.Motion = HandMotion.Step Then
            ' For clocks with Tick Motion Minute-hand, use only the minutes component
            _minuteHand.Value = _dateTime.Minute
        Else
            ' For clocks with Sweep Motion Minute-hand, use both the minutes and seconds components
            _minuteHand.Value = _dateTime.Minute + _dateTime.Second / 60
        End If

        ' Calculate Hour-hand value (only Sweep motion):
        _hourHand.Value = _dateTime.Hour + _dateTime.Minute / 60

        ' Comparing only the Second component limits TimeChanged to once per second, even when
        ' UpdateFrequency triggers several updates within that second.
        If seconds <> _dateTime.Second Then
            seconds = _dateTime.Second
            OnTimeChanged(New EventArgs)
        End If

    End Sub

    Private Sub SetClockData()
        ' The square side is the smaller dimension. For example, Width 200 and Height 150 give a
        ' 150×150 rectangle at (0,0) with radius 75. The equal case falls through to the same
        ' result as the first branch.
        If Width < Height Then
            _rect = New RectangleF(0, 0, Width, Width)
        ElseIf Width > Height Then
            _rect = New RectangleF(0, 0, Height, Height)
        Else
            _rect = New RectangleF(0, 0, Width, Width)
        End If
        _radius = _rect.Width / 2
    End Sub

    Private Sub SetClockRegion()
        ' With the Round bit set, the control is clipped to an ellipse one pixel larger than the
        ' square on the left and top, so the circular outline drawn later is not cut off at those
        ' edges.
        If (_borderStyle And BorderStyles.Round) <> 0 Then
            'Circle area
            Dim gp As New GraphicsPath()
            gp.AddEllipse(_rect.X - 1, _rect.Y - 1, _rect.Width + 1, _rect.Height + 1)
            gp.CloseAllFigures()
            ' Assigning Region removes everything outside the path from drawing and mouse input,
            ' including any part of the control beyond the square.
            Region = New Region(gp)
            gp.Dispose()
            Return
        End If
        'Rectangle area
        Dim graphicsPath As New GraphicsPath()
        ' Without the Round bit, the region is the square itself, which hides the strip left over
        ' when the control is not square.
        graphicsPath.AddRectangle(_rect)
        graphicsPath.CloseAllFigures()
        Region = New Region(graphicsPath)
        graphicsPath.Dispose()
    End Sub

    ''' <summary>
    ''' Each timer tick only resamples the time.
    ''' </summary>
    Private Sub ClockTimer_Tick(sender As Object, e As EventArgs) Handles UpdateTimer.Tick
        UpdateTime()
    End Sub

    Private Sub Clock_EnabledChanged(sender As Object, e As EventArgs) Handles MyBase.EnabledChanged
        ' Enabled and UpdateClock stay in step, so disabling the control stops the timer and
        ' raises UpdateClockChanged.
        UpdateClock = Enabled
    End Sub

    ' ** Private Child Event Handlers **

    Private Sub _smallMarkers_ElementPainting(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _smallMarkers.ElementPainting
        ' The sender stays the child element, so handlers can tell which object is being painted.
        RaiseEvent SmallMarkerPainting(sender, e)
    End Sub

    Private Sub _bigMarkers_ElementPainting(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _bigMarkers.ElementPainting
        RaiseEvent BigMarkerPainting(sender, e)
    End Sub

    Private Sub _symbols_ElementPainting(ByVal sender As Object, ByVal e As PaintEventArgs) Handles _symbols.ElementPainting
        RaiseEvent SymbolPainting(sender, e)
    End Sub

    Private Sub Element_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _center.PropertyChanged, _hourHand.PropertyChanged, _bigMarkers.PropertyChanged, _minuteHand.PropertyChanged, _smallMarkers.PropertyChanged, _secondHand.PropertyChanged, _symbols.PropertyChanged
        ' Any change to any of the seven elements repaints the whole control before the change is
        ' reported to subscribers of ElementPropertyChanged.
        Refresh()
        RaiseEvent ElementPropertyChanged(sender, e)
    End Sub

    ' ** Clock Rendering **

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The drawing order is back to front: background, small markers, big markers, symbols,
        ' then the hour, minute and second hands, then the center over the hands' pivot, and the
        ' frame last.
        OnBackgroundPaint(e)

        Me.SmallMarkers.Paint(e)
        OnSmallMarkersPainted(e)
        Me.BigMarkers.Paint(e)
        OnBigMarkersPainted(e)
        Me.Symbols.Paint(e)
        OnSymbolsPainted(e)
        OnHourHandPainting(e)
        OnHourHandPainted(e)
        OnMinuteHandPainting(e)
        OnMinuteHandPainted(e)
        OnSecondHandPainting(e)
        OnSecondHandPainted(e)
        OnCenterPointPainting(e)
        OnCenterPointPainted(e)
        OnFramePaint(e)
        ' The base call comes last, so handlers of the standard Paint event draw on top of the
        ' whole clock.
        MyBase.OnPaint(e)
    End Sub

    Protected Overridable Sub OnBackgroundPaint(e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent BackgroundPaint(Me, e)
    End Sub
    Protected Overridable Sub OnSmallMarkersPainted(e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent SmallMarkersPainted(Me, e)
    End Sub
    Protected Overridable Sub OnBigMarkersPainted(e As System.Windows.Forms.PaintEventArgs)
        ' Unlike SmallMarkersPainted and SymbolsPainted, this event passes the big markers object
        ' as the sender, not the clock.
        RaiseEvent BigMarkersPainted(_bigMarkers, e)
    End Sub
    Protected Overridable Sub OnSymbolsPainted(e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent SymbolsPainted(Me, e)
    End Sub

    Protected Overridable Sub OnHourHandPainting(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Handlers and the hand receive a separate args object that shares the same Graphics and
        ' clip rectangle, and that object is disposed once the hand has drawn.
        Dim clipE As New PaintEventArgs(e.Graphics, e.ClipRectangle)
        RaiseEvent HourHandPainting(_hourHand, clipE)
        Me._hourHand.Paint(clipE)
        clipE.Dispose()
    End Sub
    Protected Overridable Sub OnHourHandPainted(e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent HourHandPainted(Me._hourHand, e)
    End Sub

    Protected Overridable Sub OnMinuteHandPainting(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim clipE As New PaintEventArgs(e.Graphics, e.ClipRectangle)
        ' The sender is the minute hand object, so handlers can read its settings directly.
        RaiseEvent MinuteHandPainting(Me._minuteHand, clipE)
        Me._minuteHand.Paint(clipE)
        clipE.Dispose()
    End Sub
    Protected Overridable Sub OnMinuteHandPainted(e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent MinuteHandPainted(Me._minuteHand, e)
    End Sub
    Protected Overridable Sub OnSecondHandPainting(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim clipE As New PaintEventArgs(e.Graphics, e.ClipRectangle)
        ' Raised before the second hand draws, so anything a handler paints here appears under the
        ' hand.
        RaiseEvent SecondHandPainting(Me._secondHand, clipE)
        Me._secondHand.Paint(clipE)
        clipE.Dispose()
    End Sub
    Protected Overridable Sub OnSecondHandPainted(e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent SecondHandPainted(Me._secondHand, e)
    End Sub
    Protected Overridable Sub OnCenterPointPainting(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim clipE As New PaintEventArgs(e.Graphics, e.ClipRectangle)
        ' Unlike the hand events, the sender here is the clock rather than the center element.
        RaiseEvent CenterPointPainting(Me, clipE)
        Me._center.Paint(clipE)
        clipE.Dispose()
    End Sub
    Protected Overridable Sub OnCenterPointPainted(e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent CenterPointPainted(Me, e)
    End Sub
    Protected Overridable Sub OnFramePaint(e As System.Windows.Forms.PaintEventArgs)
        RaiseEvent FramePainting(Me, e)
        'Draw Frame:
        'initialize frame pen
        Dim framePen As New Pen(_frameColor)
        'Draw frame according to border style
        If (_borderStyle And BorderStyles.RoundFrame) <> 0 Then
            ' RoundFrame and FixedSingle are checked separately, so if both bits are set, both the
            ' circle and the square are drawn. The −1 keeps a one-pixel pen inside the square. For
            ' example, a side of 150 strokes pixels 0 through 149.
            e.Graphics.DrawEllipse(framePen, _rect.X, _rect.Y, _rect.Width - 1, _rect.Height - 1)
        End If
        If (_borderStyle And BorderStyles.FixedSingle) <> 0 Then
            e.Graphics.DrawRectangle(framePen, _rect.X, _rect.Y, _rect.Width - 1, _rect.Height - 1)
        End If
        ' The pen is disposed before FramePainted fires, so handlers of that event must create
        ' their own pens.
        framePen.Dispose()
        RaiseEvent FramePainted(Me, e)
    End Sub

    Protected Overrides Sub OnResize(ByVal e As EventArgs)
        ' The rectangle has to be recomputed before the region, because SetClockRegion builds its
        ' path from _rect.
        SetClockData()
        SetClockRegion()
        ' Each child is given the new radius before Refresh, so the repaint uses the new size. The
        ' base Resize event is raised only after all of this.
        _center.ClockRadius = _radius
        _hourHand.ClockRadius = _radius
        _minuteHand.ClockRadius = _radius
        _secondHand.ClockRadius = _radius
        _bigMarkers.ClockRadius = _radius
        _smallMarkers.ClockRadius = _radius
        _symbols.ClockRadius = _radius
        Refresh()
        MyBase.OnResize(e)
    End Sub

    Protected Overridable Sub OnTimeChanged(e As EventArgs)
        ' Raised from UpdateTime at most once per distinct second, and once during construction.
        RaiseEvent TimeChanged(Me, e)
    End Sub
    Protected Overridable Sub OnUtcChanged(ByVal e As EventArgs)
        RaiseEvent UtcChanged(Me, e)
    End Sub
    Protected Overridable Sub OnFrameColorChanged(e As EventArgs)
        RaiseEvent FrameColorChanged(Me, e)
    End Sub
    Protected Overridable Sub OnBorderStyleChanged(e As EventArgs)
        RaiseEvent BorderStyleChanged(Me, e)
    End Sub
    Protected Overridable Sub OnUpdateFrequencyChanged(e As EventArgs)
        ' Raised on every accepted assignment to UpdateFrequency, even when the interval is
        ' unchanged.
        RaiseEvent UpdateFrequencyChanged(Me, e)
    End Sub
    Protected Overridable Sub OnUpdateClockChanged(ByVal e As EventArgs)
        ' Raised only when the timer's Enabled state actually changes, whether through UpdateClock
        ' or through the control's Enabled property.
        RaiseEvent UpdateClockChanged(Me, e)
    End Sub

#End Region

End Class
End Namespace
