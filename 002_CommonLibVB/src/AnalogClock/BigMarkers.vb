' Holds the clock face's twelve big markers. The constructor builds them 30 degrees apart, the
' ClockRadius setter pushes the radius to each of them, and Paint draws them in array order.
' Before each visible marker is drawn, Paint raises ElementPainting so the owner can act first.
' Marker property changes are passed to the owner through OnElementPropertyChanged, and Dispose
' releases the markers.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace AnalogClock
<DebuggerNonUserCode(), TypeConverter(GetType(ToStringConverter)), Serializable()> _
Public Class BigMarkers
    Implements IDisposable

#Region " --- Components --- "

    Friend Event PropertyChanged As PropertyChangedEventHandler
    Friend Event ElementPainting As EventHandler(Of PaintEventArgs)


#End Region

#Region " --- Properties --- "

    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Protected Friend Property ClockRadius() As Single
        Get
            Return _clockRadius
        End Get
        Set(ByVal value As Single)
            ' The value is stored first and then copied to every marker, so they all rescale
            ' together. No range check is made at this level.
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
            ' Only the array itself is checked: it must not be Nothing and must hold exactly 12
            ' items. The individual entries are not inspected.
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If value.Length <> 12 Then
                Throw New ArgumentException("The Analog Clock must have 12 big markers!")
            End If
            _items = value
        End Set
    End Property
    ''' <summary>
    ''' Twelve slots (indices 0 to 11), filled by the constructor.
    ''' </summary>
    Private _items(11) As Marker

#End Region

#Region " Construction / Destruction "

    Public Sub New(ByVal clockRadius As Single, ByVal relativeLength As Single)
        ' Uses width 1 and relative radius 1 for every marker.
        Me.New(clockRadius, relativeLength, 1, 1)
    End Sub

    Public Sub New(ByVal clockRadius As Single, ByVal relativeLength As Single, ByVal width As Single, ByVal relativeRadius As Single)
        _clockRadius = clockRadius
        Dim i As Integer
        For i = 0 To 11
            ' Each index steps the angle down by 30 and wraps negative results into 0 to 359. For
            ' example, i=0 gives 90, i=3 gives 0, i=4 gives -30+360=330, and i=11 gives
            ' -240+360=120.
            Dim angle As Integer = 90 - (i * 30)
            If angle < 0 Then
                angle += 360
            End If
            ' Markers are named BigMarker0 to BigMarker11 and start black.
            Dim item As New Marker("BigMarker" & i, clockRadius, relativeRadius, _
                angle, Color.Black, width, relativeLength)
            Me._items(i) = item
        Next i
    End Sub

#End Region

#Region " --- Paint --- "

    Friend Sub Paint(ByVal e As System.Windows.Forms.PaintEventArgs)
        ' The incoming smoothing mode is saved and restored after the loop, so changes made by
        ' markers do not carry over to later painting.
        Dim sm As SmoothingMode = e.Graphics.SmoothingMode
        Dim item As Marker
        For Each item In _items
            ' Markers assigned through Items may have no parent yet, so this collection attaches
            ' itself before painting them.
            If item.Parent Is Nothing Then
                item.Parent = Me
            End If
            If Not item.Visible Then
                Continue For
            End If
            ' Each marker gets its own PaintEventArgs, which is disposed after use. Anything a
            ' handler sets on it for one marker does not reach the next marker.
            Dim current As New PaintEventArgs(e.Graphics, e.ClipRectangle)
            RaiseEvent ElementPainting(item, current)
            item.Paint(current)
            current.Dispose()
        Next item
        e.Graphics.SmoothingMode = sm
    End Sub

#End Region

#Region " --- OnElementPropertyChanged --- "

    Friend Overridable Sub OnElementPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        ' The marker stays the sender, so listeners can tell which marker changed.
        RaiseEvent PropertyChanged(sender, e)
    End Sub

#End Region

#Region " --- IDisposable --- "

    Private disposedValue As Boolean   ' To detect redundant calls to IDisposable

   Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Markers are disposed only on the first call; later calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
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
