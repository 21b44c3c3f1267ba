''' <summary>
''' Lays out a horizontal row of fixed-size tab buttons in an inner panel (bPanel) that slides
''' inside a clipping panel (subPanel), scrolling by changing bPanel.Left. Build places the visible
''' buttons and sizes the panels, and later scrolling relies on those sizes. Arrow clicks and
''' MovePanel move the row, clamp it so neither end pulls inside subPanel, and reset Left to 0 when
''' the whole row fits. MakeButtonVisible and IsButtonVisible share one test for whether a button is
''' fully in view, and each timer tick records bPanel.Left in KineSteps while KineMoving is set.
''' </summary>
Public Class HorizontalTabbedPanel : Inherits TabbedPanel

#Region "Scrollable Bar Implementation"

    Public Overrides Sub Build()
        If Me.Buttons Is Nothing Then Exit Sub

        Dim invisible_btn_count As Integer = 0

        bPanel.Controls.Clear()

        ' The row is ButtonHeight tall with a ButtonsSpace margin above and below.
        bPanel.Height = TabbedPanel.Defaults.ButtonHeight + TabbedPanel.Defaults.ButtonsSpace * 2
        For i = 0 To Me.Buttons.Count - 1
            Dim btn As TabbedPanel.Button = Buttons(i)
            ' The counter goes up before layout, so hidden buttons take no slot. With ButtonWidth
            ' 80 and ButtonsSpace 4, i = 2 after one hidden button gets Left = 1*84+4 = 88.
            If btn.Visible = False Then invisible_btn_count += 1

            'Button Handlers initialization
            radio_Handlers(btn, True)

            'Button Layout
            btn.Left = (i - invisible_btn_count) * (TabbedPanel.Defaults.ButtonWidth + TabbedPanel.Defaults.ButtonsSpace) + TabbedPanel.Defaults.ButtonsSpace
            btn.Top = TabbedPanel.Defaults.ButtonsSpace
            btn.Width = TabbedPanel.Defaults.ButtonWidth
            btn.Height = TabbedPanel.Defaults.ButtonHeight

            bPanel.Controls.Add(btn)
            ' This is recomputed on every pass, so after the loop it is visibleCount*(W+S)+S.
            ' Three visible buttons give 3*84+4 = 256, and none visible gives just ButtonsSpace.
            bPanel.Width = (i - invisible_btn_count + 1) * ((TabbedPanel.Defaults.ButtonWidth) + TabbedPanel.Defaults.ButtonsSpace) + TabbedPanel.Defaults.ButtonsSpace
        Next
        subPanel.Top = TabbedPanel.Defaults.InternalBorderSize
        subPanel.Height = bPanel.Height
        subPanel.BackColor = TabbedPanel.Defaults.ButtonsPanelBackColor
        MainPanel.BackColor = TabbedPanel.Defaults.InternalBorderColor


        ' subPanel sits at Top = InternalBorderSize, so adding the border twice leaves an equal
        ' border above and below it.
        MainPanel.Height = bPanel.Height + TabbedPanel.Defaults.InternalBorderSize * 2

        SetScrollButtonProp(ButtonLeft)
        SetScrollButtonProp(ButtonRight)

        ' This also holds for an empty Buttons list, where both counts are 0, so the label is
        ' shown.
        If invisible_btn_count = Me.Buttons.Count Then
            LabelNoButton.Text = LabelNoButtonsText
            LabelNoButton.Visible = True
        Else
            LabelNoButton.Visible = False
        End If

    End Sub

    Private Sub ScrollButtons_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles ButtonLeft.Paint, ButtonRight.Paint

        ' A pen stroke is centred on the rectangle outline, so insetting by half the pen width
        ' keeps the whole border inside the control.
        Dim internalIDrawPoint As New Point((TabbedPanel.Defaults.InternalBorderSize / 2), (TabbedPanel.Defaults.InternalBorderSize / 2))
        Dim internalIDrawSize As New Size(sender.Width - TabbedPanel.Defaults.InternalBorderSize, sender.Height - TabbedPanel.Defaults.InternalBorderSize)
        Dim internalDrawRectangle As New Rectangle(internalIDrawPoint, internalIDrawSize)
        Using internalPen As New Pen(TabbedPanel.Defaults.InternalBorderColor, TabbedPanel.Defaults.InternalBorderSize)
            e.Graphics.DrawRectangle(internalPen, internalDrawRectangle)
        End Using


    End Sub

    Private Sub MaxBar_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Once the window widens enough for the whole row to fit, the row snaps back to the start.
        If _all_buttons_visible() Then
            bPanel.Left = 0
        End If
    End Sub

    Public Sub MaxBar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MyBase.MaxBar_Load(sender, e)

        bPanel.Location = New Point(0, 0)

        IsHorizontal = True
    End Sub

    Private Function _all_buttons_visible() As Boolean
        ' The comparison is strict, so a row exactly as wide as subPanel still counts as
        ' scrollable.
        If bPanel.Width < subPanel.Width Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Sub MakeButtonVisible(ByVal index As Integer)


        If Not _is_valid_index(index) Then Exit Sub

        Dim btnLeft As Integer = Buttons(index).Left
        Dim btnWidth As Integer = Buttons(index).Width
        Dim bPanelLeft As Integer = bPanel.Left
        Dim subPanelWidth As Integer = subPanel.Width

        ' A button counts as visible only if its left edge is strictly past 0 and its right edge
        ' plus ButtonsSpace is inside subPanel. A button at exactly 0 therefore still triggers a
        ' scroll.
        If btnLeft + bPanelLeft > 0 And btnLeft + btnWidth + TabbedPanel.Defaults.ButtonsSpace + bPanelLeft < subPanelWidth Then Exit Sub

        If btnLeft + bPanelLeft < 0 Then
            ' Puts the button ButtonsSpace from the left edge. With btnLeft 172 and Left -200, the
            ' new Left is -168, so the button shows at 4.
            bPanel.Left = -1 * btnLeft + TabbedPanel.Defaults.ButtonsSpace
        ElseIf btnLeft + btnWidth + TabbedPanel.Defaults.ButtonsSpace + bPanelLeft > subPanelWidth Then
            ' Right-aligns the button with a trailing ButtonsSpace gap. Unlike the arrow handlers,
            ' this path does not clamp Left.
            bPanel.Left = -1 * (btnLeft + btnWidth + TabbedPanel.Defaults.ButtonsSpace) + subPanelWidth
        End If

    End Sub

    Public Overrides Function IsButtonVisible(ByVal index As Integer) As Boolean


        If Not _is_valid_index(index) Then Return False

        Dim btnLeft As Integer = Buttons(index).Left
        Dim btnWidth As Integer = Buttons(index).Width

        Dim bPanelLeft As Integer = bPanel.Left
        Dim subPanelWidth As Integer = subPanel.Width

        If btnLeft + bPanelLeft > 0 And btnLeft + btnWidth + TabbedPanel.Defaults.ButtonsSpace + bPanelLeft < subPanelWidth Then
            Return True
        Else
            Return False
        End If

    End Function

    Private Sub ButtonLeft_Click(sender As Object, e As EventArgs) Handles ButtonLeft.Click

        If _all_buttons_visible() Then
            bPanel.Left = 0
            Exit Sub
        End If

        Dim buttonWidth As Integer = TabbedPanel.Defaults.ButtonWidth + TabbedPanel.Defaults.ButtonsSpace
        Dim LeftToButton As Integer = 0
        Dim bPanelLeft As Integer = bPanel.Left

        ' This is how far the current slot extends past the left edge. With a slot of 84 and Left
        ' -200, 200 Mod 84 = 32, so the row moves 32 to start on a slot boundary. When the row is
        ' already aligned, it moves a full slot.
        LeftToButton = ((-1 * bPanelLeft) Mod buttonWidth)
        If LeftToButton <> 0 Then buttonWidth = LeftToButton

        bPanelLeft += buttonWidth
        If bPanelLeft > 0 Then bPanelLeft = 0

        bPanel.Left = bPanelLeft

    End Sub

    Private Sub ButtonRight_Click(sender As Object, e As EventArgs) Handles ButtonRight.Click

        If _all_buttons_visible() Then
            bPanel.Left = 0
            Exit Sub
        End If

        Dim scrollPanelWidth As Integer = subPanel.Width

        Dim panelWidth As Integer = bPanel.Width
        Dim buttonWidth As Integer = TabbedPanel.Defaults.ButtonWidth + TabbedPanel.Defaults.ButtonsSpace
        Dim LeftToButton As Integer = 0
        Dim bPanelLeft As Integer = bPanel.Left

        ' A button's right edge plus ButtonsSpace is always congruent to ButtonsSpace mod slot
        ' width, so the step is shortened to land the view's right edge there. With subPanel 300
        ' and Left -100, 400 Mod 84 = 64, so the step is 84-60 = 24.
        LeftToButton = ((-bPanelLeft + scrollPanelWidth) Mod buttonWidth)
        If LeftToButton <> TabbedPanel.Defaults.ButtonsSpace Then
            buttonWidth -= (LeftToButton - TabbedPanel.Defaults.ButtonsSpace)
        End If

        bPanelLeft -= buttonWidth
        ' This keeps the row's right end from pulling inside subPanel's right edge.
        If bPanelLeft + panelWidth < scrollPanelWidth Then bPanelLeft = scrollPanelWidth - panelWidth

        bPanel.Left = bPanelLeft
    End Sub

    Private Sub ButtonLeft_MouseDown(sender As Object, e As MouseEventArgs) Handles ButtonLeft.MouseDown
        ' The pressed and hover images are skipped when there is nothing to scroll. The MouseLeave
        ' handlers always restore the plain keys.
        If _all_buttons_visible() Then
            Exit Sub
        End If

        sender.ImageKey = "ar0hb.gif"
    End Sub
    Private Sub ButtonRight_MouseDown(sender As Object, e As MouseEventArgs) Handles ButtonRight.MouseDown
        If _all_buttons_visible() Then
            Exit Sub
        End If

        sender.ImageKey = "ar1hb.gif"
    End Sub

    Private Sub ButtonLeft_MouseUp(sender As Object, e As MouseEventArgs) Handles ButtonLeft.MouseUp

    End Sub
    Private Sub ButtonRight_MouseUp(sender As Object, e As MouseEventArgs) Handles ButtonRight.MouseUp

    End Sub

    Private Sub ButtonLeft_MouseHover(sender As Object, e As EventArgs) Handles ButtonLeft.MouseHover
        If _all_buttons_visible() Then
            Exit Sub
        End If
        sender.ImageKey = "ar0hb.gif"
    End Sub
    Private Sub ButtonRight_MouseHover(sender As Object, e As EventArgs) Handles ButtonRight.MouseHover
        If _all_buttons_visible() Then
            Exit Sub
        End If
        sender.ImageKey = "ar1hb.gif"
    End Sub

    Private Sub ButtonLeft_MouseLeave(sender As Object, e As EventArgs) Handles ButtonLeft.MouseLeave
        sender.ImageKey = "ar0h.gif"
    End Sub
    Private Sub ButtonRight_MouseLeave(sender As Object, e As EventArgs) Handles ButtonRight.MouseLeave
        sender.ImageKey = "ar1h.gif"
    End Sub

    Public Overrides Sub timScroll_Tick(sender As Object, e As EventArgs)

        MyBase.timScroll_Tick(sender, e)

        ' The base tick runs first, so the recorded value is the position after this tick's
        ' movement.
        If KineMoving Then KineSteps.Add(bPanel.Left)

    End Sub

    Public Overrides Sub MovePanel(ByVal delta As Integer)

        ' The result is clamped to the range 0 down to subPanel.Width - bPanel.Width. With
        ' subPanel 300, bPanel 508, Left -150 and delta -100, the first result of -250 is raised
        ' to -208.
        If _all_buttons_visible() Then
            bPanel.Left = 0
            Exit Sub
        End If

        Dim bPanelLeft As Integer = bPanel.Left
        Dim scrollPanelWidth As Integer = subPanel.Width

        Dim panelWidth As Integer
        panelWidth = bPanel.Width

        bPanelLeft += delta

        If bPanelLeft > 0 Then bPanelLeft = 0

        If bPanelLeft + panelWidth < scrollPanelWidth Then bPanelLeft = scrollPanelWidth - panelWidth

        bPanel.Left = bPanelLeft

    End Sub
#End Region


End Class
