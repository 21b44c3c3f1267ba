' Draws the clock's center as a circle or an octagon-style shape around the clock's midpoint,
' either filled or outlined. The geometry lives in one GraphicsPath. UpdateBasePath rebuilds it in
' place whenever ClockRadius, RelativeRadius or Style changes, so Paint only renders the cached
' path. Setters for appearance raise PropertyChanged so the owner can repaint; the ClockRadius
' setter does not raise it. Paint prefers a brush supplied in the paint arguments over the
' element's own Color, and it restores the Graphics smoothing mode afterwards.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Namespace AnalogClock
<DebuggerNonUserCode(), TypeConverter(GetType(ToStringConverter)), Serializable()> _
Public Class Center
    Implements IElement, IDisposable


#Region " --- Fields --- "

    Private _color As Color
    Private _clockRadius As Single
    Private _visible As Boolean
    Private _relativeRadius As Single
    ''' <summary>
    ''' Excluded from serialization. It is derived entirely from the radius and style fields by
    ''' UpdateBasePath.
    ''' </summary>
    <NonSerialized()> _
    Private _basePath As GraphicsPath
    Private _drawObject As DrawingObject
    Private _smoothMode As SmoothMode
    Private _style As CenterStyle

#End Region

#Region " --- Components --- "

    Public Event PropertyChanged As PropertyChangedEventHandler Implements IElement.PropertyChanged


#End Region

