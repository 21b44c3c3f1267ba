' Lets the user edit a ZedGraph Y axis and a line curve in a dialog, working on objects built from
' the ones passed in. The constructor stores these objects, the Load handler fills the controls
' from them, and colour choices are written to the axis font colour as soon as they are made.
' After the dialog closes with OK, the caller reads the results back through YAxis, LineItem and
' IsEn. DeleteCurve tells apart a deletion request from a normal OK.
Imports ZedGraph

Public Class ZedGraphFormProp
    Dim _a As YAxis
    Dim _c As LineItem
    Dim _is_multi As Boolean = False
    Dim _position As Point = New Point
    Dim _delete_curve As Boolean = False

    Public ReadOnly Property DeleteCurve As Boolean
        Get
            Return _delete_curve
        End Get
    End Property

    Sub New(a As YAxis, c As LineItem, is_multi As Boolean, position As Point, Optional delete_curve_enabled As Boolean = True, Optional disable_en_button As Boolean = False)

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().
        Text = "Line properties"
        ' New objects are made with the ZedGraph copy constructors, and the caller receives the
        ' edited ones only through YAxis and LineItem.
        _a = New YAxis(a)
        _c = New LineItem(c)
        _is_multi = is_multi
        _position = position
        check_enabled.Enabled = Not disable_en_button
        btn_delete_curve.Enabled = delete_curve_enabled
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' Equal Min and Max values pass this check, and only a reversed pair is rejected.
        If num_yaxis_max.Value < num_yaxis_min.Value Then
            MsgBox("Errore nei valori Min e Max dell'asse Y", MsgBoxStyle.Exclamation, Text)
            Exit Sub
        End If
        DialogResult = System.Windows.Forms.DialogResult.OK
        Close()

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click

        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Close()

    End Sub

    Public Sub SetPropEnabled(en As Boolean)
        check_enabled.Checked = en
    End Sub

    Private Sub Form_EPR_Plot_Prop_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' The ranges are widened first because a NumericUpDown throws when Value is set outside
        ' Minimum..Maximum.
        num_yaxis_max.Maximum = Decimal.MaxValue
        num_yaxis_max.Minimum = Decimal.MinValue
        num_yaxis_min.Maximum = Decimal.MaxValue
        num_yaxis_min.Minimum = Decimal.MinValue

        ' Scale limits are clamped to ±1e21 before conversion to Decimal, so a Scale.Max of 1e30
        ' is shown as 1e21.
        Dim zmax As Double = 1.0E21
        num_yaxis_max.Value = IIf(_a.Scale.Max > zmax, zmax, _a.Scale.Max)
        num_yaxis_min.Value = IIf(_a.Scale.Min < -zmax, -zmax, _a.Scale.Min)

        combo_curve_color.SelectedColor = _a.Scale.FontSpec.FontColor

        ' The width is clamped into the control's range, changing the copy, so that setting Value
        ' cannot throw.
        If _c.Line.Width < num_curve_width.Minimum Then _c.Line.Width = num_curve_width.Minimum
        If _c.Line.Width > num_curve_width.Maximum Then _c.Line.Width = num_curve_width.Maximum
        num_curve_width.Value = _c.Line.Width
        check_visible.Checked = _c.Line.IsVisible

        ' In multi mode deletion is turned off here, whatever the constructor argument was.
        If _is_multi = True Then
            btn_delete_curve.Enabled = False
        End If

        Show()

        If Not _a.IsVisible Then
            GroupBox1.Enabled = False
            num_curve_width.Focus()
        Else
            num_yaxis_min.Focus()
        End If

        ' A position of (0,0) means no location was given, so the dialog is centred on the screen.
        If _position.X = 0 And _position.Y = 0 Then
            StartPosition = FormStartPosition.CenterScreen
        Else
            StartPosition = FormStartPosition.Manual
            Location = _position
        End If
    End Sub


    ''' <summary>
    ''' Control values are written into the stored axis on each call, so this should be read after
    ''' the dialog closes with OK.
    ''' </summary>
    Public Function YAxis() As YAxis
        _a.Scale.Max = num_yaxis_max.Value
        _a.Scale.Min = num_yaxis_min.Value
        Return _a
    End Function

    Public Function IsEn() As Boolean
        Return check_enabled.Checked
    End Function

    Public Function LineItem() As LineItem
        _c.Line.Width = num_curve_width.Value
        _c.Line.IsVisible = check_visible.Checked
        Return _c
    End Function

    Private Sub btn_custom_curve_color_Click(sender As Object, e As EventArgs) Handles btn_custom_curve_color.Click

        Dim colorDlg As New ColorDialog

        ' Seeding the custom palette with the current colour keeps it reachable inside the full
        ' colour dialog.
        If combo_curve_color.IsCustomColor = True Then
            colorDlg.CustomColors = New Integer() {combo_curve_color.SelectedColorToInt32}
        End If
        colorDlg.Color = combo_curve_color.SelectedColor
        colorDlg.FullOpen = True

        If (colorDlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            _a.Scale.FontSpec.FontColor = colorDlg.Color
            combo_curve_color.SelectedColor = colorDlg.Color
        End If
    End Sub

    Private Sub combo_curve_color_SelectedIndexChanged(sender As Object, e As EventArgs) Handles combo_curve_color.SelectedIndexChanged
        ' The selected colour goes straight to the axis scale font colour, before OK is pressed.
        _a.Scale.FontSpec.FontColor = combo_curve_color.SelectedColor
    End Sub

    Private Sub btn_delete_curve_Click(sender As Object, e As EventArgs) Handles btn_delete_curve.Click
        ' DefaultButton2 makes No the default answer, so pressing Enter does not delete the curve.
        If MsgBox("Are you sure?", MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, Text) = MsgBoxResult.Yes Then
            _delete_curve = True
            DialogResult = System.Windows.Forms.DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub num_yaxis_max_Enter(sender As Object, e As EventArgs) Handles num_yaxis_max.Enter
        ' Selecting all the text on entry lets typed input replace the old value.
        num_yaxis_max.Select(0, num_yaxis_max.Text.Length)
    End Sub

    Private Sub num_yaxis_min_Enter(sender As Object, e As EventArgs) Handles num_yaxis_min.Enter
        num_yaxis_min.Select(0, num_yaxis_min.Text.Length)
    End Sub

    Private Sub num_curve_width_Enter(sender As Object, e As EventArgs) Handles num_curve_width.Enter
        num_curve_width.Select(0, num_curve_width.Text.Length)
    End Sub


End Class
