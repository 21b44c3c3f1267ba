Imports System.Drawing.Drawing2D
Imports System.ComponentModel

Namespace AnalogClock
    ''' <summary>
    ''' Specifies the style of the border of the analog clock.
    ''' </summary>
    <Flags()>
    Public Enum BorderStyles
        ''' <summary>
        ''' No border to draw
        ''' </summary>
        None = 0
        ''' <summary>
        ''' A small border on base circle of the clock
        ''' </summary>
        [Round] = 1
        ''' <summary>
        ''' Retangular border around the whole control
        ''' </summary>
        FixedSingle = 2
        ''' <summary>
        ''' A frame placed where usually there are numbers, symbols or markers
        ''' </summary>
        RoundFrame = 4
        ''' <summary>
        ''' A small border on base circle of the clock and a retangular border around the whole control
        ''' </summary>
        RoundFixedSingle = 3
        ''' <summary>
        ''' A frame placed where usually there are numbers, symbols or markers and a retangular border around the whole control
        ''' </summary>
        FixedSingleRoundFrame = 6
    End Enum

    ''' <summary>
    ''' Specifies the style of the center to draw in the analog clock.
    ''' </summary>
    Public Enum CenterStyle
        ''' <summary>
        ''' Just to draw a single circle as the center
        ''' </summary>
        Regular
        ''' <summary>
        ''' To draw an octagon as the center
        ''' </summary>
        Octagon
    End Enum

    ''' <summary>
    ''' Specifies the kind of object that is used to draw an Hand, for internal use only.
    ''' </summary>
    Public Enum DrawObject
        ''' <summary>
        ''' Use the pen to draw the hand
        ''' </summary>
        Pen
        ''' <summary>
        ''' Use the brush to draw the hand
        ''' </summary>
        Brush
    End Enum

    ''' <summary>
    ''' Specifies the motion of the hand in the analog clock.
    ''' </summary>
    Public Enum HandMotion
        ''' <summary>
        ''' To move the hand with a sort of steps, one corresponding to every base icrement
        ''' </summary>
        [Step]
        ''' <summary>
        ''' To move the hand smoothly at all
        ''' </summary>
        Sweep
    End Enum

    ''' <summary>
    ''' Specifies the style of the body of an Hand object.
    ''' </summary>
    Public Enum HandStyle
        ''' <summary>
        ''' The hand is represented as a simple rectangle
        ''' </summary>
        Regular
        ''' <summary>
        ''' The hand is represented as a pointed rectangle
        ''' </summary>
        Pointed
    End Enum

    ''' <summary>
    ''' Defines the basic operations and properties that the elements of the clock must implement.
    ''' </summary>
    Public Interface IElement
        Inherits IDisposable

        ''' <summary>
        ''' Occurs when a property of this element is changed.
        ''' </summary>
        Event PropertyChanged As PropertyChangedEventHandler

        ''' <summary>
        ''' Gets or sets color of this element.
        ''' </summary>
        Property Color As Color
        ''' <summary>
        ''' Gets or sets a value indicating whether this element is visible.
        ''' </summary>
        Property Visible As Boolean
        ''' <summary>
        ''' Gets or sets a value between 0 and 1, this value is related to the radius of the clock.
        ''' </summary>
        Property RelativeRadius As Single
        ''' <summary>
        ''' Gets or sets the object (brush or pen) that is used to draw this element.
        ''' </summary>
        Property DrawObject As DrawingObject
        ''' <summary>
        ''' Gets or sets the smooth mode of this element.
        ''' </summary>
        Property SmoothMode As SmoothMode
        ''' <summary>
        ''' Gets the shape of element that must be drawn.
        ''' </summary>
        ReadOnly Property BasePath As GraphicsPath
        ''' <summary>
        ''' Gets the rotational point used to draw this element.
        ''' </summary>
        ReadOnly Property PivotalPoint As PointF
        ''' <summary>
        ''' Gets the angle that must be drawn.
        ''' </summary>
        ReadOnly Property Angle As Single
        ''' <summary>
        ''' Gets name of this element.
        ''' </summary>
        ReadOnly Property Name As String

        ''' <summary>
        ''' Raises the <see cref="PropertyChanged"></see> event when a property of this
        ''' element is changed.
        ''' </summary>
        ''' <param name="e">A <see cref="PropertyChangedEventArgs"/> that contains the event data.</param>
        Sub OnPropertyChanged(ByVal e As PropertyChangedEventArgs)
        ''' <summary>
        ''' Draws this element
        ''' </summary>
        ''' <param name="e">A <see cref="PaintEventArgs"/> that contains the event data.</param>
        Sub Paint(ByVal e As PaintEventArgs)
        ''' <summary>
        ''' To reflect changes of position and/or appearance.
        ''' </summary>
        Sub UpdateBasePath()
    End Interface

    ''' <summary>
    ''' Specifies the style of the markers of the analog clock.
    ''' </summary>
    Public Enum MarkerStyle
        ''' <summary>
        ''' The markers to indicate the segment positions are represented as classic lines
        ''' </summary>
        Regular
        ''' <summary>
        ''' The markers are represented as rings
        ''' </summary>
        Ring
        ''' <summary>
        ''' The markers are represented as triangles
        ''' </summary>
        Triangle
    End Enum

    ''' <summary>
    ''' Specifies the style of the smoother drawing of a particular elements of the clock.
    ''' </summary>
    Public Enum SmoothMode
        ''' <summary>
        ''' It uses the default mode for the platform
        ''' </summary>
        [Default]
        ''' <summary>
        ''' It renders the clock faster
        ''' </summary>
        HighSpeed
        ''' <summary>
        ''' It renders the clock slower and with some smooth effect
        ''' </summary>
        HighQuality
        ''' <summary>
        ''' It doesn't smooth any massive elements, but it smooths the single symbol
        ''' </summary>
        None
        ''' <summary>
        ''' It renders the clock with the anti alias mode for the platform
        ''' </summary>
        AntiAlias
    End Enum

    ''' <summary>
    ''' Specifies the symbol style of the numbers in the analog clock.
    ''' </summary>
    Public Enum SymbolStyle
        ''' <summary>
        ''' The numbers are represented as digits
        ''' </summary>
        Numeric
        ''' <summary>
        ''' The numbers are represented as circled digits
        ''' </summary>
        Classic
    End Enum
End Namespace