#Region " --- Properties --- "

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Private ReadOnly Property BasePath() As GraphicsPath Implements IElement.BasePath
        Get
            Return _basePath
        End Get
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ClockRadius() As Single
        Get
            Return _clockRadius
        End Get
        Set(ByVal value As Single)
            ' Negative values are rejected, but zero is accepted and gives a zero-sized shape.
            ' Setting the current value again skips the rebuild.
            If value < 0 Then
                Throw New ArgumentOutOfRangeException( _
                    "value", value, "The ClockRadius must be a positive number.")
            End If
            If (_clockRadius <> value) Then
                _clockRadius = value
                UpdateBasePath()
            End If
        End Set
    End Property

    <DefaultValue(GetType(Color), "Black")> _
    <Category("Appearance")> _
    <Description("Indicates the center's color.")> _
    Public Property Color() As Color Implements IElement.Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            If (_color <> value) Then
                _color = value
                OnPropertyChanged(New PropertyChangedEventArgs("Color"))
            End If
        End Set
    End Property

    <Category("Appearance")> _
    <Description("Indicates the drawing object for the center.")> _
    Public Property DrawObject() As DrawingObject Implements IElement.DrawObject
        Get
            Return _drawObject
        End Get
        Set(ByVal value As DrawingObject)
            If (_drawObject <> value) Then
                _drawObject = value
                OnPropertyChanged(New PropertyChangedEventArgs("DrawObject"))
            End If
        End Set
    End Property

    <DefaultValue(0.03F)> _
    <Category("Layout")> _
    <Description("Indicates the center's relative radius that is directly proportional to the clock's radius.")> _
    <TypeConverter(GetType(PercentageConverter))> _
    Public Property RelativeRadius() As Single Implements IElement.RelativeRadius
        Get
            Return _relativeRadius
        End Get
        Set(ByVal value As Single)
            If (_relativeRadius <> value) Then
                ' The range check runs only when the value differs, and it accepts 0 to 1
                ' inclusive. For example, 0.03 with ClockRadius 100 gives a center radius of 3.
                If (value < 0) OrElse (value > 1) Then
                    Throw New ArgumentOutOfRangeException( _
                        "value", value, "The value should be in the range 0% to 100%.")
                End If
                _relativeRadius = value
                UpdateBasePath()
                OnPropertyChanged(New PropertyChangedEventArgs("RelativeRadius"))
            End If
        End Set
    End Property

    <DefaultValue(GetType(SmoothMode), "AntiAlias")> _
    <Category("Appearance")> _
    <Description("Indicates the smoothing mode for the center.")> _
    Public Property SmoothMode() As SmoothMode Implements IElement.SmoothMode
        Get
            Return _smoothMode
        End Get
        Set(ByVal value As SmoothMode)
            If (_smoothMode <> value) Then
                ' Rejects values cast from numbers that are not members of the enum.
                If System.Enum.IsDefined(GetType(SmoothMode), value) Then
                    _smoothMode = value
                    OnPropertyChanged(New PropertyChangedEventArgs("SmoothMode"))
                Else
                    Throw New System.ComponentModel.InvalidEnumArgumentException( _
                        "value", value, GetType(SmoothMode))
                End If
            End If
        End Set
    End Property

    <DefaultValue(True)> _
    <Category("Appearance")> _
    <Description("Indicates whether the center is visible.")> _
    Public Property Visible() As Boolean Implements IElement.Visible
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            If (_visible <> value) Then
                _visible = value
                OnPropertyChanged(New PropertyChangedEventArgs("Visible"))
            End If
        End Set
    End Property

    <DefaultValue(GetType(CenterStyle), "Regular")> _
    <Category("Appearance")> _
    <Description("Indicates the center's style.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property Style() As CenterStyle
        Get
            Return _style
        End Get
        Set(ByVal value As CenterStyle)
            If (_style <> value) Then
                If System.Enum.IsDefined(GetType(CenterStyle), value) Then
                    _style = value
                    ' The path is rebuilt before the notification, so listeners already see the
                    ' new shape.
                    UpdateBasePath()
                    OnPropertyChanged(New PropertyChangedEventArgs("Style"))
                Else
                    Throw New System.ComponentModel.InvalidEnumArgumentException( _
                        "value", value, GetType(CenterStyle))
                End If
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Angle() As Single Implements IElement.Angle
        Get
            Return 0
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Name() As String Implements IElement.Name
        Get
            Return "Center"
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property PivotalPoint() As PointF Implements IElement.PivotalPoint
        Get
            ' Both coordinates are ClockRadius - 0.5; for example, a radius of 100 gives (99.5,
            ' 99.5). Every shape is centered on this point.
            Return New PointF(_clockRadius - 0.5F, _clockRadius - 0.5F)
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Path() As GraphicsPath
        Get
            Return _basePath
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Radius() As Single
        Get
            ' The absolute radius is the product of the two fields, for example 100 * 0.03 = 3.
            Return _clockRadius * _relativeRadius
        End Get
    End Property

#End Region

#Region " Construction / Destruction "

    Public Sub New(ByVal clockRadius As Single, ByVal relativeRadius As Single)
        ' Defaults: black, regular style, visible, filled with a brush, anti-aliased.
        Me.New(Color.Black, CenterStyle.Regular, True, clockRadius, relativeRadius, _
            New DrawingObject(AnalogClock.DrawObject.Brush), SmoothMode.AntiAlias)
    End Sub

    Public Sub New(ByVal col As Color, ByVal style As CenterStyle, ByVal visible As Boolean, _
        ByVal clockRadius As Single, ByVal relativeRadius As Single, ByVal drawObject As DrawingObject, _
        ByVal smoothMode As SmoothMode)
        _color = col
        _style = style
        _visible = visible
        _clockRadius = clockRadius
        _relativeRadius = relativeRadius
        _drawObject = drawObject
        _smoothMode = smoothMode
        ' The path must exist before UpdateBasePath runs, because the builders reset and refill it
        ' rather than allocating a new one.
        _basePath = New GraphicsPath
        UpdateBasePath()
    End Sub

#End Region

#Region " --- Paint --- "

    Friend Sub Paint(ByVal e As PaintEventArgs) Implements IElement.Paint
        If Not _visible Then
            Return
        End If
        ' The Graphics is shared with other elements. Clearing any transform they left behind
        ' makes the center draw in plain coordinates.
        e.Graphics.ResetTransform()
        Dim sm As SmoothingMode = e.Graphics.SmoothingMode
        ' The element's SmoothMode is converted to SmoothingMode by its numeric value.
        e.Graphics.SmoothingMode = CType(_smoothMode, SmoothingMode)
        ' Brush mode fills the path; any other mode outlines it with a pen of PenWidth.
        If (_drawObject.DrawObject = AnalogClock.DrawObject.Brush) Then
            ' A brush supplied in the paint arguments takes precedence over _color in both drawing
            ' branches.
            If Not (e.Brush Is Nothing) Then
                e.Graphics.FillPath(e.Brush, _basePath)
            Else
                Dim br As New SolidBrush(_color)
                e.Graphics.FillPath(br, _basePath)
                ' Temporary brushes and pens are disposed right after each draw.
                br.Dispose()
            End If
        Else
            If Not (e.Brush Is Nothing) Then
                Dim p As New Pen(e.Brush, _drawObject.PenWidth)
                e.Graphics.DrawPath(p, _basePath)
                p.Dispose()
            Else
                Dim p As New Pen(_color, _drawObject.PenWidth)
                e.Graphics.DrawPath(p, _basePath)
                p.Dispose()
            End If
        End If
        e.Graphics.SmoothingMode = sm
    End Sub

#End Region

#Region " --- SuppressMessage --- "

    Private Sub UpdateBasePath() Implements IElement.UpdateBasePath
        ' Any style other than Octagon produces the circle.
        If _style = CenterStyle.Octagon Then
            ToOctagon()
        Else
            ToRegular()
        End If
    End Sub

#End Region

#Region " --- OnPropertyChanged --- "

    Protected Overridable Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs) Implements IElement.OnPropertyChanged
        RaiseEvent PropertyChanged(Me, e)
    End Sub

