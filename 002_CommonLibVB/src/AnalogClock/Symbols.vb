' Holds the clock's twelve hour symbols, builds them with evenly spaced angles and acts as their
' hub. It sets itself as each symbol's parent, so a symbol's property change is re-raised as this
' collection's PropertyChanged with the symbol as sender. ClockRadius is pushed down to every
' symbol. Paint walks the symbols in index order and gives ElementPainting handlers a fresh
' argument object for each visible symbol before drawing it. Dispose disposes every symbol.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace AnalogClock
''' <summary>
''' Represents a collection of Symbol that appear on the hours of the analog clock.
''' </summary>
<TypeConverter(GetType(ToStringConverter)), Serializable()>
Public Class Symbols
    Implements IDisposable

    Friend Event PropertyChanged As PropertyChangedEventHandler

    Private _items() As Symbol
    Private _clockRadius As Single

    <Description("Represents an array of clock's symbols.")> _
    <Editor(GetType(SymbolArrayEditor), GetType(System.Drawing.Design.UITypeEditor))>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content)>
    Public Property Items() As Symbol()
        Get
            Return _items
        End Get
        Set(ByVal value As Symbol())
            If value IsNot Nothing Then
                ' Exactly twelve items are required. Parent is not set on the new items here, but
                ' Paint assigns it before drawing.
                If value.Length = 12 Then
                    _items = value
                Else
                    Throw New ArgumentOutOfRangeException("value", value, "The Analog Clock must have 12 symbols!")
                End If
            Else
                Throw New ArgumentNullException("value")
            End If
        End Set
    End Property

    <Browsable(False)> _
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property ClockRadius() As Single
        Get
            Return _clockRadius
        End Get
        Set(ByVal value As Single)
            ' Each symbol's own setter rejects negative values.
            _clockRadius = value
            For Each _symbol As Symbol In _items
                _symbol.ClockRadius = value
            Next
        End Set
    End Property

    Public Sub New(ByVal clockRadius As Single, ByVal relativeRadius As Single, ByVal offset As Point)
        _items = New Symbol(11) {}
        For i As Integer = 0 To 11
            ' Angles step 30 degrees down from 90 and wrap into 0 to 359. For example, i=0 gives
            ' 90, i=3 gives 0, i=4 gives -30 and becomes 330, and i=9 gives -180 and becomes 180.
            Dim angle As Integer = 90 - i * 30
            If angle < 0 Then angle += 360
            Dim _symbol As Symbol = New Symbol(clockRadius, relativeRadius, angle, i, offset)
            _symbol.Parent = Me
            _items(i) = _symbol
        Next
    End Sub

    Friend Sub Paint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim saveSmoothing As SmoothingMode = e.Graphics.SmoothingMode
        For Each _symbol As Symbol In _items
            ' Parent is not serialized, so after deserialization it is restored here. Symbol
            ' changes made before this first paint are not reported.
            If _symbol.Parent Is Nothing Then
                _symbol.Parent = Me
            End If
            If Not _symbol.Visible Then Continue For
            ' A new arguments object per symbol means anything a handler sets on it applies to
            ' that symbol only. It shares the caller's Graphics and clip and is disposed after
            ' use.
            Dim pe As PaintEventArgs = New PaintEventArgs(e.Graphics, e.ClipRectangle)
            RaiseEvent ElementPainting(_symbol, pe)
            _symbol.Paint(pe)
            pe.Dispose()
        Next
        ' Restores the smoothing mode in case a handler or symbol changed it during the loop.
        e.Graphics.SmoothingMode = saveSmoothing
    End Sub

#Region " Symbols Collection's Event Raiser "

    Friend Event ElementPainting As EventHandler(Of PaintEventArgs)

    Friend Overridable Sub OnElementPropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs)
        ' The sender is the symbol that changed, so a single subscription to the collection hears
        ' all twelve symbols.
        RaiseEvent PropertyChanged(sender, e)
    End Sub

#End Region

#Region " IDisposable Implementation "

    Private disposedValue As Boolean

    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        ' Disposes each symbol, and with it each symbol's font, only once.
        If Not Me.disposedValue Then
            If disposing Then
                'Dispose managed resources
                For Each _symbol As Symbol In _items
                    _symbol.Dispose()
                Next
            End If
        End If
        Me.disposedValue = True

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        System.GC.SuppressFinalize(Me)
    End Sub

#End Region


End Class
End Namespace
