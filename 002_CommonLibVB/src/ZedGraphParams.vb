' A Windows Forms control that plots live variables on a ZedGraph pane, giving each variable its
' own Y axis and a rolling curve. Position i in the options' GraphVars, in the pane's CurveList
' and in YAxisList all describe the same variable, and almost every method indexes all three with
' one number. Variables arrive through SetupObjects or AddObject, and samples arrive through
' UpdateObject with x in seconds since _start_date. Edits come from the property dialog, the
' legend form's events and the toolbar, and every change to axis sharing passes through
' _update_axis and then _updateAxisVisibility. SetupObjects must run first, because it creates the
' recorder that adding, sampling and clearing all call.
Imports ZedGraph

Public Class ZedGraphParams
    ''' <summary>
    ''' Passed to every property dialog as its delete permission; once HideDeleteButtons clears it,
    ''' neither the toolbar nor the dialog can remove a curve.
    ''' </summary>
    Dim _VarDeleteEnabled As Boolean = True
    Dim _VarRecorderEnabled As Boolean = True
    ''' <summary>
    ''' Forwarded to each property dialog opened later, alongside the legend form's own
    ''' DisableEnButtons call.
    ''' </summary>
    Dim _DisableEnButtons As Boolean = False

    ''' <summary>
    ''' Y axis visibility captured when "Hide axes" is switched on, one entry per axis in YAxisList
    ''' order; it is restored only while the axis count is unchanged, and _updateAxisVisibility
    ''' discards it.
    ''' </summary>
    Dim _savedYAxisVisibility As New List(Of Boolean)

    Public Sub HideEnColumn()
        _form_legend.HideEnColumn()
    End Sub

    Public Sub HideDeleteButtons()
        _VarDeleteEnabled = False
        ToolStripButtonRemoveAllItems.Enabled = False
    End Sub

    Public Sub DisableEnButtons()
        _DisableEnButtons = True
        _form_legend.DisableEnButtons()
    End Sub

    Public Sub HideRecorderButtons()
        _VarRecorderEnabled = False
        ToolStripButtonStartRecorder.Enabled = False
    End Sub

    Public Sub ShowOpenDocumentButton()
        ToolStripButtonOpenDocument.Visible = True
    End Sub

    Public Event OpenDocPressed()
    Private Sub ToolStripButtonOpenDocument_Click(sender As Object, e As EventArgs) Handles ToolStripButtonOpenDocument.Click
        RaiseEvent OpenDocPressed()
    End Sub

    ''' <summary>
    ''' Snapshot of a variable's plot settings, copied at construction, so handlers see the values
    ''' as they were when the event was raised.
    ''' </summary>
    Public Class GraphVarUpdatedEventArgs
        Inherits EventArgs

        Public Property GroupId As Integer
        Public Property Name As String
        Public Property PlotYaxisMin As Decimal = 0
        Public Property PlotYaxisMax As Decimal = 0
        Public Property PlotColor As Color = Color.White
        Public Property PlotWidth As Single = 2

        Public Sub New(ByVal v As ZedGraphVar)
            GroupId = v.GroupId
            Name = v.Name
            PlotYaxisMin = v.PlotYaxisMin
            PlotYaxisMax = v.PlotYaxisMax
            PlotColor = v.PlotColor
            PlotWidth = v.PlotWidth
        End Sub
    End Class

    ''' <summary>
    ''' Raised after a variable is plotted by _add_plot and after an accepted property edit that did
    ''' not delete the curve.
    ''' </summary>
    Public Event GraphVarUpdated(ByVal sender As Object, ByVal e As GraphVarUpdatedEventArgs)

    Public Class GraphVarRemovedEventArgs
        Inherits EventArgs

        Public Property GroupId As Integer
        Public Property Name As String

        Public Sub New(ByVal v As ZedGraphVar)
            GroupId = v.GroupId
            Name = v.Name
        End Sub
    End Class

    ''' <summary>
    ''' Raised before the variable leaves GraphVars, which is why the args can still be built from
    ''' GraphVars(index).
    ''' </summary>
    Public Event GraphVarRemoved(ByVal sender As Object, ByVal e As GraphVarRemovedEventArgs)

    Public Event DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)

    ''' <summary>
    ''' Capacity of each curve's RollingPointPairList; once 30000 points are held, each new sample
    ''' replaces the oldest one.
    ''' </summary>
    Private Const _POINT_PAIR As Integer = 30000

    ''' <summary>
    ''' The legend is a separate form whose VisChanged, EnChanged, AxisChanged and
    ''' LegendNameDoubleClick events are handled further down.
    ''' </summary>
    Dim WithEvents _form_legend As New ZedGraphFormLegend
    Dim _recorder As ZedGraphRecorder
    Dim _options As New ZedGraphOptions
    ''' <summary>
    ''' Origin of the time axis: UpdateObject plots each sample at the number of seconds elapsed
    ''' since this moment, and RecorderStart resets it.
    ''' </summary>
    Dim _start_date As DateTime = DateTime.Now

    Dim _SuspendMouseMoveEvents As Boolean = False

    ''' <summary>
    ''' Shared defaults used by every instance; the single Fill object is assigned to the pane,
    ''' chart, legend and fonts alike.
    ''' </summary>
    Private Shared _default_zedfont As New Font("Microsoft Sans Serif", 11, FontStyle.Regular, GraphicsUnit.Point)
    Private Shared _default_zedfill_color1 As Color = Color.Black
    Private Shared _default_zedfill_color2 As Color = Color.Black
    Private Shared _default_zedfill As New Fill(_default_zedfill_color1, _default_zedfill_color2, 45)
    Private Shared _default_zedsymboltype As SymbolType = SymbolType.Circle

    Public ReadOnly Property GraphVars As ZedGraphVarCollection
        Get
            Return _options.GraphVars
        End Get
    End Property

    Public ReadOnly Property Options As ZedGraphOptions
        Get
            Return _options
        End Get
    End Property

    ''' <summary>
    ''' Styles the pane into its empty state. With is_refresh True it restyles the existing pane
    ''' after every curve has gone; with False it builds a new pane for first setup. The same
    ''' FontSpec instance is assigned to the title, the X axis title, the X scale and the legend, so
    ''' the repeated Fill assignments all land on one object.
    ''' </summary>
    Private Sub _zedgraph_init(ByVal is_refresh As Boolean)
        Dim font_color As Color = Color.DarkGray

        Dim font As New FontSpec(_default_zedfont.FontFamily.Name, _default_zedfont.Size, font_color, _default_zedfont.Bold, _default_zedfont.Italic, _default_zedfont.Underline)
        Dim pane As GraphPane

        If is_refresh Then
            pane = _zedgraph.GraphPane
        Else
            pane = New GraphPane
        End If

        pane.Border.IsVisible = False
        pane.Fill = _default_zedfill

        ' The title doubles as a drop hint on the empty pane; _add_plot hides it once the first
        ' curve is added.
        pane.Title.Text = "drop something here..."
        pane.Title.IsVisible = True
        pane.Title.FontSpec = font
        pane.Title.FontSpec.Fill = _default_zedfill

        pane.XAxis.Title.Text = "Time, Seconds"
        ' Default 50-second window, the same one RecorderStart restores.
        pane.XAxis.Scale.Min = 0
        pane.XAxis.Scale.Max = 50
        pane.XAxis.IsVisible = True
        pane.XAxis.MajorGrid.IsVisible = True
        pane.XAxis.MinorGrid.IsVisible = False
        pane.XAxis.Title.FontSpec = font
        pane.XAxis.Title.FontSpec.Fill = _default_zedfill
        pane.XAxis.Scale.FontSpec = font
        pane.XAxis.Scale.FontSpec.Fill = _default_zedfill
        pane.XAxis.Color = font_color
        pane.XAxis.MajorGrid.Color = font_color
        pane.XAxis.MinorGrid.Color = font_color
        pane.XAxis.MajorTic.Color = font_color
        pane.XAxis.MinorTic.Color = font_color

        ' Keeps one hidden placeholder Y axis so pane.YAxis is never Nothing on an empty pane;
        ' _add_plot clears it before the first real axis is added.
        If pane.YAxis Is Nothing Then
            pane.YAxisList.Add(New YAxis)
        End If

        pane.YAxis.IsVisible = False
        If Not pane.Y2Axis Is Nothing Then
            pane.Y2Axis.IsVisible = False
        End If

        pane.Chart.Fill = _default_zedfill
        pane.Chart.Border.Color = font_color
        pane.Chart.Border.IsVisible = True
        pane.IsFontsScaled = False

        pane.Legend.IsVisible = False
        pane.Legend.FontSpec = font
        pane.Legend.Fill = _default_zedfill
        pane.Legend.IsHStack = False

        _zedgraph.BorderStyle = BorderStyle.None
        _zedgraph.Margin = New Padding(0)
        _zedgraph.Padding = New Padding(0)
        _zedgraph.TabIndex = 0
        _zedgraph.BackColor = Color.Black
        _zedgraph.AllowDrop = True
        _zedgraph.Dock = DockStyle.Fill
        _zedgraph.GraphPane = pane
    End Sub

    Public Sub New()
        InitializeComponent()
        AddHandler _zedgraph.MouseMove, AddressOf _zedgraph_MouseMove
    End Sub

    ''' <summary>
    ''' AxisChange recalculates the scales; any exception it throws is caught, so the control is
    ''' still invalidated and repainted.
    ''' </summary>
    Public Sub Redraw()
        Try
            _zedgraph.AxisChange()
        Catch ex As Exception

        End Try
        _zedgraph.Invalidate()
    End Sub

    ''' <summary>
    ''' While True, the hover tip is neither updated nor hidden by mouse moves.
    ''' </summary>
    Public Property SuspendMouseMoveEvents As Boolean
        Get
            Return _SuspendMouseMoveEvents
        End Get
        Set(ByVal value As Boolean)
            _SuspendMouseMoveEvents = value
        End Set
    End Property

    ''' <summary>
    ''' The tip follows the mouse and shows the name, value and time of the nearest point of a
    ''' visible curve; away from every point it is hidden.
    ''' </summary>
    Private Sub _zedgraph_MouseMove(sender As Object, e As MouseEventArgs)
        If _SuspendMouseMoveEvents Then Return

        Dim curve As CurveItem = Nothing
        Dim i As Integer
        ' FindNearestPoint fails when no point lies close to the cursor. Hidden curves are skipped
        ' as well, so the tip never reports a value the user cannot see. The cast assumes every
        ' curve is a LineItem, as _graph_add_curve creates them.
        If Not _zedgraph.GraphPane.FindNearestPoint(e.Location, curve, i) OrElse Not CType(curve, LineItem).Line.IsVisible Then
            LabelTip.Visible = False
            Return
        End If

        ' Maps the curve to its variable by position, relying on CurveList and GraphVars staying
        ' aligned.
        Dim g As ZedGraphVar = _options.GraphVars(_zedgraph.GraphPane.CurveList.IndexOf(curve))
        Dim p As PointPair = curve.Points(i)
        ' The translation text is preferred over the name. For example, name "T1", value 23.45678,
        ' unit "C" and x 12.3 give "T1: 23.457 C" on the first line and "12.30 s" on the second.
        LabelTip.Text = String.Format("{0}: {1:0.###} {2}{3}{4:0.00} s", If(g.TranslationText <> "", g.TranslationText, g.Name), p.Y, g.Unit, vbCrLf, p.X)
        ' Near the right edge the tip goes left of the cursor, so it stays inside the graph.
        LabelTip.Location = New Point(_zedgraph.Left + Math.Min(e.X + 15, _zedgraph.Width - LabelTip.Width),
                                      _zedgraph.Top + Math.Min(e.Y + 15, _zedgraph.Height - LabelTip.Height))
        LabelTip.Visible = True
        LabelTip.BringToFront()
    End Sub

    Private Sub _zedgraph_MouseLeave(sender As Object, e As EventArgs) Handles _zedgraph.MouseLeave
        LabelTip.Visible = False
    End Sub

    ''' <summary>
    ''' Only text drops are accepted. The drop itself is passed to the host through the DragDrop
    ''' event, which decides what to add.
    ''' </summary>
    Private Sub _zedgraph_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles _zedgraph.DragEnter
        If e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub _zedgraph_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles _zedgraph.DragDrop
        RaiseEvent DragDrop(Me, e)
    End Sub

    ''' <summary>
    ''' Only a double-click that hits a Y axis opens the property dialog. Index is that axis's
    ''' position in YAxisList and is used as the variable index. MousePosition is in screen
    ''' coordinates, so the dialog appears 10 pixels down and right of the cursor.
    ''' </summary>
    Private Sub _zedgraph_DoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles _zedgraph.DoubleClick
        Dim zedgraph As ZedGraphControl = DirectCast(sender, ZedGraphControl)
        Dim nearest_object As Object = New Object

        Dim index As Integer
        Using g As Graphics = zedgraph.CreateGraphics
            zedgraph.GraphPane.FindNearestObject(e.Location, g, nearest_object, index)
        End Using

        If TypeOf nearest_object Is YAxis Then
            Dim p As Point = MousePosition()
            p.X = p.X + 10
            p.Y = p.Y + 10

            _modify_axis_prop(index, p)
        End If
    End Sub

    ''' <summary>
    ''' Opens the property dialog for the variable at index and applies the result to the axis, the
    ''' curve and the GraphVars entry at that same index. Cancelling changes nothing. Accepting
    ''' either deletes the variable or copies back the scale, colour, width, visibility and enable
    ''' flag, then refreshes the legend and the axis mapping.
    ''' </summary>
    Private Sub _modify_axis_prop(ByVal index As Integer, ByVal position As Point)
        Dim pane As GraphPane = _zedgraph.GraphPane
        Dim axis As Axis = pane.YAxisList(index)
        Dim curve As LineItem = CType(pane.CurveList(index), LineItem)
        ' The IsMultiAxis result is handed to the dialog together with the delete and enable
        ' permissions.
        Dim dialog As New ZedGraphFormProp(CType(axis, YAxis), curve, _options.GraphVars.IsMultiAxis(index), position, _VarDeleteEnabled, _DisableEnButtons)

        dialog.SetPropEnabled(_options.GraphVars(index).En)
        dialog.Text = _options.GraphVars(index).TranslationText

        If Not dialog.ShowDialog() = DialogResult.OK Then Return

        If dialog.DeleteCurve Then
            ' Axis, curve and variable are removed at the same index so the three lists stay
            ' aligned.
            pane.YAxisList.RemoveAt(index)
            pane.CurveList.RemoveAt(index)

            RaiseEvent GraphVarRemoved(Me, New GraphVarRemovedEventArgs(_options.GraphVars(index)))

            _options.GraphVars.RemoveAt(index)
            ' Removal shifts every later axis down by one, so each curve is first pointed back at
            ' its own axis. The final _update_axis then restores the sharing from ReferTo, and any
            ' variable whose ReferTo was the deleted one gets -1 there and has its reference
            ' cleared.
            Dim tmp_curve_index As Integer = 0
            For Each c As CurveItem In pane.CurveList
                c.YAxisIndex = tmp_curve_index
                tmp_curve_index = tmp_curve_index + 1
            Next

            _recorder.RecorderUpdate(True)

            ' Removing the last curve returns the pane to its styled empty state, with the drop
            ' hint and placeholder axis, and refits the control to its parent.
            If pane.CurveList.Count = 0 Then
                _zedgraph_init(True)
                Me.Size = Me.Parent.Size
                Redraw()
            End If
        Else
            axis.Scale.Min = dialog.YAxis.Scale.Min
            axis.Scale.Max = dialog.YAxis.Scale.Max
            axis.Scale.FontSpec.FontColor = dialog.YAxis.Scale.FontSpec.FontColor

            ' The colour chosen for the axis labels becomes the curve colour and the variable's
            ' PlotColor, so axis and line always match.
            pane.CurveList(index).Color = axis.Scale.FontSpec.FontColor
            curve.Line.Width = dialog.LineItem.Line.Width
            curve.Line.IsVisible = dialog.LineItem.Line.IsVisible
            _options.GraphVars(index).En = dialog.IsEn()
            _options.GraphVars(index).Visible = dialog.LineItem.Line.IsVisible
            ' A circle symbol is drawn only when the line is visible and "Show symbols" is
            ' checked; in every other case the symbol is removed.
            If curve.Line.IsVisible = True Then
                If ToolStripButtonShowSymbols.Checked Then
                    curve.Symbol.Type = SymbolType.Circle
                    curve.Symbol.Fill.Type = FillType.Solid
                Else
                    curve.Symbol.Type = SymbolType.None
                    curve.Symbol.Fill.Type = FillType.Solid
                End If
            Else
                curve.Symbol.Type = SymbolType.None
                curve.Symbol.Fill.Type = FillType.Solid
            End If

            _options.GraphVars(index).PlotColor = axis.Scale.FontSpec.FontColor
            ' The legend is keyed by LegendText, so its colour swatch follows the new PlotColor.
            _form_legend.UpdateLegendColor(_options.GraphVars(index).LegendText, _options.GraphVars(index).PlotColor)
            _options.GraphVars(index).PlotWidth = curve.Line.Width
            ' The accepted scale is stored in the variable as Decimal so it survives SaveOptions
            ' and is reused by _graph_add_y_axis.
            _options.GraphVars(index).PlotYaxisMin = CDec(axis.Scale.Min)
            _options.GraphVars(index).PlotYaxisMax = CDec(axis.Scale.Max)

            RaiseEvent GraphVarUpdated(Me, New GraphVarUpdatedEventArgs(_options.GraphVars(index)))
        End If

        If (_form_legend.Visible) Then
            _form_legend.UpdateLegend(_options.GraphVars)
        End If

        _update_axis()
    End Sub

    ''' <summary>
    ''' Appends an axis and a curve for v at the end of the pane. The caller must already have
    ''' placed v at the end of GraphVars so the new positions line up with it.
    ''' </summary>
    Private Sub _add_plot(ByVal v As ZedGraphVar)
        If v Is Nothing Then Return

        _recorder.RecorderUpdate(True)
        ' On the first curve the drop hint and the placeholder axis are removed, so the new axis
        ' lands at index 0 next to variable 0.
        If _zedgraph.GraphPane.CurveList.Count = 0 Then
            _zedgraph.GraphPane.Title.IsVisible = False
            _zedgraph.GraphPane.YAxisList.Clear()
        End If

        _graph_add_y_axis(v.PlotColor, v.PlotYaxisMin, v.PlotYaxisMax)
        _graph_add_curve(v.LegendText, v.PlotColor, v.PlotWidth)
        Redraw()

        If _form_legend.Visible Then
            _form_legend.UpdateLegend(_options.GraphVars)
        End If

        RaiseEvent GraphVarUpdated(Me, New GraphVarUpdatedEventArgs(v))
    End Sub

    ''' <summary>
    ''' Builds one Y axis coloured by the variable's plot colour and appends it to YAxisList. Grid
    ''' lines are turned off because several such axes share one chart.
    ''' </summary>
    Private Sub _graph_add_y_axis(ByVal axis_scale_color As Color, ByVal axis_min As Decimal, ByVal axis_max As Decimal)
        Dim y_axis As New YAxis
        Dim font_color As Color = Color.DarkGray
        Dim font As New FontSpec(_default_zedfont.FontFamily.Name, _default_zedfont.Size, axis_scale_color, _default_zedfont.Bold, _default_zedfont.Italic, _default_zedfont.Underline)
        y_axis.IsVisible = True
        y_axis.Color = font_color

        y_axis.MajorGrid.IsZeroLine = False

        y_axis.MajorGrid.IsVisible = False
        y_axis.MinorGrid.IsVisible = False
        y_axis.MajorTic.Color = font_color
        y_axis.MajorTic.IsOpposite = False
        y_axis.MinorTic.Color = font_color
        y_axis.MinorTic.IsOpposite = False

        y_axis.Title.Text = ""
        y_axis.Title.FontSpec = font
        y_axis.Title.FontSpec.Angle = 180
        y_axis.Title.FontSpec.Fill = _default_zedfill
        y_axis.Scale.FontSpec = font
        y_axis.Scale.FontSpec.Fill = _default_zedfill
        y_axis.Scale.FontSpec.Angle = 180


        ' The stored min and max are applied after auto-scaling is switched on for both ends of
        ' the scale.
        y_axis.Scale.MinAuto = True
        y_axis.Scale.MaxAuto = True
        y_axis.Scale.Min = Convert.ToDouble(axis_min)
        y_axis.Scale.Max = Convert.ToDouble(axis_max)

        y_axis.IsAxisSegmentVisible = True

        _zedgraph.GraphPane.YAxisList.Add(y_axis)
    End Sub

    ''' <summary>
    ''' The curve is tied to the last axis in YAxisList, which only works when _graph_add_y_axis ran
    ''' immediately before. Its points live in a rolling buffer capped at _POINT_PAIR.
    ''' </summary>
    Private Sub _graph_add_curve(ByVal curve_label As String, ByVal curve_color As Color, ByVal curve_width As Single)
        Dim pane As GraphPane = _zedgraph.GraphPane
        Dim point_pair As New RollingPointPairList(_POINT_PAIR)
        Dim symbol_type As SymbolType = SymbolType.None
        Dim curve As LineItem = pane.AddCurve(curve_label, point_pair, curve_color, symbol_type)
        curve.Line.Width = curve_width
        curve.YAxisIndex = pane.YAxisList.Count - 1

    End Sub

    ''' <summary>
    ''' Reapplies axis sharing from each variable's ReferTo. A variable that refers to another draws
    ''' its curve on that variable's axis and hides its own axis. For example, with A, B, C and
    ''' C.ReferTo = A, curve 2 gets YAxisIndex 0 and axis 2 is hidden. A reference to a variable no
    ''' longer in GraphVars is cleared.
    ''' </summary>
    Private Sub _update_axis()
        Dim pane As GraphPane = _zedgraph.GraphPane
        Dim tmp_index As Integer = 0
        For Each g As ZedGraphVar In _options.GraphVars
            If Not g.ReferTo Is Nothing Then
                Dim ref_index As Integer = _options.GraphVars.IndexOf(g.ReferTo)

                If ref_index = -1 Then
                    g.ReferTo = Nothing
                    pane.YAxisList(tmp_index).IsVisible = True
                    pane.CurveList(tmp_index).YAxisIndex = tmp_index
                Else
                    pane.YAxisList(tmp_index).IsVisible = False
                    pane.CurveList(tmp_index).YAxisIndex = ref_index
                End If
            Else
                pane.YAxisList(tmp_index).IsVisible = True
                pane.CurveList(tmp_index).YAxisIndex = tmp_index
            End If

            tmp_index = tmp_index + 1
        Next

        ' The visibility set above is a first pass; _updateAxisVisibility then decides it from
        ' curve visibility.
        _updateAxisVisibility()
        Redraw()
    End Sub

    ''' <summary>
    ''' The legend identifies variables by legend name; an unknown name is ignored.
    ''' </summary>
    Private Sub _form_legend_VisChanged(ByVal legend_name As String, ByVal v As Boolean) Handles _form_legend.VisChanged
        Dim index As Integer = _options.GraphVars.IndexOf(legend_name)
        If index = -1 Then Return

        _options.GraphVars(index).Visible = v
        Dim curve As LineItem = CType(_zedgraph.GraphPane.CurveList(index), LineItem)
        curve.Line.IsVisible = v

        ' Symbol handling follows the same rule as the property dialog: circles only on visible
        ' lines while "Show symbols" is checked.
        If ToolStripButtonShowSymbols.Checked Then
            If curve.Line.IsVisible = True Then
                curve.Symbol.Type = SymbolType.Circle
                curve.Symbol.Fill.Type = FillType.Solid
            Else
                curve.Symbol.Type = SymbolType.None
            End If
        Else
            curve.Symbol.Type = SymbolType.None
            curve.Symbol.Fill.Type = FillType.Solid
        End If

        _updateAxisVisibility()
        Redraw()
    End Sub

    ''' <summary>
    ''' Recomputes which Y axes are shown. Any recomputation cancels "Hide axes" and drops its saved
    ''' snapshot, since that snapshot would no longer match.
    ''' </summary>
    Private Sub _updateAxisVisibility()
        If ToolStripButtonHideAxes.Checked Then
            ToolStripButtonHideAxes.Checked = False
            ToolStripButtonHideAxes.Text = "Hide axes"
            _savedYAxisVisibility.Clear()
        End If

        Dim pane As GraphPane = _zedgraph.GraphPane
        ' An axis counts as used when at least one visible variable's curve points at it, so it is
        ' checked against every curve, shared ones included.
        For Each a As YAxis In pane.YAxisList
            Dim a_visible As Boolean = False
            For i As Integer = 0 To pane.CurveList.Count - 1
                Dim g As ZedGraphVar = _options.GraphVars(i)
                If pane.CurveList(i).YAxisIndex = pane.YAxisList.IndexOf(a) Then
                    If g.Visible Then
                        a_visible = True
                        Exit For
                    End If
                End If
            Next

            ' An axis is shown only if its own variable shares no other axis and at least one
            ' visible curve is plotted on it. The placeholder axis of an empty pane has no variable
            ' and stays hidden.
            If pane.YAxisList.IndexOf(a) < _options.GraphVars.Count AndAlso _options.GraphVars.Item(pane.YAxisList.IndexOf(a)).ReferTo Is Nothing Then
                a.IsVisible = a_visible
            Else
                a.IsVisible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only stores the enable flag on the variable; nothing on the pane changes.
    ''' </summary>
    Private Sub _form_legend_EnChanged(ByVal legend_name As String, ByVal v As Boolean) Handles _form_legend.EnChanged
        Dim index As Integer = _options.GraphVars.IndexOf(legend_name)
        If index = -1 Then Return

        _options.GraphVars(index).En = v
    End Sub

    Private Sub _form_legend_LegendNameDoubleClick(ByVal legend_name As String, ByVal position As System.Drawing.Point) Handles _form_legend.LegendNameDoubleClick
        Dim index As Integer = _options.GraphVars.IndexOf(legend_name)
        If index = -1 Then Return

        _modify_axis_prop(index, position)
    End Sub

    ''' <summary>
    ''' new_axis_legend_index is a GraphVars position. Choosing the variable's own entry makes it
    ''' use its own axis again. Choosing any other entry makes the variable share that entry's axis,
    ''' and _update_axis then applies the change.
    ''' </summary>
    Private Sub _form_legend_AxisChanged(ByVal legend_name As String, ByVal new_axis_legend_index As Integer) Handles _form_legend.AxisChanged
        Dim ref_axis_var As ZedGraphVar = _options.GraphVars(new_axis_legend_index)

        If legend_name = ref_axis_var.LegendText Then
            Dim index As Integer = _options.GraphVars.IndexOf(legend_name)
            If index = -1 Then Return

            _options.GraphVars(index).ReferTo = Nothing
        Else
            Dim index As Integer = new_axis_legend_index
            If index = -1 Then Return
            Dim ref_axis As ZedGraphVar = _options.GraphVars(index)

            index = _options.GraphVars.IndexOf(legend_name)
            If index = -1 Then Return

            _options.GraphVars(index).ReferTo = ref_axis
        End If

        _update_axis()
    End Sub

    ''' <summary>
    ''' Replaces the whole options object, including GraphVars. Plots are built from GraphVars in
    ''' SetupObjects, so loading must come before that call to be shown.
    ''' </summary>
    Public Sub LoadOptions(ByVal p_nome_file As String)
        _options = ZedGraphOptions.Load(p_nome_file)
    End Sub

    Public Sub SaveOptions(ByVal p_nome_file As String)
        ZedGraphOptions.Save(p_nome_file, _options)
    End Sub

    Public Sub ChangeRecorderTempFolder(ByVal temp_folder As String)
        _recorder.ChangeTempFolder(temp_folder)
    End Sub

    ''' <summary>
    ''' The order matters here. The pane is styled first, then the recorder is created because
    ''' _add_plot uses it, then a plot is added for each stored variable and its saved visibility is
    ''' applied. Finally the axes are resolved and the control is sized to its parent, so a parent
    ''' must already be set.
    ''' </summary>
    Public Sub SetupObjects(ByVal temp_folder As String, ByVal save_folder As String, ByVal base_prefix_filename As String)
        _zedgraph_init(False)
        Redraw()
        _recorder = New ZedGraphRecorder(GraphVars, _zedgraph, temp_folder, save_folder, base_prefix_filename)

        For Each g As ZedGraphVar In GraphVars
            _add_plot(g)
        Next

        For Each g As ZedGraphVar In GraphVars
            ' The curve is found by legend text, which matches the position the previous loop gave
            ' this variable.
            Dim index As Integer = _options.GraphVars.IndexOf(g.LegendText)

            If index <> -1 Then
                Dim curve As LineItem = CType(_zedgraph.GraphPane.CurveList(index), LineItem)
                curve.Line.IsVisible = g.Visible
            End If
        Next

        _update_axis()
        Me.Size = Me.Parent.Size
    End Sub

    Public Sub AddObject(ByVal v As ZedGraphVar)
        ' Adding continues while 24 or fewer variables exist. With 24 a 25th is added, and with 25
        ' the message is shown and nothing changes.
        If _options.GraphVars.Count > 24 Then
            MsgBox("Too many items!", MsgBoxStyle.Information, "")
            Return
        End If

        _options.GraphVars.Add(v, True)
        _add_plot(v)
        _update_axis()
    End Sub

    ''' <summary>
    ''' Swaps in a complete point list for the curve, without redrawing, moving the time window or
    ''' notifying the recorder.
    ''' </summary>
    Public Sub UpdateObject(ByVal p_group_id As Integer, ByVal p_name As String, ByVal list As ZedGraph.PointPairList)
        Dim index As Integer = _options.GraphVars.IndexOf(p_group_id, p_name)
        If index = -1 Then Return

        Dim curve As CurveItem = _zedgraph.GraphPane.CurveList(index)
        If curve Is Nothing Then Return
        curve.Points = list

    End Sub

    Public Sub UpdateObject(ByVal p_group_id As Integer, ByVal p_name As String, ByVal p_value As String, Optional ByVal p_redraw As Boolean = True)
        UpdateObject(p_group_id, p_name, p_value, p_redraw, DateTime.Now)
    End Sub

    ''' <summary>
    ''' The sample is plotted at the seconds elapsed since _start_date. CDbl parses p_value with the
    ''' current culture and throws on non-numeric text.
    ''' </summary>
    Public Sub UpdateObject(ByVal p_group_id As Integer, ByVal p_name As String, ByVal p_value As String, ByVal p_redraw As Boolean, ByVal current_date As DateTime)
        Dim index As Integer = _options.GraphVars.IndexOf(p_group_id, p_name)
        If index = -1 Then Return

        Dim curve As CurveItem = _zedgraph.GraphPane.CurveList(index)
        If curve Is Nothing Then Return
        Dim list As IPointListEdit = curve.Points
        If list Is Nothing Then Return

        Dim diff As TimeSpan = current_date.Subtract(_start_date)
        Dim new_x As Double = diff.TotalSeconds

        list.Add(new_x, CDbl(p_value))

        Dim xScale As Scale = _zedgraph.GraphPane.XAxis.Scale
        ' The window scrolls with new data and keeps its width. For example, with 0 to 50 and a
        ' sample at 53.2 s, the new window runs from 3.2 to 53.2.
        If new_x > xScale.Max Then
            Dim curr_range As Double = xScale.Max - xScale.Min
            xScale.Max = new_x
            xScale.Min = xScale.Max - curr_range
        End If

        ' Passing False lets a caller update several variables and redraw once at the end.
        If p_redraw Then Redraw()

        ' Called with False for each sample, while adding or removing curves calls it with True.
        _recorder.RecorderUpdate(False)
    End Sub

    ''' <summary>
    ''' Does nothing unless the legend shows its value column; the variable is looked up by group
    ''' and name and its legend row is addressed by LegendText.
    ''' </summary>
    Public Sub UpdateLegendValue(ByVal p_group_id As Integer, ByVal p_name As String, ByVal p_value As String)
        If Not _form_legend.ShowValueColumn Then
            Return
        End If

        Dim index As Integer = _options.GraphVars.IndexOf(p_group_id, p_name)
        If index = -1 Then Return
        Dim g As ZedGraphVar = _options.GraphVars(index)

        _form_legend.UpdateLabelValue(g.LegendText, p_value)
    End Sub

    ''' <summary>
    ''' Here p_name must already be a legend text, since it goes to the legend unchanged.
    ''' </summary>
    Public Sub UpdateLegendValue(ByVal p_name As String, ByVal p_value As String)
        If Not _form_legend.ShowValueColumn Then
            Return
        End If

        _form_legend.UpdateLabelValue(p_name, p_value)
    End Sub

    ''' <summary>
    ''' The legend is a separate form, so it is disposed explicitly before the control itself.
    ''' </summary>
    Public Overloads Sub Dispose()
        _form_legend.Dispose()
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Starts a fresh run: all points are cleared, the 0 to 50 s window is restored and the time
    ''' origin is reset, so new samples begin near x = 0.
    ''' </summary>
    Public Sub RecorderStart()
        For Each c As CurveItem In _zedgraph.GraphPane.CurveList
            c.Clear()
        Next

        _zedgraph.GraphPane.XAxis.Scale.Min = 0
        _zedgraph.GraphPane.XAxis.Scale.Max = 50

        _recorder.RecorderStart()
        _start_date = DateTime.Now
        ToolStripButtonStartRecorder.Image = ImageListMain.Images.Item("StopRecorder2")
        ToolStripButtonStartRecorder.Text = "Stop recorder"
    End Sub

    Public Function IsRecorderStarted() As Boolean
        Return _recorder.IsStarted
    End Function

    Public Sub RecorderStop()
        _recorder.RecorderStop()
        ToolStripButtonStartRecorder.Image = ImageListMain.Images.Item("StartRecorder")
        ToolStripButtonStartRecorder.Text = "Start recorder"
    End Sub

    ''' <summary>
    ''' Shows the legend only when there are variables, applying the ValuesInLegend setting and
    ''' current rows first.
    ''' </summary>
    Public Sub ShowLegend()
        If _options.HasGraphVars Then
            _form_legend.ShowValueColumn = ValuesInLegend
            _form_legend.UpdateLegend(_options.GraphVars)
            _form_legend.Show()
        End If
    End Sub

    ''' <summary>
    ''' Removes position 0 until the pane is empty, raising GraphVarRemoved for each variable in
    ''' order and renumbering the remaining curves each time. The pane is then restyled to its empty
    ''' state.
    ''' </summary>
    Public Sub ClearPlots()
        If _form_legend.Visible Then
            _form_legend.Hide()
        End If

        While _zedgraph.GraphPane.CurveList.Count > 0
            Dim index As Integer = 0
            _zedgraph.GraphPane.YAxisList.RemoveAt(index)
            _zedgraph.GraphPane.CurveList.RemoveAt(index)

            RaiseEvent GraphVarRemoved(Me, New GraphVarRemovedEventArgs(_options.GraphVars(index)))

            _options.GraphVars.RemoveAt(index)
            Dim tmp_curve_index As Integer = 0
            For Each c As ZedGraph.CurveItem In _zedgraph.GraphPane.CurveList
                c.YAxisIndex = tmp_curve_index
                tmp_curve_index = tmp_curve_index + 1
            Next
        End While

        _recorder.RecorderUpdate(True)

        _zedgraph_init(True)
        Me.Size = Me.Parent.Size
        Redraw()
    End Sub

    Private Sub ToolStripButtonStartRecorder_Click(sender As Object, e As EventArgs) Handles ToolStripButtonStartRecorder.Click
        If _recorder.IsStarted Then
            RecorderStop()
        Else
            RecorderStart()
        End If
    End Sub

    ''' <summary>
    ''' One-shot fit: auto-scaling is switched on only for the Redraw that computes the ranges, then
    ''' off again. Later redraws and scrolling keep the fitted ranges instead of refitting.
    ''' </summary>
    Private Sub ToolStripButtonAutoScale_Click(sender As Object, e As EventArgs) Handles ToolStripButtonAutoScale.Click
        Dim pane As GraphPane = _zedgraph.GraphPane

        pane.XAxis.Scale.MinAuto = True
        pane.XAxis.Scale.MaxAuto = True

        For i As Integer = 0 To pane.YAxisList.Count - 1
            Dim tmp_axis As Axis = pane.YAxisList(i)
            tmp_axis.Scale.MinAuto = True
            tmp_axis.Scale.MaxAuto = True
        Next
        Redraw()

        pane.XAxis.Scale.MinAuto = False
        pane.XAxis.Scale.MaxAuto = False

        For i As Integer = 0 To pane.YAxisList.Count - 1
            Dim tmp_axis As Axis = pane.YAxisList(i)
            tmp_axis.Scale.MinAuto = False
            tmp_axis.Scale.MaxAuto = False
        Next
    End Sub

    ''' <summary>
    ''' Makes every curve and variable visible, re-adds symbols if enabled, then refreshes the
    ''' legend and the axes.
    ''' </summary>
    Private Sub ToolStripButtonShowAll_Click(sender As Object, e As EventArgs) Handles ToolStripButtonShowAll.Click
        Dim pane As GraphPane = _zedgraph.GraphPane
        Dim tmp_index As Integer = 0

        For Each c As CurveItem In pane.CurveList
            Dim line As LineItem = CType(c, LineItem)
            line.Line.IsVisible = True
            If ToolStripButtonShowSymbols.Checked Then
                line.Symbol.Type = SymbolType.Circle
                line.Symbol.Fill.Type = FillType.Solid
            Else
                line.Symbol.Type = SymbolType.None
                line.Symbol.Fill.Type = FillType.Solid
            End If

            _options.GraphVars(tmp_index).Visible = True
            tmp_index = tmp_index + 1
        Next

        _form_legend.UpdateLegend(_options.GraphVars)
        _updateAxisVisibility()
        Redraw()
    End Sub

    ''' <summary>
    ''' Hides every curve and its symbol. _updateAxisVisibility then hides every axis because no
    ''' visible curve remains.
    ''' </summary>
    Private Sub ToolStripButtonHideAll_Click(sender As Object, e As EventArgs) Handles ToolStripButtonHideAll.Click
        Dim pane As GraphPane = _zedgraph.GraphPane
        Dim tmp_index As Integer = 0

        For Each c As CurveItem In pane.CurveList
            Dim line As LineItem = CType(c, LineItem)
            line.Line.IsVisible = False
            line.Symbol.Type = SymbolType.None
            line.Symbol.Fill.Type = FillType.Solid
            _options.GraphVars(tmp_index).Visible = False
            tmp_index = tmp_index + 1
        Next

        _form_legend.UpdateLegend(_options.GraphVars)
        _updateAxisVisibility()
        Redraw()
    End Sub

    ''' <summary>
    ''' Checked already holds the new state when this runs. Hiding saves each axis's visibility
    ''' first; showing restores the snapshot, or shows every axis if the axis count has changed
    ''' since.
    ''' </summary>
    Private Sub ToolStripButtonHideAxes_Click(sender As Object, e As EventArgs) Handles ToolStripButtonHideAxes.Click
        Dim pane As GraphPane = _zedgraph.GraphPane
        If ToolStripButtonHideAxes.Checked Then
            _savedYAxisVisibility.Clear()
            For i As Integer = 0 To pane.YAxisList.Count - 1
                _savedYAxisVisibility.Add(pane.YAxisList(i).IsVisible)
                pane.YAxisList(i).IsVisible = False
            Next

            ToolStripButtonHideAxes.Text = "Show axes"
        Else
            If _savedYAxisVisibility.Count = pane.YAxisList.Count Then
                For i As Integer = 0 To pane.YAxisList.Count - 1
                    pane.YAxisList(i).IsVisible = _savedYAxisVisibility(i)
                Next

                _savedYAxisVisibility.Clear()
            Else
                For i As Integer = 0 To pane.YAxisList.Count - 1
                    pane.YAxisList(i).IsVisible = True
                Next
            End If

            ToolStripButtonHideAxes.Text = "Hide axes"
        End If

        Redraw()
    End Sub

    ''' <summary>
    ''' Symbols are added only to visible lines, and removing them clears every line.
    ''' </summary>
    Private Sub ToolStripButtonShowSymbols_Click(sender As Object, e As EventArgs) Handles ToolStripButtonShowSymbols.Click
        If ToolStripButtonShowSymbols.Checked Then
            ToolStripButtonShowSymbols.Text = "Hide symbols"

            Dim pane As GraphPane = _zedgraph.GraphPane
            For Each c As CurveItem In pane.CurveList
                Dim line As LineItem = CType(c, LineItem)

                If line.Line.IsVisible Then
                    line.Symbol.Type = SymbolType.Circle
                    line.Symbol.Fill.Type = FillType.Solid
                End If
            Next
        Else
            ToolStripButtonShowSymbols.Text = "Show symbols"

            Dim pane As GraphPane = _zedgraph.GraphPane
            For Each c As CurveItem In pane.CurveList
                Dim line As LineItem = CType(c, LineItem)
                line.Symbol.Type = SymbolType.None
                line.Symbol.Fill.Type = FillType.Solid
            Next
        End If

        Redraw()
    End Sub

    ''' <summary>
    ''' The dialog starts from the current window; an accepted range is applied once and is not
    ''' refitted later.
    ''' </summary>
    Private Sub ToolStripButtonSetTimeAxis_Click(sender As Object, e As EventArgs) Handles ToolStripButtonSetTimeAxis.Click
        Dim pane As GraphPane = _zedgraph.GraphPane
        Dim form As New ZedGraphFormTimeAxis(CDec(pane.XAxis.Scale.Min), CDec(pane.XAxis.Scale.Max))

        If form.ShowDialog() = DialogResult.OK Then
            pane.XAxis.Scale.Min = CDbl(form.NumericUpDownMin.Value)
            pane.XAxis.Scale.Max = CDbl(form.NumericUpDownMax.Value)
            Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Read by ShowLegend to decide whether the legend shows a value column.
    ''' </summary>
    Public Property ValuesInLegend As Boolean = False

    Private Sub ToolStripButtonShowLegend_Click(sender As Object, e As EventArgs) Handles ToolStripButtonShowLegend.Click
        ShowLegend()
    End Sub

    Private Sub ToolStripButtonRemoveAllItems_Click(sender As Object, e As EventArgs) Handles ToolStripButtonRemoveAllItems.Click
        ' Only an explicit No keeps the items; any other answer clears every plot.
        Dim result As MsgBoxResult = MsgBox("Remove all items?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Graph")

        If result <> MsgBoxResult.No Then
            ClearPlots()
        End If

    End Sub

    Private Sub ZedGraphParams_Load(sender As Object, e As EventArgs) Handles Me.Load
        ToolStripButtonStartRecorder.Image = ImageListMain.Images.Item("StartRecorder")
        ToolStripButtonStartRecorder.Text = "Start recorder"
    End Sub

    ''' <summary>
    ''' The body is empty, so it returns False and ZedGraph carries on with its default mouse-down
    ''' handling.
    ''' </summary>
    Private Function _zedgraph_MouseDownEvent(sender As ZedGraphControl, e As MouseEventArgs) As Boolean Handles _zedgraph.MouseDownEvent
    End Function

    Private Sub ToolStripMain_MouseDown(sender As Object, e As MouseEventArgs) Handles ToolStripMain.MouseDown
    End Sub
End Class
