''' <summary>
''' Shows a vertical column of flat, button-styled RadioButtons, one per item, inside bPanel, which
''' sits in subPanel and scrolls by changing bPanel.Top. OnItemChanged with Nothing rebuilds every
''' button and sizes bPanel, subPanel and BarPanel; with an item it refreshes only that item's
''' button. ButtonUp/ButtonDown clicks, MovePanel and ButtonEnsureVisible all move bPanel.Top. The
''' clicks and MovePanel keep Top between 0 and subPanel.Height minus bPanel.Height, and they reset
''' Top to 0 when _all_buttons_visible is True. Load sets IsHorizontal to False, and each timer tick
''' records bPanel.Top into KineSteps while KineMoving is set.
''' </summary>
Public Class MaxTabbedPanelVert

    Sub New()
        ' Chiamata richiesta da progettazione.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    Public Overrides Sub OnItemChanged(item As MaxTabbedItem)
        If Me.Items Is Nothing Then Exit Sub

        If item IsNot Nothing Then
            'single item message
            Dim rad As New System.Windows.Forms.RadioButton
            ' Text, image, name and enabled state are copied only when FindButton returns True;
            ' the layout is not recomputed here.
            If Me.FindButton(item.Key, rad) Then
                rad.Image = item.Immagine
                rad.Text = item.Text
                rad.Name = item.Key
                rad.Enabled = item.Enabled
            End If
        Else
            '0) imposta la posizione in verticale e il width 
            Dim hidden As Integer = 0
            Me.ClearButtons()

            ' The panel is one button wide plus a margin each side, e.g. ButtonWidth 100 and
            ' ButtonsSpace 4 give 108.
            Me.bPanel.Width = Me.ButtonWidth + Me.ButtonsSpace * 2

            '1) crea i bottoni e li posiziona
            For i As Integer = 0 To Me.Items.Count - 1
                Dim itm As MaxTabbedItem = Me.Items.Item(i)

                Dim radio As New System.Windows.Forms.RadioButton

                ' hidden counts the invisible items so far, so later visible buttons move up into
                ' their slot. With height 30 and space 4, if item 1 is hidden, item 2 gets Top
                ' (2-1)*34+4 = 38, the slot item 1 would have had.
                If itm.Visibile = False Then hidden += 1
                radio.Visible = itm.Visibile

                ' Without this the Width and Height set below could be overridden by automatic
                ' sizing.
                radio.AutoSize = False 'IMPORTANTE

                radio.Appearance = Appearance.Button
                radio.FlatStyle = FlatStyle.Flat
                radio.Font = Me.ButtonsFont
                radio.ForeColor = Me.ButtonsForeColor
                radio.FlatAppearance.MouseDownBackColor = Me.ButtonsMouseDownBackColor
                radio.FlatAppearance.MouseOverBackColor = Me.ButtonsMouseOverBackColor
                radio.FlatAppearance.BorderColor = Me.ButtonsBorderColor
                radio.FlatAppearance.BorderSize = Me.ButtonsBorderSize
                radio.FlatAppearance.CheckedBackColor = Me.ButtonsCheckedBackColor
                radio.BackColor = Me.ButtonsBackColor

                radio.TextImageRelation = Me.ButtonsTextImageRelation
                radio.ImageAlign = Me.ButtonsImageAlign
                radio.TextAlign = Me.ButtonsTextAlign

                radio.Image = itm.Immagine
                radio.Text = itm.Text
                radio.Name = itm.Key
                radio.Enabled = itm.Enabled
                radio.TabStop = False

                Me.radio_Handlers(radio, True)

                radio.Left = Me.ButtonsSpace
                radio.Top = (i - hidden) * (Me.ButtonHeight + Me.ButtonsSpace) + Me.ButtonsSpace
                radio.Width = Me.ButtonWidth
                radio.Height = Me.ButtonHeight
                Me.bPanel.Controls.Add(radio)
                ' Recomputed on each pass, so the final height is
                ' visibleCount*(ButtonHeight+ButtonsSpace)+ButtonsSpace, e.g. 3 visible buttons
                ' give 3*34+4 = 106. With no items the previous height is kept.
                Me.bPanel.Height = (i - hidden + 1) * (Me.ButtonHeight + Me.ButtonsSpace) + Me.ButtonsSpace
                ' ButtonEnsureVisible and ButtonIsVisible read Top and Height from this stored
                ' button.
                itm.Radio = radio
            Next
            Me.subPanel.Left = Me.InternalBorderSize
            Me.subPanel.Width = Me.bPanel.Width
            Me.subPanel.BackColor = Me.ButtonsPanelBackColor

            Me.BarPanel.BackColor = Me.InternalBorderColor
            Me.BarPanel.Width = Me.bPanel.Width + Me.InternalBorderSize * 2

            Me.SetScrollButtonProp(Me.ButtonUp)
            Me.SetScrollButtonProp(Me.ButtonDown)
        End If


    End Sub


    Private Sub ScrollButtons_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ButtonDown.Paint, ButtonUp.Paint

        ' The pen stroke is centred on the rectangle edge, so the rectangle is inset by half the
        ' border width to keep the stroke inside the button. The Double from / is converted to
        ' Integer, e.g. a border of 3 gives 1.5, which rounds to 2.
        Dim p As New Point(InternalBorderSize / 2, InternalBorderSize / 2)
        Dim s As New Size(sender.Width - InternalBorderSize, sender.Height - InternalBorderSize)
        Dim rect As New Rectangle(p, s)
        Using pen As New Pen(Me.InternalBorderColor, InternalBorderSize)
            e.Graphics.DrawRectangle(pen, rect)
        End Using
    End Sub


    Private Sub MaxBar_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' When every button fits, resizing pins the column to the top.
        If Me._all_buttons_visible Then
            Me.bPanel.Top = 0
        End If
    End Sub

    Public Overloads Sub MaxBar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        MyBase.MaxBar_Load(sender, e)

        Me.bPanel.Location = New Point(0, 0)
        Me.IsHorizontal = False
        Me.ExtPanel.Dock = DockStyle.Fill
    End Sub

    ' se tutti i bottoni sono visibili non consento lo scorrimento
    Private Function _all_buttons_visible() As Boolean
        ' Strictly less: if both heights are equal this returns False, but the clamps in MovePanel
        ' and the click handlers still hold Top at 0.
        If Me.bPanel.Height < Me.subPanel.Height Then Return True
        Return False
    End Function

    Public Overrides Sub ButtonEnsureVisible(index As Integer)
        'se l'item è visibile non faccio nulla.
        If Not Me.IsButton(index) Then Exit Sub

        Dim top As Integer = Me.Items.Item(index).Radio.Top
        Dim Height As Integer = Me.Items.Item(index).Radio.Height
        Dim extTop As Integer = bPanel.Top
        Dim extHeight As Integer = Me.subPanel.Height

        ' A button counts as visible only if its top, relative to subPanel, is above 0 and its
        ' bottom plus ButtonsSpace is below subPanel's height. A button exactly at 0 counts as
        ' hidden and is moved.
        If top + extTop > 0 And top + Height + Me.ButtonsSpace + extTop < extHeight Then Exit Sub 'is visible

        If top + extTop < 0 Then
            ' Places the button ButtonsSpace below the top edge.
            Me.bPanel.Top = -top + Me.ButtonsSpace
        ElseIf top + Height + Me.ButtonsSpace + extTop > extHeight Then
            ' Aligns the button bottom plus ButtonsSpace with subPanel's bottom, e.g. top 140,
            ' height 30, space 4, subPanel 100 gives Top = -174+100 = -74. No clamp is applied
            ' here.
            Me.bPanel.Top = -(top + Height + Me.ButtonsSpace) + extHeight
        End If

    End Sub

    Public Overrides Function ButtonIsVisible(index As Integer) As Boolean
        Dim ris As Boolean = False

        If Me.IsButton(index) = False Then Return False 'l'item non è visibile

        Dim top As Integer = Me.Items.Item(index).Radio.Top
        Dim Height As Integer = Me.Items.Item(index).Radio.Height
        Dim extTop As Integer = bPanel.Top
        Dim extHeight As Integer = Me.subPanel.Height

        ' Same test as ButtonEnsureVisible uses.
        If top + extTop > 0 And top + Height + Me.ButtonsSpace + extTop < extHeight Then
            ris = (True) 'is visible
        Else
            ris = False 'not visible
        End If

        Return ris
    End Function


    Private Sub ButtonUp_Click(sender As Object, e As EventArgs) Handles ButtonUp.Click

        If Me._all_buttons_visible Then
            'disbled
            Me.bPanel.Top = 0
            Exit Sub
        End If

        Dim StepHeight As Integer = Me.ButtonHeight + Me.ButtonsSpace
        Dim ToTop As Integer = bPanel.Top

        ' A remainder means Top is off a step boundary, so only that much is scrolled to snap
        ' back. With step 34 and Top -50: 50 Mod 34 = 16, giving Top -34, then 0.
        Dim resto As Integer = (-ToTop) Mod StepHeight
        If resto <> 0 Then StepHeight = resto
        ToTop += StepHeight

        If ToTop > 0 Then ToTop = 0
        bPanel.Top = ToTop

    End Sub

    Private Sub ButtonDown_Click(sender As Object, e As EventArgs) Handles ButtonDown.Click

        If Me._all_buttons_visible Then
            'disbled
            Me.bPanel.Top = 0
            Exit Sub
        End If

        Dim HeightFix As Integer = Me.subPanel.Height
        Dim BarHeight As Integer = Me.bPanel.Height

        Dim StepHeight As Integer = Me.ButtonHeight + Me.ButtonsSpace
        Dim BarTop As Integer = Me.bPanel.Top 'is negative

        ' Snaps so that a button bottom plus ButtonsSpace lines up with subPanel's bottom. With
        ' step 34, space 4, subPanel 100 and Top 0: 100 Mod 34 = 32, so the step becomes 34-28 = 6
        ' and Top becomes -6. Next time 106 Mod 34 = 4, so a full step gives -40.
        Dim resto As Integer = (-BarTop + HeightFix) Mod StepHeight
        If resto <> Me.ButtonsSpace Then StepHeight = StepHeight - (resto - Me.ButtonsSpace)
        BarTop -= StepHeight

        ' Stops bPanel's bottom from rising above subPanel's bottom.
        If BarTop + BarHeight < HeightFix Then
            BarTop = HeightFix - BarHeight
        Else

        End If
        bPanel.Top = BarTop
    End Sub

    Private Sub ButtonUp_MouseDown(sender As Object, e As MouseEventArgs) Handles ButtonUp.MouseDown
        If Me._all_buttons_visible = False Then
            ' The image key is switched only while scrolling is possible. MouseLeave restores the
            ' other key whether or not scrolling is possible.
            sender.ImageKey = "ar0vb.gif"
        End If
    End Sub
    Private Sub ButtonDown_MouseDown(sender As Object, e As MouseEventArgs) Handles ButtonDown.MouseDown
        If Me._all_buttons_visible = False Then
            sender.ImageKey = "ar1vb.gif"
        End If
    End Sub
    Private Sub ButtonUp_MouseUp(sender As Object, e As MouseEventArgs) Handles ButtonUp.MouseUp
    End Sub
    Private Sub ButtonDown_MouseUp(sender As Object, e As MouseEventArgs) Handles ButtonDown.MouseUp
    End Sub
    Private Sub ButtonUp_MouseHover(sender As Object, e As EventArgs) Handles ButtonUp.MouseHover
        If Me._all_buttons_visible = False Then
            sender.ImageKey = "ar0vb.gif"
        End If
    End Sub
    Private Sub ButtonDown_MouseHover(sender As Object, e As EventArgs) Handles ButtonDown.MouseHover
        If Me._all_buttons_visible = False Then
            sender.ImageKey = "ar1vb.gif"
        End If
    End Sub
    Private Sub ButtonUp_MouseLeave(sender As Object, e As EventArgs) Handles ButtonUp.MouseLeave
        sender.ImageKey = "ar0v.gif"
    End Sub
    Private Sub ButtonDown_MouseLeave(sender As Object, e As EventArgs) Handles ButtonDown.MouseLeave
        sender.ImageKey = "ar1v.gif"
    End Sub


    ''' <summary>
    ''' The base tick runs first; the current Top is then appended while KineMoving is True.
    ''' </summary>
    Public Overrides Sub timScroll_Tick(sender As Object, e As EventArgs)
        MyBase.timScroll_Tick(sender, e)

        'add steps if scrolling
        If Me.KineMoving = True Then Me.KineSteps.Add(bPanel.Top)

    End Sub

    ''' <summary>
    ''' muove il panel principale avanti o indietro della quantità specificata
    ''' </summary>
    ''' <param name="delta"></param>
    Overrides Sub MovePanel(delta As Integer)

        ' A positive delta moves the content down. The result is clamped, e.g. subPanel 100,
        ' bPanel 206, Top -90 and delta -30 give -120, which is raised to 100-206 = -106.
        If Me._all_buttons_visible Then
            'disbled
            Me.bPanel.Top = 0
            Exit Sub
        End If

        Dim Hfixed As Integer = Me.subPanel.Height
        Dim Hpanel As Integer = Me.bPanel.Height
        Dim PanelTop As Integer = bPanel.Top

        PanelTop = PanelTop + (delta)

        If PanelTop > 0 Then PanelTop = 0
        If PanelTop + Hpanel < Hfixed Then PanelTop = Hfixed - Hpanel

        bPanel.Top = PanelTop

    End Sub

End Class
