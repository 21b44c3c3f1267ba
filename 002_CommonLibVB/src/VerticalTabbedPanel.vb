''' <summary>
''' Stacks tab buttons vertically inside ButtonsPanel, which slides up and down within the
''' fixed-height BaseButtonsPanel, so BaseButtonsPanel acts as a viewport. Build places the buttons
''' and grows ButtonsPanel to fit them. The arrow buttons, MovePanel and MakeButtonVisible scroll by
''' changing ButtonsPanel.Top, keeping it between 0 and BaseButtonsPanel.Height minus
''' ButtonsPanel.Height. When the stack is shorter than the viewport, every scroll path resets Top
''' to 0. Build takes button widths from ButtonsPanel.Width, which Load sets from the border-inset
''' viewport, so a Build before Load uses the unadjusted width.
''' </summary>
Public Class VerticalTabbedPanel
    Inherits TabbedPanel

    Public Sub New

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().

    End Sub

    Public Overrides Sub Build()
        ' Build clears and re-adds every button, so it can be called again after Buttons changes.
        If Buttons Is Nothing Then Exit Sub
        ButtonsPanel.Controls.Clear()
        '
        Dim top As Integer
        ' invisible_count includes the current button, so each visible button takes slot i -
        ' invisible_count. With ButtonHeight 30 and ButtonsSpace 4, slot 1 gets top 1*34+4 = 38.
        ' After three visible buttons the panel height becomes 3*34+4 = 106.
        Dim invisible_count As Integer = 0
        Dim btn As TabbedPanel.Button
        For i = 0 To Buttons.Count - 1 Step 1
            btn = Buttons(i)
            If btn.Visible = False Then invisible_count = invisible_count + 1
            ' добавляем обработчик событий
            radio_Handlers(btn, True)
            '
            btn.Left = Defaults.ButtonsSpace
            ' расчет координаты if only visible elem
            top = (i - invisible_count) * (Defaults.ButtonHeight + Defaults.ButtonsSpace) + Defaults.ButtonsSpace
            btn.Top = top
            ' Leaves a ButtonsSpace margin on both sides of each button.
            btn.Width = ButtonsPanel.Width - Defaults.ButtonsSpace * 2
            btn.Height = Defaults.ButtonHeight
            ' добавляем Button в Panel
            ButtonsPanel.Controls.Add(btn)
            ' resize
            ButtonsPanel.Height = ((i - invisible_count + 1) * (Defaults.ButtonHeight + Defaults.ButtonsSpace)) + Defaults.ButtonsSpace
        Next
    End Sub

    ''' <summary>
    ''' Once everything fits after a resize, the stack snaps back to the top.
    ''' </summary>
    Private Sub MaxBar_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        If _all_buttons_visible() = True Then ButtonsPanel.Top = 0
    End Sub

    Public Overloads Sub MaxBar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        MyBase.MaxBar_Load(sender, e)
        ' --------------------------------
        MainPanel.BackColor = Defaults.InternalBorderColor
        ' The viewport is inset by InternalBorderSize, so MainPanel's back colour shows as a
        ' border.
        BaseButtonsPanel.Left = Defaults.InternalBorderSize
        BaseButtonsPanel.Width = MainPanel.Width - (Defaults.InternalBorderSize * 2)
        BaseButtonsPanel.BackColor = Defaults.ButtonsPanelBackColor
        ButtonsPanel.Location = New Point(0, 0)
        ButtonsPanel.Width = BaseButtonsPanel.Width
        SetScrollButtonProp(ButtonUp)
        SetScrollButtonProp(ButtonDown)
        ' --------------------------------
        IsHorizontal = False
    End Sub

    Private Function _all_buttons_visible() As Boolean
        ' Equal heights count as not fitting, so the scroll handlers still run, but with zero
        ' range.
        If ButtonsPanel.Height < BaseButtonsPanel.Height Then Return True Else Return False
    End Function

    Public Overrides Sub MakeButtonVisible(ByVal index As Integer)
        If _is_valid_index(index) = False Then Exit Sub
        '
        Dim prevTop As Integer = Buttons(index).Top
        Dim butt_height As Integer = Buttons(index).Height
        Dim basePanel_top As Integer = ButtonsPanel.Top
        Dim base_height As Integer = BaseButtonsPanel.Height
        ' A button counts as fully shown only if its top is strictly below the viewport top and
        ' its bottom plus one gap is strictly above the viewport bottom.
        If (prevTop + basePanel_top > 0) And ((prevTop + butt_height + Defaults.ButtonsSpace + basePanel_top) < base_height) Then Exit Sub
        '
        If (prevTop + basePanel_top) < 0 Then
            ' Puts the button one gap below the viewport top. Button top 72 with gap 4 gives Top
            ' -68, so the button sits at 4.
            ButtonsPanel.Top = 0 - prevTop + Defaults.ButtonsSpace
        ElseIf (prevTop + butt_height + Defaults.ButtonsSpace + basePanel_top) > base_height Then
            ' Aligns the button's bottom plus gap with the viewport bottom. Top 140, height 30,
            ' gap 4 and viewport 100 give Top -74.
            ButtonsPanel.Top = 0 - (prevTop + butt_height + Defaults.ButtonsSpace) + base_height
        End If
    End Sub

    Public Overrides Function IsButtonVisible(ByVal index As Integer) As Boolean
        If _is_valid_index(index) = False Then Return False
        '
        Dim prevTop As Integer = Buttons(index).Top
        Dim butt_height As Integer = Buttons(index).Height
        Dim basePanel_top As Integer = ButtonsPanel.Top
        Dim base_height As Integer = BaseButtonsPanel.Height
        ' Uses the same test as MakeButtonVisible, so the two agree on which buttons need
        ' scrolling.
        If (prevTop + basePanel_top > 0) And ((prevTop + butt_height + Defaults.ButtonsSpace + basePanel_top) < base_height) Then Return True Else Return False
    End Function

    Private Sub ButtonUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUp.Click
        If _all_buttons_visible() = True Then
            ButtonsPanel.Top = 0
            Exit Sub
        End If
        Dim offset As Integer = Defaults.ButtonHeight + Defaults.ButtonsSpace
        Dim panel_top As Integer = ButtonsPanel.Top
        ' rest is the part of a row hidden above the viewport. With a 34 step, Top -50 gives rest
        ' 16, so Top becomes -34. Top -68 gives rest 0 and a full step to -34.
        Dim rest As Integer = -panel_top Mod offset
        If rest <> 0 Then
            offset = rest
        End If
        panel_top = panel_top + offset
        If panel_top > 0 Then panel_top = 0
        ButtonsPanel.Top = panel_top
    End Sub

    Private Sub ButtonDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDown.Click
        If _all_buttons_visible() = True Then
            ButtonsPanel.Top = 0
            Exit Sub
        End If
        Dim base_height As Integer = BaseButtonsPanel.Height
        Dim panel_height As Integer = ButtonsPanel.Height
        '
        Dim offset As Integer = Defaults.ButtonHeight + Defaults.ButtonsSpace
        Dim panel_top As Integer = ButtonsPanel.Top
        ' The step is chosen so the viewport bottom lands one gap past a button's bottom. Viewport
        ' 100 and Top 0 give rest 32, so the step is 6. The next press then has rest 4 and takes a
        ' full 34.
        Dim rest As Integer = (-panel_top + base_height) Mod offset
        If rest = Defaults.ButtonsSpace Then
        Else
            offset = offset - (rest - Defaults.ButtonsSpace)
        End If
        panel_top = panel_top - offset
        ' Stops the stack's bottom from rising above the viewport bottom.
        If (panel_top + panel_height) < base_height Then panel_top = base_height - panel_height
        ButtonsPanel.Top = panel_top
    End Sub

    Private Sub ButtonUp_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ButtonUp.MouseDown
        If _all_buttons_visible() Then Exit Sub
        ' Hover and press swap the image only when scrolling is possible. MouseLeave restores its
        ' key unconditionally.
        sender.ImageKey = "ar0vb.gif"
    End Sub
    Private Sub ButtonDown_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ButtonDown.MouseDown
        If _all_buttons_visible() Then Exit Sub
        sender.ImageKey = "ar1vb.gif"
    End Sub
    Private Sub ButtonUp_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ButtonUp.MouseUp
    End Sub
    Private Sub ButtonDown_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ButtonDown.MouseUp
    End Sub
    Private Sub ButtonUp_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUp.MouseHover
        If _all_buttons_visible() Then Exit Sub
        sender.ImageKey = "ar0vb.gif"
    End Sub
    Private Sub ButtonDown_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDown.MouseHover
        If _all_buttons_visible() Then Exit Sub
        sender.ImageKey = "ar1vb.gif"
    End Sub
    Private Sub ButtonUp_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonUp.MouseLeave
        sender.ImageKey = "ar0v.gif"
    End Sub
    Private Sub ButtonDown_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDown.MouseLeave
        sender.ImageKey = "ar1v.gif"
    End Sub

    ' Fort kinematic scroll
    Public Overrides Sub timScroll_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' On each tick during kinetic movement, the current Top is appended to KineSteps.
        MyBase.timScroll_Tick(sender, e)
        ' ----------------------------
        If KineMoving = True Then KineSteps.Add(ButtonsPanel.Top)
    End Sub

    Public Overrides Sub MovePanel(ByVal delta As Integer)
        If _all_buttons_visible() = True Then
            ButtonsPanel.Top = 0
            Exit Sub
        End If
        '
        Dim top As Integer = ButtonsPanel.Top
        Dim base_panel_height As Integer = BaseButtonsPanel.Height
        Dim pan_height As Integer = ButtonsPanel.Height
        ' A positive delta moves the content down. Viewport 100, panel 174, Top -60 and delta -30
        ' give -90, which is clamped to the minimum 100-174 = -74.
        top = top + delta
        If top > 0 Then top = 0
        If (top + pan_height) < base_panel_height Then top = base_panel_height - pan_height
        ButtonsPanel.Top = top
    End Sub

End Class
