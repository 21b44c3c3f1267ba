Imports System.Reflection
Imports ZedGraph

Public Class ZedGraphParamsTests

    ' A shown graph of "Giri" and "Inj", Inj drawn on the axis of Giri.
    Private Shared Function _graph(f As Form) As ZedGraphParams
        Dim g As New ZedGraphParams()
        f.Size = New Size(800, 500)
        f.Controls.Add(g)
        Dim giri As New ZedGraphVar(1, "1__Giri", "rpm", 0, 0, 0, 8000, Color.Red, 2) With {.TranslationText = "RPM"}
        g.GraphVars.Add(giri)
        g.GraphVars.Add(New ZedGraphVar(2, "2__Inj", "ms", 0, 0, 0, 10, Color.Blue, 2) With {.TranslationText = "GInjTime", .ReferTo = giri})
        ' SetupObjects runs after both variables are added, so the tests find two curves, 0 for
        ' Giri and 1 for Inj.
        g.SetupObjects("", "", "")
        g.Dock = DockStyle.Fill
        f.Show()
        ' Refresh draws once, so Chart.Rect and the axis positions are laid out before the tests
        ' compute click points from them.
        _zgc(g).Refresh()
        Return g
    End Function

    Private Shared Function _zgc(g As ZedGraphParams) As ZedGraphControl
        Return g.Controls.OfType(Of ZedGraphControl)().Single()
    End Function

    Private Shared Function _grid(legend As Form) As DataGridView
        ' The grid sits one level down inside the legend form: the children of each top control
        ' are searched, and Single fails unless exactly one grid is found.
        Return legend.Controls.Cast(Of Control)().SelectMany(Function(c) c.Controls.Cast(Of Control)()).OfType(Of DataGridView)().Single()
    End Function

    ' Raises a control's event through its protected On... method, as the window system does.
    Private Shared Sub _raise(c As Control, method As String, e As EventArgs)
        ' Calling the protected On method raises the event with exactly these arguments, including
        ' the double-clicks and mouse moves that have no public call.
        c.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub

    ' Hands the first open form that matches to handle, from a timer that also ticks in modal loops.
    Private Shared Function _onForm(match As Func(Of Form, Boolean), handle As Action(Of Form)) As Timer
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim found As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(match)
                               If found Is Nothing Then Return
                               ' The timer stops before handle runs, so a handler that opens its
                               ' own modal dialog is not entered again by later ticks.
                               t.Stop()
                               handle(found)
                           End Sub
        t.Start()
        ' Callers hold the timer in a Using, so it is disposed once the call that opened the form
        ' has returned.
        Return t
    End Function

    <Fact>
    Public Sub YAxisDoubleClick_LinePropertiesOkAppliesColourAndRange()
        Using f As New Form()
            Dim g As ZedGraphParams = _graph(f)
            Dim pane As GraphPane = _zgc(g).GraphPane
            ' ShowLegend builds the legend form; the test finds it as the last open
            ' ZedGraphFormLegend and hides it, so it stays built while the dialog runs.
            g.ShowLegend()
            Dim legend As ZedGraphFormLegend = Application.OpenForms.OfType(Of ZedGraphFormLegend)().Last()
            legend.Hide()
            Dim title As String = Nothing
            Using t As Timer = _onForm(Function(x) TypeOf x Is ZedGraphFormProp,
                                       Sub(d)
                                           title = d.Text
                                           ' The properties dialog is modal, so its colour, range
                                           ' and OK button are reached from the timer by control
                                           ' name.
                                           CType(d.Controls.Find("combo_curve_color", True)(0), ColorPicker.gColorComboBox).SelectedColor = Color.Lime
                                           CType(d.Controls.Find("num_yaxis_min", True)(0), NumericUpDown).Value = 100
                                           CType(d.Controls.Find("num_yaxis_max", True)(0), NumericUpDown).Value = 2000
                                           CType(d.Controls.Find("OK_Button", True)(0), Button).PerformClick()
                                       End Sub)
                ' Just left of the chart lies the axis of the first variable.
                Dim r As RectangleF = pane.Chart.Rect
                ' The point is 10 pixels out from the chart at half its height; the RPM title
                ' checked below confirms the click hit Giri's axis.
                _raise(_zgc(g), "OnDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, CInt(r.Left) - 10, CInt(r.Top + r.Height / 2), 0))
            End Using

            Assert.Equal("RPM", title)
            Assert.Equal(Color.Lime.ToArgb(), pane.CurveList(0).Color.ToArgb())
            ' OK writes the range both to the axis scale and to the variable.
            Assert.Equal({100.0, 2000.0}, {pane.YAxisList(0).Scale.Min, pane.YAxisList(0).Scale.Max})
            Assert.Equal({100D, 2000D}, {g.GraphVars(0).PlotYaxisMin, g.GraphVars(0).PlotYaxisMax})
            ' The legend, built before and hidden since, shows the new colour when it opens again.
            g.ShowLegend()
            ' The legend paints the Name cell in the curve's colour.
            Assert.Equal(Color.Lime.ToArgb(), _grid(legend).Rows(0).Cells("Name").Style.BackColor.ToArgb())
            ' The legend tests end with ForceClose so the legend form is not left open.
            legend.ForceClose()
        End Using
    End Sub

    <Fact>
    Public Sub Legend_VisHidesCurvesAndTheirAxis_ColourDoubleClickEditsTheAxisVariable()
        Using f As New Form()
            Dim g As ZedGraphParams = _graph(f)
            Dim pane As GraphPane = _zgc(g).GraphPane
            g.ShowLegend()
            Dim legend As ZedGraphFormLegend = Application.OpenForms.OfType(Of ZedGraphFormLegend)().Last()
            Dim grid As DataGridView = _grid(legend)

            ' Setting the Vis cell's value is enough to hide the curve's line, with no click
            ' involved.
            grid.Rows(0).Cells("Vis").Value = False
            Assert.False(CType(pane.CurveList(0), LineItem).Line.IsVisible)
            ' Inj is still drawn on the axis of Giri.
            Assert.True(pane.YAxisList(0).IsVisible)
            grid.Rows(1).Cells("Vis").Value = False
            ' Once both curves drawn on the axis are hidden, the axis is hidden too.
            Assert.False(pane.YAxisList(0).IsVisible)

            ' Inj's colour cell shows the colour of its axis, so a double-click there edits Giri.
            Dim title As String = Nothing
            Using t As Timer = _onForm(Function(x) TypeOf x Is ZedGraphFormProp,
                                       Sub(d)
                                           title = d.Text
                                           d.Close()
                                       End Sub)
                ' Row 1 is Inj; the double-click is raised on its Color column cell.
                _raise(grid, "OnCellDoubleClick", New DataGridViewCellEventArgs(grid.Columns("Color").Index, 1))
            End Using
            Assert.Equal("RPM", title)
            legend.ForceClose()
        End Using
    End Sub

    <Fact>
    Public Sub LegendSortedByName_KeepsEachVarsOwnSettings()
        Using f As New Form()
            Dim g As ZedGraphParams = _graph(f)
            Dim pane As GraphPane = _zgc(g).GraphPane
            g.ShowLegend()
            Dim legend As ZedGraphFormLegend = Application.OpenForms.OfType(Of ZedGraphFormLegend)().Last()
            Dim grid As DataGridView = _grid(legend)
            ' clickName raises a left click on the Name column header, with row index -1 for the
            ' header row.
            Dim clickName = Sub() _raise(grid, "OnColumnHeaderMouseClick", New DataGridViewCellMouseEventArgs(grid.Columns("Name").Index, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)))
            clickName()
            ' After one click GInjTime sorts before RPM, so row 0 no longer matches GraphVars(0).
            Assert.Equal("GInjTime", grid.Rows(0).Cells("Name").Value)
            ' Sorting leaves each variable's En flag as it was.
            Assert.Equal({True, True}, g.GraphVars.Select(Function(v) v.En).ToArray())

            ' A legend update with the same variables reaches the sorted rows of those variables.
            g.GraphVars(0).Visible = False
            g.ShowLegend()
            Assert.Equal({False, True}, pane.CurveList.Cast(Of LineItem)().Select(Function(c) c.Line.IsVisible).ToArray())

            ' Inj gets its own axis while sorted; the third click restores the order, not the axis.
            grid.Rows(0).Cells("Axis").Value = "GInjTime"
            ' Row 0 is Inj while sorted, so naming GInjTime as its axis clears Inj's ReferTo.
            Assert.Null(g.GraphVars(1).ReferTo)
            clickName()
            clickName()
            Assert.Equal("RPM", grid.Rows(0).Cells("Name").Value)
            ' With the order restored, Inj is in row 1 and its Axis cell still names itself.
            Assert.Equal("GInjTime", grid.Rows(1).Cells("Axis").Value)
            Assert.Null(g.GraphVars(1).ReferTo)
            legend.ForceClose()
        End Using
    End Sub

    <Fact>
    Public Sub MouseOnAPoint_ShowsTheTipWithNameAndValue_UnlessSuspended()
        Using f As New Form()
            Dim g As ZedGraphParams = _graph(f)
            Dim z As ZedGraphControl = _zgc(g)
            ' One sample, 1500, for Giri; Refresh lays out the point before its screen position is
            ' computed.
            g.UpdateObject(1, "1__Giri", "1500", True, DateTime.Now)
            z.Refresh()
            Dim p As PointPair = z.GraphPane.CurveList(0).Points(0)
            ' GeneralTransform turns the point's X and Y scale values into the pixel position that
            ' the mouse is moved to.
            Dim at As PointF = z.GraphPane.GeneralTransform(p.X, p.Y, CoordType.AxisXYScale)
            Dim tip As Control = g.Controls.Find("LabelTip", False)(0)

            _raise(z, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, CInt(at.X), CInt(at.Y), 0))
            Assert.True(tip.Visible)
            ' The tip text starts with the TranslationText, the value and the unit: RPM: 1500 rpm.
            Assert.StartsWith("RPM: 1500 rpm", tip.Text)
            _raise(z, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, CInt(at.X), CInt(at.Y) + 100, 0))
            ' 100 pixels below the point nothing is hit, so the tip is hidden.
            Assert.False(tip.Visible)
            g.SuspendMouseMoveEvents = True
            _raise(z, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, CInt(at.X), CInt(at.Y), 0))
            ' While SuspendMouseMoveEvents is set, a move over the same point does not bring the
            ' tip back.
            Assert.False(tip.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub Toolbar_AutoScaleHideAxesHideAllShowAllRemoveAll()
        Using f As New Form()
            Dim g As ZedGraphParams = _graph(f)
            Dim pane As GraphPane = _zgc(g).GraphPane
            Dim bar As ToolStrip = g.Controls.OfType(Of ToolStrip)().Single()
            Dim click = Sub(name As String) bar.Items(name).PerformClick()
            Dim lineVisible = Function() pane.CurveList.Cast(Of LineItem)().Select(Function(c) c.Line.IsVisible).ToArray()
            Dim axisVisible = Function() pane.YAxisList.Select(Function(a) a.IsVisible).ToArray()
            g.UpdateObject(1, "1__Giri", "1500", False, DateTime.Now)
            ' Two samples, 1500 and 2500, a second apart, give auto scale a range to fit.
            g.UpdateObject(1, "1__Giri", "2500", False, DateTime.Now.AddSeconds(1))

            click("ToolStripButtonAutoScale")
            Assert.InRange(pane.YAxisList(0).Scale.Min, 0, 1500)
            Assert.InRange(pane.YAxisList(0).Scale.Max, 2500, 7999)
            ' The fitted scale must hold both samples and end below the configured 8000, and
            ' MaxAuto stays off afterwards.
            Assert.False(pane.YAxisList(0).Scale.MaxAuto)

            click("ToolStripButtonHideAxes")
            Assert.Equal({False, False}, axisVisible())
            click("ToolStripButtonHideAxes")
            ' The second click brings back axis 0 only; axis 1 stays hidden, as it also does after
            ' ShowAll below.
            Assert.Equal({True, False}, axisVisible())

            click("ToolStripButtonHideAll")
            Assert.Equal({False, False}, lineVisible())
            Assert.Equal({False, False}, axisVisible())
            click("ToolStripButtonShowAll")
            Assert.Equal({True, True}, lineVisible())
            Assert.Equal({True, False}, axisVisible())

            Using t As Timer = _onForm(Function(x) x.Text = "Graph",
                                       Sub(box) box.Controls.OfType(Of Button)().First(Function(b) b.Text.Contains("Yes")).PerformClick())
                ' Removing everything first asks for confirmation in a box titled Graph, where the
                ' timer presses Yes.
                click("ToolStripButtonRemoveAllItems")
            End Using
            Assert.Equal(0, pane.CurveList.Count)
            Assert.Equal(0, g.GraphVars.Count)
        End Using
    End Sub

    <Fact>
    Public Sub EmptyGraph_SetsUp_AndDeletingItsOnlyVariableEmptiesItAgain()
        Using f As New Form()
            Dim g As New ZedGraphParams()
            f.Size = New Size(800, 500)
            f.Controls.Add(g)
            ' SetupObjects runs with no variables; AddObject adds the only one after the form is
            ' shown.
            g.SetupObjects("", "", "")
            g.Dock = DockStyle.Fill
            f.Show()
            g.AddObject(New ZedGraphVar(1, "1__Giri", "rpm", 0, 0, 0, 8000, Color.Red, 2) With {.TranslationText = "RPM"})
            Dim pane As GraphPane = _zgc(g).GraphPane
            _zgc(g).Refresh()
            Using t As Timer = _onForm(Function(x) TypeOf x Is ZedGraphFormProp,
                                       Sub(d)
                                           ' Deleting asks for confirmation in a box titled like
                                           ' the properties dialog, so a second timer, started
                                           ' inside the first handler, looks for a form with that
                                           ' title that is not the dialog itself.
                                           Using yes As Timer = _onForm(Function(x) x.Text = d.Text AndAlso x IsNot d,
                                                                        Sub(box) box.Controls.OfType(Of Button)().First(Function(b) b.Text.Contains("Yes")).PerformClick())
                                               ' The click blocks in the confirmation's modal loop
                                               ' until the inner timer presses Yes.
                                               CType(d.Controls.Find("btn_delete_curve", True)(0), Button).PerformClick()
                                           End Using
                                       End Sub)
                Dim r As RectangleF = pane.Chart.Rect
                _raise(_zgc(g), "OnDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, CInt(r.Left) - 10, CInt(r.Top + r.Height / 2), 0))
            End Using
            Assert.Equal(0, g.GraphVars.Count)
            Assert.Equal(0, pane.CurveList.Count)
            ' With no variable left, the Y axis is hidden.
            Assert.False(pane.YAxis.IsVisible)
        End Using
    End Sub

    <Fact>
    Public Sub Legend_VisOffWithSymbolsShown_HidesTheSymbolsToo()
        Using f As New Form()
            Dim g As ZedGraphParams = _graph(f)
            Dim curve As LineItem = CType(_zgc(g).GraphPane.CurveList(0), LineItem)
            g.Controls.OfType(Of ToolStrip)().Single().Items("ToolStripButtonShowSymbols").PerformClick()
            ' ShowSymbols draws the curve's points as circles.
            Assert.Equal(SymbolType.Circle, curve.Symbol.Type)
            g.ShowLegend()
            Dim legend As ZedGraphFormLegend = Application.OpenForms.OfType(Of ZedGraphFormLegend)().Last()
            _grid(legend).Rows(0).Cells("Vis").Value = False
            ' Hiding through Vis also sets the symbol type to None.
            Assert.Equal(SymbolType.None, curve.Symbol.Type)
            legend.ForceClose()
        End Using
    End Sub

    <Fact>
    Public Sub LegendValue_OfAnUnknownVariable_IsIgnored()
        Using f As New Form()
            Dim g As ZedGraphParams = _graph(f)
            g.ValuesInLegend = True
            g.ShowLegend()
            Dim legend As ZedGraphFormLegend = Application.OpenForms.OfType(Of ZedGraphFormLegend)().Last()
            ' Id 9 is not in the graph, so this update must change nothing and raise no error; the
            ' update for Giri then fills row 0's Value cell.
            g.UpdateLegendValue(9, "9__Other", "1")
            g.UpdateLegendValue(1, "1__Giri", "1500")
            Assert.Equal("1500", _grid(legend).Rows(0).Cells("Value").Value)
            legend.ForceClose()
        End Using
    End Sub

    <Fact>
    Public Sub TimeAxisDialog_RefusesAStartNotBelowTheEnd()
        ' Both values are 20, so the start is not below the end.
        Using d As New ZedGraphFormTimeAxis(20, 20)
            d.Show()
            Dim ok As Button = CType(d.Controls.Find("OK_Button", True)(0), Button)
            Dim refused As Boolean = False
            Using t As Timer = _onForm(Function(x) x.Text = "Graph",
                                       Sub(box)
                                           refused = True
                                           box.Close()
                                       End Sub)
                ' OK with equal values shows a box titled Graph and leaves DialogResult other than
                ' OK.
                ok.PerformClick()
            End Using
            Assert.True(refused)
            Assert.NotEqual(DialogResult.OK, d.DialogResult)

            ' Raising the end to 30 puts the start below it, and OK is accepted.
            d.NumericUpDownMax.Value = 30
            ok.PerformClick()
            Assert.Equal(DialogResult.OK, d.DialogResult)
        End Using
    End Sub

End Class
