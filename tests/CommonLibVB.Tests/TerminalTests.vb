Imports System.Reflection

''' <summary>
''' The serial terminal (TermForm, TermFormHexMessage, the port and baud selectors) and the
''' Windows-only helpers, as they run under Mono: no COM port, no WMI.
''' </summary>
Public Class TerminalTests

    ''' <summary>
    ''' Closes each MessageBox that the code shows, from a timer, and keeps its caption.
    ''' </summary>
    Private Class MessageBoxCloser
        Implements IDisposable
        ''' <summary>
        ''' A 50 ms WinForms timer ticks on the UI thread, and it also ticks inside a modal dialog's
        ''' message loop, so it can reach boxes that MessageBox.Show or ShowDialog are blocked on.
        ''' </summary>
        Private WithEvents _timer As New System.Windows.Forms.Timer With {.Interval = 50, .Enabled = True}
        ''' <summary>
        ''' Captions are added in the order the boxes are closed, so a test can compare them with an
        ''' exact array.
        ''' </summary>
        Public ReadOnly Captions As New List(Of String)
        ''' <summary>
        ''' Action runs on the first visible TermFormHexMessage only; the tick clears it before
        ''' calling it, so a tick that comes during the call does not run it again.
        ''' </summary>
        Public Action As Action(Of Form)
        Private Sub _timer_Tick(sender As Object, e As EventArgs) Handles _timer.Tick
            ' ToList copies OpenForms first, because closing a form changes that collection while
            ' the loop runs.
            For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                ' Message boxes are matched by the name of their form's type, so no reference to
                ' that type is needed.
                If f.GetType().Name.Contains("MessageBox") Then
                    Captions.Add(f.Text)
                    f.Close()
                ElseIf Action IsNot Nothing AndAlso TypeOf f Is TermFormHexMessage AndAlso f.Visible Then
                    Dim a = Action
                    Action = Nothing
                    a(f)
                End If
            Next
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing stops the ticks; each test holds the closer in a Using so that its timer
            ' ends with the test.
            _timer.Dispose()
        End Sub
    End Class

    Private Shared Function Find(Of T As Control)(parent As Control, name As String) As T
        ' Throws when no control has that name, and the cast throws when the control is not a T.
        Return CType(parent.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Function CallPrivate(o As Object, name As String, ParamArray args() As Object) As Object
        ' Only non-public instance methods are searched; if the name does not match, GetMethod
        ' returns Nothing and the Invoke call fails.
        Return o.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, args)
    End Function

    ''' <summary>
    ''' A TermForm past its Load, which with no COM port closes the form: the buttons are set up
    ''' as Load does, from the given buttons.txt.
    ''' </summary>
    Private Shared Function TermFormWithButtons(file As String) As TermForm
        Dim f As New TermForm()
        ' A delegate built for the same private method on the same instance compares equal to the
        ' one wired to Load, so RemoveHandler removes that handler.
        RemoveHandler f.Load, CType([Delegate].CreateDelegate(GetType(EventHandler), f, "TermForm_Load"), EventHandler)
        ' The private path is set before Show, so the two setup calls below use the test's file.
        GetType(TermForm).GetField("_buttons_file_name", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, file)
        f.Show()
        ' The two private setup steps run after Show, in this order: first the messages are
        ' loaded, then the buttons are set up.
        CallPrivate(f, "_load_btn_msg")
        CallPrivate(f, "_init_buttons")
        Return f
    End Function

    Private Shared Sub SetHexAndClick(f As Form, text As String, button As String)
        ' Text is set before the click, so the dialog's button handler sees the typed value.
        Find(Of TextBox)(f, "TextBoxHexMessage").Text = text
        Find(Of Button)(f, button).PerformClick()
    End Sub

    <Fact>
    Public Sub TermForm_WithNoComPort_SaysSoAndCloses()
        Using closer As New MessageBoxCloser()
            ' No Using here: the test expects the form to dispose itself.
            Dim f As New TermForm()
            f.Show()
            ' The box shown while the form loads is closed by the timer inside its own modal loop;
            ' DoEvents then lets the form finish closing.
            Application.DoEvents()
            Assert.Equal(New String() {"Term v1.0"}, closer.Captions.ToArray())
            Assert.True(f.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub TermFormHexMessage_NormalisesHexBytes()
        Using f As New TermFormHexMessage("old")
            ' Shown fires from inside ShowDialog once the dialog is on screen, so the test can
            ' type and click without a timer.
            AddHandler f.Shown, Sub() SetHexAndClick(f, "a 1f" & vbCrLf & vbTab & "0", "ButtonOk")
            Assert.Equal(DialogResult.OK, f.ShowDialog())
            ' Tokens a, 1f and 0, split by the space, CR LF and tab, become 0A, 1F and 00: upper
            ' case, two digits, each followed by one space.
            Assert.Equal("0A 1F 00 ", f.HexMessage)
        End Using
    End Sub

    <Fact>
    Public Sub TermFormHexMessage_RefusesATokenThatIsNotAHexByte()
        Using closer As New MessageBoxCloser(), f As New TermFormHexMessage("old")
            AddHandler f.Shown, Sub()
                                    ' 1ff has three digits, so it is not one byte and OK is
                                    ' refused.
                                    SetHexAndClick(f, "0A 1ff", "ButtonOk")
                                    ' Still open after the refusal; the box keeps what was typed.
                                    Assert.Equal("0A 1ff", Find(Of TextBox)(f, "TextBoxHexMessage").Text)
                                    Find(Of Button)(f, "ButtonCancel").PerformClick()
                                End Sub
            Assert.Equal(DialogResult.Cancel, f.ShowDialog())
            ' Cancel leaves HexMessage at the value given to the constructor.
            Assert.Equal("old", f.HexMessage)
            Assert.Equal(New String() {"Hex Message"}, closer.Captions.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub MacroButton_IsKeptInButtonsTxtAndShownByANewTermForm()
        ' A new folder for each run keeps its buttons.txt apart, and Finally deletes it even when
        ' an assert fails.
        Dim dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "termform-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(dir)
        ' Backslash, as TermForm builds the path; MONO_IOMAP=all maps it.
        Dim file As String = dir & "\buttons.txt"
        Try
            Using closer As New MessageBoxCloser(), f As TermForm = TermFormWithButtons(file)
                ' The action fills in the editor that the tool button opens, then presses OK.
                closer.Action = Sub(dlg) SetHexAndClick(dlg, "a 1f 0", "ButtonOk")
                Dim strip = Find(Of ToolStrip)(f, "ToolStrip1")
                strip.Items("TOOL_BUTTON_2").PerformClick()
                ' Clicking TOOL_BUTTON_2 writes line index 2 of the file.
                Assert.Equal("0A 1F 00 ", IO.File.ReadAllLines(IO.Path.Combine(dir, "buttons.txt"))(2))
                ' The tooltips count from 1, so slot 2 shows ALT+3 and slot 9, the tenth, shows
                ' ALT+0.
                Assert.Equal("ALT+3", strip.Items("TOOL_BUTTON_2").ToolTipText)
                Assert.Equal("ALT+0", strip.Items("TOOL_BUTTON_9").ToolTipText)
            End Using
            ' A second TermForm on the same file shows that the message was kept on disk.
            Using closer As New MessageBoxCloser(), f As TermForm = TermFormWithButtons(file)
                ' Alt+3 puts slot 2 in the hex line (it is sent only when connected).
                CallPrivate(f, "OnKeyDown", New KeyEventArgs(Keys.Alt Or Keys.D3))
                ' Alt with D3 picks slot 2, which matches its ALT+3 tooltip.
                Assert.Equal("0A 1F 00 ", Find(Of ComboBox)(f, "ComboBoxTxMsgHEX").Text)
                ' The editor opens on the stored message; Cancel keeps it.
                Dim shown As String = Nothing
                closer.Action = Sub(dlg)
                                    shown = Find(Of TextBox)(dlg, "TextBoxHexMessage").Text
                                    Find(Of Button)(dlg, "ButtonCancel").PerformClick()
                                End Sub
                Find(Of ToolStrip)(f, "ToolStrip1").Items("TOOL_BUTTON_2").PerformClick()
                Assert.Equal("0A 1F 00 ", shown)
                ' Cancel leaves the file's line as it was.
                Assert.Equal("0A 1F 00 ", IO.File.ReadAllLines(IO.Path.Combine(dir, "buttons.txt"))(2))
            End Using
        Finally
            IO.Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub Selectors_OfferBaudRatesAndNoComPort()
        Dim button As New ToolStripDropDownButton()
        ' The selector fills the drop-down with nine rates and checks the first one, 9600.
        Dim baud As New SerialBaudRateSelector(button)
        Assert.Equal("9600", baud.SelectedBaudRate)
        Assert.Equal(9, button.DropDownItems.Count)
        Assert.True(CType(button.DropDownItems(0), ToolStripMenuItem).Checked)
        baud.SelectedBaudRate = "115200"
        Assert.Equal("115200", baud.SelectedBaudRate)
        ' The button's text shows the rate after a Bps prefix, and exactly one item stays checked.
        Assert.Equal("Bps: 115200", button.Text)
        Assert.Equal(1, button.DropDownItems.Cast(Of ToolStripMenuItem).Count(Function(x) x.Checked))
        ' A rate not on the menu leaves the choice as it is.
        baud.SelectedBaudRate = "1234"
        Assert.Equal("115200", baud.SelectedBaudRate)

        Dim combo As New ComboBox()
        ' With no COM port the combo shows this message and is disabled.
        Dim port As New SerialPortNameSelector(combo)
        Assert.Equal("no com port available", combo.Text)
        Assert.False(combo.Enabled)
        port.SelectorEnabled = True
        ' Enabling is refused while there is no port: the property still reads False after True is
        ' assigned.
        Assert.False(port.SelectorEnabled)
        Dim portButton As New ToolStripDropDownButton()
        ' The drop-down button form, built with False, reports the same state.
        Dim portMenu As New SerialPortNameSelector(portButton, False)
        Assert.Equal("no com port available", portButton.Text)
        Assert.False(portMenu.SelectorEnabled)
    End Sub

    <Fact>
    Public Sub SerialPortEx_DisposedFromAContainer_LeavesTheOtherComponents()
        Using box As New System.ComponentModel.Container()
            ' The sibling is a plain Component, so its Disposed event shows whether the container
            ' disposed it together with the port.
            Dim port As New SerialPortEx(), sibling As New System.ComponentModel.Component()
            box.Add(port)
            box.Add(sibling)
            Dim siblingDisposed As Boolean = False
            AddHandler sibling.Disposed, Sub() siblingDisposed = True
            ' Disposing the port must take it out of the container and leave the sibling alone, so
            ' Components then holds only the sibling.
            port.Dispose()
            Assert.False(siblingDisposed)
            Assert.Equal(New Object() {sibling}, box.Components.Cast(Of Object).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub WindowsHelpers_RunWithoutWindows()
        ' WMI fails under Mono: the empty string says so.
        Assert.Equal("", CommonLibVB.OperatingSystem.GetArchitecture())
        ' A window whose product name cannot be read is named "".
        Dim w As New WindowsManager.WindowInfo("title", 1234, Integer.MaxValue)
        Dim windows As New WindowsManager.WindowInfoCollection From {w, New WindowsManager.WindowInfo("other", 5, Integer.MaxValue)}
        ' Both windows are named "", and the search returns w, which comes first in the list.
        Assert.Same(w, windows.FindItemByName(""))
        Assert.True(windows.ContainsName(""))
        Assert.Null(windows.FindItemByName("Product --- title [1234]"))
        Assert.False(windows.ContainsName("Product --- title [1234]"))
    End Sub

End Class