#End Region

#Region " --- IDisposable --- "

    Private disposedValue As Boolean   ' To detect redundant calls to IDisposable

   Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Only the path holds an unmanaged resource here.
                _basePath.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " --- IDisposable Support --- "
    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
   End Sub
#End Region

#End Region

    Private Sub ToRegular()

        ' The bounding square has side 2r and is centered on the pivot. For example, ClockRadius
        ' 100 and RelativeRadius 0.03 give r=3 and the rectangle (96.5, 96.5, 6, 6).
        Dim radius As Single = Me.Radius
        _basePath.Reset()
        _basePath.AddEllipse(New RectangleF(PivotalPoint.X - radius, PivotalPoint.Y - radius, _
                radius * 2, radius * 2))
        _basePath.CloseAllFigures()

    End Sub

    Private Sub ToOctagon()

        ' This is an alias of _basePath, so the shared path is rebuilt in place.
        Dim octagonPath As GraphicsPath = BasePath
        ' The result equals r times the square root of 2: a square of that side has a
        ' half-diagonal of r, so its corners touch the radius. For example, r=3 gives a side of
        ' about 4.243, and the square spans the pivot plus or minus about 2.121.
        Dim baseRadius As Single = CSng(Math.Sqrt((Radius ^ 2) / 2)) * 2
        Dim baseRectangle As New RectangleF(PivotalPoint.X - baseRadius / 2, PivotalPoint.Y - baseRadius / 2, baseRadius, baseRadius)
        octagonPath.Reset()
        octagonPath.AddRectangle(baseRectangle)
        Dim m As New Matrix
        ' Transform rotates only the figures already in the path. That is why the unrotated square
        ' is added afterwards; rotating after both were added would turn both squares.
        m.RotateAt(45.0F, PivotalPoint)
        octagonPath.Transform(m)
        octagonPath.AddRectangle(baseRectangle)
        octagonPath.Flatten()
        ' Both squares keep the same winding direction, so under Winding fill their overlap counts
        ' twice and is still filled. The filled area is therefore the union of the two squares.
        octagonPath.FillMode = FillMode.Winding
        octagonPath.CloseAllFigures()
        m.Dispose()

    End Sub

End Class
End Namespace
