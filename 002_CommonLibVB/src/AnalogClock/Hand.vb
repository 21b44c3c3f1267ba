' Models one clock hand as GDI+ geometry that is rebuilt whenever a setting changes. Shape
' settings (radius, width, tail length, style) go through UpdateBasePath, which redraws an
' unrotated outline pointing straight up from the pivot into _basePath. RotateHand then copies
' that outline into _shiftPath and turns it by Angle around PivotalPoint. Value changes only
' re-run RotateHand, because the shape does not depend on the time. Paint draws only _shiftPath,
' and most public setters report their change through PropertyChanged.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace AnalogClock

  <Serializable()>
  <DebuggerNonUserCode()>
  <TypeConverter(GetType(ToStringConverter))>
  Public Class Hand
    Implements IElement, IDisposable

#Region " EVENTS "
    ''' <summary>
    ''' Raised only through OnPropertyChanged. The ClockRadius setter rebuilds the path without
    ''' raising it.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements IElement.PropertyChanged

#End Region

#Region " FIELDS "
    Private _color As Color
    Private _clockRadius As Single
    Private _visible As Boolean
    Private _relativeRadius As Single
    ''' <summary>
    ''' Unrotated outline of the hand. It is rebuilt by ToRegular or ToPointed and is never drawn
    ''' directly.
    ''' </summary>
    <NonSerialized()> Private _basePath As GraphicsPath
    Private _drawObject As DrawingObject
    Private _smoothMode As SmoothMode
    ''' <summary>
    ''' Degrees turned per unit of Value. It is fixed at construction, so Angle is always a multiple
    ''' of it.
    ''' </summary>
    Private ReadOnly _stepAngle As Integer
    Private _tailRelativeLength As Single
    Private _value As Double
    Private _width As Single
    Private _style As HandStyle
    ''' <summary>
    ''' Reused for every rotation and reset before each use.
    ''' </summary>
    <NonSerialized()> Private _tMatrix As Matrix
    ''' <summary>
    ''' Rotated copy of the base path. Paint draws it and Path exposes it.
    ''' </summary>
    <NonSerialized()> Private _shiftPath As GraphicsPath
    Private _motion As HandMotion
    Private ReadOnly _name As String
#End Region

#Region " PROPERTIES "
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Private ReadOnly Property BasePath As GraphicsPath Implements IElement.BasePath
      Get
        Return Me._basePath
      End Get
    End Property

    Friend Property ClockRadius As Single
      Get
        Return Me._clockRadius
      End Get
      Set(ByVal value As Single)
        ' Zero is accepted and collapses every length to zero. Any change rebuilds and re-rotates
        ' the path, but no PropertyChanged is raised.
        If (value < 0) Then Throw New ArgumentOutOfRangeException("value", value, "The ClockRadius must be a positive number.")
        If (Me._clockRadius <> value) Then
          Me._clockRadius = value
          Me.UpdateBasePath()
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates the hand's color.
    ''' </summary>
    <Description("Indicates the hand's color."),
     DefaultValue(GetType(Color), "Black"),
     Category("Appearance")>
    Public Property Color As Color Implements IElement.Color
      Get
        Return Me._color
      End Get
      Set(ByVal value As Color)
        ' Only notifies listeners. The path does not depend on color, because Paint reads it at
        ' draw time.
        If (Me._color <> value) Then
          Me._color = value
          Me.OnPropertyChanged(New PropertyChangedEventArgs("Color"))
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates the drawing object for the hand.
    ''' </summary>
    <Description("Indicates the drawing object for the hand."), Category("Appearance")>
    Public Property DrawObject As DrawingObject Implements IElement.DrawObject
      Get
        Return Me._drawObject
      End Get
      Set(ByVal value As DrawingObject)
        ' Uses DrawingObject's = operator, which compares both the drawing kind and the pen width.
        If (Me._drawObject <> value) Then
          Me._drawObject = value
          Me.OnPropertyChanged(New PropertyChangedEventArgs("DrawObject"))
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates the hand's width.
    ''' </summary>
    <Description("Indicates the hand's width.")>
    Public Property Width As Single
      Get
        Return Me._width
      End Get
      Set(ByVal value As Single)
        ' The equality test comes before the range test, so reassigning the current value never
        ' throws. A width of exactly 1 makes Paint use the thin-pen branch.
        If (Me._width <> value) Then
          If (value < 1.0F) Then Throw New ArgumentOutOfRangeException("value", value, "The value should be in the range 1 to Single.MaxValue.")
          Me._width = value
          Me.UpdateBasePath()
          Me.OnPropertyChanged(New PropertyChangedEventArgs("Width"))
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates the hand's relative radius that is directly proportional to the clock's radius.
    ''' </summary>
    <Description("Indicates the hand's relative radius that is directly proportional to the clock's radius."),
     TypeConverter(GetType(PercentageConverter))>
    Public Property RelativeRadius As Single Implements IElement.RelativeRadius
      Get
        Return Me._relativeRadius
      End Get
      Set(ByVal value As Single)
        If (Me._relativeRadius <> value) Then
          ' Fraction of the clock radius used as the hand's prime length, so 0.8 on a radius of
          ' 100 gives 80.
          If (value < 0 Or value > 1) Then Throw New ArgumentOutOfRangeException("value", value, "The value should be in the range 0% to 100%.")
          Me._relativeRadius = value
          Me.UpdateBasePath()
          Me.OnPropertyChanged(New PropertyChangedEventArgs("RelativeRadius"))
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates the smoothing mode for the hand.
    ''' </summary>
    <Description("Indicates the smoothing mode for the hand."),
     DefaultValue(GetType(SmoothMode), "AntiAlias")>
    Public Property SmoothMode As SmoothMode Implements IElement.SmoothMode
      Get
        Return Me._smoothMode
      End Get
      Set(ByVal value As SmoothMode)
        If (Me._smoothMode <> value) Then
          If [Enum].IsDefined(GetType(SmoothMode), value) Then
            Me._smoothMode = value
            Me.OnPropertyChanged(New PropertyChangedEventArgs("SmoothMode"))
          Else : Throw New InvalidEnumArgumentException("value", value, GetType(SmoothMode))
          End If
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates the hand's tail relative length that is directly proportional to the hand's prime length.
    ''' </summary>
    <Description("Indicates the hand's tail relative length that is directly proportional to the hand's prime length."),
     DefaultValue(0.2F),
     TypeConverter(GetType(PercentageConverter))>
    Public Property TailRelativeLength As Single
      Get
        Return Me._tailRelativeLength
      End Get
      Set(ByVal value As Single)
        If (Me._tailRelativeLength <> value) Then
          ' Fraction of the prime length drawn behind the pivot. With prime length 80 and 0.2, the
          ' tail is 16.
          If (value < 0 Or value > 1) Then Throw New ArgumentOutOfRangeException("value", value, "The value should be in the range 0% to 100%.")
          Me._tailRelativeLength = value
          Me.UpdateBasePath()
          Me.OnPropertyChanged(New PropertyChangedEventArgs("TailRelativeLength"))
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates the hand's style.
    ''' </summary>
    <Description("Indicates the hand's style."),
    DefaultValue(GetType(HandStyle), "Regular")>
    Public Property Style As HandStyle
      Get
        Return Me._style
      End Get
      Set(ByVal value As HandStyle)
        If (Me._style <> value) Then
          ' Switching style rebuilds the outline as either a widened line or a four-point diamond.
          If [Enum].IsDefined(GetType(HandStyle), value) Then
            Me._style = value
            Me.UpdateBasePath()
            Me.OnPropertyChanged(New PropertyChangedEventArgs("Style"))
          Else : Throw New InvalidEnumArgumentException("value", value, GetType(HandStyle))
          End If
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates the hand's value (time).
    ''' </summary>
    <Description("Indicates the hand's value (time).")>
    Friend Property Value As Double
      Get
        Return Me._value
      End Get
      Set(ByVal value As Double)
        ' Only re-rotates the existing outline, because the shape is independent of the time
        ' value.
        If (Me._value <> value) Then
          Me._value = value
          Me.RotateHand()
          Me.OnPropertyChanged(New PropertyChangedEventArgs("Value"))
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates the hand's move motion. If this property is 'Sweep' than the speed of the hand can be controlled through the clock's 'UpdateFrequency' property.
    ''' </summary>
    <Description("Indicates the hand's move motion. If this property is 'Sweep' than the speed of the hand can be controlled through the clock's 'UpdateFrequency' property."),
     DefaultValue(GetType(HandMotion), "Step")>
    Public Property Motion As HandMotion
      Get
        Return Me._motion
      End Get
      Set(ByVal value As HandMotion)
        ' Stored and announced only. Nothing in this class reads it when rotating or drawing.
        If ([Enum].IsDefined(GetType(HandMotion), value)) Then
          If Me._motion <> value Then
            Me._motion = value
            Me.OnPropertyChanged(New PropertyChangedEventArgs("Motion"))
          End If
        Else : Throw New InvalidEnumArgumentException("value", value, GetType(HandMotion))
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates whether the hand is visible.
    ''' </summary>
    <Description("Indicates whether the hand is visible."),
     DefaultValue(True)>
    Public Property Visible As Boolean Implements IElement.Visible
      Get
        Return Me._visible
      End Get
      Set(ByVal value As Boolean)
        If (Me._visible <> value) Then
          Me._visible = value
          Me.OnPropertyChanged(New PropertyChangedEventArgs("Visible"))
        End If
      End Set
    End Property

    <Browsable(False)>
    ReadOnly Property PivotalPoint As PointF Implements IElement.PivotalPoint
      Get
        ' Every path is built and rotated around this point. For a clock radius of 100 it is
        ' (99.5, 99.5).
        Return New PointF(Me._clockRadius - 0.5F, Me._clockRadius - 0.5F)
      End Get
    End Property

    <Browsable(False)>
    ReadOnly Property Angle As Single Implements IElement.Angle
      Get
        ' Example: with a step angle of 6 and a value of 15, the angle is 90, turning the upward
        ' hand to point right. Rotation is clockwise on screen because Y grows downward.
        Return Me._stepAngle * Me._value
      End Get
    End Property

    <Browsable(False)>
    ReadOnly Property Length As Single
      Get
        ' Example: with radius 100, relative radius 0.8 and tail 0.2, prime length is 80, tail is
        ' 16 and length is 96.
        Return Me.PrimeLength + Me.TailLength
      End Get
    End Property

    <Browsable(False)>
    ReadOnly Property PrimeLength As Single
      Get
        Return Me._clockRadius * Me._relativeRadius
      End Get
    End Property

    <Browsable(False)>
    ReadOnly Property TailLength As Single
      Get
        Return Me.PrimeLength * Me._tailRelativeLength
      End Get
    End Property

    <Browsable(False)>
    ReadOnly Property Path As GraphicsPath
      Get
        Return Me._shiftPath
      End Get
    End Property

    <Browsable(False)>
    ReadOnly Property Name As String Implements IElement.Name
      Get
        Return Me._name
      End Get
    End Property
#End Region

#Region " CONSTRUCTORS "
    ''' <summary>
    ''' Defaults to black, visible, brush-filled, anti-aliased, Regular style and Step motion.
    ''' </summary>
    Public Sub New(ByVal name As String,
                   ByVal clockRadius As Single,
                   ByVal relativeRadius As Single,
                   ByVal width As Single,
                   ByVal tailRelativeLength As Single,
                   ByVal stepAngle As Integer)
      Me.New(name, clockRadius, relativeRadius, Color.Black, True,
             New DrawingObject(Global.CommonLibVB.AnalogClock.DrawObject.Brush), Global.CommonLibVB.AnalogClock.SmoothMode.AntiAlias,
             width, tailRelativeLength, stepAngle, HandStyle.Regular, HandMotion.Step)
    End Sub

    Public Sub New(ByVal name As String,
                   ByVal clockRadius As Single,
                   ByVal relativeRadius As Single,
                   ByVal col As Color,
                   ByVal visible As Boolean,
                   ByVal drawObject As DrawingObject,
                   ByVal smoothMode As SmoothMode,
                   ByVal width As Single,
                   ByVal tailRelativeLength As Single,
                   ByVal stepAngle As Integer,
                   ByVal style As HandStyle,
                   ByVal motion As HandMotion)
      ' Fields are assigned directly, so the setters' range checks and PropertyChanged events do
      ' not apply to constructor arguments.
      Me._name = name
      Me._clockRadius = clockRadius
      Me._relativeRadius = relativeRadius
      Me._color = col
      Me._visible = visible
      Me._drawObject = drawObject
      Me._smoothMode = smoothMode
      Me._width = width
      Me._tailRelativeLength = tailRelativeLength
      Me._stepAngle = stepAngle
      Me._style = style
      Me._motion = motion

      ' The path and matrix objects must exist before UpdateBasePath, because it writes into them
      ' rather than replacing them.
      Me._basePath = New GraphicsPath
      Me._tMatrix = New Matrix
      Me._shiftPath = New GraphicsPath
      Me.UpdateBasePath()
    End Sub
