' Gathers independent helpers for a Windows desktop program: Base64 conversion of ASCII text and
' byte arrays, relay of the system session-switch notification as lock and unlock events, a WMI
' lookup of the operating system's bit width, and mouse-driven edge resizing or moving of a
' Windows Forms control. The classes share no state with each other. The session watcher raises
' its events only after Run has subscribed it and until Dispose unsubscribes it. The resizer hooks
' its control's mouse events when constructed and carries the hovered edge and button state in
' fields from one mouse event to the next.
Imports System.Runtime.InteropServices
Imports System.Drawing, System.Drawing.Drawing2D
Imports System.Management
Imports Microsoft.Win32
Imports System.Text

''' <summary>
''' Статический класс для работы с Base64
''' </summary>
Public Class Base64
    ''' <summary>
    ''' Кодирование текста
    ''' </summary>
    ''' <param name="dec">Текст</param>
    ''' <returns>Строка закодированного текста</returns>
    Public Shared Function Encode(ByVal dec As String) As String
        ' ASCII encoding turns every character above code 127 into a question mark before
        ' encoding, so Encode followed by Decode returns the original text only for plain ASCII
        ' input.
        Return EncodeFromBytes(System.Text.Encoding.ASCII.GetBytes(dec))
    End Function
    ''' <summary>
    ''' Кодирование массива байт
    ''' </summary>
    ''' <param name="b">Массив байт</param>
    ''' <returns>Строка закодированного текста</returns>
    Public Shared Function EncodeFromBytes(ByVal b As Byte()) As String
        Return System.Convert.ToBase64String(b)
    End Function
    ''' <summary>
    ''' Декодирование закодированного текста
    ''' </summary>
    ''' <param name="enc">Закодированный текст</param>
    ''' <returns>Строка декодированного текста</returns>
    Public Shared Function Decode(ByVal enc As String) As String
        ' FromBase64String throws a FormatException for input that is not valid Base64, and that
        ' exception reaches the caller.
        Dim a As Byte() = DecodeToBytes(enc)
        ' Decoded bytes above 127 become question marks, matching the ASCII restriction of Encode.
        Return System.Text.Encoding.ASCII.GetString(a)
    End Function
    ''' <summary>
    ''' Декодирование закодированного текста в массив байт
    ''' </summary>
    ''' <param name="enc">Закодированный текст</param>
    ''' <returns>Массив декодированных байт </returns>
    Public Shared Function DecodeToBytes(ByVal enc As String) As Byte()
        Return System.Convert.FromBase64String(enc)
    End Function
End Class
''' <summary>
''' Класс для проверки блокировки сессии на ПК
''' </summary>
Public Class CheckForWorkstationLocking
    Implements IDisposable

    Public Delegate Sub SessionLockedEventHandler()
    Public Delegate Sub SessionUnlockedEventHandler()

    ''' <summary>
    ''' Both events are raised only from SysEventsCheck, so they fire only while the SessionSwitch
    ''' subscription made by Run is in place.
    ''' </summary>
    Public Event SessionLocked As SessionLockedEventHandler
    Public Event SessionUnlocked As SessionUnlockedEventHandler
    ''' <summary>
    ''' Проверка события
    ''' </summary>
    Private Sub SysEventsCheck(ByVal sender As Object, ByVal e As SessionSwitchEventArgs)
        ' Only lock and unlock are forwarded; every other switch reason, such as logon, logoff or
        ' remote connect, is ignored.
        Select Case e.Reason
            Case SessionSwitchReason.SessionLock
                'I left my desk
                RaiseEvent SessionLocked()
            Case SessionSwitchReason.SessionUnlock
                RaiseEvent SessionUnlocked()
        End Select
    End Sub
    ''' <summary>
    ''' Запуск проверки
    ''' </summary>
    Public Sub Run()
        ' SessionSwitch is a static event, so this object stays referenced by SystemEvents until
        ' Dispose removes the handler.
        AddHandler SystemEvents.SessionSwitch, New Microsoft.Win32.SessionSwitchEventHandler(AddressOf SysEventsCheck)
    End Sub

    Private disposedValue As Boolean = False        ' Для определения избыточных вызовов

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The flag makes only the first Dispose call remove the handler; later calls do nothing.
        If Not Me.disposedValue Then
            RemoveHandler SystemEvents.SessionSwitch, AddressOf SysEventsCheck
        End If
        Me.disposedValue = True
    End Sub

    ' Этот код добавлен редактором Visual Basic для правильной реализации шаблона высвобождаемого класса.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Не изменяйте этот код. Разместите код очистки выше в методе Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
