Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace AnalogClock
''' <summary>
''' Holds the clock's sixty minute markers and passes clock-wide settings and painting on to them.
''' </summary>
<DebuggerNonUserCode(), TypeConverter(GetType(ToStringConverter)), Serializable()> _
Public Class SmallMarkers
    Implements IDisposable

#Region " --- Components --- "

    ''' <summary>
    ''' Raised from OnElementPropertyChanged with the changed marker as sender, so a listener hears
    ''' each marker's change through this one container.
    ''' </summary>
    Friend Event PropertyChanged As PropertyChangedEventHandler
    ''' <summary>
    ''' Raised just before each visible marker paints, with the same args that marker then paints
    ''' with; Marker.Paint uses their Brush, if any, over the marker's Color for markers wider than
    ''' 1.
    ''' </summary>
    Friend Event ElementPainting As EventHandler(Of PaintEventArgs)

#End Region

#Region " --- Properties --- "

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Protected Friend Property ClockRadius() As Single
        Get
            Return _clockRadius
        End Get
        Set(ByVal value As Single)
            ' Each marker rebuilds its path only when the new radius differs from its own.
            _clockRadius = value
            Dim item As Marker
            For Each item In _items
                item.ClockRadius = value
            Next item
        End Set
    End Property
    Private _clockRadius As Single

    <Editor(GetType(MarkerArrayEditor), GetType(UITypeEditor)), _
    Description("Represents an array of clock's marker items."), _
    DesignerSerializationVisibility(DesignerSerializationVisibility.Content)> _
    Public Property Items() As Marker()
        Get
            Return _items
        End Get
        Set(ByVal value As Marker())
            ' Only null and the length are checked; markers in the new array keep their own
            ' ClockRadius and get this container as Parent only when first painted.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If value.Length <> 60 Then
                Throw New ArgumentException("The Analog Clock must have 60 small markers!")
            End If
            _items = value
        End Set
    End Property
    ''' <summary>
    ''' Upper bound 59 gives the sixty slots, indices 0 to 59, that the Items setter also demands.
    ''' </summary>
    Private _items(59) As Marker

#End Region

#Region " Construction / Destruction "

    Public Sub New(ByVal clockRadius As Single, ByVal relativeLength As Single)
        _clockRadius = clockRadius
        Dim i As Integer
        For i = 0 To 59
            ' Markers are 6 degrees apart, with angles kept in 0 to 359: i = 15 gives 0, i = 16
            ' gives 354. The big markers are painted over the ones on the hours.
            Dim angle As Integer = 90 - (i * 6)
            If angle < 0 Then
                angle += 360
            End If
            ' Relative radius 1 puts each outer end on the rim, and width 1 makes each a one-pixel
            ' line; i = 0 gives angle 90, the 12 o'clock marker.
            Me._items(i) = New Marker("SmallMarker" & i, clockRadius, 1, angle, Color.Black, 1, relativeLength)
        Next i
    End Sub

#End Region

#Region " --- Paint --- "

    Friend Sub Paint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim sm As SmoothingMode = e.Graphics.SmoothingMode
        Dim item As Marker
        For Each item In _items
            ' Until this runs, a marker's property changes raise only its own event and do not
            ' reach OnElementPropertyChanged.
            If item.Parent Is Nothing Then
                item.Parent = Me
            End If
            If Not item.Visible Then
                Continue For
            End If
            ' Fresh args for each marker, so a brush given for one marker does not carry over to
            ' the next.
            Dim current As New PaintEventArgs(e.Graphics, e.ClipRectangle)
            RaiseEvent ElementPainting(item, current)
            item.Paint(current)
            current.Dispose()
        Next item
        ' Restores the smoothing mode the caller had before any marker painted.
        e.Graphics.SmoothingMode = sm
    End Sub

#End Region

#Region " --- OnElementPropertyChanged --- "

    Friend Overridable Sub OnElementPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        RaiseEvent PropertyChanged(sender, e)
    End Sub

#End Region

#Region " --- IDisposable --- "

    Private disposedValue As Boolean   ' To detect redundant calls to IDisposable

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Disposing each marker disposes its path, so the markers cannot be painted
                ' afterwards.
                For Each item As Marker In _items
                    item.Dispose()
                Next item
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

End Class
End Namespace
