''' <summary>
''' Modal text editor that starts with the given string. OK sets a flag, and the closing handler
''' turns that flag into DialogResult, so a caller checks the result before reading EditedText.
''' </summary>
Public Class EditTextForm

    ''' <summary>
    ''' Stays False unless OK is clicked, so Escape or the close box ends as Cancel.
    ''' </summary>
    Private _ok As Boolean = False
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click
        _ok = True
        Me.Close()
    End Sub

    Private Sub EditTextForm_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Public Sub New(ByVal txt As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        TextBoxEditor.Text = txt
    End Sub

    Public Function EditedText() As String
        Return TextBoxEditor.Text
    End Function

    Private Sub EditTextForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'nop
    End Sub

    Private Sub EditTextForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If _ok Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub
End Class