#End Region

#Region " METHODS "
    ''' <summary>
    ''' Draws nothing when hidden. Otherwise the graphics smoothing mode is switched for this hand
    ''' and put back afterwards.
    ''' </summary>
    Friend Sub Paint(ByVal e As PaintEventArgs)
      If (Me._visible) Then
        Dim oldSmoothing As SmoothingMode = e.Graphics.SmoothingMode
        e.Graphics.SmoothingMode = CType(Me.SmoothMode, SmoothingMode)

        ' With a width of 1 or less, the outline is a bare line that cannot be filled, so it is
        ' always stroked with a one-pixel pen in Color. DrawObject is ignored in that case.
        If (Me._width > 1.0F) Then
          If Me._drawObject.DrawObject = Global.CommonLibVB.AnalogClock.DrawObject.Brush Then
            ' A brush supplied in the event args takes precedence over Color, for both filling and
            ' pen stroking.
            If Not e.Brush Is Nothing Then
              e.Graphics.FillPath(e.Brush, Me._shiftPath)
            Else
              Dim fillBrush As New SolidBrush(Me._color)
              e.Graphics.FillPath(fillBrush, Me._shiftPath)
              fillBrush.Dispose()
            End If
          Else
            If Not e.Brush Is Nothing Then
              ' In Pen mode only the outline is stroked, at DrawingObject.PenWidth rather than the
              ' hand's width.
              Dim brushPen As New Pen(e.Brush, Me._drawObject.PenWidth)
              e.Graphics.DrawPath(brushPen, Me._shiftPath)
              brushPen.Dispose()
            Else
              Dim colorPen As New Pen(Me._color, Me._drawObject.PenWidth)
              e.Graphics.DrawPath(colorPen, Me._shiftPath)
              colorPen.Dispose()
            End If
          End If
        Else
          Dim thinPen As New Pen(Me.Color)
          e.Graphics.DrawPath(thinPen, Me._shiftPath)
          thinPen.Dispose()
        End If

        ' Restored so that later elements drawn on the same Graphics keep their own smoothing.
        e.Graphics.SmoothingMode = oldSmoothing
      End If

    End Sub

    Private Sub PaintElement(ByVal e As PaintEventArgs) Implements IElement.Paint
      Me.Paint(e)
    End Sub

    Private Sub UpdateBasePath() Implements IElement.UpdateBasePath
      ' The outline is always rebuilt before rotating, so _shiftPath never shows a stale shape.
      If (Me._style = HandStyle.Pointed) Then
        Me.ToPointed()
      Else : Me.ToRegular()
      End If
      Me.RotateHand()
    End Sub

    Private Sub RotateHand()
      ' The builders always add points, so this guard throws only if the base path was never
      ' built.
      If Me.BasePath.PointCount > 0 Then
        ' The matrix is reset and the shifted path is refilled from the unrotated base on each
        ' call. This keeps successive rotations from accumulating.
        Me._tMatrix.Reset()
        Me._tMatrix.RotateAt(Me.Angle, Me.PivotalPoint)
        Me._shiftPath.Reset()
        Me._shiftPath.AddPath(Me.BasePath, False)
        Me._shiftPath.Transform(Me._tMatrix)
      Else : Throw New MemberAccessException(Me.GetType.Name + "'s base path is empty.")
      End If
    End Sub

    Public Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs) Implements IElement.OnPropertyChanged
      RaiseEvent PropertyChanged(Me, e)
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      ' Releases the three GDI+ objects on the first explicit call. Later calls do nothing.
      If Not Me.disposedValue Then
        If disposing Then
          Me._basePath.Dispose()
          Me._tMatrix.Dispose()
          Me._shiftPath.Dispose()
        End If
      End If
      Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      Me.Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region " PATHS CREATORS "
    Private Sub ToRegular()
      ' Example: with a pivot of (99.5, 99.5), prime length 80 and tail 16, the line runs from
      ' (99.5, 19.5) to (99.5, 115.5).
      Dim tip As New PointF(Me.PivotalPoint.X,
                              Me.PivotalPoint.Y - Me.PrimeLength)
      Dim tail As New PointF(Me.PivotalPoint.X,
                              Me.PivotalPoint.Y + Me.TailLength)
      With Me._basePath
        .Reset()
        .AddLine(tip, tail)
        ' Widen replaces the line with the outline of a stroke Width wide, which makes it
        ' fillable. Only the pen's width matters, not its color.
        If (Me._width > 1.0F) Then
          Dim widenPen As New Pen(Color.Transparent, Me._width)
          .Widen(widenPen)
          widenPen.Dispose()
        End If
        .CloseAllFigures()
      End With
    End Sub

    Private Sub ToPointed()
      ' Builds a diamond of tip, right side, tail and left side. Example: a width of 8 puts the
      ' side points 4 units left and right of the pivot, at pivot height.
      Dim points() As PointF = New PointF(3) {}
      points(0) = New PointF(Me.PivotalPoint.X,
                               Me.PivotalPoint.Y - Me.PrimeLength)
      points(1) = New PointF(Me.PivotalPoint.X + Me._width / 2,
                               Me.PivotalPoint.Y)
      points(2) = New PointF(Me.PivotalPoint.X,
                               Me.PivotalPoint.Y + Me.TailLength)
      points(3) = New PointF(Me.PivotalPoint.X - Me._width / 2,
                               Me.PivotalPoint.Y)
      With Me._basePath
        .Reset()
        .AddLines(points)
        .CloseAllFigures()
      End With
    End Sub
#End Region

#End Region

  End Class

End Namespace
