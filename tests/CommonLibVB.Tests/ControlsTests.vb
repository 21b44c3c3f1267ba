''' <summary>
''' The small controls and dialogs, each driven as a user would. Modal dialogs are answered from a
''' timer (OnDialog), so no test waits for a person.
''' </summary>
Public Class ControlsTests

    ''' <summary>
    ''' Runs act once on the first shown form that match accepts. Whatever is still open after 10 s
    ''' is closed, so a dialog that ignores act cannot hang the run, and the test then fails when
    ''' the result is disposed, after the dialog has returned.
    ''' </summary>
    Private Shared Function OnDialog(match As Func(Of Form, Boolean), act As Action(Of Form)) As Answer
        ' The Answer carries the polling timer. The caller must dispose it after the modal call
        ' returns, so its check runs last.
        Dim a As New Answer
        Dim ticks As Integer = 0, done As Boolean = False
        ' Tick runs on the UI thread every 50 ms, including inside a ShowDialog loop. So 200 ticks
        ' is about 10 s.
        AddHandler a.Timer.Tick, Sub()
            ticks += 1
            ' On timeout, every open form is closed so any modal loop ends. TimedOut is set so
            ' that Answer.Dispose fails the run.
            If ticks > 200 Then
                a.Timer.Stop()
                a.TimedOut = True
                ' ToList takes a copy because closing a form changes Application.OpenForms while
                ' it is being walked.
                For Each o As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    o.Close()
                Next
                Return
            End If
            ' LastOrDefault picks the most recently opened visible form that matches. Once act has
            ' run, done skips the search.
            Dim f As Form = If(done, Nothing, Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Visible AndAlso match(x)))
            If f Is Nothing Then Return
            ' done is set before act runs. If act opens another modal dialog, the timer keeps
            ' ticking in that nested loop, and without this flag act would run again on the same
            ' form.
            done = True
            Try
                act(f)
            Catch
                f.Close()
            End Try
        End Sub
        a.Timer.Start()
        Return a
    End Function

    Private NotInheritable Class Answer
        Implements IDisposable
        Public ReadOnly Timer As New Timer With {.Interval = 50}
        Public TimedOut As Boolean

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The timer is stopped before the assertion, so a failure here leaves no tick running.
            Timer.Dispose()
            Assert.False(TimedOut, "A dialog stayed open and was closed after 10 s.")
        End Sub
    End Class

    Private Shared Function IsFileDialog(f As Form) As Boolean
        ' Matches the file dialog form by its type name alone.
        Return f.GetType().Name = "DialogForm"
    End Function

    ''' <summary>
    ''' In Mono's file dialog: picks the filter at filterIndex (when given), then opens
    ''' name, or cancels when name is Nothing. Returns the filters it offered, joined by "|".
    ''' </summary>
    Private Shared Function PickFile(f As Form, name As String, Optional filterIndex As Integer = -1) As String
        ' The filter list is the one ComboBox with DropDownList style.
        Dim filter As ComboBox = f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDownList)
        ' Filters are joined with "|", for example "All files (*.*)|hex files (*.hex)".
        Dim filters As String = String.Join("|", filter.Items.Cast(Of Object)())
        If filterIndex >= 0 Then filter.SelectedIndex = filterIndex
        If name Is Nothing Then
            Press(f, "Cancel")
        Else
            ' The name box is the ComboBox of exactly the ComboBox type, other than the filter
            ' list. Derived combo types are skipped by the GetType comparison.
            f.Controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c IsNot filter).Text = name
            f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
        End If
        Return filters
    End Function

    Private Shared Sub Press(f As Control, text As String)
        f.Controls.OfType(Of Button)().First(Function(b) b.Text = text).PerformClick()
    End Sub

    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        ' Searches all descendants and takes the first match. It throws if no control has that
        ' name.
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Calls a control's protected On... method, as a user's click, key or drop would.
    ''' </summary>
    Private Shared Sub Raise(c As Control, method As String, e As EventArgs)
        ' Looks up the non-public instance method on Control. Invoking it still dispatches to a
        ' derived override, as a real event would.
        GetType(Control).GetMethod(method, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).Invoke(c, New Object() {e})
    End Sub

    Private Shared Sub Mouse(c As Control, method As String, x As Integer, y As Integer, Optional button As MouseButtons = MouseButtons.None)
        ' A single click with no wheel delta.
        Raise(c, method, New MouseEventArgs(button, 1, x, y, 0))
    End Sub

    Private Shared Function TempFile(name As String, Optional content As String = "") As String
        ' Every file goes in one shared folder under the temp path. A second call with the same
        ' name overwrites the file.
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "controls-tests")
        IO.Directory.CreateDirectory(dir)
        Dim path As String = IO.Path.Combine(dir, name)
        IO.File.WriteAllText(path, content)
        Return path
    End Function

    <Fact>
    Public Sub CheckBoxPlus_ShowsItsFontTogglesAndOpensHelpWhereClicked()
        Using f As New Form
            Dim c As New CheckBoxPlus With {.Location = New Point(20, 20)}
            f.Controls.Add(c)
            f.Show()
            c.Checked = True
            c.Font = New Font(FontFamily.GenericSansSerif, 14, FontStyle.Bold)
            c.HelpMessage = "Turns the log on."
            Dim box As CheckBox = Find(Of CheckBox)(c, "myCheckBox")
            Dim icon As PictureBox = Find(Of PictureBox)(c, "myPicture")
            Assert.True(box.Font.Bold)
            Assert.True(icon.Visible)
            ' The help icon is square: its width follows the image's height.
            Assert.Equal(icon.Width, icon.BackgroundImage.Height)

            Dim changes As New List(Of Boolean)
            AddHandler c.CheckedChanged, Sub(s, e) changes.Add(c.Checked)
            ' A click toggles Checked from True to False, and CheckedChanged reports it exactly
            ' once.
            Raise(box, "OnClick", EventArgs.Empty)
            Assert.Equal(New Boolean() {False}, changes.ToArray())

            Dim clicks As Integer = 0
            AddHandler c.HelpMouseClick, Sub(s, e) clicks += 1
            Dim shownAt As Point, message As String = ""
            ' The help popup is read and closed from the timer while the click below is being
            ' handled.
            Using OnDialog(Function(x) TypeOf x Is MaxLabelPlusHelp,
                Sub(h)
                    shownAt = h.Location
                    message = h.Controls(0).Text
                    h.Close()
                End Sub)
                Mouse(icon, "OnMouseClick", 4, 6, MouseButtons.Left)
            End Using
            ' The popup opens at the icon's screen position plus the click point plus 5 px on each
            ' axis. A click at (4, 6) gives an offset of (9, 11).
            Dim expected As Point = c.PointToScreen(icon.Location)
            expected.Offset(4 + 5, 6 + 5)
            Assert.Equal(expected, shownAt)
            Assert.Equal("Turns the log on.", message)

            ' A blank message hides the icon; a click on it is still reported, with no popup.
            c.HelpMessage = " "
            Assert.False(icon.Visible)
            Assert.Equal(0, icon.Width)
            Mouse(icon, "OnMouseClick", 1, 1, MouseButtons.Left)
            ' Two clicks were reported: the one that opened the popup and this one with the icon
            ' hidden.
            Assert.Equal(2, clicks)
        End Using
    End Sub

    <Fact>
    Public Sub MemeDialogForm_WaitsForEnterOrEscWithTextAndClosesByItselfWithout()
        Dim seen As String = ""
        Using m As New MemeDialogForm("Something broke")
            Using OnDialog(Function(x) x Is m,
                Sub(f)
                    Dim l As Label = Find(Of Label)(f, "Label1")
                    seen = f.Text & "|" & l.Text & "|" & l.Visible & "|" & (Find(Of PictureBox)(f, "PictureBox1").Image IsNot Nothing)
                    ' Enter closes a dialog that carries a message.
                    Raise(f, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                End Sub)
                m.ShowDialog()
            End Using
        End Using
        Assert.Equal("Oh no!|Something broke|True|True", seen)

        Using m As New MemeDialogForm(MemeDialogForm.MemeType.COOL, False, "Hi")
            ' The COOL kind with False and "Hi" is closed with Escape and is titled "Welcome!".
            Using OnDialog(Function(x) x Is m, Sub(f) Raise(f, "OnKeyDown", New KeyEventArgs(Keys.Escape)))
                m.ShowDialog()
            End Using
            Assert.Equal("Welcome!", m.Text)
        End Using

        Dim watch As Stopwatch = Stopwatch.StartNew()
        Using m As New MemeDialogForm("")
            ' match never accepts, so act stays Nothing and is never called. With an empty
            ' message, the dialog must close by itself.
            Using OnDialog(Function(x) False, Nothing)
                m.ShowDialog()
            End Using
            Assert.Equal("OK", m.Text)
            Assert.False(Find(Of Label)(m, "Label1").Visible)
        End Using
        ' The self-closing dialog must take between 1 and 5 s.
        Assert.InRange(watch.Elapsed.TotalSeconds, 1.0, 5.0)
    End Sub

    <Fact>
    Public Sub PanelMap_TilesBySizeRaisesDoubleClickAndSavesAndLoads()
        Using f As New Form With {.ClientSize = New Size(600, 400)}
            Dim m As New PanelMap
            f.Controls.Add(m)
            f.Show()
            m.AddItem("c", 40)
            m.AddItem("d", 20)
            m.AddItem("b", 60)
            ' A new map starts with "first item". Items are ordered by Num, largest first: first
            ' item (100), b 60, c 40, d 20, for a total of 220.
            Assert.Equal({"first item", "b", "c", "d"}, m.Items.Select(Function(i) i.Text).ToArray())
            Assert.Equal(4, m.Controls.Count)
            For x As Integer = 0 To 3
                Dim l As Control = m.Controls("Label_" & x)
                ' Each tile covers its share of the total of 220.
                Assert.InRange(l.Width * l.Height / (600.0 * 400.0), m.Items(x).Num / 220 - 0.01, m.Items(x).Num / 220 + 0.01)
            Next
            ' The largest tile is darkest (lightness 0.4); one a fifth its size is near white (0.88).
            Assert.InRange(m.Controls("Label_0").BackColor.GetBrightness(), 0.39, 0.41)
            Assert.InRange(m.Controls("Label_3").BackColor.GetBrightness(), 0.87, 0.89)

            Dim clicked As Integer = -1
            AddHandler m.PanelMapDoubleClick, Sub(s, i) clicked = i
            ' The handler receives the index of the label that was double-clicked.
            Raise(m.Controls("Label_2"), "OnDoubleClick", EventArgs.Empty)
            Assert.Equal(2, clicked)

            ' Raising d to 150 moves it to the front: d, first item, b, c. Removing index 1 then
            ' drops "first item".
            m.UpdateItem(3, "d", 150)
            Assert.Equal("d", m.Items(0).Text)
            m.RemoveItem(1)
            Assert.Equal({"d", "b", "c"}, m.Items.Select(Function(i) i.Text).ToArray())
            Assert.Equal(3, m.Controls.Count)

            Dim err As String = Nothing
            Dim file As String = TempFile("map.bin")
            Assert.True(m.Save(file, err))
            ' The loaded map is never put on a form and has a different size. Only the items' text
            ' and Num must match.
            Dim loaded As New PanelMap With {.Size = New Size(300, 200)}
            Assert.True(loaded.Load(file, err))
            Assert.Equal("", err)
            Assert.Equal(m.Items.Select(Function(i) i.Text & i.Num).ToArray(), loaded.Items.Select(Function(i) i.Text & i.Num).ToArray())

            ' A failed Load sets err and keeps the items already in the map.
            Assert.False(m.Load(TempFile("notamap.bin", "not a map"), err))
            Assert.NotEqual("", err)
            Assert.Equal(3, m.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub PanelMap_SharesOfFractionalNumsSumToOne()
        Using f As New Form With {.ClientSize = New Size(600, 400)}
            Dim m As New PanelMap
            f.Controls.Add(m)
            For Each n As Double In {0.5, 0.5, 0.5}
                m.AddItem("half", n)
            Next
            Assert.Equal(1.0, m.Items.Sum(Function(i) i.Perc), 6)
            ' The three halves join the first item's 100, for a total of 101.5. Each half is 0.5 /
            ' 101.5, and all shares sum to 1 to 6 decimals.
            Assert.Equal(0.5 / 101.5, m.Items(3).Perc, 6)
        End Using
    End Sub

    <Fact>
    Public Sub PanelMap_DisposesOldLabelsAndReleasesABadFile()
        Using f As New Form With {.ClientSize = New Size(600, 400)}
            Dim m As New PanelMap
            f.Controls.Add(m)
            ' Label_0 exists before any AddItem, for the initial item.
            Dim old As Control = m.Controls("Label_0")
            m.AddItem("b", 60)
            ' Adding an item rebuilds the labels and disposes the old ones.
            Assert.True(old.IsDisposed)

            Dim err As String = Nothing
            Dim bad As String = TempFile("badmap.bin", "not a map")
            Assert.False(m.Load(bad, err))
            ' The file is closed again, so it can be opened for sole use.
            IO.File.Open(bad, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub TextBrowseFile_BrowsesShowsDefaultTextAndTakesDropsOfItsType()
        Using f As New Form
            Dim other As New TextBox
            Dim t As New TextBrowseFile With {.FileType = Dialog.DialogExt.TipoFile.HEX, .DefaultText = "pick a file", .Top = 40}
            f.Controls.Add(other)
            f.Controls.Add(t)
            f.Show()
            Dim box As TextBox = Find(Of TextBox)(t, "txt_filename")
            Assert.Equal("pick a file", box.Text)
            Assert.True(box.Font.Italic)
            ' While the default text is shown, it is in italic and TextFileName stays "".
            Assert.Equal("", t.TextFileName)
            Assert.True(t.IsDefaultText())

            Dim selected As New List(Of String)
            AddHandler t.FileSelected, Sub(s, n) selected.Add(n)
            Dim hex As String = TempFile("data.hex")
            Dim filters As String = ""
            Using OnDialog(AddressOf IsFileDialog, Sub(d) filters = PickFile(d, hex))
                Find(Of Button)(t, "btn_browse").PerformClick()
            End Using
            ' The file dialog offers "All files" first, then the HEX type.
            Assert.Equal("All files (*.*)|hex files (*.hex)", filters)
            Assert.Equal({hex}, selected.ToArray())
            Assert.Equal(hex, t.TextFileName)
            Assert.False(box.Font.Italic)

            ' Builds a FileDrop with one name and raises the drop on the inner text box.
            Dim drop = Sub(name As String) Raise(box, "OnDragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, New String() {name}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
            ' A .txt file is ignored. The .HEX drop is taken despite its upper-case extension, and
            ' FileSelected fires for it as it did for the browse.
            drop("/data/notes.txt")
            Assert.Equal(hex, t.TextFileName)
            drop("/data/other.HEX")
            Assert.Equal("/data/other.HEX", t.TextFileName)
            Assert.Equal({hex, "/data/other.HEX"}, selected.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub Dialog_PickersOfferTheirFilterAndReturnTheNameOrEmpty()
        Dim hex As String = TempFile("dump.hex")
        Dim filters As String = ""
        Using OnDialog(AddressOf IsFileDialog, Sub(f) filters = PickFile(f, hex))
            Assert.Equal(hex, Dialog.OpenHexFile())
        End Using
        ' The single-type pickers list their own type before "All files".
        Assert.Equal("Hex files (*.hex)|All files (*.*)", filters)

        Dim pickers As Func(Of String)() = {Function() Dialog.OpenTxtFile(), Function() Dialog.SaveHexFile(), Function() Dialog.SaveS19File(),
                                            Function() Dialog.SaveBinFile(), Function() Dialog.SaveTxtFile()}
        Dim offered As String() = {"Text files (*.txt)", "Hex files (*.hex)", "S19 files (*.s19)", "bin files (*.bin)", "Text files (*.txt)"}
        For i As Integer = 0 To pickers.Length - 1
            Using OnDialog(AddressOf IsFileDialog, Sub(f) filters = PickFile(f, Nothing))
                ' Cancelling any picker returns "".
                Assert.Equal("", pickers(i)())
            End Using
            Assert.Equal(offered(i) & "|All files (*.*)", filters)
        Next
    End Sub

    <Fact>
    Public Sub DialogExt_FiltersByTheFlagsAndTellsTheTypeChosen()
        Dim hex As String = TempFile("image.HEX")
        ' Filters appear in the order All, TXT, HEX, so index 2 picks hex. "Pick" becomes the
        ' dialog's title.
        Dim d As New Dialog.DialogExt(Dialog.DialogExt.TipoFile.TXT Or Dialog.DialogExt.TipoFile.HEX, "Pick")
        Dim filters As String = "", title As String = ""
        Using OnDialog(AddressOf IsFileDialog,
            Sub(f)
                title = f.Text
                filters = PickFile(f, hex, 2)
            End Sub)
            Assert.Equal(DialogResult.OK, d.OpenFile())
        End Using
        Assert.Equal("Pick", title)
        Assert.Equal("All files (*.*)|Text files (*.txt)|hex files (*.hex)", filters)
        Assert.Equal(hex, d.GetFileName())
        Assert.Equal(Dialog.DialogExt.TipoFile.HEX, d.GetTipoFile())
        ' Under "All files" the type comes from the extension.
        Using OnDialog(AddressOf IsFileDialog, Sub(f) PickFile(f, hex, 0))
            ' With filter 0, the type is taken from the .HEX extension.
            d.OpenFile()
        End Using
        Assert.Equal(Dialog.DialogExt.TipoFile.HEX, d.GetTipoFile())

        ' One type alone is preselected; Cancel leaves no name.
        Dim chosen As String = ""
        Dim s19 As New Dialog.DialogExt(Dialog.DialogExt.TipoFile.S19)
        Using OnDialog(AddressOf IsFileDialog,
            Sub(f)
                chosen = f.Text & "|" & f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDownList).Text
                PickFile(f, Nothing)
            End Sub)
            Assert.Equal(DialogResult.Cancel, s19.SaveFile())
        End Using
        ' With one type, its filter is already selected, and the default title is "Save file".
        ' Cancel makes SaveFile return DialogResult.Cancel.
        Assert.Equal("Save file|s19 files (*.s19)", chosen)

        ' Returns the names of the flags that are set, in the order shown. ALL yields 14 names.
        Assert.Equal({"HEX", "XML"}, Dialog.DialogExt.GetTipoFileSupported(Dialog.DialogExt.TipoFile.HEX Or Dialog.DialogExt.TipoFile.XML).ToArray())
        Assert.Equal(14, Dialog.DialogExt.GetTipoFileSupported(Dialog.DialogExt.TipoFile.ALL).Count)
        ' A DialogExt from the no-argument constructor that has picked nothing reports ERRORE.
        Assert.Equal(Dialog.DialogExt.TipoFile.ERRORE, New Dialog.DialogExt().GetTipoFile())
    End Sub

    Private Shared Function Choose(names As List(Of String), act As Action(Of Form)) As String
        Using fs As New FormSelection(names)
            Using OnDialog(Function(x) x Is fs, act)
                ' act drives fs while GetSelectedItem runs, which is where the form is shown
                ' modally.
                Return fs.GetSelectedItem()
            End Using
        End Using
    End Function

    <Fact>
    Public Sub FormSelection_ReturnsTheConfirmedNameOrEmpty()
        Dim shown As String = ""
        Dim picked As String = Choose(New List(Of String) From {"Alpha", "Beta", "Gamma"},
            Sub(f)
                ' The radio buttons inside group_items carry the names in list order, so radio1 is
                ' Beta.
                shown = String.Join(",", Find(Of GroupBox)(f, "group_items").Controls.OfType(Of RadioButton)().Where(Function(r) r.Name.StartsWith("radio")).Select(Function(r) r.Text))
                Find(Of RadioButton)(f, "radio1").Checked = True
                ' OK asks for confirmation in a message box. This nested OnDialog answers it,
                ' which works because the outer act has already set its done flag.
                Using OnDialog(Function(x) x.GetType().Name = "MessageBoxForm", Sub(b) Press(b, "OK"))
                    Find(Of Button)(f, "btn_ok").PerformClick()
                End Using
            End Sub)
        Assert.Equal("Alpha,Beta,Gamma", shown)
        Assert.Equal("Beta", picked)

        ' Declining the confirmation keeps the form open; cancel then gives "".
        Assert.Equal("", Choose(New List(Of String) From {"Alpha", "Beta"},
            Sub(f)
                ' Refusing the confirmation leaves the form open, and btn_cancel then yields "".
                Using OnDialog(Function(x) x.GetType().Name = "MessageBoxForm", Sub(b) Press(b, "Cancel"))
                    Find(Of Button)(f, "btn_ok").PerformClick()
                End Using
                Find(Of Button)(f, "btn_cancel").PerformClick()
            End Sub))
    End Sub

    Private Shared Function Recent(list As String, folders As Boolean, act As Action(Of Form)) As String
        Using r As New RecentlyUsedForm(list, folders, "Recent")
            Using OnDialog(Function(x) x Is r, act)
                ' Returns Nothing unless the dialog closes with OK; otherwise returns
                ' CurrentSelection.
                If r.ShowDialog() <> DialogResult.OK Then Return Nothing
            End Using
            Return r.CurrentSelection
        End Using
    End Function

    <Fact>
    Public Sub RecentlyUsedForm_ReturnsTheChoiceAndKeepsItFirstOfTen()
        Dim names As String() = Enumerable.Range(1, 10).Select(Function(i) "/data/f" & i).ToArray()
        Dim list As String = TempFile("recent.txt", String.Join(Environment.NewLine, names))
        Dim count As Integer = 0
        Assert.Equal("/data/f4", Recent(list, False, Sub(f)
            Dim c As ComboBox = Find(Of ComboBox)(f, "ComboNames")
            count = c.Items.Count
            c.SelectedIndex = 3
            Find(Of Button)(f, "ButtonOk").PerformClick()
        End Sub))
        Assert.Equal(10, count)
        ' The choice moves to the top and the rest keep their order: f4, f1, f2, f3.
        Assert.Equal({"/data/f4", "/data/f1", "/data/f2", "/data/f3"}, IO.File.ReadAllLines(list).Take(4).ToArray())

        Assert.Equal("/data/new", Recent(list, False, Sub(f)
            ' The typed name is trimmed and put first. The list stays at 10 entries, so the last
            ' one, f10, drops off.
            Find(Of ComboBox)(f, "ComboNames").Text = " /data/new "
            Find(Of Button)(f, "ButtonOk").PerformClick()
        End Sub))
        Dim lines As String() = IO.File.ReadAllLines(list)
        Assert.Equal(10, lines.Length)
        Assert.Equal({"/data/new", "/data/f4"}, lines.Take(2).ToArray())
        Assert.DoesNotContain("/data/f10", lines)

        ' Escape cancels and leaves the file as it was.
        Assert.Null(Recent(list, False, Sub(f) Raise(f, "OnKeyDown", New KeyEventArgs(Keys.Escape))))
        Assert.Equal(lines, IO.File.ReadAllLines(list))
    End Sub

    <Fact>
    Public Sub RecentlyUsedForm_BrowsesForFoldersOrFiles()
        Dim list As String = TempFile("recent-dirs.txt", IO.Path.GetTempPath())
        For Each folders As Boolean In {True, False}
            Dim tree As Boolean? = Nothing
            Recent(list, folders,
                Sub(f)
                    ' Browse opens a file dialog. A TreeView in it marks the folder picker, which
                    ' is expected only when folders is True.
                    Using OnDialog(Function(x) x IsNot f AndAlso IsFileDialog(x),
                        Sub(d)
                            tree = d.Controls.OfType(Of TreeView)().Any()
                            Press(d, "Cancel")
                        End Sub)
                        Find(Of Button)(f, "ButtonBrowse").PerformClick()
                    End Using
                    ' Closing the form makes Recent return Nothing; only what Browse showed
                    ' matters here.
                    f.Close()
                End Sub)
            ' tree stays Nothing if no dialog appeared, and then the comparison fails.
            Assert.Equal(folders, tree)
        Next
    End Sub

    <Fact>
    Public Sub EditTextForm_GivesTheEditedTextAfterOkAndCancelAfterEsc()
        Using e As New EditTextForm("hello")
            Using OnDialog(Function(x) x Is e,
                Sub(f)
                    Find(Of TextBox)(f, "TextBoxEditor").AppendText(" world")
                    Find(Of Button)(f, "ButtonOk").PerformClick()
                End Sub)
                Assert.Equal(DialogResult.OK, e.ShowDialog())
            End Using
            Assert.Equal("hello world", e.EditedText())
        End Using
        Using e As New EditTextForm("hello")
            ' Escape is handled on key up, and the dialog returns Cancel.
            Using OnDialog(Function(x) x Is e, Sub(f) Raise(f, "OnKeyUp", New KeyEventArgs(Keys.Escape)))
                Assert.Equal(DialogResult.Cancel, e.ShowDialog())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ResizeableControl_EdgesResizeAndTheCornerMoves()
        Using f As New Form With {.ClientSize = New Size(600, 500)}
            Dim p As New Panel With {.Bounds = New Rectangle(100, 100, 200, 150)}
            f.Controls.Add(p)
            Dim r As New ResizeableControl(p)
            f.Show()
            Dim drag = Sub(fromX As Integer, fromY As Integer, toX As Integer, toY As Integer)
                           Mouse(p, "OnMouseMove", fromX, fromY)
                           Mouse(p, "OnMouseDown", fromX, fromY, MouseButtons.Left)
                           Mouse(p, "OnMouseMove", toX, toY, MouseButtons.Left)
                           Mouse(p, "OnMouseUp", toX, toY, MouseButtons.Left)
                       End Sub
            ' Dragging the right edge to x 260 sets the width to 260.
            drag(197, 70, 260, 70)
            Assert.Equal(New Rectangle(100, 100, 260, 150), p.Bounds)
            ' Dragging the left edge by -10 moves the left side to 90 and widens the panel by 10.
            drag(2, 70, -10, 70)
            Assert.Equal(New Rectangle(90, 100, 270, 150), p.Bounds)
            drag(100, 147, 100, 180)
            Assert.Equal(New Rectangle(90, 100, 270, 188), p.Bounds)
            ' A drag from the top-left corner to (25, 15) moves the panel by that amount and keeps
            ' its size.
            drag(5, 5, 25, 15)
            Assert.Equal(New Rectangle(115, 115, 270, 188), p.Bounds)
            ' A drag from the middle does nothing, nor does one after the cursor left the control.
            drag(100, 100, 150, 150)
            ' OnMouseLeave comes between the hover and the press, so the press on the edge is not
            ' taken as a grab.
            Mouse(p, "OnMouseMove", 2, 70)
            Raise(p, "OnMouseLeave", EventArgs.Empty)
            Mouse(p, "OnMouseDown", 2, 70, MouseButtons.Left)
            Mouse(p, "OnMouseMove", -30, 70, MouseButtons.Left)
            Assert.Equal(New Rectangle(115, 115, 270, 188), p.Bounds)
        End Using
    End Sub

    <Fact>
    Public Sub Utils_KeepsAFormOnScreenAndFindsOneLevelOnly()
        Using f As New Form With {.StartPosition = FormStartPosition.Manual, .Size = New Size(300, 200)}
            Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
            f.Location = New Point(area.Width - 100, area.Height - 50)
            Utils.CorrectFormLocationToEnsureFullVisibility(f)
            ' A 300 by 200 form placed past the bottom-right is pulled back until its far edges
            ' meet the working area's width and height.
            Assert.Equal(New Point(area.Width - 300, area.Height - 200), f.Location)

            Dim inner As New Panel With {.Name = "inner"}
            inner.Controls.Add(New TextBox With {.Name = "box"})
            f.Controls.Add(inner)
            Dim found As Control = Nothing
            ' The search covers direct children only: "box" sits inside "inner" and is not found.
            ' Found controls are returned through the ByRef argument.
            Assert.False(Utils.FindControlByName1level(f, "box", found))
            Assert.True(Utils.FindControlByName1level(f, "inner", found))
            Assert.Same(inner, found)
        End Using
    End Sub

End Class
