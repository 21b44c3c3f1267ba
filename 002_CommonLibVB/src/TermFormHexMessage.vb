''' <summary>
''' Dialog for entering a message as hexadecimal bytes, preloaded with the text passed to the
''' constructor. OK or Ctrl+Enter accepts the text only after every whitespace-separated token
''' parses as a byte and is rewritten as two uppercase hex digits. The dialog result is held in a
''' field and applied while the form closes, so every other way of closing reports Cancel.
''' </summary>
Public Class TermFormHexMessage
    Private _msg As String = ""
    Private _result As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.Cancel

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Public Sub New(ByVal p_msg As String)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        _msg = p_msg
    End Sub

    Public ReadOnly Property HexMessage As String
        Get
            Return _msg
        End Get
    End Property

    ''' <summary>
    ''' Copying _result here makes Escape, the Cancel button and the window's close box all report
    ''' Cancel, since only ButtonOk_Click sets it to OK.
    ''' </summary>
    Private Sub TermFormHexMessage_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.DialogResult = _result
    End Sub

    Private Sub TermFormHexMessage_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Close()
        ElseIf e.KeyCode = System.Windows.Forms.Keys.Enter AndAlso e.Control Then
            ButtonOk_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub TermFormHexMessage_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TextBoxHexMessage.Text = _msg
    End Sub

    Private Function _validate_msg() As Boolean
        Dim msg = TextBoxHexMessage.Text
        Dim lines = msg.Split(New String() {" ", vbTab, vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        msg = ""
        For Each line In lines
            Dim value As Byte = 0
            Try
                value = Convert.ToByte(line, 16)
            Catch ex As Exception
                ' Any token that fails to parse, for example "100" or "zz", aborts validation here
                ' and leaves the box text unchanged.
                MsgBox("overflow exception:" + vbCrLf + line, MsgBoxStyle.Information, "Hex Message")
                Return False
            End Try
            ' Tokens "a", "1F" and "3" become "0A 1F 03 " with a trailing space; an empty box
            ' becomes an empty string and still passes.
            msg += value.ToString("X2") + " "
        Next

        TextBoxHexMessage.Text = msg

        Return True
    End Function

    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        If Not _validate_msg() Then
            Exit Sub
        End If

        _msg = TextBoxHexMessage.Text
        _result = System.Windows.Forms.DialogResult.OK
        Close()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Close()
    End Sub
End Class
