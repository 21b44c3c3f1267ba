Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace AnalogClock

  ''' <summary>
  ''' Paint arguments that also carry an optional brush and the path of the element being painted.
  ''' </summary>
  Public Class PaintEventArgs
    Inherits System.Windows.Forms.PaintEventArgs
#Region " FIELDS "
    Private _brush As Brush
    Private _path As GraphicsPath
#End Region

#Region " PROPERTIES "
    Public Property Brush As Brush
      Get
        Return Me._brush
      End Get
      Set(ByVal value As Brush)
        ' The setter stores a clone, so the caller keeps its own brush, and disposes the clone it
        ' replaces. Nothing is ignored and leaves the current brush in place.
        If (Not value Is Nothing) Then
          Dim old As Brush = Me._brush
          Me._brush = CType(value.Clone, Brush)
          If (Not old Is Nothing) Then old.Dispose()
        End If
      End Set
    End Property

    Public ReadOnly Property Path As GraphicsPath
      Get
        Return Me._path
      End Get
    End Property
#End Region

    Public Sub New(ByVal graphics As Graphics,
                   ByVal clipRectangle As Rectangle,
                   Optional ByVal path As GraphicsPath = Nothing)
      MyBase.New(graphics, clipRectangle)
      ' The path is neither copied nor disposed here.
      Me._path = path
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
      Try
        If (disposing) Then
          ' Only the cloned brush is released; the path is left alone.
          If (Not Me._brush Is Nothing) Then Me._brush.Dispose()
        End If
      Finally
        MyBase.Dispose(disposing)
      End Try
    End Sub

  End Class
End Namespace
