''' <summary>
''' The help popup: a borderless box that shows the HelpMessage at the Location its caller sets,
''' and closes on a click, on any key or when it loses focus.
''' </summary>
Public Class MaxLabelPlusHelp
    Inherits Form

    Private WithEvents _label As New Label

    Public Sub New(ByVal ea As MaxLabelPlus.HelpClickedEventArgs)
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.Manual
        Me.ShowInTaskbar = False
        Me.KeyPreview = True
        Me.AutoSize = True
        Me.AutoSizeMode = AutoSizeMode.GrowAndShrink
        Me.Text = ea.Text

        _label.AutoSize = True
        _label.MaximumSize = New Size(400, 0)
        _label.Padding = New Padding(6)
        _label.BorderStyle = BorderStyle.FixedSingle
        _label.BackColor = SystemColors.Info
        _label.ForeColor = SystemColors.InfoText
        _label.Text = ea.HelpMessage
        Me.Controls.Add(_label)
    End Sub

    Private Sub _label_Click(sender As Object, e As EventArgs) Handles _label.Click
        Me.Close()
    End Sub

    Private Sub MaxLabelPlusHelp_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Me.Close()
    End Sub

    Private Sub MaxLabelPlusHelp_Deactivate(sender As Object, e As EventArgs) Handles Me.Deactivate
        Me.Close()
    End Sub

End Class
