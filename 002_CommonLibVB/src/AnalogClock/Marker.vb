Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace AnalogClock

  ''' <summary>
  ''' A marker on the clock's face. It lies along the line from the pivot at Angle, from
  ''' RelativeRadius of the clock's radius inwards by RelativeLength of it, and its path is kept in
  ''' clock coordinates.
  ''' </summary>
  <Serializable()>
  <DebuggerNonUserCode()>
  <TypeConverter(GetType(ToStringConverter))>
  Public Class Marker
    Implements IElement, IDisposable

#Region " EVENTS "
    Public Event PropertyChanged As PropertyChangedEventHandler Implements IElement.PropertyChanged

#End Region

#Region " FIELDS "
    Private _color As Color
    Private _clockRadius As Single
    Private _visible As Boolean
    Private _relativeRadius As Single
    <NonSerialized()> Private _basePath As GraphicsPath
    Private _drawObject As DrawingObject
    Private _smoothMode As SmoothMode
    ''' <summary>
    ''' Degrees counter-clockwise from 3 o'clock, fixed at construction: 90 is 12 o'clock.
    ''' </summary>
    Private ReadOnly _angle As Integer
    Private _relativeLength As Single
    Private _width As Single
    Private _style As MarkerStyle
    ''' <summary>
    ''' The BigMarkers or SmallMarkers that holds this marker, set when it is first painted.
    ''' </summary>
    <NonSerialized()> Private _parent As Object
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
        If (value < 0) Then Throw New ArgumentOutOfRangeException("value", value, "The ClockRadius must be a positive number.")
        If (Me._clockRadius <> value) Then
          Me._clockRadius = value
          Me.UpdateBasePath()
        End If
      End Set
    End Property

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Friend Property Parent As Object
      Get
        Return Me._parent
      End Get
      Set(ByVal value As Object)
        Me._parent = value
      End Set
    End Property

    ''' <summary>
    ''' Indicates the marker's color.
    ''' </summary>
    <Description("Indicates the marker's color."),
     DefaultValue(GetType(Color), "Black"),
     Category("Appearance")>
    Public Property Color As Color Implements IElement.Color
      Get
        Return Me._color
      End Get
      Set(ByVal value As Color)
        If (Me._color <> value) Then
          Me._color = value
          Me.OnPropertyChanged(New PropertyChangedEventArgs("Color"))
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates the drawing object for the marker.
    ''' </summary>
    <Description("Indicates the drawing object for the marker."), Category("Appearance")>
    Public Property DrawObject As DrawingObject Implements IElement.DrawObject
      Get
        Return Me._drawObject
      End Get
      Set(ByVal value As DrawingObject)
        If (Me._drawObject <> value) Then
          Me._drawObject = value
          Me.OnPropertyChanged(New PropertyChangedEventArgs("DrawObject"))
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates the marker's width. At 1 the marker is a bare line drawn with a one-pixel pen.
    ''' </summary>
    <Description("Indicates the marker's width."),
     DefaultValue(1.0F)>
    Public Property Width As Single
      Get
        Return Me._width
      End Get
      Set(ByVal value As Single)
        If (Me._width <> value) Then
          If (value < 1.0F) Then Throw New ArgumentOutOfRangeException("value", value, "The value should be in the range 1 to Single.MaxValue.")
          Me._width = value
          Me.UpdateBasePath()
          Me.OnPropertyChanged(New PropertyChangedEventArgs("Width"))
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates the marker's outer end as a fraction of the clock's radius, e.g. 1 is the rim.
    ''' </summary>
    <Description("Indicates the marker's relative radius (from the center point to the marker's outer end) that is directly proportional to the clock's radius."),
     DefaultValue(1.0F),
     TypeConverter(GetType(PercentageConverter))>
    Public Property RelativeRadius As Single Implements IElement.RelativeRadius
      Get
        Return Me._relativeRadius
      End Get
      Set(ByVal value As Single)
        If (Me._relativeRadius <> value) Then
          If (value < 0 Or value > 1) Then Throw New ArgumentOutOfRangeException("value", value, "The value should be in the range 0% to 100%.")
          Me._relativeRadius = value
          Me.UpdateBasePath()
          Me.OnPropertyChanged(New PropertyChangedEventArgs("RelativeRadius"))
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates the marker's length as a fraction of the clock's radius, e.g. 100 * 0.06 = 6.
    ''' </summary>
    <Description("Indicates the marker's relative length that is directly proportional to the clock's radius."),
     TypeConverter(GetType(PercentageConverter))>
    Public Property RelativeLength As Single
      Get
        Return Me._relativeLength
      End Get
      Set(ByVal value As Single)
        If (Me._relativeLength <> value) Then
          If (value < 0 Or value > 1) Then Throw New ArgumentOutOfRangeException("value", value, "The value should be in the range 0% to 100%.")
          Me._relativeLength = value
          Me.UpdateBasePath()
          Me.OnPropertyChanged(New PropertyChangedEventArgs("RelativeLength"))
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates the smoothing mode for the marker.
    ''' </summary>
    <Description("Indicates the smoothing mode for the marker."),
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
    ''' Indicates the marker's style.
    ''' </summary>
    <Description("Indicates the marker's style."),
     DefaultValue(GetType(MarkerStyle), "Regular")>
    Public Property Style As MarkerStyle
      Get
        Return Me._style
      End Get
      Set(ByVal value As MarkerStyle)
        If (Me._style <> value) Then
          If [Enum].IsDefined(GetType(MarkerStyle), value) Then
            Me._style = value
            Me.UpdateBasePath()
            Me.OnPropertyChanged(New PropertyChangedEventArgs("Style"))
          Else : Throw New InvalidEnumArgumentException("value", value, GetType(MarkerStyle))
          End If
        End If
      End Set
    End Property

    ''' <summary>
    ''' Indicates whether the marker is visible.
    ''' </summary>
    <Description("Indicates whether the marker is visible."),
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
        Return New PointF(Me._clockRadius - 0.5F, Me._clockRadius - 0.5F)
      End Get
    End Property

    <Browsable(False)>
    ReadOnly Property Angle As Single Implements IElement.Angle
      Get
        Return Me._angle
      End Get
    End Property

    <Browsable(False)>
    ReadOnly Property Path As GraphicsPath
      Get
        Return Me._basePath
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
    Public Sub New(ByVal name As String,
                   ByVal clockRadius As Single,
                   ByVal relativeRadius As Single,
                   ByVal angle As Integer,
                   ByVal col As Color,
                   ByVal width As Single,
                   ByVal relativeLength As Single)
      Me._name = name
      Me._clockRadius = clockRadius
      Me._relativeRadius = relativeRadius
      Me._angle = angle
      Me._color = col
      Me._visible = True
      Me._drawObject = New DrawingObject(Global.CommonLibVB.AnalogClock.DrawObject.Brush)
      Me._smoothMode = Global.CommonLibVB.AnalogClock.SmoothMode.AntiAlias
      Me._width = width
      Me._relativeLength = relativeLength
      Me._style = MarkerStyle.Regular
      Me._basePath = New GraphicsPath
      Me.UpdateBasePath()
    End Sub
