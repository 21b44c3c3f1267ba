''' <summary>
''' Shows a small picture dialog whose image and title come from the chosen MemeType, with an
''' optional caption, and can close itself on a timer. Both constructors go through _new, which only
''' records whether the timer should run. The Load handler then resets the countdown and enables the
''' timer, and each tick decrements the counter until it reaches zero.
''' </summary>
Public Class MemeDialogForm

    Public Enum MemeType
        COOL
        FLIPPING
        OK
    End Enum

    Private _start_timer As Boolean = False

    'contatore decrementato dal timer, che parte solo se _start_timer = True
    Private _close As Integer = 50

    Private Sub _new(ByVal meme_type As MemeType, ByVal start_timer As Boolean, ByVal label_text As String)
        InitializeComponent()

        Select Case meme_type
            Case MemeType.COOL
                PictureBox1.Image = My.Resources.meme_cool
                Me.Text = "Welcome!"
            Case MemeType.FLIPPING
                PictureBox1.Image = My.Resources.meme_flipping
                Me.Text = "Oh no!"
            Case MemeType.OK
                PictureBox1.Image = My.Resources.meme_ok
                Me.Text = "OK"
            Case Else
                'nop
        End Select

        _start_timer = start_timer

        ' An empty caption hides the label and shortens the form by 30 px.
        If label_text = "" Then
            Me.Height -= 30
            Label1.Visible = False
        Else
            Label1.Text = label_text
        End If

    End Sub

    Public Sub New(ByVal label_text As String)
        ' An empty text picks the OK image with the auto-close timer. Any other text picks the
        ' flipping image, shows the text and keeps the dialog open until a key or the window
        ' closes it.
        If label_text = "" Then
            'quando il text è vuoto 
            Me._new(MemeType.OK, True, "")
        Else
            'per qualunque non vuoto
            Me._new(MemeType.FLIPPING, False, label_text)
        End If
    End Sub

    Public Sub New(ByVal meme_type As MemeType, ByVal start_timer As Boolean, Optional label_text As String = "")
        Me._new(meme_type, start_timer, label_text)
    End Sub

    Private Sub MemeDialogForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If _start_timer Then
            ' Overrides the initial 50, so a timed dialog counts down from 15.
            _close = 15
            Me.Timer1.Enabled = True
        End If

    End Sub

    Private Sub MemeDialogForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        'Invio o Esc chiudono la finestra
        Select Case e.KeyCode
            Case Keys.Enter
                Me.Close()
            Case Keys.Escape
                Me.Close()
            Case Else
                'nop
        End Select
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Starting from 15, ticks 1 to 15 bring the counter to 0, and tick 16 stops the timer and
        ' closes the form.
        If _close = 0 Then
            Timer1.Stop()
            Me.Close()
            Exit Sub
        End If
        _close -= 1
    End Sub
End Class
