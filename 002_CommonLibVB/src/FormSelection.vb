''' <summary>
''' Builds a modal single-choice dialog with one auto-sized radio button per name, stacked in the
''' group box, and widens the form to fit the widest one. Each radio's check change stores its text
''' as the current selection, and GetSelectedItem shows the dialog modally and then returns that
''' text. OK or Enter asks for confirmation in a message box. Only a confirmed choice clears the
''' cancel flag, so any other way of closing makes the closing handler blank the selection.
''' </summary>
Public Class FormSelection
#Region "Variabili interne"
    ''' <summary>
    ''' These values index the p_texts list of the second constructor, so that list must hold its
    ''' strings in this order.
    ''' </summary>
    Private Enum _text_id
        t_form_title = 0
        t_group_title = 1
        t_selected_item_desc = 2
        t_selected_item_confirm = 3
        t_button_ok = 4
        t_button_cancel = 5
    End Enum

    ''' <summary>
    ''' Cleared only by a confirmed _confirm_ok; while it is True the closing handler empties the
    ''' selection.
    ''' </summary>
    Private _cancel As Boolean = True
    Private _selected_item As String = ""
    Private _selected_item_desc As String = ""
    Private _selected_item_confirm As String = ""
#End Region
#Region "Public methods"
    Public Sub SetFormTitle(ByVal s As String)
        Me.Text = s
    End Sub
    Public Sub SetGroupTitle(ByVal s As String)
        Me.group_items.Text = s
    End Sub
    Public Sub SetSelectedItemDescText(ByVal s As String)
        _selected_item_desc = s
    End Sub
    Public Sub SetSelectedItemConfirmText(ByVal s As String)
        _selected_item_confirm = s
    End Sub
    Public Sub SetButtonOkText(ByVal s As String)
        Me.btn_ok.Text = s
    End Sub
    Public Sub SetButtonCancelText(ByVal s As String)
        Me.btn_cancel.Text = s
    End Sub
#End Region
#Region "Private methods"
    Private Sub _new(ByVal p_names As List(Of String))

        Me.InitializeComponent()
        Dim step_y_px As Integer = 23
        Dim max_width_label As Integer = 0


        'radiobutton
        For i As Integer = 0 To p_names.Count - 1
            Dim l As String = p_names(i)
            Dim radio As New RadioButton
            Dim y As Integer
            ' Rows are 23 px apart starting at y = 25, so the third name (i = 2) sits at y = 71.
            y = 25 + step_y_px * i
            radio.Visible = True
            radio.Enabled = True
            radio.AutoSize = True
            radio.Name = "radio" & i
            radio.Text = l
            radio.Location = New Point(10, y)
            ' The handler is attached before the first radio is checked, so checking it fires the
            ' handler and preselects the first name. With an empty list nothing is selected and
            ' the result stays empty.
            AddHandler radio.CheckedChanged, AddressOf _radio_CheckedChanged
            If i = 0 Then radio.Checked = True
            Me.group_items.Controls.Add(radio)
            If radio.Width > max_width_label Then max_width_label = radio.Width
            ' Grows with each row so the box ends 40 px below the last radio. Three names end at
            ' 71 + 40 = 111, which the next check raises to 144.
            Me.group_items.Height = y + 40
        Next

        If Me.group_items.Height < 144 Then Me.group_items.Height = 144

        'adjust sizes
        ' Widest radio plus fixed margins and the 120 px button column; a widest radio of 100 px
        ' gives 358.
        Me.Width = 22 + max_width_label + 10 + 11 + 120 + 20 + 60 + 15 ' 22 + larghezza massima radio + margini + colonna pulsanti + margine a destra
        ' The fixed terms add up to 258, so the 300 px floor applies only when the widest radio is
        ' under 42 px.
        If Me.Width < 300 Then Me.Width = 300
        Me.Height = 460
    End Sub
#End Region
#Region "Constructors"
    Public Sub New(ByVal p_names As List(Of String))
        _new(p_names)
    End Sub

    Public Sub New(ByVal p_names As List(Of String), ByVal p_texts As List(Of String))
        _new(p_names)
        ' Any failure, such as fewer than six texts, is rethrown as an ArgumentException that
        ' wraps the original. The radios are already built by this point.
        Try
            Me.Text = p_texts(_text_id.t_form_title)
            Me.group_items.Text = p_texts(_text_id.t_group_title)
            _selected_item_desc = p_texts(_text_id.t_selected_item_desc)
            _selected_item_confirm = p_texts(_text_id.t_selected_item_confirm)
            Me.btn_ok.Text = p_texts(_text_id.t_button_ok)
            Me.btn_cancel.Text = p_texts(_text_id.t_button_cancel)
        Catch ex As Exception
            Throw New ArgumentException("errore nei parametri", ex)
        End Try

    End Sub

#End Region
#Region "Event handlers"

    Private Sub _radio_CheckedChanged(sender As Object, e As EventArgs)
        Dim r As RadioButton = DirectCast(sender, RadioButton)

        _selected_item = r.Text
    End Sub
#End Region

    Public Function GetSelectedItem() As String
        Me.ShowDialog()
        Return _selected_item
    End Function

    Private Sub FormSelection_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close path, so Cancel, Escape or the close box make GetSelectedItem return
        ' an empty string.
        If _cancel Then _selected_item = ""
    End Sub

    Private Sub FormSelection_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Dim k As Char = e.KeyChar
        Select Case k
            ' Enter goes through the same confirmation as the OK button.
            Case ControlChars.Cr
                _confirm_ok()
            ' Character 27 is Escape, which closes without confirming.
            Case ChrW(27)
                Me.Close()
            Case Else
                'nop
        End Select
    End Sub

    Private Sub _btn_ok_Click(sender As Object, e As EventArgs) Handles btn_ok.Click
        _confirm_ok()
    End Sub

    Private Sub _btn_cancel_Click(sender As Object, e As EventArgs) Handles btn_cancel.Click
        Me.Close()
    End Sub

    Private Sub _confirm_ok()
        ' The prompt shows the description, a space, the selected name, a line break and the
        ' confirmation text. DefaultButton2 makes Cancel the default button, and cancelling leaves
        ' the dialog open.
        If MsgBox(_selected_item_desc + " " + _selected_item + ControlChars.CrLf + _selected_item_confirm, MsgBoxStyle.OkCancel Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question, Me.Text) = MsgBoxResult.Ok Then
            _cancel = False
            Me.Close()
        End If
    End Sub

    Private Sub FormSelection_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
