' Wraps Win32 user32 and shell32 calls for listing top-level desktop windows, bringing a window to
' the front, sending Start-key presses, and hiding or showing the taskbar with its auto-hide
' state. EnumerateWindows is the one stateful operation. It clears the instance's collection, and
' EnumDesktopWindows then calls _window_found once per window. That callback keeps titled windows
' whose style has both the visible and the border bits, recording title, handle and owning process
' id. Every other member is Shared and acts directly on window handles or the shell.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Public Class WindowsManager

    ''' <summary>
    ''' The SWP_ values are single bits combined with Or for SetWindowPos. For example, SWP_NOMOVE
    ''' Or SWP_NOSIZE Or SWP_SHOWWINDOW = 2+1+64 = 67.
    ''' </summary>
    Public Const SWP_NOSIZE = 1
    Public Const SWP_NOMOVE = 2
    Public Const SWP_NOZORDER = 4
    Public Const SWP_NOREDRAW = 8
    Public Const SWP_NOACTIVATE = 16
    Public Const SWP_FRAMECHANGED = 32
    Public Const SWP_SHOWWINDOW = 64
    Public Const SWP_HIDEWINDOW = 128
    Public Const SWP_NOCOPYBITS = 256
    Public Const SWP_NOOWNERZORDER = 512
    Public Const SWP_NOSENDCHANGING = 1024

    Public Const WS_MINIMIZE = &H20000000
    Public Const HWND_TOP = 0

    Public Const GW_HWNDFIRST = 0
    Public Const GW_HWNDNEXT = 2
    ''' <summary>
    ''' Index passed to GetWindowLong to read the style bits, which are then tested against the WS_
    ''' masks.
    ''' </summary>
    Public Const GWL_STYLE = (-16)
    Public Const SW_RESTORE = 9
    Public Const VK_STARTKEY = &H5B
    Public Const KEYEVENTF_KEYUP = &H2
    Public Const ABS_AUTOHIDE = &H1
    Public Const ABS_ALWAYSONTOP = &H2

    Public Const WS_VISIBLE = &H10000000
    Public Const WS_BORDER = &H800000
    Public Const WS_CLIPSIBLINGS = &H4000000
    Public Const WS_THICKFRAME = &H40000
    Public Const WS_TABSTOP = &H10000
    Public Const WS_GROUP = &H20000

    ''' <summary>
    ''' DllImport declarations have empty bodies because calls go straight to the named DLL export.
    ''' </summary>
    <DllImport("User32.dll")>
    Public Shared Function MoveWindow(ByVal hWnd As IntPtr, ByVal x As Integer, _
    ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, _
    ByVal repaint As Boolean) As Boolean

    End Function

    <DllImport("User32.dll")>
    Public Shared Function GetSystemMetrics(ByVal index As Integer) As Integer

    End Function

    <DllImport("User32.dll")>
    Public Shared Function RegisterWindowMessage(ByVal msg As String) As Integer

    End Function

    Public Enum ABNotify
        ABN_STATECHANGE = &H0
        ABN_POSCHANGED = &H1
        ABN_FULLSCREENAPP = &H2
        ABN_WINDOWARRANGE = &H3
    End Enum

    Public Enum ABMsg
        ABM_NEW = &H0
        ABM_REMOVE = &H1
        ABM_QUERYPOS = &H2
        ABM_SETPOS = &H3
        ABM_GETSTATE = &H4
        ABM_GETTASKBARPOS = &H5
        ABM_ACTIVATE = &H6
        ABM_GETAUTOHIDEBAR = &H7
        ABM_SETAUTOHIDEBAR = &H8
        ABM_WINDOWPOSCHANGED = &H9
        ABM_SETSTATE = &HA
    End Enum

    Public Enum ABEdge
        ABE_LEFT = 0
        ABE_TOP = 1
        ABE_RIGHT = 2
        ABE_BOTTOM = 3
    End Enum

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure RECT
        Public left As Integer
        Public top As Integer
        Public right As Integer
        Public bottom As Integer
    End Structure

    ''' <summary>
    ''' Sequential layout keeps the fields in the order the shell reads them. cbSize must be set to
    ''' the marshalled size before each SHAppBarMessage call, as the taskbar properties do.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure APPBARDATA
        Public cbSize As Integer
        Public hWnd As IntPtr
        Public uCallbackMessage As Integer
        Public uEdge As Integer
        Public rc As RECT
        Public lParam As IntPtr
    End Structure

    <DllImport("shell32.dll")> _
    Public Shared Function SHAppBarMessage(ByVal dwMessage As Integer, _
    ByRef pData As APPBARDATA) As UInteger

    End Function

    ''' <summary>
    ''' These overloads take handles as Integer; handles from enumeration are narrowed with ToInt32
    ''' before they are stored.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetWindow")> _
    Public Shared Function GetWindow(ByVal hWnd As Integer, ByVal wCmd As Integer) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="GetWindowWord")> _
    Public Shared Function GetWindowWord(ByVal hWnd As Integer, ByVal nIndex As Integer) As Short
    End Function
    <DllImport("user32.dll", EntryPoint:="GetWindowLong")> _
    Public Shared Function GetWindowLong(ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="GetWindowText")> _
    Public Shared Function GetWindowText(ByVal hWnd As Integer, _
            ByVal lpString As String, ByVal cch As Integer) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="GetWindowTextLength")> _
    Public Shared Function GetWindowTextLength(ByVal hWnd As Integer) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="SetWindowPos")> _
    Public Shared Function SetWindowPos(ByVal hWnd As Integer, ByVal _
            hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As _
            Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags _
            As Integer) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="ShowWindow")> _
    Public Shared Function ShowWindow(ByVal hWnd As Integer, ByVal nCmdShow _
            As Integer) As Integer
    End Function
    <DllImport("user32.dll", EntryPoint:="keybd_event")> _
    Public Shared Sub keybd_event(ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, _
            ByVal dwExtraInfo As Integer)
    End Sub
    <DllImport("user32.dll", EntryPoint:="EnumDesktopWindows")> _
    Public Shared Function EnumDesktopWindows(ByVal DesktopIndex As IntPtr, _
            ByVal Callback As EnumCallback, ByVal lParam As Integer) As Boolean
    End Function
    ''' <summary>
    ''' Returning True from the callback continues the enumeration.
    ''' </summary>
    Public Delegate Function EnumCallback( _
            ByVal hWnd As IntPtr, ByVal lParam As Integer) As Boolean
    Public Class WindowInfoCollection
        Inherits Collection(Of WindowInfo)

        Public Function ContainsName(ByVal name As String) As Boolean
            ' A linear scan. Each comparison reads Name, which looks up the owning process again,
            ' and the first match wins when names repeat.
            For Each w_info As WindowInfo In Items
                If (w_info.Name = name) Then Return True
            Next w_info
            Return False
        End Function
        Public Function FindItemByName( _
                ByVal name As String) As WindowInfo
            For Each w_info As WindowInfo In Items
                If (w_info.Name = name) Then Return w_info
            Next w_info
            ' Nothing means no window with that name is in the collection.
            Return Nothing
        End Function
    End Class
    <DllImport("user32.dll", EntryPoint:="GetWindowText")> _
    Public Shared Function GetWindowText(ByVal Handle As IntPtr, _
            ByVal Builder As StringBuilder, ByVal Capacity As Integer) As Integer
    End Function
    Public Shared Function GetWindowTitle(ByVal hWnd As IntPtr) As String
        ' The buffer holds 255 characters, so longer titles come back truncated.
        Dim builder As StringBuilder = New StringBuilder(255)
        GetWindowText(hWnd, builder, builder.Capacity)
        Return builder.ToString
    End Function
    <DllImport("user32.dll", EntryPoint:="FindWindow")> _
    Public Shared Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

    End Function
    Public Shared Function IsTask(ByVal hWnd As Long) As Boolean
        Dim flags As Long = CLng(GetWindowLong(hWnd, GWL_STYLE))
        Dim result As Boolean
        ' Both bits must be set: the mask is &H10800000, so a window that is visible but has no
        ' border fails the test.
        If ((flags And (WS_VISIBLE Or WS_BORDER)) = (WS_VISIBLE Or WS_BORDER)) Then
            result = True
        Else
            result = False
        End If
        Return result
    End Function

    Public Shared Sub SwitchTo(ByVal hWnd As Long)

        ' A nonzero minimized bit is treated as True. Restoring comes first; SetWindowPos then
        ' raises the window to the top of the z-order without moving or resizing it.
        If GetWindowLong(hWnd, GWL_STYLE) And WS_MINIMIZE Then

            ShowWindow(hWnd, SW_RESTORE)
        End If

        SetWindowPos(hWnd, HWND_TOP, _
        0, 0, 0, 0, SWP_NOMOVE Or SWP_NOSIZE Or SWP_SHOWWINDOW)
    End Sub
    ''' <summary>
    ''' The Start key is pressed, the second key is pressed and released while Start is still
    ''' held, and then Start is released.
    ''' </summary>
    Public Shared Sub MinimizeAll()
        keybd_event(VK_STARTKEY, &H0, 0, 0)
        keybd_event(77, &H0, 0, 0)
        keybd_event(77, &H0, KEYEVENTF_KEYUP, 0)
        keybd_event(VK_STARTKEY, 0, KEYEVENTF_KEYUP, 0)
    End Sub

    Public Shared Sub HideTaskBar()
        Dim hProgman As Integer
        ' Both setters send ABM_SETSTATE, and here both send ABS_AUTOHIDE, so the state ends up
        ' consistent.
        TaskBarAutoHide = True
        TaskBarAlwaysOnTop = False
        ' Finds the taskbar window by its class name.
        hProgman = FindWindow("Shell_traywnd", "")
        SetWindowPos(hProgman, 0, 0, 0, 0, 0, SWP_HIDEWINDOW)
    End Sub
    Public Shared Sub ShowTaskBar()
        Dim hProgman As Integer
        TaskBarAutoHide = False
        ' Mirrors HideTaskBar: both setters send ABS_ALWAYSONTOP.
        TaskBarAlwaysOnTop = True
        hProgman = FindWindow("Shell_traywnd", "")
        SetWindowPos(hProgman, 0, 0, 0, 0, 0, SWP_SHOWWINDOW)
    End Sub

    Public Shared Property TaskBarAutoHide() As Boolean
        Get
            Dim abd As APPBARDATA

            abd.cbSize = Marshal.SizeOf(abd)

            ' Only a state exactly equal to ABS_ALWAYSONTOP (2) reads as False. Any other value,
            ' such as 0 or 3 (both bits), reads as True.
            If CInt(SHAppBarMessage(ABMsg.ABM_GETSTATE, abd)) = ABS_ALWAYSONTOP Then
                Return False
            End If

            Return True
        End Get
        Set(ByVal Value As Boolean)
            Dim abd As APPBARDATA = New APPBARDATA()
            abd.cbSize = Marshal.SizeOf(abd)

            If Value = True Then
                ' lParam carries a single state flag, so turning auto-hide on drops always-on-top,
                ' and turning it off sets always-on-top.
                abd.lParam = ABS_AUTOHIDE
            Else
                abd.lParam = ABS_ALWAYSONTOP
            End If

            SHAppBarMessage(ABMsg.ABM_SETSTATE, abd)
        End Set
    End Property
    Public Shared Property TaskBarAlwaysOnTop() As Boolean
        Get
            Dim abd As APPBARDATA

            abd.cbSize = Marshal.SizeOf(abd)

            ' The mirror of TaskBarAutoHide: only a state exactly equal to ABS_AUTOHIDE (1) reads
            ' as False.
            If CInt(SHAppBarMessage(ABMsg.ABM_GETSTATE, abd)) = ABS_AUTOHIDE Then
                Return False
            End If

            Return True
        End Get
        Set(ByVal Value As Boolean)
            Dim abd As APPBARDATA = New APPBARDATA()
            abd.cbSize = Marshal.SizeOf(abd)

            If Value = True Then
                ' Like the TaskBarAutoHide setter, one flag replaces the other.
                abd.lParam = ABS_ALWAYSONTOP
            Else
                abd.lParam = ABS_AUTOHIDE
            End If

            SHAppBarMessage(ABMsg.ABM_SETSTATE, abd)
        End Set
    End Property
    Public Shared Sub OpenStartMenu()
        ' Presses and releases the Start key on its own.
        keybd_event(VK_STARTKEY, &H0, 0, 0)
        keybd_event(VK_STARTKEY, 0, KEYEVENTF_KEYUP, 0)
    End Sub

    Public Class WindowInfo
        Public Title As String
        Public Handle As Long
        Public ProcessId As Long
        Public Sub New(ByVal p_title As String, ByVal p_handle As Long, ByVal p_process_id As Long)
            Title = p_title
            Handle = p_handle
            ProcessId = p_process_id
        End Sub
        Public Overrides Function ToString() As String
            Return Name
        End Function
        ''' <summary>
        ''' The process is looked up on every read. Any failure, such as a process that has exited
        ''' or cannot be opened, yields an empty string.
        ''' </summary>
        Public ReadOnly Property ProductName As String
            Get
                Try
                Return System.Diagnostics.Process.GetProcessById(ProcessId).MainModule.FileVersionInfo.ProductName
                Catch ex As Exception
                    Return ""
                End Try
            End Get
        End Property
        Public ReadOnly Property Name As String
            Get
                ' A window without a product name gets an empty Name. Otherwise the text follows
                ' the pattern "P --- T [1234]" for product P, title T and handle 1234. ToString
                ' returns the same text.
                If ProductName = "" Then
                    Return ""
                Else
                    Return ProductName & " --- " & Title & " [" & Handle & "]"
                End If
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Per-instance list that each EnumerateWindows call refills.
    ''' </summary>
    Private _w As New WindowsManager.WindowInfoCollection

    Public ReadOnly Property Windows() As WindowInfoCollection
        Get
            Return _w
        End Get
    End Property
    Private Function _window_found( _
        ByVal hWnd As IntPtr, ByVal lParam As Integer) As Boolean
        ' Windows whose title is empty or only whitespace are skipped.
        Dim title As String = GetWindowTitle(hWnd).Trim
        If (title <> "") Then
            Dim handle As Integer = hWnd.ToInt32
            Dim proc_id As UInt32
            ' Fills proc_id through the ByRef parameter.
            GetWindowThreadProcessId(hWnd, proc_id)
            If IsTask(handle) Then
                _w.Add(New WindowInfo(title, handle, proc_id))
            End If
        End If
        ' Always returning True lets the enumeration visit every window.
        Return True
    End Function
    Public Function EnumerateWindows() As Boolean
        ' Clearing first prevents repeated calls from adding duplicate entries.
        _w.Clear()
        Dim callback As New EnumCallback(AddressOf _window_found)
        ' IntPtr.Zero selects the current desktop. The call returns only after every callback has
        ' run, so the collection is complete on return.
        Return EnumDesktopWindows(IntPtr.Zero, callback, 0)
    End Function

    ''' <summary>
    ''' Declare-style import; the process id comes back through the ByRef UInt32 parameter.
    ''' </summary>
    Public Declare Function GetWindowThreadProcessId Lib "user32" _
    Alias "GetWindowThreadProcessId" (ByVal hWnd As IntPtr, ByRef lpdwProcessId As UInt32) As UInt32

End Class
