' Describes one hour label of an analog clock and draws it. Each instance holds a fixed angle in
' degrees and a fixed index from 0 to 11 that picks its default text. It also holds editable text,
' font, color, offset, radius fraction, orientation, style and rendering settings. Setters that
' change a designer-visible value report the change through OnPropertyChanged, which forwards it
' to the owning Symbols collection once Parent is set. Symbols sets Parent, keeps ClockRadius in
' step and calls Paint, which either centers the text upright at its point on the circle or
' rotates it about the clock center. Each symbol owns a clone of its font and releases it in
' Dispose.
Imports System.CodeDom
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace AnalogClock
''' <summary>
''' Represents a text that appear on the hours of the analog clock.
''' </summary>
<TypeConverter(GetType(SymbolConverter)), Serializable()>
Public Class Symbol
    Implements IDisposable

    Friend Event PropertyChanged As PropertyChangedEventHandler

    ''' <summary>
    ''' Angle in degrees, fixed at construction. Symbols gives index 0 the value 90 and each later
    ''' index 30 less, wrapped into the range 0 to 359.
    ''' </summary>
    Private ReadOnly _angle As Single
    Private _text As String
    Private _font As Font
    Private _color As Color
    Private _offset As Point
    Private _visible As Boolean
    ''' <summary>
    ''' Not serialized, so it is Nothing after deserialization until Symbols.Paint sets it again.
    ''' OnPropertyChanged reports changes through it only while it is set.
    ''' </summary>
    <NonSerialized()>
    Private _parent As Symbols
    Private _clockRadius As Single
    Private _relativeRadius As Single
    Private _upRight As Boolean
    Private _style As SymbolStyle
    ''' <summary>
    ''' Position from 0 to 11, fixed at construction. It selects the default label from numerics or
    ''' classics.
    ''' </summary>
    Private ReadOnly _index As Integer
    ''' <summary>
    ''' Applied to the Graphics only while this symbol paints.
    ''' </summary>
    Private _rendering As TextRenderingHint

