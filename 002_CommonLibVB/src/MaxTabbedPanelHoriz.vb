''' <summary>
''' Lays out a horizontal strip of radio buttons, one per item, inside a narrower viewport, and
''' scrolls that strip sideways. bPanel holds the buttons and subPanel is the viewport. Scrolling
''' works by setting bPanel.Left to zero or a negative offset. OnItemChanged builds or updates the
''' buttons and stores each one in its item's Radio. The visibility checks, the arrow clicks and
''' MovePanel then read those positions and always clamp the offset so that no empty space shows at
''' either end.
''' </summary>
Public Class MaxTabbedPanelHoriz

    ''' <summary>
    ''' A non-null item only refreshes the matching button when FindButton finds its key. A null
    ''' item rebuilds every button from Items.
    ''' </summary>
    Public Overrides Sub OnItemChanged(ByVal item As MaxTabbedItem)
        If Me.Items Is Nothing Then Exit Sub
        If item IsNot Nothing Then 'modifica di un button
            Dim rdb As New RadioButton
            If FindButton(item.Key, rdb) Then
                rdb.Image = item.Immagine
                rdb.BackgroundImage = item.BackGroundImmagine
                rdb.Text = item.Text
                rdb.Name = item.Key
                rdb.Enabled = item.Enabled
                rdb.Visible = item.Visibile
            End If
            Exit Sub
        End If
        ' Counts the hidden items, so that visible buttons pack to the left with no gaps.
        Dim nno As Integer
        'gestione del button senza item--> infrma che e' vuoto


        nno = 0

        Me.ClearButtons()
        ' dalla versione V_11_03_25b l'altezza del panello dei buttons dipende dagli scroll button e non è corretto(troppo alto)
        Me.bPanel.Height = Me.ButtonHeight + Me.ButtonsSpace * 2
        Dim i As Integer
        For i = 0 To Me.Items.Count - 1
            Dim mbt As MaxTabbedItem = Me.Items.Item(i)   'V_11_03_24 
            Dim rdb As New RadioButton
            If mbt.Visibile = False Then nno += 1
            rdb.Visible = mbt.Visibile
            rdb.AutoSize = False 'regola le dimension del control in funzione del testo ? True:False
            rdb.Appearance = Appearance.Button

            rdb.FlatStyle = FlatStyle.Flat
            rdb.Font = ButtonsFont
            rdb.ForeColor = ButtonsForeColor


            rdb.FlatAppearance.MouseDownBackColor = ButtonsMouseDownBackColor
            rdb.FlatAppearance.MouseOverBackColor = ButtonsMouseOverBackColor

            rdb.FlatAppearance.BorderColor = ButtonsBorderColor
            rdb.FlatAppearance.BorderSize = ButtonsBorderSize
            'the color of the button border
            rdb.FlatAppearance.CheckedBackColor = ButtonsCheckedBackColor
            'the color of the button background
            rdb.BackColor = ButtonsBackColor
            rdb.TextImageRelation = ButtonsTextImageRelation
            rdb.ImageAlign = ButtonsImageAlign
            rdb.TextAlign = ButtonsTextAlign
            'the horizontal and veritcal alignment of the text
            rdb.Image = mbt.Immagine

            rdb.BackgroundImage = mbt.BackGroundImmagine
            rdb.BackgroundImageLayout = ImageLayout.Zoom
            rdb.Text = mbt.Text
            rdb.Name = mbt.Key
            rdb.TabStop = False
            radio_Handlers(rdb, True)  'gestione degli handlers
            ' Each visible button is placed one pitch (ButtonWidth + ButtonsSpace) after the
            ' previous one. For example, with width 80 and space 4, if item 0 is hidden then item
            ' 1 gets i - nno = 0, so Left = 4.
            rdb.Left = (i - nno) * (Me.ButtonWidth + Me.ButtonsSpace) + Me.ButtonsSpace 'left del button
            rdb.Top = Me.ButtonsSpace
            rdb.Width = Me.ButtonWidth
            rdb.Height = Me.ButtonHeight
            Me.bPanel.Controls.Add(rdb)
            ' After the loop, the width equals the visible count times the pitch plus one trailing
            ' space. For example, 5 visible buttons give 5*84+4 = 424.
            Me.bPanel.Width = (i - nno + 1) * (Me.ButtonWidth + Me.ButtonsSpace) + Me.ButtonsSpace
            ' ButtonEnsureVisible and ButtonIsVisible later read the button's position back
            ' through this reference.
            mbt.Radio = rdb 'associa alla struttura item ll'oggetto radio
        Next
        subPanel.Top = InternalBorderSize
        subPanel.Height = bPanel.Height
        subPanel.BackColor = ButtonsPanelBackColor
        MainPanel.BackColor = InternalBorderColor
        ' The border shows on both sides because subPanel sits InternalBorderSize down from the
        ' top.
        MainPanel.Height = bPanel.Height + InternalBorderSize * 2
        SetScrollButtonProp(ButtonLeft)
        SetScrollButtonProp(ButtonRight)
        ' This is also true when Items is empty, because 0 = Count.
        If nno = Me.Items.Count Then
            Me.LabelNoButton.Text = Me.LabelNoButtonsText : Me.LabelNoButton.Visible = True
        Else
            Me.LabelNoButton.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' The rectangle is inset by half the pen width, so the centred stroke stays inside the
    ''' control.
    ''' </summary>
    Private Sub ScrollButtons_Paint(sender As Object, e As PaintEventArgs) Handles ButtonLeft.Paint, ButtonRight.Paint
        Dim rect As Rectangle
        Dim point As New Point(InternalBorderSize / 2, InternalBorderSize / 2)
        Dim size As New Size(sender.Width - InternalBorderSize, sender.Height - InternalBorderSize)
        rect = New Rectangle(point, size)
        Using pen As New Pen(InternalBorderColor, InternalBorderSize)
            e.Graphics.DrawRectangle(pen, rect)
        End Using
    End Sub

    Private Sub MaxBar_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' If the strip already fits, any leftover offset is reset, so that no blank area is left
        ' after a resize.
        If _all_buttons_visible() Then
            bPanel.Left = 0
        End If
    End Sub

    Overloads Sub MaxBar_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        MyBase.MaxBar_Load(sender, e)
        bPanel.Location = New Point(0, 0)
        Me.IsHorizontal = True
        Me.ExtPanel.Dock = DockStyle.Fill
    End Sub

    Private Function _all_buttons_visible() As Boolean
        ' Strict comparison: a strip exactly as wide as the viewport counts as not fully visible.
        If (bPanel.Width < subPanel.Width) Then
            _all_buttons_visible = True
        Else
            _all_buttons_visible = False
        End If
    End Function

    Public Overrides Sub ButtonEnsureVisible(ByVal index As Integer)
        If IsButton(index) = False Then Exit Sub
        Dim left As Integer = Me.Items(index).Radio.Left
        Dim width As Integer = Me.Items(index).Radio.Width
        Dim leftP As Integer = bPanel.Left
        Dim widthP As Integer = subPanel.Width
        ' Button edges are converted to viewport coordinates by adding leftP. The outer test is
        ' inclusive, but the inner tests are strict, so a button exactly touching an edge is not
        ' moved.
        If left + leftP <= 0 Or left + width + Me.ButtonsSpace + leftP >= widthP Then 'se non visibile 
            If left + leftP < 0 Then
                ' Example: left 88 and leftP -100 give -12, so the offset becomes -84 and the
                ' button starts 4 px inside the viewport.
                bPanel.Left = -left + Me.ButtonsSpace
            ElseIf left + width + Me.ButtonsSpace + leftP > widthP Then
                ' Example: left 172, width 80, space 4, leftP 0 and viewport 200 give 256 > 200.
                ' The offset becomes -56, aligning the button's right edge plus its space with the
                ' viewport edge.
                bPanel.Left = -(left + width + Me.ButtonsSpace) + widthP
            End If
        End If
    End Sub
    Public Overrides Function ButtonIsVisible(ByVal index As Integer) As Boolean
        If Not IsButton(index) Then Return False
        Dim left As Integer = Me.Items(index).Radio.Left
        Dim width As Integer = Me.Items(index).Radio.Width
        Dim leftP As Integer = bPanel.Left
        Dim widthP As Integer = subPanel.Width
        ' Strict on both sides, so a button flush with either edge returns False.
        If left + leftP > 0 And left + width + Me.ButtonsSpace + leftP < widthP Then 'se visibile 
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
        Dim rws As Integer = Me.ButtonWidth + Me.ButtonsSpace
        Dim lbp As Integer = bPanel.Left
        ' Snaps to a pitch boundary. With pitch 84 and Left -100, the remainder is 16, so the
        ' strip moves to -84. The next click moves a full 84 to 0.
        Dim mod1 As Integer = (-lbp Mod rws)
        If mod1 <> 0 Then
            rws = mod1
        End If
        lbp += rws
        If lbp > 0 Then lbp = 0
        bPanel.Left = lbp
    End Sub
    Private Sub ButtonRight_Click(sender As Object, e As EventArgs) Handles ButtonRight.Click
        If _all_buttons_visible() Then
            bPanel.Left = 0
            Exit Sub
        End If
        Dim swp As Integer = subPanel.Width
        Dim wbp As Integer = bPanel.Width
        Dim rws As Integer = Me.ButtonWidth + Me.ButtonsSpace
        Dim lbp As Integer = bPanel.Left
        ' -lbp + swp is the viewport's right edge in strip coordinates. The step is chosen so that
        ' this edge lands where its remainder equals ButtonsSpace.
        Dim mod1 As Integer = ((-lbp + swp) Mod rws)
        If mod1 <> Me.ButtonsSpace Then
            ' Example: swp 200, pitch 84, space 4, Left 0. 200 Mod 84 = 32, so the step is 56 and
            ' the strip moves to -56. Next time the remainder is 4, so the full 84 step goes to
            ' -140.
            rws -= (mod1 - Me.ButtonsSpace)
        End If
        lbp -= rws
        ' The strip stops when its right end meets the viewport's right edge.
        If lbp + wbp < swp Then lbp = swp - wbp
        bPanel.Left = lbp
    End Sub
    Private Sub ButtonLeft_MouseDown(sender As Object, e As MouseEventArgs) Handles ButtonLeft.MouseDown
        If _all_buttons_visible() = False Then
            ' sender is late-bound, so ImageKey resolves at run time. The pressed image appears
            ' only when scrolling is possible.
            sender.ImageKey = "ar0hb.gif"
        End If
    End Sub
    Private Sub ButtonRight_MouseDown(sender As Object, e As MouseEventArgs) Handles ButtonRight.MouseDown
        If _all_buttons_visible() = False Then
            sender.ImageKey = "ar1hb.gif"
        End If
    End Sub

    Private Sub ButtonLeft_MouseUp(sender As Object, e As MouseEventArgs) Handles ButtonLeft.MouseUp
    End Sub
    Private Sub ButtonRight_MouseUp(sender As Object, e As MouseEventArgs) Handles ButtonRight.MouseUp
    End Sub

    Private Sub ButtonLeft_MouseHover(sender As Object, e As EventArgs) Handles ButtonLeft.MouseHover
        If _all_buttons_visible() = False Then
            sender.ImageKey = "ar0hb.gif"
        End If
    End Sub
    Private Sub ButtonRight_MouseHover(sender As Object, e As EventArgs) Handles ButtonRight.MouseHover
        If _all_buttons_visible() = False Then
            sender.ImageKey = "ar1hb.gif"
        End If
    End Sub
    Private Sub ButtonLeft_MouseLeave(sender As Object, e As EventArgs) Handles ButtonLeft.MouseLeave
        ' Always restores the normal image, even when the pressed image was never set.
        sender.ImageKey = "ar0h.gif"
    End Sub
    Private Sub ButtonRight_MouseLeave(sender As Object, e As EventArgs) Handles ButtonRight.MouseLeave
        sender.ImageKey = "ar1h.gif"
    End Sub

    Public Overrides Sub timScroll_Tick(Sender As Object, ByVal e As System.EventArgs)
        ' Runs the base tick first, so the position recorded afterwards reflects that tick's
        ' movement.
        MyBase.timScroll_Tick(Sender, e)
        If KineMoving Then
            KineSteps.Add(bPanel.Left)
        End If
    End Sub
    Public Overrides Sub MovePanel(delta As Integer)
        If _all_buttons_visible() Then
            bPanel.Left = 0
            Exit Sub
        End If
        Dim lbp As Integer = bPanel.Left
        Dim wsp As Integer = subPanel.Width
        Dim wbp As Integer = bPanel.Width
        ' The result is clamped to the range [wsp - wbp, 0]. Example: wsp 200 and wbp 424 give
        ' [-224, 0]. Left -200 with delta -50 becomes -250, which is clamped to -224.
        lbp += delta
        If lbp > 0 Then lbp = 0
        If lbp + wbp < wsp Then lbp = wsp - wbp
        bPanel.Left = lbp


    End Sub
End Class
