''' <summary>
''' Dialog that edits a lower and upper axis value, starting from the pair given to the constructor.
''' It closes with OK only when the lower value is strictly below the upper one. Cancel always
''' closes with Cancel.
''' </summary>
Public Class ZedGraphFormTimeAxis
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' Equal values are rejected too, for example 5 and 5. The message is shown and the dialog
        ' stays open.
        If NumericUpDownMin.Value >= NumericUpDownMax.Value Then
            MsgBox("Check values!", MsgBoxStyle.Information, "Graph")
        Else

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New(p_min As Decimal, p_max As Decimal)
        InitializeComponent()
        ' Bounds are widened before Value is assigned because NumericUpDown throws when Value
        ' falls outside Minimum..Maximum.
        NumericUpDownMin.Minimum = Decimal.MinValue
        NumericUpDownMax.Minimum = Decimal.MinValue
        NumericUpDownMin.Maximum = Decimal.MaxValue
        NumericUpDownMax.Maximum = Decimal.MaxValue
        NumericUpDownMin.Value = p_min
        NumericUpDownMax.Value = p_max

    End Sub

    Private Sub ZedGraphFormTimeAxis_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