#Region " Designer Properties "

    <Category("Appearance")> _
    <Description("Indicates the symbol's text.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <DefaultValue("")>
    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            ' The shared String.Equals accepts Nothing on either side, so assigning the current
            ' text again raises no notification.
            If Not String.Equals(_text, value) Then
                _text = value
                OnPropertyChanged(New PropertyChangedEventArgs("Text"))
            End If
        End Set
    End Property

    <Category("Appearance")> _
    <Description("Indicates the symbol's color.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <DefaultValue(GetType(Color), "Black")>
    Public Property Color() As Color
        Get
            Return _color
        End Get
        Set(ByVal value As Color)
            If Not _color.Equals(value) Then
                _color = value
                OnPropertyChanged(New PropertyChangedEventArgs("Color"))
            End If
        End Set
    End Property

    <Category("Appearance")> _
    <Description("Indicates the symbol's Font.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <DefaultValue(GetType(Font), "Engravers MT, 9.75pt, style=Bold")>
    Public Property Font() As Font
        Get
            Return _font
        End Get
        Set(ByVal value As Font)
            ' The stored font is always a private clone, made here or in the constructor. The
            ' caller may dispose the font it passed, and the symbol disposes the font it replaces.
            If value IsNot Nothing Then
                If Not _font.Equals(value) Then
                    If _font IsNot value Then
                        _font.Dispose()
                    End If
                    _font = CType(value.Clone(), Font)
                    OnPropertyChanged(New PropertyChangedEventArgs("Font"))
                End If
            Else
                ' Nothing is rejected, so _font is never Nothing and Paint and Dispose can use it
                ' without a check.
                Throw New ArgumentNullException("value")
            End If
        End Set
    End Property

    <Category("Appearance")> _
    <Description("Indicates whether the symbol is visible.")> _
    <DefaultValue(True)> _
    Public Property Visible() As Boolean
        Get
            Return _visible
        End Get
        Set(ByVal value As Boolean)
            If _visible <> value Then
                _visible = value
                OnPropertyChanged(New PropertyChangedEventArgs("Visible"))
            End If
        End Set
    End Property

    <Category("Appearance")> _
    <Description("Indicates the symbol's style.")> _
    <DefaultValue(GetType(SymbolStyle), "Numeric")> _
    Public Property Style() As SymbolStyle
        Get
            Return _style
        End Get
        Set(ByVal value As SymbolStyle)
            ' Changing the style overwrites any custom Text with this index's default label. For
            ' example, index 4 becomes "4" under Numeric and "IV" otherwise. Only "Style" is
            ' reported, even though Text changes too.
            If Not _style.Equals(value) Then
                ' IsDefined rejects integers cast to the enum that match no member, so an
                ' undefined style never reaches the label lookup.
                If [Enum].IsDefined(GetType(SymbolStyle), value) Then
                    _style = value
                    If _style = SymbolStyle.Numeric Then
                        _text = numerics(_index)
                    Else
                        _text = classics(_index)
                    End If
                    OnPropertyChanged(New PropertyChangedEventArgs("Style"))
                Else
                    Throw New InvalidEnumArgumentException("value", CInt(value), GetType(SymbolStyle))
                End If
            End If
        End Set
    End Property

    <Category("Appearance")> _
    <Description("Indicates the rendering mode for all symbol's.")> _
    <DefaultValue(GetType(TextRenderingHint), "SystemDefault")> _
    Public Property Rendering() As TextRenderingHint
        Get
            Return _rendering
        End Get
        Set(ByVal value As TextRenderingHint)
            If Not _rendering.Equals(value) Then
                ' As with Style, an integer cast to TextRenderingHint that names no member is
                ' refused, so Paint only applies defined hints.
                If [Enum].IsDefined(GetType(TextRenderingHint), value) Then
                    _rendering = value
                    OnPropertyChanged(New PropertyChangedEventArgs("Rendering"))
                Else
                    Throw New InvalidEnumArgumentException("value", CInt(value), GetType(TextRenderingHint))
                End If
            End If
        End Set
    End Property

#End Region

#Region " Uninteresting Designer Properties "

    <Category("Layout")> _
    <Description("Indicates the symbol's relative radius(from the center point to the symbol) that is directly proportional to the clock's radius.")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    <TypeConverter(GetType(PercentageConverter))>
    <DefaultValue(0.82F)> _
    Public Property RelativeRadius() As Single
        Get
            Return _relativeRadius
        End Get
        Set(ByVal value As Single)
            If Not _relativeRadius.Equals(value) Then
                ' The range is an inclusive fraction of the clock radius. With ClockRadius 100, a
                ' value of 0.82 puts the text 82 units from the pivot.
                If value < 0 OrElse value > 1 Then
                    Throw New ArgumentOutOfRangeException("value", value, "The value should be in the range 0% to 100%.")
                End If
                _relativeRadius = value
                OnPropertyChanged(New PropertyChangedEventArgs("RelativeRadius"))
            End If
        End Set
    End Property

    <Category("Layout")> _
    <Description("Indicates the symbol's offset from the clock's center point (assuming the clock's center at {0, 0}).")> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    <DefaultValue(GetType(Point), "0,0")> _
    Public Property Offset() As Point
        Get
            Return _offset
        End Get
        Set(ByVal value As Point)
            If Not _offset.Equals(value) Then
                _offset = value
                OnPropertyChanged(New PropertyChangedEventArgs("Offset"))
            End If
        End Set
    End Property

    <Category("Appearance")> _
    <Description("Indicates whether the symbol is printed in vertical position.")> _
    <DefaultValue(True)> _
    Public Property Upright() As Boolean
        Get
            Return _upRight
        End Get
        Set(ByVal value As Boolean)
            If Not _upRight.Equals(value) Then
                _upRight = value
                OnPropertyChanged(New PropertyChangedEventArgs("Upright"))
            End If
        End Set
    End Property

#End Region

#Region " Uninteresting Browsable Properties "

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ClockRadius() As Single
        Get
            Return _clockRadius
        End Get
        Set(ByVal value As Single)
            ' Zero is allowed. Unlike the designer properties, this raises no notification,
            ' because Symbols sets it on all twelve symbols together.
            If value < 0 Then
                Throw New ArgumentOutOfRangeException("value", value, "The ClockRadius must be a positive number.")
            End If
            If _clockRadius <> value Then
                _clockRadius = value
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Friend Property Parent() As Symbols
        Get
            Return _parent
        End Get
        Set(ByVal value As Symbols)
            _parent = value
        End Set
    End Property

    <Browsable(False)> _
    Public ReadOnly Property PivotalPoint() As PointF
        Get
            ' The clock center in drawing coordinates, half a pixel in from the radius. For
            ' example, ClockRadius 100 gives (99.5, 99.5), which Offset then shifts.
            Return New PointF(_clockRadius - 0.5F, _clockRadius - 0.5F)
        End Get
    End Property


    <Browsable(False)> _
    Public ReadOnly Property Radius() As Single
        Get
            ' Distance from the pivot to the text. For example, ClockRadius 100 times
            ' RelativeRadius 0.82 gives 82.
            Return _clockRadius * _relativeRadius
        End Get
    End Property

    <Browsable(False)> _
    Friend ReadOnly Property Index() As Integer
        Get
            Return _index
        End Get
    End Property

    <Browsable(False)> _
    Public ReadOnly Property Angle() As Single
        Get
            Return _angle
        End Get
    End Property

#End Region

#Region " Constructors "

    Public Sub New(ByVal clockRadius As Single, ByVal relativeRadius As Single, ByVal angle As Single, ByVal index As Integer, ByVal offset As Point)
        ' Defaults are the numeric label for the index, black, visible, upright, Numeric style and
        ' SystemDefault rendering. Passing Nothing as the font makes the full constructor create
        ' the default font. An index outside 0 to 11 throws on the array lookup.
        Me.New(angle, numerics(index), Nothing, Color.Black, offset, index, True, True, SymbolStyle.Numeric, clockRadius, relativeRadius, TextRenderingHint.SystemDefault)
    End Sub

    ''' <summary>
    ''' The parameter order matches the argument list SymbolConverter writes for designer code, so
    ''' both must change together.
    ''' </summary>
    Public Sub New(ByVal angle As Single, ByVal text As String, ByVal font As Font, ByVal col As Color, ByVal off As Point, ByVal index As Integer, ByVal visible As Boolean, ByVal upright As Boolean, ByVal style As SymbolStyle, ByVal clockRadius As Single, ByVal relativeRadius As Single, ByVal rendering As TextRenderingHint)
        _angle = angle
        _text = text
        If font IsNot Nothing Then
            _font = CType(font.Clone(), Font)
        Else
            _font = New Font("Engravers MT", 9.75F, FontStyle.Bold)
        End If
        _color = col
        _offset = off
        _index = index
        _visible = visible
        _upRight = upright
        _style = style
        _clockRadius = clockRadius
        _relativeRadius = relativeRadius
        _rendering = rendering
    End Sub

#End Region

    Friend Sub Paint(ByVal e As PaintEventArgs)
        ' A hidden symbol draws nothing here. Symbols.Paint also skips it before calling.
        If Not _visible Then
            Return
        End If
        Dim textSize As SizeF
        Dim position As PointF
        ' The symbol's own hint is applied for this call only. The caller's hint is restored at
        ' the end, so other drawing on the same Graphics is unaffected.
        Dim saveTextRendering As TextRenderingHint = e.Graphics.TextRenderingHint
        e.Graphics.TextRenderingHint = _rendering
        If Upright Then
            textSize = e.Graphics.MeasureString(_text, _font)
            ' Upright path: the text center is the point Clock.GetPoint returns for the offset
            ' pivot, the angle converted from degrees to radians, and Radius. The text is then
            ' shifted back by half its measured size so it centers on that point.
            position = Clock.GetPoint(New PointF(PivotalPoint.X + _offset.X, PivotalPoint.Y + _offset.Y), _angle * Math.PI / 180, Radius)
            ' A brush already on the paint arguments, as an ElementPainting handler may supply,
            ' takes precedence over Color. Otherwise a temporary brush is created and disposed
            ' after drawing.
            If e.Brush Is Nothing Then
                Dim tmpBrush As New SolidBrush(_color)
                e.Graphics.DrawString(_text, _font, tmpBrush, position.X - textSize.Width / 2, position.Y - textSize.Height / 2)
                tmpBrush.Dispose()
            Else
                e.Graphics.DrawString(_text, _font, e.Brush, position.X - textSize.Width / 2, position.Y - textSize.Height / 2)
            End If
        Else
            ' Rotated path: the text is drawn straight above the pivot at distance Radius, and the
            ' drawing is rotated about the pivot by 90 minus the angle. For example, angle 90
            ' rotates by 0 (12 o'clock), and angle 330 rotates by -240, which is 120 degrees
            ' clockwise on screen (4 o'clock).
            Dim tmpMatrix As New System.Drawing.Drawing2D.Matrix()
            ' Any transform the Graphics already carried is discarded here and reset again after
            ' drawing, so a caller's transform does not survive this call.
            e.Graphics.ResetTransform()
            position = New PointF(PivotalPoint.X + _offset.X, PivotalPoint.Y + _offset.Y)
            textSize = e.Graphics.MeasureString(_text, _font)
            tmpMatrix.Reset()
            tmpMatrix.RotateAt(90 - _angle, position)
            e.Graphics.Transform = tmpMatrix
            If e.Brush Is Nothing Then
                Dim tmpBrush As New SolidBrush(_color)
                e.Graphics.DrawString(_text, _font, tmpBrush, position.X - textSize.Width / 2, position.Y - textSize.Height / 2 - Radius)
                tmpBrush.Dispose()
            Else
                e.Graphics.DrawString(_text, _font, e.Brush, position.X - textSize.Width / 2, position.Y - textSize.Height / 2 - Radius)
            End If
            e.Graphics.ResetTransform()
            tmpMatrix.Dispose()
        End If
        e.Graphics.TextRenderingHint = saveTextRendering
    End Sub

    Protected Overridable Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
        ' Changes are reported through the parent collection, not through this symbol's own event.
        ' A symbol with no parent yet has no one to report to.
        If _parent IsNot Nothing Then _parent.OnElementPropertyChanged(Me, e)
    End Sub

#Region " IDisposable Implementation "

    Private disposedValue As Boolean

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        ' The font is released only when disposing is True, and only on the first call.
        If Not Me.disposedValue Then
            If disposing Then
                _font.Dispose()
            End If
        End If
        Me.disposedValue = True

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        System.GC.SuppressFinalize(Me)
    End Sub

#End Region

#Region " Default Symbols "

    ''' <summary>
    ''' Both tables are indexed by _index, with index 0 holding the 12 o'clock label.
    ''' </summary>
    Private Shared ReadOnly numerics() As String = New String() {"12", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11"}
    Private Shared ReadOnly classics() As String = New String() {"XII", "I", "II", "III", "IV", "V", "VI", "VII", "VIII", "IX", "X", "XI"}

#End Region

End Class
End Namespace
