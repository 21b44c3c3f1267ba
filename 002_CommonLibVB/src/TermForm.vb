''' <summary>
''' Provides a serial terminal window: the user picks a port and baud rate, double-clicks the status
''' label to open or close the port, and sends text or hex-byte messages typed into two combo boxes.
''' Received bytes arrive through the port's ByteCollectionReceived handler and build up a 32-byte
''' row shown as hex plus printable characters. That row is written in green when it is full or when
''' Timer1 sees a pause, and sent bytes use the same row layout in blue. Ten toolbar slots hold hex
''' messages loaded from and saved to buttons.txt in the startup folder; clicking a slot edits it
''' and Alt+digit sends it. The Load handler must run first, since it creates the selectors and the
''' port that every other method uses.
''' </summary>
Public Class TermForm

    Private Const _PROGRAM_NAME As String = "Term v1.0"

    Private _serial_port_name_selector As SerialPortNameSelector
    Private _serial_baud_rate_selector As SerialBaudRateSelector

    Private _serial_port As SerialPortEx

    Private _port_name As String
    Private _baud_rate As String

    Private _connected As Boolean = False

    ''' <summary>
    ''' One line per toolbar slot, in slot order.
    ''' </summary>
    Private _buttons_file_name As String = Application.StartupPath & "\buttons.txt"
    Private Const _NUM_BUTTONS As Integer = 10
    ''' <summary>
    ''' Stored hex message for each slot. An element stays Nothing until loaded or edited, and VB
    ''' string comparison treats Nothing as equal to "", so such a slot counts as empty.
    ''' </summary>
    Private _btn_msg(_NUM_BUTTONS - 1) As String
    Private Const _BTN_PREFIX As String = "TOOL_BUTTON_"

    Private _MAX_POS As Integer = 32
    ''' <summary>
    ''' Characters in one display row excluding its leading newline: 32 bytes × 3 for "XX " plus 4
    ''' for the separator plus 32 character cells gives 132. The StringBuilder capacity is only a
    ''' starting size.
    ''' </summary>
    Private _ROW_SIZE As Integer = _MAX_POS * 3 + 4 + _MAX_POS
    ''' <summary>
    ''' Pending receive row, shared by the receive handler and Timer1_Tick; _row_c and _row_pos
    ''' belong to the same row.
    ''' </summary>
    Private _row_h As New System.Text.StringBuilder(_ROW_SIZE)
    Private _row_c As New System.Text.StringBuilder(_MAX_POS)
    Private _row_pos As Integer = 0
    Private _timer_print As Integer = 0
    ''' <summary>
    ''' Timer ticks of silence before a partial receive row is flushed. After the last byte the
    ''' counter is 10, so ten ticks count it down and the eleventh prints the row.
    ''' </summary>
    Private _TIMER_PRINT_RELOAD As Integer = _NUM_BUTTONS

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _port_name = ""
        ' With no port name, Load leaves the port closed.
        _baud_rate = ""
    End Sub

    Public Sub New(ByVal p_port_name As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _port_name = p_port_name
        ' A given port name makes Load preselect it and open the port at once.
        _baud_rate = ""
    End Sub

    Public Sub New(ByVal p_port_name As String, ByVal p_baud_rate As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _port_name = p_port_name
        ' The baud rate string is only preselected; the port opens because a port name was given.
        _baud_rate = p_baud_rate
    End Sub

    Private Sub LabelCom_DoubleClick(sender As Object, e As EventArgs) Handles LabelCom.DoubleClick

        ' _connected is set only after a successful open, so this toggle and the send methods
        ' follow the real port state.
        If _connected Then

            _close_com()

        Else

            _open_com()

        End If

    End Sub

    Private Sub _open_com()
        Dim v_port_name As String
        Dim v_baud_rate As Integer
        v_port_name = _serial_port_name_selector.SelectedPortName
        v_baud_rate = _serial_baud_rate_selector.SelectedBaudRate
        _serial_port.PortName = v_port_name
        _serial_port.BaudRate = v_baud_rate
        _serial_port.Open()
        ' If the port did not open, the selectors stay enabled and the label keeps its
        ' disconnected look.
        If Not _serial_port.IsOpen Then Return

        ' Port and baud rate cannot change while the port is open; _close_com enables them again.
        _serial_port_name_selector.SelectorEnabled = False
        _serial_baud_rate_selector.SelectorEnabled = False
        LabelCom.Text = "connected"
        LabelCom.BackColor = Color.GreenYellow
        _connected = True
    End Sub

    Private Sub _close_com()
        _serial_port.Close()
        _serial_port_name_selector.SelectorEnabled = True
        _serial_baud_rate_selector.SelectorEnabled = True
        LabelCom.Text = "disconnected"
        LabelCom.BackColor = Color.OrangeRed
        _connected = False
    End Sub

    ''' <summary>
    ''' Copies the file's first ten lines into the slots and fills the rest with "". Extra lines are
    ''' ignored. If the file is missing or unreadable, the slots keep their current values.
    ''' </summary>
    Private Sub _load_btn_msg()
        Dim btn_msg() As String
        Try
            btn_msg = System.IO.File.ReadAllLines(_buttons_file_name)
        Catch ex As Exception
            Return
        End Try
        Dim ind As Integer
        For ind = 0 To _NUM_BUTTONS - 1
            If ind < btn_msg.Length Then
                _btn_msg(ind) = btn_msg(ind)
            Else
                _btn_msg(ind) = ""
            End If
        Next
    End Sub

    Private Sub _save_btn_msg()
        Try
            ' Always writes all ten slots, so the file stays aligned with slot indexes; write
            ' errors are ignored.
            System.IO.File.WriteAllLines(_buttons_file_name, _btn_msg)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub _init_buttons()
        Dim ind As Integer
        ' The designer button is hidden and replaced by ten generated buttons whose names carry
        ' the slot index read back in _btn_Click.
        ToolStripButton1.Visible = False
        For ind = 0 To _NUM_BUTTONS - 1
            Dim btn As New ToolStripButton
            btn.Visible = True
            btn.Name = _BTN_PREFIX & CStr(ind)
            If _btn_msg(ind) = "" Then
                ' Both image lists are indexed by slot, one picture per slot for the empty state
                ' and one for the stored state.
                btn.Image = ImageListNoMsg.Images(ind)
            Else
                btn.Image = ImageListWithMsg.Images(ind)
            End If
            ToolStrip1.Items.Add(btn)
            AddHandler btn.Click, AddressOf _btn_Click
            Dim num_tip As Integer
            ' Tooltips follow the keyboard digit row: slots 0 to 8 show ALT+1 to ALT+9 and slot 9
            ' shows ALT+0.
            If ind < _NUM_BUTTONS - 1 Then
                num_tip = ind + 1
            Else
                num_tip = 0
            End If
            btn.AutoToolTip = True
            btn.ToolTipText = "ALT+" & CStr(num_tip)
        Next
    End Sub

    Private Sub _btn_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim btn As ToolStripButton = CType(sender, ToolStripButton)
        ' Strips the prefix from the name, so "TOOL_BUTTON_7" yields slot 7.
        Dim ind As Integer = CInt(btn.Name.Remove(0, _BTN_PREFIX.Length))

        ' Clicking a slot only edits its message in a dialog; sending it is done with Alt+digit.
        Dim form As New TermFormHexMessage(_btn_msg(ind))
        Dim result As DialogResult = form.ShowDialog()
        If result = DialogResult.OK Then

            ' An OK with an empty message clears the slot and switches it back to the empty image.
            _btn_msg(ind) = form.HexMessage
            If _btn_msg(ind) = "" Then
                btn.Image = ImageListNoMsg.Images(ind)
            Else
                btn.Image = ImageListWithMsg.Images(ind)
            End If

            _save_btn_msg()

        End If
        form.Dispose()

    End Sub

    Private Sub TermForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        If _connected Then

            _close_com()

        End If

    End Sub

    Private Sub TermForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        If e.Alt Then
            ' Only top-row digit keys match, because their key codes equal the ASCII digits. Alt+1
            ' to Alt+9 select slots 0 to 8 and Alt+0 selects slot 9, matching the tooltips. KeyCode, as
            ' Mono's KeyValue also carries the Alt bit.
            If (e.KeyCode >= Asc("0")) And (e.KeyCode <= Asc("9")) Then
                ' Example: Alt+3 gives ind 3 and pos 2, the third button, whose tooltip reads
                ' ALT+3.
                Dim ind As Integer = e.KeyCode - Asc("0")
                Dim pos As Integer
                If ind = 0 Then
                    pos = _NUM_BUTTONS - 1
                Else
                    pos = ind - 1
                End If
                ' The slot goes through the typed-hex path, so it is parsed the same way, sent
                ' only while connected and added to the hex history.
                ComboBoxTxMsgHEX.Text = _btn_msg(pos)
                _tx_msg_HEX()
            End If
        End If
    End Sub



    Private Sub TermForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Text = _PROGRAM_NAME

        _serial_port_name_selector = New SerialPortNameSelector(button_serial_port_name, False)
        _serial_baud_rate_selector = New SerialBaudRateSelector(button_serial_baud_rate)

        ' A disabled port selector right after construction is taken to mean no port exists, and
        ' the form closes.
        If Not _serial_port_name_selector.SelectorEnabled Then

            MsgBox("no com port available", MsgBoxStyle.Information, _PROGRAM_NAME)
            Me.Close()
            Return

        End If

        _serial_port = New SerialPortEx(True)

        AddHandler _serial_port.ByteCollectionReceived, AddressOf _ByteCollectionReceived

        Dim _connect As Boolean = False

        If _port_name <> "" Then
            _serial_port_name_selector.SelectedPortName = _port_name
            _connect = True
        End If

        If _baud_rate <> "" Then
            _serial_baud_rate_selector.SelectedBaudRate = _baud_rate
        End If

        If _connect Then

            _open_com()

        Else

            ' Called even though nothing is open so the label and selectors start in the
            ' disconnected state.
            _close_com()

        End If

        TextBoxMsg.Text = ""

        _row_h = New System.Text.StringBuilder(_ROW_SIZE)
        ' Every row begins with a newline; _append_textbox_text drops it for the first row of an
        ' empty box.
        _row_h.Append(vbNewLine)

        _row_c = New System.Text.StringBuilder(_MAX_POS)

        ' The form is shown first because Focus has no effect on a control that is not yet
        ' visible.
        Me.Show()

        ComboBoxTxMsgCHAR.Focus()

        _load_btn_msg()

        ' Buttons are built after loading so each slot gets the image matching its stored message.
        _init_buttons()

    End Sub

    Private Sub _print_msg_tx(bytes() As Byte)

        ' Local builders keep sent bytes apart from a partial receive row that may still be
        ' pending.
        Dim row_h As New System.Text.StringBuilder(_ROW_SIZE)
        row_h.Append(vbNewLine)

        Dim row_c As New System.Text.StringBuilder(_MAX_POS)
        Dim pos As Integer = 0

        For Each x In bytes

            row_h.Append(x.ToString("X2") & " ")
            row_c.Append(_get_char(x))
            pos = pos + 1

            If pos >= _MAX_POS Then

                _print_msg(row_h, row_c, pos, Color.Blue)

            End If

        Next

        If pos > 0 Then

            _print_msg(row_h, row_c, pos, Color.Blue)

        End If

    End Sub

    ''' <summary>
    ''' The arguments are ByRef, so the caller's builders and counter are replaced with an empty row
    ''' after each print. Both the pending receive row and the local transmit row rely on this
    ''' reset.
    ''' </summary>
    Private Sub _print_msg(ByRef row_h As System.Text.StringBuilder,
                                 ByRef row_c As System.Text.StringBuilder,
                                 ByRef pos As Integer,
                                 ByVal color As Color)

        ' Pads the hex column with three spaces per missing byte so the separator lines up. A
        ' 5-byte row gets 27 pads, 81 spaces.
        For ind As Integer = pos To _MAX_POS - 1

            row_h.Append("   ")

        Next

        row_h.Append(" │  ")

        row_h.Append(row_c.ToString())

        _append_textbox_text(TextBoxMsg, row_h.ToString(), color)

        row_h = New System.Text.StringBuilder(_ROW_SIZE)
        row_h.Append(vbNewLine)

        row_c = New System.Text.StringBuilder(_MAX_POS)

        pos = 0

    End Sub

    Private Function _get_char(ByVal b As Byte) As String

        ' Printable ASCII is shown as is; any other byte becomes a filled square, so the character
        ' column keeps one cell per byte.
        If (b >= 32) And (b <= 126) Then

            Return Chr(b)

        End If

        Return "■"


    End Function

    Private Sub _ByteCollectionReceived(ByVal bytes As List(Of Byte))

        For Each b As Byte In bytes

            _row_h.Append(b.ToString("X2") & " ")
            _row_c.Append(_get_char(b))
            _row_pos += 1

            If _row_pos >= _MAX_POS Then

                _print_msg(_row_h, _row_c, _row_pos, Color.Green)

            End If

            ' Every byte restarts the countdown, so a row is flushed early only after the line
            ' goes quiet.
            _timer_print = _TIMER_PRINT_RELOAD

        Next

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        If _timer_print > 0 Then
            _timer_print -= 1
        Else
            If _row_pos > 0 Then
                _print_msg(_row_h, _row_c, _row_pos, Color.Green)
            End If
        End If

    End Sub

    Private Delegate Sub _append_textbox_text_delegate(ByVal o As RichTextBox,
                                                       ByVal txt As String,
                                                       ByVal color As Color)

    Private Sub _append_textbox_text(ByVal o As RichTextBox,
                                     ByVal txt As String,
                                     ByVal color As Color)

        ' Calls from a thread other than the box's owner are marshalled to the UI thread with a
        ' blocking Invoke, then re-enter this method there.
        If o.InvokeRequired Then

            Dim d As New _append_textbox_text_delegate(AddressOf _append_textbox_text)
            o.Invoke(d, New Object() {o, txt, color})

        Else

            Dim length As Integer = o.TextLength

            If o.TextLength = 0 Then
                ' Removes the two-character leading newline, so the first row does not start with
                ' a blank line.
                txt = txt.Remove(0, 2)
            End If

            o.AppendText(txt)

            ' Colours only the newly appended text; earlier rows keep their colours, and the caret
            ' then returns to the end.
            o.Select(length, txt.Length)
            o.SelectionColor = color

            o.SelectionStart = o.TextLength
            o.SelectionLength = 0

            o.ScrollToCaret()

        End If

    End Sub


    Private Sub _combo_box_tx_msg_CHAR_update_items()
        Dim txt As String
        txt = ComboBoxTxMsgCHAR.Text
        ' Moves the sent text to the top of the history. If an older copy exists, it is removed
        ' and the box keeps the text; otherwise the box is cleared.
        ComboBoxTxMsgCHAR.Items.Insert(0, txt)
        Dim item As Integer
        For item = 1 To ComboBoxTxMsgCHAR.Items.Count - 1
            If ComboBoxTxMsgCHAR.Items(item) = txt Then
                ComboBoxTxMsgCHAR.Items.RemoveAt(item)
                Return
            End If
        Next
        ComboBoxTxMsgCHAR.Text = ""
    End Sub

    Private Sub _tx_msg_CHAR()
        If _connected Then
            Dim text As String
            text = ComboBoxTxMsgCHAR.Text
            ' The typed two-character escapes become control bytes, so "AT\r\n" sends 41 54 0D 0A.
            text = text.Replace("\r", vbCr)
            text = text.Replace("\n", vbLf)
            Dim l As Integer = text.Length
            Dim bytes(l - 1) As Byte
            Dim ind As Integer
            For ind = 0 To l - 1
                bytes(ind) = Asc(text(ind))
            Next
            _serial_port.Write(bytes, 0, l)
            _print_msg_tx(bytes)
            _combo_box_tx_msg_CHAR_update_items()
            ComboBoxTxMsgCHAR.Focus()
        End If
    End Sub

    Private Sub ButtonSendCHAR_Click(sender As Object, e As EventArgs) Handles ButtonSendCHAR.Click

        _tx_msg_CHAR()

    End Sub

    Private Sub ComboBoxTxMsgCHAR_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBoxTxMsgCHAR.KeyDown

        If e.KeyCode = Keys.Enter Then

            _tx_msg_CHAR()

        End If

    End Sub

    Private Sub _combo_box_tx_msg_HEX_update_items()
        Dim txt As String
        txt = ComboBoxTxMsgHEX.Text
        ComboBoxTxMsgHEX.Items.Insert(0, txt)
        Dim item As Integer
        For item = 1 To ComboBoxTxMsgHEX.Items.Count - 1
            If ComboBoxTxMsgHEX.Items(item) = txt Then
                ComboBoxTxMsgHEX.Items.RemoveAt(item)
                Return
            End If
        Next
        ComboBoxTxMsgHEX.Text = ""
    End Sub

    Private Sub _tx_msg_HEX()
        If _connected Then
            Dim parts() As String
            ' Tokens are split on spaces and tabs and each is read as base 16, so "41 0d A" sends
            ' 41 0D 0A.
            parts = ComboBoxTxMsgHEX.Text.Split(New String() {" ", vbTab}, StringSplitOptions.RemoveEmptyEntries)
            Dim bytes(parts.Length - 1) As Byte
            Dim ind As Integer = 0
            For Each x In parts
                Dim bb As Byte = 0
                Try
                    bb = Convert.ToByte(x, 16)
                Catch ex As Exception
                    ' Any bad token stops the whole message before anything is written.
                    MsgBox("overflow exception:" & vbNewLine & x, MsgBoxStyle.Information, _PROGRAM_NAME)
                    Return
                End Try
                bytes(ind) = bb
                ind += 1
            Next
            _serial_port.Write(bytes, 0, parts.Length)
            _print_msg_tx(bytes)
            _combo_box_tx_msg_HEX_update_items()
            ComboBoxTxMsgHEX.Focus()
        End If
    End Sub


    Private Sub ButtonSendHEX_Click(sender As Object, e As EventArgs) Handles ButtonSendHEX.Click

        _tx_msg_HEX()

    End Sub

    Private Sub ComboBoxTxMsgHEX_KeyDown(sender As Object, e As KeyEventArgs) Handles ComboBoxTxMsgHEX.KeyDown

        If e.KeyCode = Keys.Enter Then

            _tx_msg_HEX()

        End If

    End Sub

End Class