End Class
''' <summary>
''' Статический класс для работы с определением архитектуры ОС ПК Win32 или Win64
''' </summary>
Public Class OperatingSystem
    ''' <summary>
    ''' Проверка архитектуры ОС
    ''' </summary>
    ''' <returns>Строка вида 32 или 64 бита</returns>
    Public Shared Function GetArchitecture() As [String]
        ' This default is returned when no instance exposes an OSArchitecture property; otherwise
        ' the text reported by WMI, such as "64-bit", replaces it.
        Dim result As [String] = "32-bit"
        Try
            Using mc As New ManagementClass("Win32_OperatingSystem")
                For Each instance As ManagementObject In mc.GetInstances()
                    For Each value As PropertyData In instance.Properties
                        If value.Name = ("OSArchitecture") Then
                            result = value.Value.ToString()
                            ' Exit For leaves only the property loop, so with several instances
                            ' the last matching one wins.
                            Exit For
                        End If
                    Next
                Next
            End Using
        Catch ex As System.Exception
            ' Any WMI failure yields an empty string, so callers must treat empty as unknown
            ' rather than as 32-bit.
            result = [String].Empty
        End Try
        Return result
    End Function
End Class
''' <summary>
''' Класс по изменению размера элементов управления
''' </summary>
Public Class ResizeableControl
    ''' <summary>
    ''' Расположение сторон
    ''' </summary>
    Private Enum EdgeEnum
        None
        Right
        Left
        Top
        Bottom
        TopLeft
        BottomRight
    End Enum
    ''' <summary>
    ''' Элемент управления
    ''' </summary>
    Private WithEvents ControlToMove As Control
    Private IsLeftButtonHeld As Boolean = False
    Private ObjectEdge As EdgeEnum = EdgeEnum.None
    ''' <summary>
    ''' Width in pixels of each edge zone; the top-left corner zone is HighlightWidth * 4, which is
    ''' 16 pixels square.
    ''' </summary>
    Private HighlightWidth As Integer = 4
    ''' <summary>
    ''' Records whether a fuchsia band is on screen, so that leaving an edge triggers one Refresh
    ''' instead of one on every move.
    ''' </summary>
    Private IsHighlightDrawn As Boolean = False
    Public Sub New(ByVal SourceControl As Control)
        ControlToMove = SourceControl
    End Sub
    Private Sub ControlToMove_MouseDown(ByVal sender As Object, ByVal MouseStatus As System.Windows.Forms.MouseEventArgs) Handles ControlToMove.MouseDown
        If (MouseStatus.Button = System.Windows.Forms.MouseButtons.Left) Then
            IsLeftButtonHeld = True
            ' Refresh erases the band painted while hovering, so it does not stay visible during
            ' the drag.
            sender.Refresh()
            IsHighlightDrawn = False
        End If
    End Sub
    Private Sub ControlToMove_MouseUp(ByVal sender As Object, ByVal MouseStatus As System.Windows.Forms.MouseEventArgs) Handles ControlToMove.MouseUp
        IsLeftButtonHeld = False
    End Sub
    ''' <summary>
    ''' While the button is up, the handler paints a band for the edge chosen on the previous move
    ''' and then classifies the pointer again at the end, so each band appears one event after the
    ''' edge is detected. While the button is held over an edge, it changes the bounds instead.
    ''' </summary>
    Private Sub ControlToMove_MouseMove(ByVal sender As Object, ByVal MouseStatus As System.Windows.Forms.MouseEventArgs) Handles ControlToMove.MouseMove
        Dim CurrentControl As Control = sender
        ' Drawing through CreateGraphics is not kept, so any repaint of the control removes the
        ' band.
        Dim g As Graphics = CurrentControl.CreateGraphics()
        If Not IsLeftButtonHeld Then
            Select Case ObjectEdge
                Case EdgeEnum.TopLeft
                    g.FillRectangle(Brushes.Fuchsia, 0, 0, HighlightWidth * 4, HighlightWidth * 4)
                    IsHighlightDrawn = True
                Case EdgeEnum.Left
                    g.FillRectangle(Brushes.Fuchsia, 0, 0, HighlightWidth, CurrentControl.Height)
                    IsHighlightDrawn = True
                Case EdgeEnum.Right
                    g.FillRectangle(Brushes.Fuchsia, CurrentControl.Width - HighlightWidth - 5, 0, CurrentControl.Width, CurrentControl.Height)
                    IsHighlightDrawn = True
                Case EdgeEnum.Top
                    g.FillRectangle(Brushes.Fuchsia, 0, 0, CurrentControl.Width, HighlightWidth)
                    IsHighlightDrawn = True
                Case EdgeEnum.Bottom
                    g.FillRectangle(Brushes.Fuchsia, 0, CurrentControl.Height - HighlightWidth - 5, CurrentControl.Width, HighlightWidth)
                    IsHighlightDrawn = True
                Case EdgeEnum.None
                    If IsHighlightDrawn Then
                        CurrentControl.Refresh()
                        IsHighlightDrawn = False
                    End If
            End Select
        End If
        g.Dispose()
        If IsLeftButtonHeld And ObjectEdge <> EdgeEnum.None Then
            CurrentControl.SuspendLayout()
            Select Case ObjectEdge
                Case EdgeEnum.TopLeft
                    ' The corner moves the control without resizing it: the mouse coordinates are
                    ' relative to the control, so with Left 100 and X 6 the new Left is 106, and
                    ' the next event measures X from that new edge.
                    CurrentControl.SetBounds(CurrentControl.Left + MouseStatus.X,
                    CurrentControl.Top + MouseStatus.Y,
                    CurrentControl.Width,
                    CurrentControl.Height)
                ' The right edge stays fixed: with Left 100, Width 200 and X -10, the control gets
                ' Left 90 and Width 210.
                Case EdgeEnum.Left
                    CurrentControl.SetBounds(CurrentControl.Left + MouseStatus.X,
                    CurrentControl.Top,
                    CurrentControl.Width - MouseStatus.X,
                    CurrentControl.Height)
                Case EdgeEnum.Right
                    ' The width becomes the pointer's X, so the right edge follows the pointer.
                    CurrentControl.SetBounds(CurrentControl.Left,
                    CurrentControl.Top,
                    MouseStatus.X,
                    CurrentControl.Height)
                Case EdgeEnum.Top
                    ' The top follows the pointer and the height shrinks by the same amount, so
                    ' the bottom edge stays put.
                    CurrentControl.SetBounds(CurrentControl.Left,
                    CurrentControl.Top + MouseStatus.Y,
                    CurrentControl.Width,
                    CurrentControl.Height - MouseStatus.Y)
                Case EdgeEnum.Bottom
                    ' Height becomes Y + 8, which keeps the pointer inside the bottom zone: with Y
                    ' 50 the height is 58, the zone starts above 49, and 50 still counts as
                    ' Bottom.
                    CurrentControl.SetBounds(CurrentControl.Left,
                    CurrentControl.Top,
                    CurrentControl.Width,
                    MouseStatus.Y + 8)
            End Select
            CurrentControl.ResumeLayout()
        Else
            ' Select Case True takes the first test that holds, so the corner wins over Left and
            ' Top, and Left wins over Right on a very narrow control; with Width 100 the Right
            ' zone is X above 91.
            Select Case True
                Case MouseStatus.X <= HighlightWidth * 4 And MouseStatus.Y <= HighlightWidth * 4
                    CurrentControl.Cursor = Cursors.SizeAll
                    ObjectEdge = EdgeEnum.TopLeft
                Case MouseStatus.X <= HighlightWidth
                    CurrentControl.Cursor = Cursors.VSplit
                    ObjectEdge = EdgeEnum.Left
                Case MouseStatus.X > CurrentControl.Width - (HighlightWidth + 5)
                    CurrentControl.Cursor = Cursors.VSplit
                    ObjectEdge = EdgeEnum.Right
                Case MouseStatus.Y <= HighlightWidth
                    CurrentControl.Cursor = Cursors.HSplit
                    ObjectEdge = EdgeEnum.Top
                Case MouseStatus.Y > CurrentControl.Height - (HighlightWidth + 5)
                    CurrentControl.Cursor = Cursors.HSplit
                    ObjectEdge = EdgeEnum.Bottom
                Case Else
                    CurrentControl.Cursor = Cursors.Default
                    ObjectEdge = EdgeEnum.None
            End Select
        End If
    End Sub
    Private Sub ControlToMove_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ControlToMove.MouseLeave
        Dim CurrentControl As Control = sender
        ' Leaving the control clears the edge and repaints it, so no band or drag target survives
        ' outside the control.
        ObjectEdge = EdgeEnum.None
        CurrentControl.Refresh()
    End Sub
End Class
