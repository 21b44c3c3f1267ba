' Binds Windows Forms controls to a choice of serial port name and baud rate. The port selector
' gets the system's port names, keeps those it can actually open, and fills a combo box or a
' drop-down button's menu with them, optionally headed by an "Auto" entry. The baud selector fills
' a drop-down button with a fixed list of rates. Each constructor stores the control in a typed
' field and in a late-bound `_o`, disables it, then calls `Refresh` to build the entries and
' re-enable it. `_o` is used late-bound for `Enabled`, `Items` and `SelectedIndex`, which needs
' Option Strict Off.
Imports System.Windows.Forms
Public Class SerialPortNameSelector
    ''' <summary>
    ''' The same control as whichever typed field is set. It stays Nothing after the parameterless
    ''' constructor, so every property then returns "" or False, and setters do nothing.
    ''' </summary>
    Private _o As Object
    Private _combo_box As ComboBox
    Private _tool_strip_combo_box As ToolStripComboBox
    Private _tool_strip_drop_down_button As ToolStripDropDownButton
    Private _msg_auto As String = "Auto"
    Private _msg_not_available As String = "no com port available"
    Private _show_auto As Boolean = True
    ''' <summary>
    ''' Port numbers whose probe threw anything other than `UnauthorizedAccessException`. The list
    ''' only grows, so a port that failed once is never offered again by this instance.
    ''' </summary>
    Private _fake_ports As New List(Of Integer)
    Private _button_suffix As String = "COM port: "
    ''' <summary>
    ''' Read back only for the drop-down button. The combo boxes report their own `Text` instead.
    ''' </summary>
    Private _selected_port_name As String = _msg_not_available

    ''' <summary>
    ''' Leaves every control field Nothing, so `Refresh` has nothing to fill.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(ByRef c As ComboBox)
        _combo_box = c
        _new(c)
    End Sub
    Public Sub New(ByRef c As ToolStripComboBox)
        _tool_strip_combo_box = c
        _new(c)
    End Sub
    Public Sub New(ByRef c As ToolStripDropDownButton)
        _tool_strip_drop_down_button = c
        _new(c)
    End Sub
    Public Sub New(ByRef c As ToolStripDropDownButton, ByVal p_show_auto As Boolean)
        _tool_strip_drop_down_button = c
        _show_auto = p_show_auto
        _new(c)
    End Sub
    ''' <summary>
    ''' The control is disabled before `Refresh`, so it stays disabled unless at least one port is
    ''' found.
    ''' </summary>
    Private Sub _new(ByRef o As Object)
        _o = o
        _o.Enabled = False
        Refresh()
    End Sub
    ''' <summary>
    ''' Opens and closes the port as a probe. A successful open adds the number to `nums` once.
    ''' Returns True whenever no exception was thrown, so False means the caller may try another
    ''' reading of the name.
    ''' </summary>
    Private Function _open_port(ByVal port_num As String, ByRef nums As List(Of Integer)) As Boolean
        Try
            Dim sp As New IO.Ports.SerialPort("COM" & port_num)
            sp.Open()
            If sp.IsOpen Then
                sp.Close()
                If Not nums.Contains(CInt(port_num)) Then
                    nums.Add(CInt(port_num))
                End If
            End If
            Return True
        Catch ex As UnauthorizedAccessException
            ' A port held open by a program is busy, not fake, so a later scan probes it again.
            Return False
        Catch ex As Exception
            ' Any other port that threw is remembered for the life of this instance. Plain numeric
            ' names in that list are skipped by every later PortNames call, including Refresh.
            _fake_ports.Add(CInt(port_num))
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds the result in two stages. Probed numbers are gathered in `nums`, sorted as integers,
    ''' and only then prefixed, so {10, 3} becomes "COM3", "COM10" rather than sorting as text. Each
    ''' call probes every listed port again.
    ''' </summary>
    Public Function PortNames() As List(Of String)
        Dim _r As New List(Of String)
        Dim nums As New List(Of Integer)
        Dim ss As String() = IO.Ports.SerialPort.GetPortNames
        If ss.Length > 0 Then
            For Each s As String In ss
                ' Names not starting with "COM" are skipped entirely.
                If s.StartsWith("COM") Then
                    s = s.Replace("COM", "")
                    If Not IsNumeric(s) Then
                        ' A remainder that is not numeric loses its last character, so "COM12a"
                        ' gives "12a" and then "12", which is probed. This path does not consult
                        ' `_fake_ports`.
                        s = s.Substring(0, s.Length - 1)
                        If IsNumeric(s) Then
                            _open_port(s, nums)
                        End If
                    Else
                        If Not _fake_ports.Contains(CInt(s)) Then
                            If Not _open_port(s, nums) Then
                                ' A two-digit name that failed is retried with its first digit, so
                                ' a failing "COM35" is probed again as "3".
                                If s.Length = 2 Then
                                    s = s(0)
                                    _open_port(s, nums)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            nums.Sort()
            For i As Integer = 0 To nums.Count - 1
                Dim s As String = nums(i)
                s = "COM" & s
                _r.Add(s)
            Next
        End If
        Return _r
    End Function
    ''' <summary>
    ''' Only one typed field is set by any constructor, so exactly one branch runs. Both combo kinds
    ''' share `_init_combo` through `_o`.
    ''' </summary>
    Public Sub Refresh()
        If _combo_box IsNot Nothing Then
            _init_combo()
            Return
        End If
        If _tool_strip_combo_box IsNot Nothing Then
            _init_combo()
            Return
        End If
        If _tool_strip_drop_down_button IsNot Nothing Then
            _init_drop_down_button()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the items from a fresh scan and selects index 0. That is "Auto" when `_show_auto`
    ''' is on, which is always the case for combos, since only a drop-down constructor takes the
    ''' flag. Otherwise it is the lowest-numbered port.
    ''' </summary>
    Private Sub _init_combo()
        _o.Items.Clear()
        Dim ss As List(Of String) = PortNames()
        ' With no ports, the placeholder is the only item, selected so that it shows and keeps
        ' SelectorEnabled from enabling the control.
        If ss.Count = 0 Then
            _o.Items.Add(_msg_not_available)
            _o.SelectedIndex = 0
            _o.Enabled = False
            Return
        End If
        If _show_auto Then _o.Items.Add(_msg_auto)
        _o.Items.AddRange(ss.ToArray)
        _o.SelectedIndex = 0
        _o.Enabled = True
    End Sub
    ''' <summary>
    ''' Builds a new menu on each call and replaces the button's drop-down. Any earlier check state
    ''' is discarded, and the selection resets to "Auto" or the first port.
    ''' </summary>
    Private Sub _init_drop_down_button()
        Dim ss As List(Of String) = PortNames()
        If ss.Count = 0 Then
            ' Drops any menu from an earlier scan so no stale port can be picked (emptied, not set to
            ' Nothing, which Mono's ToolStripDropDownItem rejects).
            _tool_strip_drop_down_button.DropDownItems.Clear()
            _tool_strip_drop_down_button.Image = Nothing
            _tool_strip_drop_down_button.Text = _msg_not_available
            _tool_strip_drop_down_button.Visible = True
            _tool_strip_drop_down_button.Enabled = False
            _selected_port_name = _msg_not_available
            Return
        End If
        Dim menu As New Windows.Forms.ToolStripDropDownMenu
        Dim x As Windows.Forms.ToolStripMenuItem
        If _show_auto Then
            x = New Windows.Forms.ToolStripMenuItem(_msg_auto, Nothing, AddressOf _on_click_event)
            x.Checked = True
            x.CheckOnClick = True
            x.ImageScaling = ToolStripItemImageScaling.None
            menu.Items.Add(x)
        End If
        For i As Integer = 0 To ss.Count - 1
            x = New Windows.Forms.ToolStripMenuItem(ss(i), Nothing, AddressOf _on_click_event)
            ' When "Auto" is shown it alone starts checked. Otherwise the first port does,
            ' matching the text set below.
            If Not _show_auto And i = 0 Then
                x.Checked = True
            Else
                x.Checked = False
            End If
            x.CheckOnClick = True
            x.ImageScaling = ToolStripItemImageScaling.None
            menu.Items.Add(x)
        Next
        _tool_strip_drop_down_button.DropDown = menu
        _tool_strip_drop_down_button.Image = Nothing
        If _show_auto Then
            _tool_strip_drop_down_button.Text = _button_suffix & _msg_auto
            _selected_port_name = _msg_auto
        Else
            _tool_strip_drop_down_button.Text = _button_suffix & ss(0)
            _selected_port_name = ss(0)
        End If
        _tool_strip_drop_down_button.Visible = True
        _tool_strip_drop_down_button.Enabled = True

    End Sub
    ''' <summary>
    ''' The sender is the clicked menu item, whose `ToString` gives its `Text`. The button prefix is
    ''' stripped in case it is present.
    ''' </summary>
    Private Sub _on_click_event(sender As Object, e As EventArgs)
        Dim port_name As String = sender.ToString
        port_name = port_name.Replace(_button_suffix, "")
        _select_port(port_name)
    End Sub
    ''' <summary>
    ''' The first pass confirms the name is one of the menu's entries, so an unknown name changes
    ''' nothing. The second checks only the match. This keeps the checks exclusive, because
    ''' `CheckOnClick` has already toggled the clicked item and may have unchecked an item that was
    ''' already selected.
    ''' </summary>
    Private Sub _select_port(ByVal port_name As String)
        port_name = port_name.Trim
        If port_name = "" Then Return
        Dim menu As ToolStripDropDownMenu = _tool_strip_drop_down_button.DropDown
        Dim f As Boolean = False
        For i = 0 To menu.Items.Count - 1
            Dim x As ToolStripMenuItem = menu.Items(i)
            If menu.Items(i).Text = port_name Then
                f = True
            End If
        Next
        If Not f Then Return
        For i = 0 To menu.Items.Count - 1
            Dim x As ToolStripMenuItem = menu.Items(i)
            If menu.Items(i).Text = port_name Then
                x.Checked = True
            Else
                x.Checked = False
            End If
        Next
        _selected_port_name = port_name
        _tool_strip_drop_down_button.Text = _button_suffix & port_name
    End Sub
    ''' <summary>
    ''' For combos this is whatever the control shows, which can be "Auto" or the no-port
    ''' placeholder as well as a port name.
    ''' </summary>
    Public Property SelectedPortName As String
        Get
            If _o Is Nothing Then
                Return ""
            End If
            If _combo_box IsNot Nothing Then
                Return _combo_box.Text
            ElseIf _tool_strip_combo_box IsNot Nothing Then
                Return _tool_strip_combo_box.Text
            ElseIf _tool_strip_drop_down_button IsNot Nothing Then
                Return _selected_port_name
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            ' Any exception from applying the value is discarded, and the call simply returns.
            If _o Is Nothing Then Return
            If _combo_box IsNot Nothing Then
                Try
                    _combo_box.SelectedItem = value
                Catch ex As Exception

                End Try
            ElseIf _tool_strip_combo_box IsNot Nothing Then
                Try
                    _tool_strip_combo_box.SelectedItem = value
                Catch ex As Exception

                End Try
            ElseIf _tool_strip_drop_down_button IsNot Nothing Then
                Try
                    _select_port(value)
                Catch ex As Exception

                End Try
            End If
        End Set
    End Property
    ''' <summary>
    ''' Enabling is refused while the no-port placeholder is selected. After a scan that finds no
    ''' ports, setting True still leaves the control disabled.
    ''' </summary>
    Public Property SelectorEnabled As Boolean
        Get
            If _o Is Nothing Then Return False
            Return _o.Enabled
        End Get
        Set(value As Boolean)
            If _o Is Nothing Then Return
            If SelectedPortName = _msg_not_available Then
                _o.Enabled = False
                Return
            End If

            _o.Enabled = value
        End Set
    End Property
    ''' <summary>
    ''' True only when the "Auto" entry is the current choice, never for a real port name.
    ''' </summary>
    Public ReadOnly Property IsAutoSelected As Boolean
        Get
            If _o Is Nothing Then Return False
            Return SelectedPortName = _msg_auto
        End Get
    End Property
End Class
''' <summary>
''' Uses the same drop-down pattern as the port selector, but with a fixed list of nine rates and no
''' scanning or "Auto" entry.
''' </summary>
Public Class SerialBaudRateSelector
    Private _o As Object
    Private _tool_strip_drop_down_button As ToolStripDropDownButton
    Private _msg_not_available As String = "none"
    Private _button_suffix As String = "Bps: "
    ''' <summary>
    ''' Replaced with the first rate while the constructor runs `Refresh`.
    ''' </summary>
    Private _selected_bps_value As String = _msg_not_available
    Public Sub New(ByRef c As ToolStripDropDownButton)
        _tool_strip_drop_down_button = c
        _new(c)
    End Sub
    Private Sub _new(ByRef o As Object)
        _o = o
        _o.Enabled = False
        Refresh()
    End Sub
    Public Sub Refresh()
        _init_drop_down_button()
    End Sub
    ''' <summary>
    ''' Each `Refresh` rebuilds the menu and resets the choice to 9600, the first entry, checked.
    ''' </summary>
    Private Sub _init_drop_down_button()
        Dim ss As New List(Of String)
        ss.Add("9600")
        ss.Add("19200")
        ss.Add("28800")
        ss.Add("38400")
        ss.Add("57600")
        ss.Add("115200")
        ss.Add("230400")
        ss.Add("460800")
        ss.Add("921600")
        Dim menu As New Windows.Forms.ToolStripDropDownMenu
        Dim x As Windows.Forms.ToolStripMenuItem
        For i As Integer = 0 To ss.Count - 1
            x = New Windows.Forms.ToolStripMenuItem(ss(i), Nothing, AddressOf _on_click_event)
            If i = 0 Then
                x.Checked = True
            Else
                x.Checked = False
            End If
            x.CheckOnClick = True
            x.ImageScaling = ToolStripItemImageScaling.None
            menu.Items.Add(x)
        Next

        _tool_strip_drop_down_button.DropDown = menu
        _tool_strip_drop_down_button.Image = Nothing
        _tool_strip_drop_down_button.Text = _button_suffix & ss(0)
        _selected_bps_value = ss(0)
        _tool_strip_drop_down_button.Visible = True
        _tool_strip_drop_down_button.Enabled = True

    End Sub
    Private Sub _on_click_event(sender As Object, e As EventArgs)
        Dim v As String = sender.ToString
        v = v.Replace(_button_suffix, "")
        _select_bps_value(v)
    End Sub
    ''' <summary>
    ''' Same two-pass check as `_select_port`. A value not in the menu, such as "1200", is ignored
    ''' and the previous rate stays selected.
    ''' </summary>
    Private Sub _select_bps_value(ByVal v As String)
        v = v.Trim
        If v = "" Then Return
        Dim menu As ToolStripDropDownMenu = _tool_strip_drop_down_button.DropDown
        Dim f As Boolean = False
        For i = 0 To menu.Items.Count - 1
            Dim x As ToolStripMenuItem = menu.Items(i)
            If menu.Items(i).Text = v Then
                f = True
            End If
        Next
        If Not f Then Return
        For i = 0 To menu.Items.Count - 1
            Dim x As ToolStripMenuItem = menu.Items(i)
            If menu.Items(i).Text = v Then
                x.Checked = True
            Else
                x.Checked = False
            End If
        Next
        _selected_bps_value = v
        _tool_strip_drop_down_button.Text = _button_suffix & v
    End Sub
    ''' <summary>
    ''' Returns the rate as text, such as "115200". Callers convert it themselves.
    ''' </summary>
    Public Property SelectedBaudRate As String
        Get
            If _o Is Nothing Then
                Return ""
            End If
            If _tool_strip_drop_down_button IsNot Nothing Then
                Return _selected_bps_value
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            If _o Is Nothing Then Return
            If _tool_strip_drop_down_button IsNot Nothing Then
                Try
                    _select_bps_value(value)
                Catch ex As Exception

                End Try
            End If
        End Set
    End Property
    ''' <summary>
    ''' Follows the port selector's rule of refusing to enable while the value is the "none"
    ''' placeholder.
    ''' </summary>
    Public Property SelectorEnabled As Boolean
        Get
            If _o Is Nothing Then Return False
            Return _o.Enabled
        End Get
        Set(value As Boolean)
            If _o Is Nothing Then Return
            If SelectedBaudRate = _msg_not_available Then
                _o.Enabled = False
                Return
            End If

            _o.Enabled = value
        End Set
    End Property
End Class