#End Region

#Region " METHODS "
    ''' <summary>
    ''' Above width 1 DrawObject decides between fill and outline, and a brush in the arguments
    ''' takes priority over Color. At width 1 the path is drawn with a one-pixel pen in Color.
    ''' </summary>
    Friend Sub Paint(ByVal e As PaintEventArgs) Implements IElement.Paint
      If Not Me._visible Then Return
      Dim oldSmoothing As SmoothingMode = e.Graphics.SmoothingMode
      e.Graphics.SmoothingMode = CType(Me._smoothMode, SmoothingMode)
      If (Me._width > 1.0F) Then
        If Me._drawObject.DrawObject = Global.CommonLibVB.AnalogClock.DrawObject.Brush Then
          If Not e.Brush Is Nothing Then
            e.Graphics.FillPath(e.Brush, Me._basePath)
          Else
            Dim fillBrush As New SolidBrush(Me._color)
            e.Graphics.FillPath(fillBrush, Me._basePath)
            fillBrush.Dispose()
          End If
        Else
          Dim outlinePen As Pen
          If Not e.Brush Is Nothing Then
            outlinePen = New Pen(e.Brush, Me._drawObject.PenWidth)
          Else : outlinePen = New Pen(Me._color, Me._drawObject.PenWidth)
          End If
          e.Graphics.DrawPath(outlinePen, Me._basePath)
          outlinePen.Dispose()
        End If
      Else
        Dim thinPen As New Pen(Me._color)
        e.Graphics.DrawPath(thinPen, Me._basePath)
        thinPen.Dispose()
      End If
      e.Graphics.SmoothingMode = oldSmoothing
    End Sub

    ''' <summary>
    ''' The shape is built at 12 o'clock and turned clockwise by 90 - Angle about the pivot, e.g.
    ''' angle 0 turns it by 90 to 3 o'clock.
    ''' </summary>
    Private Sub UpdateBasePath() Implements IElement.UpdateBasePath
      Dim outer As Single = Me._clockRadius * Me._relativeRadius
      Dim length As Single = Me._clockRadius * Me._relativeLength
      Dim x As Single = Me.PivotalPoint.X
      Dim top As Single = Me.PivotalPoint.Y - outer
      With Me._basePath
        .Reset()
        ' Above width 1 the shapes are built Width wide: a bar, an annulus (its two circles fill
        ' as a ring under the default Alternate fill mode) or a triangle with a Width base.
        Dim w As Single = If(Me._width > 1.0F, Me._width, 0)
        Select Case Me._style
          Case MarkerStyle.Ring
            .AddEllipse(x - (length + w) / 2, top - w / 2, length + w, length + w)
            If (w > 0) AndAlso (length > w) Then .AddEllipse(x - (length - w) / 2, top + w / 2, length - w, length - w)
          Case MarkerStyle.Triangle
            .AddLines(New PointF() {New PointF(x - Me._width / 2, top),
                                    New PointF(x + Me._width / 2, top),
                                    New PointF(x, top + length)})
          Case Else
            If (w > 0) Then
              .AddRectangle(New RectangleF(x - w / 2, top, w, length))
            Else : .AddLine(x, top, x, top + length)
            End If
        End Select
        .CloseAllFigures()
        Dim m As New Matrix
        m.RotateAt(90 - Me._angle, Me.PivotalPoint)
        .Transform(m)
        m.Dispose()
      End With
    End Sub

    ''' <summary>
    ''' Changes reach the clock through the container that holds this marker.
    ''' </summary>
    Public Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs) Implements IElement.OnPropertyChanged
      RaiseEvent PropertyChanged(Me, e)
      If TypeOf Me._parent Is BigMarkers Then
        CType(Me._parent, BigMarkers).OnElementPropertyChanged(Me, e)
      ElseIf TypeOf Me._parent Is SmallMarkers Then
        CType(Me._parent, SmallMarkers).OnElementPropertyChanged(Me, e)
      End If
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
        If disposing Then
          Me._basePath.Dispose()
        End If
      End If
      Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      Me.Dispose(True)
      GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

  End Class

End Namespace
