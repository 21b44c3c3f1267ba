''' <summary>
''' Drives the horizontal and vertical tab bars, in their Button-based and Item-based forms, inside
''' a real shown form, and checks selection, events, scrolling, dragging, rebuilding and emptying.
''' ShowInForm docks each bar in a shown form so that layout and Load have run before any button is
''' added. AddButtons or AddItems then fill the bar. The asserts read geometry through InView, which
''' compares a button's rectangle, shifted by its strip's offset, with the client area of the
''' strip's parent. Inner parts such as ButtonLeft, ButtonUp, bPanel and LabelNoButton are found by
''' name through Part, and each test disposes its form through Using.
''' </summary>
Public Class TabbedPanelTests

    ' Shows the bar in a form, so its Load handler runs, and returns the form to dispose.
    Private Shared Function ShowInForm(bar As Control) As Form
        ' The 900 by 700 size is what the scroll asserts rely on: with the 133-pixel step checked
        ' below, twelve horizontal buttons span about 1596 pixels, so b0 and b11 cannot both be in
        ' view.
        Dim f As New Form() With {.Size = New Size(900, 700)}
        bar.Dock = DockStyle.Fill
        f.Controls.Add(bar)
        f.Show()
        ' DoEvents handles the messages that Show posted, so layout is settled before the caller
        ' starts measuring positions.
        Application.DoEvents()
        Return f
    End Function

    Private Shared Function Part(bar As Control, name As String) As Control
        ' Find with True searches nested controls too, and indexing the result with (0) throws
        ' when no control has that name, so a renamed part fails the test at once.
        Return bar.Controls.Find(name, True)(0)
    End Function

    ' True when the whole button lies inside the view that its strip scrolls in.
    Private Shared Function InView(btn As Control) As Boolean
        Dim strip As Control = btn.Parent
        ' Button coordinates are relative to the strip, so adding the strip's Left and Top gives
        ' the position inside the view; for example, a button at Left 1330 on a strip at Left -800
        ' sits at 530.
        Return strip.Parent.ClientRectangle.Contains(New Rectangle(btn.Left + strip.Left, btn.Top + strip.Top, btn.Width, btn.Height))
    End Function

    Private Shared Sub AddButtons(p As TabbedPanel, n As Integer)
        For i As Integer = 0 To n - 1
            p.Buttons.Add(New TabbedPanel.Button("b" & i, "Btn " & i))
        Next
        ' Build runs once, after all the buttons are in the list; the first test then expects
        ' every button to have a Parent.
        p.Build()
    End Sub

    <Fact>
    Public Sub HorizontalTabbedPanel_ShowsSelectsScrollsAndRebuilds()
        ' The empty-bar text is set before the bar is shown; the end of the test checks that
        ' LabelNoButton carries it.
        Dim p As New HorizontalTabbedPanel() With {.LabelNoButtonsText = "none"}
        Using f As Form = ShowInForm(p)
            AddButtons(p, 12)
            Assert.Equal(12, p.Buttons.Count)
            Assert.True(p.Buttons.All(Function(b) b.Parent IsNot Nothing))
            Dim changed As New List(Of String), clicked As String = ""
            ' Only checked senders are recorded, so the list holds selections and not the
            ' unchecking of the button that was selected before.
            AddHandler p.ItemChanged, Sub(b, e) If b.Checked Then changed.Add(b.Key)
            AddHandler p.ItemClick, Sub(b, e) clicked = b.Key
            ' PerformClick takes the path of a user click: exactly one ItemClick and one checked
            ' ItemChanged follow, and SelectedKey follows too.
            p.Buttons(2).PerformClick()
            Assert.Equal("b2", clicked)
            Assert.Equal(New String() {"b2"}, changed.ToArray())
            Assert.Equal("b2", p.SelectedKey)

            ' Selecting a hidden button scrolls it into view; the left arrow scrolls back.
            p.SelectedIndex = 11
            Assert.Equal("b11", p.SelectedKey)
            Assert.True(InView(p.Buttons(11)))
            ' Showing b11 at the right end pushes b0 out past the left edge of the 900-pixel view.
            Assert.False(InView(p.Buttons(0)))
            ' After these two clicks b9 must be in view while b11 has moved out past the right
            ' edge.
            CType(Part(p, "ButtonLeft"), Button).PerformClick()
            CType(Part(p, "ButtonLeft"), Button).PerformClick()
            Assert.True(InView(p.Buttons(9)))
            Assert.False(InView(p.Buttons(11)))

            ' A drag moves the strip by the pointer's offset, within its ends.
            p.SelectedIndex = 0
            ' Selecting b0 first puts the strip at Left 0, which is the start that the -100 below
            ' is measured from.
            Dim first As TabbedPanel.Button = p.Buttons(0)
            ' The handlers are called directly, with bar coordinates: a press at x 300 followed by
            ' a move to x 200 shifts the strip 100 pixels left, from 0 to -100.
            p.radio_MouseDown(first, New MouseEventArgs(MouseButtons.Left, 1, 300, 10, 0))
            p.radio_MouseMove(first, New MouseEventArgs(MouseButtons.Left, 0, 200, 10, 0))
            Assert.Equal(-100, first.Parent.Left)
            ' A move to x 5000 asks for a shift of +4700 from the press, which would put the strip
            ' right of its start, so Left is expected to be held at 0.
            p.radio_MouseMove(first, New MouseEventArgs(MouseButtons.Left, 0, 5000, 10, 0))
            Assert.Equal(0, first.Parent.Left)
            p.radio_MouseUp(first, New MouseEventArgs(MouseButtons.Left, 1, 5000, 10, 0))

            ' Swapped and removed buttons leave the bar when it is built again.
            Dim old0 As TabbedPanel.Button = p.Buttons(0)
            ' SwapItems and RemoveButton are followed by Build, and the asserts below check the
            ' layout after that rebuild.
            p.SwapItems(0, 1)
            p.RemoveButton("b5")
            p.Build()
            ' b0 and b1 have traded places and b5 is gone, so the first six keys read b1, b0, b2,
            ' b3, b4, b6.
            Assert.Equal({"b1", "b0", "b2", "b3", "b4", "b6"}, p.Buttons.Take(6).Select(Function(b) b.Key).ToArray())
            ' The instance taken before the swap has no Parent after the rebuild, so the rebuilt
            ' bar does not hold that object.
            Assert.Null(old0.Parent)
            Assert.True(p.Buttons(1).Left > p.Buttons(0).Left)
            ' Buttons(4) is b4 and Buttons(5) is b6; one step of 133 pixels apart shows that the
            ' gap left by b5 is closed.
            Assert.Equal(p.Buttons(4).Left + 133, p.Buttons(5).Left)

            Dim label As Control = Part(p, "LabelNoButton")
            Assert.False(label.Visible)
            ' After RemoveButtons and a Build, bPanel must hold no controls and the label must
            ' show the text set at the start.
            p.RemoveButtons()
            p.Build()
            Assert.True(label.Visible)
            Assert.Equal("none", label.Text)
            Assert.Equal(0, Part(p, "bPanel").Controls.Count)
        End Using
    End Sub

    <Fact>
    Public Sub VerticalTabbedPanel_ShowsScrollsAndRebuilds()
        ' The vertical bar is checked the same way, with ButtonUp in place of ButtonLeft and Top
        ' in place of Left.
        Dim p As New VerticalTabbedPanel()
        Using f As Form = ShowInForm(p)
            AddButtons(p, 12)
            ' Setting SelectedKey sets SelectedIndex as well, here to 10, and scrolls b10 into
            ' view.
            p.SelectedKey = "b10"
            Assert.Equal(10, p.SelectedIndex)
            Assert.True(InView(p.Buttons(10)))
            Assert.False(InView(p.Buttons(0)))
            CType(Part(p, "ButtonUp"), Button).PerformClick()
            CType(Part(p, "ButtonUp"), Button).PerformClick()
            Assert.False(InView(p.Buttons(10)))

            Dim old0 As TabbedPanel.Button = p.Buttons(0)
            p.SwapItems(0, 1)
            p.Build()
            Assert.Null(old0.Parent)
            Assert.Equal("b1", p.Buttons(0).Key)
            Assert.True(p.Buttons(1).Top > p.Buttons(0).Top)
        End Using
    End Sub

    ''' <summary>
    ''' Item-based bars get no Build call: the test below expects each item to already have a Radio
    ''' with a Parent as soon as it is added.
    ''' </summary>
    Private Shared Sub AddItems(p As MaxTabbedPanelBase, n As Integer)
        For i As Integer = 0 To n - 1
            p.Items.Add(New MaxTabbedItem("b" & i, "Btn " & i, "", True, True))
        Next
    End Sub

    <Fact>
    Public Sub MaxTabbedPanelHoriz_SelectsTitlesEditsAndEmpties()
        Dim p As New MaxTabbedPanelHoriz() With {.LabelNoButtonsText = "none"}
        Using f As Form = ShowInForm(p)
            AddItems(p, 12)
            Assert.True(p.Items.All(Function(it) it.Radio IsNot Nothing AndAlso it.Radio.Parent IsNot Nothing))
            Dim changed As MaxTabbedItem = Nothing, clicked As Object = Nothing
            ' ItemChanged passes the item itself, while ItemClick passes the item's RadioButton;
            ' the two Same asserts check both senders.
            AddHandler p.ItemChanged, Sub(it, e) changed = it
            AddHandler p.ItemClick, Sub(s, e) clicked = s
            p.Items(3).Radio.PerformClick()
            Assert.Same(p.Items(3), changed)
            Assert.Same(p.Items(3).Radio, clicked)
            ' lblTitle follows the text of the selected item.
            Assert.Equal("Btn 3", Part(p, "lblTitle").Text)

            ' An item's change reaches its own button, not the selected one.
            p.Items(5).Text = "Five"
            Assert.Equal("Five", p.Items(5).Radio.Text)
            Assert.Equal("Btn 3", p.Items(3).Radio.Text)

            ' Here SelectedKey scrolls the chosen item into view, as SelectedIndex does for the
            ' Button-based bar.
            p.SelectedKey = "b11"
            Assert.True(InView(p.Items(11).Radio))
            Assert.False(InView(p.Items(0).Radio))
            CType(Part(p, "ButtonLeft"), Button).PerformClick()
            CType(Part(p, "ButtonLeft"), Button).PerformClick()
            Assert.False(InView(p.Items(11).Radio))

            ' The colour properties must reach the controls that already exist, not only ones made
            ' later.
            p.TitleForeColor = Color.Blue
            Assert.Equal(Color.Blue, Part(p, "lblTitle").ForeColor)
            p.ButtonsBackColor = Color.Red
            Assert.Equal(Color.Red, p.Items(0).Radio.BackColor)

            Dim gone As RadioButton = p.Items(1).Radio
            ' Remove disposes the item's RadioButton and lays out the rest again: the new second
            ' item sits ButtonWidth plus ButtonsSpace to the right of the first.
            p.Remove("b1")
            Assert.True(gone.IsDisposed)
            Assert.Equal(11, p.Items.Count)
            Assert.Equal(p.Items(0).Radio.Left + p.ButtonWidth + p.ButtonsSpace, p.Items(1).Radio.Left)

            Dim label As Control = Part(p, "LabelNoButton")
            Assert.False(label.Visible)
            ' RemoveAll empties Items and shows the label without any Build call.
            p.RemoveAll()
            Assert.Equal(0, p.Items.Count)
            Assert.True(label.Visible)
            Assert.Equal("none", label.Text)
        End Using
    End Sub

    <Fact>
    Public Sub MaxTabbedPanelVert_SwapsAndScrolls()
        Dim p As New MaxTabbedPanelVert()
        Using f As Form = ShowInForm(p)
            ' ButtonHeight is set before the items are added; twelve 60-pixel buttons need at
            ' least 720 pixels, more than the 700-pixel form.
            p.ButtonHeight = 60
            AddItems(p, 12)
            p.SelectedIndex = 11
            Assert.Equal("b11", p.SelectedKey)
            Assert.True(InView(p.Items(11).Radio))
            CType(Part(p, "ButtonUp"), Button).PerformClick()
            CType(Part(p, "ButtonUp"), Button).PerformClick()
            Assert.False(InView(p.Items(11).Radio))

            ' The Item-based bar reorders at once: no Build call comes before the asserts.
            p.SwapItems(0, 1)
            Assert.Equal("b1", p.Items(0).Key)
            Assert.True(p.Items(1).Radio.Top > p.Items(0).Radio.Top)
            ' The radio at index 0 carries the text of its own item, b1.
            Assert.Equal("Btn 1", p.Items(0).Radio.Text)
            p.Items(5).Text = "Five"
            Assert.Equal("Five", p.Items(5).Radio.Text)
        End Using
    End Sub

    ' Scrolled down, then made tall enough for every button: the strip goes back to the top.
    <Fact>
    Public Sub VerticalPanels_ScrollBackToTopWhenEnlargedToFitAll()
        Dim v As New VerticalTabbedPanel()
        Using f As Form = ShowInForm(v)
            AddButtons(v, 12)
            v.SelectedIndex = 11
            Assert.False(InView(v.Buttons(0)))
            ' Docking to Top lets Height be set, which Fill would not allow; at 1500 pixels all
            ' twelve buttons fit.
            v.Dock = DockStyle.Top
            v.Height = 1500
            Assert.True(InView(v.Buttons(0)))
        End Using
        Dim m As New MaxTabbedPanelVert()
        Using f As Form = ShowInForm(m)
            AddItems(m, 12)
            m.SelectedIndex = 11
            Assert.False(InView(m.Items(0).Radio))
            m.Dock = DockStyle.Top
            m.Height = 1500
            Assert.True(InView(m.Items(0).Radio))
        End Using
    End Sub

End Class
