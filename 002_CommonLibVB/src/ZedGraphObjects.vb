' Describes the variables plotted on ZedGraph charts and records a live chart to disk in chunks. A
' ZedGraphVar is identified by its group id plus name and carries limits, axis range, style and a
' ReferTo link to the variable whose axis it shares; ZedGraphVarCollection keys on that pair,
' picks distinct colors and works out shared axes. ZedGraphRecorder pairs the collection with a
' ZedGraphControl by index, so curve i is described by variable i. Between RecorderStart and
' RecorderStop it writes new points to numbered JSON files in a temp folder, uses each LastX to
' skip points already written, and on stop hands the folder to ZedGraphExporter.
Imports System
Imports System.IO
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms


Public Class ZedGraphPoints
	Public Name As String
	Public P As List(Of PointF)

	Public Sub New(p_name As String)
		P = New List(Of PointF)
		Name = p_name
	End Sub
	''' <summary>
	''' x comes from the first tab-separated column and y from the second, so the line needs at
	''' least two columns; bad values become 0, and both are narrowed to Single for PointF.
	''' </summary>
	Public Sub AddPoint(riga As String)
		Dim cols() As String = riga.Split(ControlChars.Tab)
		Dim x As Double = Utils.String2Double(cols(0))
		Dim y As Double = Utils.String2Double(cols(1))
		P.Add(New PointF(x, y))
	End Sub
End Class

Public Class ZedGraphPointsCollection
    Inherits System.Collections.ObjectModel.Collection(Of ZedGraphPoints)

	''' <summary>
	''' Index of the first series with exactly that name, or -1.
	''' </summary>
	Public Overloads Function IndexOf(p_name As String) As Integer
		For i As Integer = 0 To Me.Count - 1
			If (Me.Item(i).Name = p_name) Then
				Return i
			End If
		Next i
		Return -1
	End Function
	''' <summary>
	''' Length of the longest point list; 0 for an empty collection.
	''' </summary>
	Public Function MaxPoints() As Integer
		Dim res As Integer = 0
		For Each cp As ZedGraphPoints In Me.Items
			If (cp.P.Count > res) Then
				res = cp.P.Count
			End If
		Next
		Return res
	End Function

End Class

<Serializable()>
Public Class ZedGraphVar
	Implements ICloneable

	''' <summary>
	''' A negative GroupId means no group and is left out of UniqueId.
	''' </summary>
	Public GroupId As Integer = -1
	Public Name As String = ""
	Public Unit As String = ""
	Public ValueMin As Decimal = 0
	Public ValueMax As Decimal = 0
	Public PlotYaxisMin As Decimal = 0
	Public PlotYaxisMax As Decimal = 0
	Public PlotColor As Color = Color.White
	Public PlotWidth As Single = 2
	''' <summary>
	''' X of the last point the recorder has already written; points at or below it are skipped on
	''' the next save.
	''' </summary>
	Public LastX As Double = 0
	''' <summary>
	''' Variable whose axis this one shares; the recorder writes no y range for a variable that has
	''' one.
	''' </summary>
	Public ReferTo As ZedGraphVar = Nothing
	Public Visible As Boolean = True
	Public En As Boolean = True
	Public TranslationText As String = ""


	''' <summary>
	''' "3_Temp" for group 3, just "Temp" when GroupId is negative.
	''' </summary>
	Public ReadOnly Property UniqueId() As String
		Get
			Dim res As String = ""
			If (Me.GroupId >= 0) Then
				res = String.Format("{0}_", Me.GroupId)
			End If
			res &= Name
			Return res
		End Get
	End Property
	''' <summary>
	''' Name with the unit in brackets, for example "Temp [V]"; the collection matches shared axes
	''' on this text.
	''' </summary>
	Public ReadOnly Property LegendText() As String
		Get
			Dim res As String = ""
			res &= Name
			If (Unit.Length > 0) Then
				res &= String.Format(" [{0}]", Unit)
			End If
			Return res
		End Get
	End Property

	''' <summary>
	''' Visible, En and TranslationText are not copied and take their defaults in the clone, while
	''' ReferTo is the same object as in the source.
	''' </summary>
	Public Function Clone() As Object Implements ICloneable.Clone
		Dim obj As ZedGraphVar = New ZedGraphVar(Me.GroupId, Me.Name) With {
			.Unit = Me.Unit,
			.ValueMin = Me.ValueMin,
			.ValueMax = Me.ValueMax,
			.PlotYaxisMin = Me.PlotYaxisMin,
			.PlotYaxisMax = Me.PlotYaxisMax,
			.PlotColor = Me.PlotColor,
			.PlotWidth = Me.PlotWidth,
			.LastX = Me.LastX,
			.ReferTo = Me.ReferTo
		}
		Return obj
	End Function

	Public Sub Update(p_unit As String, p_value_min As Decimal, p_value_max As Decimal)
		Me.Unit = p_unit
		Me.ValueMin = p_value_min
		Me.ValueMax = p_value_max
	End Sub

	Public Sub New(p_group_id As Integer, p_name As String)
		Me.GroupId = p_group_id
		Me.Name = p_name
	End Sub
	Public Sub New(p_group_id As Integer,
				   p_name As String,
				   p_unit As String,
				   p_value_min As Decimal,
				   p_value_max As Decimal,
		   p_plot_y_axis_min As Decimal,
		   p_plot_y_axis_max As Decimal)
		Me.GroupId = p_group_id
		Me.Name = p_name
		Me.Unit = p_unit
		Me.ValueMin = p_value_min
		Me.ValueMax = p_value_max
		Me.PlotYaxisMin = p_plot_y_axis_min
		Me.PlotYaxisMax = p_plot_y_axis_max
	End Sub
	Public Sub New(p_group_id As Integer,
				   p_name As String,
				   p_unit As String,
				   p_value_min As Decimal,
				   p_value_max As Decimal,
		   p_plot_y_axis_min As Decimal,
				   p_plot_y_axis_max As Decimal,
				   p_plot_color As Color,
				   p_plot_width As Single)
		Me.GroupId = p_group_id
		Me.Name = p_name
		Me.Unit = p_unit
		Me.ValueMin = p_value_min
		Me.ValueMax = p_value_max
		Me.PlotYaxisMin = p_plot_y_axis_min
		Me.PlotYaxisMax = p_plot_y_axis_max
		Me.PlotColor = p_plot_color
		Me.PlotWidth = p_plot_width
	End Sub

	Public Function GetLowerLimit() As Decimal
		Return Me.ValueMin
	End Function
	Public Function GetUpperLimit() As Decimal
		Return Me.ValueMax
	End Function
End Class

<Serializable()>
Public Class ZedGraphVarCollection
    Inherits System.Collections.ObjectModel.Collection(Of ZedGraphVar)

	Public Sub New()
		MyBase.New()
	End Sub
	''' <summary>
	''' Each variable is cloned, so edits to the copy's items don't reach the source collection,
	''' though their ReferTo links still point to the source's objects.
	''' </summary>
	Public Sub New(vars As ZedGraphVarCollection)
		For Each v As ZedGraphVar In vars
			MyBase.Add(v.Clone())
		Next
	End Sub

	''' <summary>
	''' Both GroupId and Name must match.
	''' </summary>
	Public Overloads Function IndexOf(p_group_id As Integer, p_name As String) As Integer
		For i As Integer = 0 To Me.Count - 1
			If (Me.Items(i).GroupId = p_group_id And Me.Item(i).Name = p_name) Then
				Return i
			End If
		Next i
		Return -1
	End Function
	Public Overloads Function IndexOf(v As ZedGraphVar) As Integer
		If (v Is Nothing) Then
			Return -1
		End If
		Return IndexOf(v.GroupId, v.Name)
	End Function
	''' <summary>
	''' Matches on LegendText, which ignores GroupId; the first hit wins.
	''' </summary>
	Public Overloads Function IndexOf(p_legend_text As String) As Integer
		For i As Integer = 0 To Me.Count - 1
			If (Me.Items(i).LegendText = p_legend_text) Then
				Return i
			End If
		Next i
		Return -1
	End Function
	''' <summary>
	''' Add-or-replace keyed on GroupId and Name: a match is overwritten in its current slot instead
	''' of being appended. The random color is picked before the lookup, so it is also kept away
	''' from the color of the entry being replaced.
	''' </summary>
	Public Overloads Sub Add(v As ZedGraphVar, Optional set_random_color As Boolean = False)
		If (set_random_color) Then
			v.PlotColor = GetNewPlotColor()
		End If
		Dim i As Integer = Me.IndexOf(v)
		If (i >= 0) Then
			Me.Items(i) = v
		Else
			MyBase.Add(v)
		End If
	End Sub
	Public Overloads Sub RemoveAt(index As Integer)
		MyBase.RemoveAt(index)
	End Sub

	''' <summary>
	''' Counts entries with the same GroupId and Name, the entry itself included.
	''' </summary>
	Public Function CountOf(v As ZedGraphVar) As Integer
		Dim res As Integer = 0
		For Each x As ZedGraphVar In Me.Items
			If (x.GroupId = v.GroupId And x.Name = v.Name) Then
				res += 1
			End If
		Next
		Return res
	End Function
	''' <summary>
	''' Removes an item while a later duplicate remains, so the last occurrence survives: A, B, A
	''' becomes B, A. i only advances when nothing was removed, because a removal shifts the next
	''' item into slot i.
	''' </summary>
	Public Sub RemoveDouble()
		Dim i As Integer = 0
		Do While i < Me.Count
			If (Me.CountOf(Me.Items(i)) > 1) Then
				Me.Items.RemoveAt(i)
			Else
				i += 1
			End If
		Loop
	End Sub
	''' <summary>
	''' RecorderStart calls this so a new recording writes every point again from the start.
	''' </summary>
	Public Sub ResetLastX()
		For Each v As ZedGraphVar In Me.Items
			v.LastX = 0
		Next
	End Sub
	''' <summary>
	''' Draws random colors until one lies at least 50 away, in RGB distance, from every current
	''' plot color.
	''' </summary>
	Public Function GetNewPlotColor() As Color
		Dim nuovo_colore As Color
		Dim flag_repeat As Boolean
		Do
			nuovo_colore = Utils.GetRandomColor()
			flag_repeat = False
			For i As Integer = 0 To Me.Count - 1
				If (Utils.ColorDistance(Me.Items(i).PlotColor, nuovo_colore) < 50) Then
					flag_repeat = True
				End If
			Next
		Loop While (flag_repeat)
		Return nuovo_colore
	End Function
	''' <summary>
	''' n counts the item itself, others with the same LegendText, and items whose ReferTo has that
	''' text. With A and B referring to A, A's index gives 2, so True. An index past the end returns
	''' Nothing, which is False.
	''' </summary>
	Public Function IsMultiAxis(index As Integer) As Boolean
		If (index >= Me.Count) Then
			Return Nothing
		End If
		Dim var_name As String = Me.Items(index).LegendText
		Dim n As Integer = 0
		For i As Integer = 0 To Me.Count - 1
			If (Me.Items(i).LegendText = var_name) Then
				n += 1
			ElseIf (Me.Items(i).ReferTo IsNot Nothing) Then
				If (Me.Items(i).ReferTo.LegendText = var_name) Then
					n += 1
				End If
			End If
		Next
		Return (n > 1)
	End Function
	''' <summary>
	''' The item's own TranslationText comes first, then "+ " plus the TranslationText of each item
	''' referring to it, sorted alphabetically; an index past the end gives an empty list.
	''' </summary>
	Public Function MultiAxisNames(index As Integer) As List(Of String)
		Dim result As List(Of String) = New List(Of String)
		If (index >= Me.Count) Then
			Return result
		End If
		Dim var_name As String = Me.Items(index).LegendText
		For i As Integer = 0 To Me.Count - 1
			If (Me.Items(i).LegendText <> var_name) Then
				If (Me.Items(i).ReferTo IsNot Nothing) Then
					If (Me.Items(i).ReferTo.LegendText = var_name) Then
						result.Add(String.Format("+ {0}", Me.Items(i).TranslationText))
					End If
				End If
			End If
		Next
		result.Sort()
		result.Insert(0, Me.Items(index).TranslationText)
		Return result
	End Function
	''' <summary>
	''' Each name is followed by CRLF; "none" only appears for an index past the end, since
	''' otherwise the list always holds the item's own text.
	''' </summary>
	Public Function MultiAxisLabel(index As Integer) As String
		Dim names As List(Of String) = Me.MultiAxisNames(index)
		If (names.Count = 0) Then
			Return "none"
		End If
		Dim res As String = ""
		For Each nome As String In names
			res &= String.Format("{0}{1}", nome, vbCrLf)
		Next
		Return res
	End Function
End Class

Public Class ZedGraphRecorder
	''' <summary>
	''' Appended to the suggested export file name; the leading space separates it from "GRAPH".
	''' </summary>
	Private Const _FILE_DATE_FORMAT As String = " yyyy-MM-dd HHmm"
	''' <summary>
	''' Seconds between periodic saves in RecorderUpdate.
	''' </summary>
	Private Const _TIME_SAVE As Integer = 60
	Private _last_save As DateTime = DateTime.Now
	''' <summary>
	''' Number of the next plot_ data file; RecorderStart resets it to 0.
	''' </summary>
	Private _save_counter As Integer = 0
	Private _vars As ZedGraphVarCollection
	''' <summary>
	''' Chart whose CurveList is read by index against _vars.
	''' </summary>
	Private _z As ZedGraph.ZedGraphControl
	Private _temp_folder As String = ""
	Private _save_folder As String = ""
	Private _base_prefix_filename As String = ""
	Private _started As Boolean = False


	Public ReadOnly Property IsStarted() As Boolean
		Get
			Return _started
		End Get
	End Property

	''' <summary>
	''' Only affects later calls; files already written in the old folder stay there.
	''' </summary>
	Public Sub ChangeTempFolder(temp_folder As String)
		_temp_folder = temp_folder
	End Sub
	Public Sub New(ByRef vars As ZedGraphVarCollection,
				   ByRef z As ZedGraph.ZedGraphControl,
				   temp_folder As String,
				   save_folder As String,
				   base_prefix_filename As String)
		_vars = vars
		_z = z
		_temp_folder = temp_folder
		_save_folder = save_folder
		_base_prefix_filename = base_prefix_filename
		_started = False
	End Sub
	''' <summary>
	''' Does nothing without a temp folder. Otherwise resets counter, timer and every LastX, then
	''' clears plot_ files left by an earlier recording, so numbering restarts at 000000 with no
	''' stale chunks. The results of the folder helpers are ignored.
	''' </summary>
	Public Sub RecorderStart()
		If (_temp_folder = "") Then Exit Sub
		_started = True
		_save_counter = 0
		_last_save = DateTime.Now
		_vars.ResetLastX()
		Utils.CreateAndCheckDirectory(_temp_folder)
		Utils.DeleteDirectoryFiles(_temp_folder, "plot_")
	End Sub
	''' <summary>
	''' With no variables it only stops. Otherwise the final save is forced while _started is still
	''' True, because _save_temp_graph exits when not started; then the flag is cleared and the
	''' export is offered.
	''' </summary>
	Public Sub RecorderStop()
		If (_temp_folder = "") Then Exit Sub
		If (_vars.Count = 0) Then
			_started = False
			Exit Sub
		End If
		RecorderUpdate(True)
		_started = False
		_build_graph_file()
	End Sub

	''' <summary>
	''' Saves once more than _TIME_SAVE seconds have passed since the last successful save, or when
	''' forced; repeated calls in between do nothing, and _save_temp_graph ignores them anyway while
	''' not recording.
	''' </summary>
	Public Sub RecorderUpdate(Optional force_update As Boolean = False)
		Dim dt As TimeSpan = DateTime.Now.Subtract(_last_save)
		If (dt.TotalSeconds > _TIME_SAVE Or force_update) Then
			_save_temp_graph()
		End If
	End Sub

	''' <summary>
	''' No dialog appears when ZedGraphExporter.HasPoints finds nothing in the temp folder. The
	''' suggested name is the optional prefix with " - ", then "GRAPH", then the current time in
	''' _FILE_DATE_FORMAT; filter index 1 preselects xlsx.
	''' </summary>
	Private Sub _build_graph_file()
		If (_temp_folder = "") Then Exit Sub
		If (Not ZedGraphExporter.HasPoints(_temp_folder)) Then Exit Sub
		Using dlg As SaveFileDialog = New SaveFileDialog()
			dlg.Title = "Save file"
			dlg.Filter = "Excel (xlsx) (*.xlsx)|*.xlsx|Excel (xml) (*.xml)|*.xml|Ascii files (*.ascii)|*.ascii"
			dlg.FilterIndex = 1
			dlg.InitialDirectory =
				IIf(_save_folder <> "", _save_folder, My.Computer.FileSystem.SpecialDirectories.MyDocuments)
			dlg.RestoreDirectory = False
			dlg.FileName = IIf(_base_prefix_filename <> "", _base_prefix_filename & " - ", "") & "GRAPH" & DateTime.Now.ToString(_FILE_DATE_FORMAT)
			If (dlg.ShowDialog() <> DialogResult.OK) Then Exit Sub
			' The extension picks the export: ".ascii" receives the folder plus the bare name,
			' ".xlsx" the full name, and any other extension goes to ExportExcelXml.
			Dim estensione As String = Path.GetExtension(dlg.FileName).ToLowerInvariant()
			If (estensione = ".ascii") Then
				ZedGraphExporter.ExportAscii(String.Format("{0}\{1}",
															Path.GetDirectoryName(dlg.FileName),
															Path.GetFileNameWithoutExtension(dlg.FileName)),
											 _temp_folder)
			ElseIf (estensione = ".xlsx") Then
				ZedGraphExporter.ExportExcelXlsx(dlg.FileName, _temp_folder)
			Else
				ZedGraphExporter.ExportExcelXml(dlg.FileName, _temp_folder)
			End If
		End Using
	End Sub

	''' <summary>
	''' Writes one chunk: plot_meta.json describing every curve, then plot_NNNNNN.json with only
	''' points newer than each LastX, then the meta file again with the advanced LastX values. Curve
	''' i is read with _vars(i), so the collection needs at least as many entries as the chart has
	''' curves. IOException is swallowed, leaving counter and timer unchanged so the next update
	''' saves again; other exceptions propagate.
	''' </summary>
	Private Sub _save_temp_graph()
		If (_temp_folder = "") Then Exit Sub
		If (Not _started) Then Exit Sub
		Try
			Dim dx As Double = 0
			Dim dy As Double = 0

			Dim curves_meta As Generic.List(Of Object) = New Generic.List(Of Object)
			For icurve As Integer = 0 To _z.GraphPane.CurveList.Count - 1
				Dim current_var As ZedGraphVar = _vars(icurve)
				Dim var_name As String = current_var.Name
				Dim group_id As Object = var_name
				Dim var_full_name As String = var_name
				' "12__Temp" splits into id 12 and name "Temp". A prefix that isn't an integer, or
				' "__" at position 0, keeps the whole name as both id and name.
				Dim n As Integer = var_name.IndexOf("__")
				If (n > 0) Then
					Dim id As String = var_name.Substring(0, n)
					Dim actual_var_name As String = var_name.Substring(n + 2)
					Dim v As Integer = 0
					If (Integer.TryParse(id, v)) Then
						group_id = v
						var_full_name = actual_var_name
					Else
						group_id = var_name
						var_full_name = var_name
					End If
				End If

				' The referenced variable is written as its numeric prefix when it has one,
				' otherwise as its full name.
				Dim refer_to As Object = Nothing
				If (current_var.ReferTo IsNot Nothing) Then
					Dim rt_var_name As String = current_var.ReferTo.Name
					Dim rt_id As Object = rt_var_name
					Dim m As Integer = rt_var_name.IndexOf("__")
					If (m > 0) Then
						Dim id As String = rt_var_name.Substring(0, m)
						Dim v As Integer = 0
						If (Integer.TryParse(id, v)) Then
							rt_id = v
						End If
					End If
					refer_to = rt_id
				End If

				Dim p_color As String = ColorTranslator.ToHtml(current_var.PlotColor)
				Dim p_width As Single = current_var.PlotWidth
				Dim p_min, p_max As Object
				p_min = Nothing
				p_max = Nothing
				' Only variables with their own axis get a y range; those referring to another are
				' written with null limits.
				If (current_var.ReferTo Is Nothing) Then
					p_min = Convert.ToDouble(current_var.PlotYaxisMin)
					p_max = Convert.ToDouble(current_var.PlotYaxisMax)
				End If
				curves_meta.Add(New With {
								.name = var_full_name,
								.unit = current_var.Unit,
								.id = group_id,
								.refer_to = refer_to,
								.last_x = current_var.LastX,
								.color = p_color,
								.width = p_width,
								.y_min = p_min,
								.y_max = p_max})
			Next

			Dim filename_meta As String = IO.Path.Combine(_temp_folder, "plot_meta.json")
			Dim json_meta As String = Newtonsoft.Json.JsonConvert.SerializeObject(curves_meta, Newtonsoft.Json.Formatting.Indented)
			File.WriteAllText(filename_meta, json_meta, System.Text.Encoding.UTF8)

			'Aggiunge la curva al file di salvataggio
			Dim points_data As Generic.List(Of Object) = New Generic.List(Of Object)
			For icurve As Integer = 0 To _z.GraphPane.CurveList.Count - 1
				Dim c_item As ZedGraph.CurveItem = _z.GraphPane.CurveList(icurve)
				Dim last_x_offset As Double = _vars(icurve).LastX
				Dim points As Generic.List(Of Object) = New Generic.List(Of Object)
				Dim last_x As Double = last_x_offset
				' Only points with X strictly above the old LastX are kept, but last_x follows the
				' final point: LastX 10 with X values 5, 10, 12, 15 writes 12 and 15 and stores
				' 15. A curve with no points keeps its LastX.
				For j As Integer = 0 To c_item.Points.Count - 1
					Dim p As ZedGraph.PointPair = c_item.Points(j)
					dx = p.X
					dy = p.Y
					If (dx > last_x_offset) Then
						points.Add(New With {.x = dx, .y = dy})
					End If
					last_x = dx
				Next
				_vars(icurve).LastX = last_x

				Dim var_name As String = _vars(icurve).Name
				Dim group_id As Object = var_name
				Dim n As Integer = var_name.IndexOf("__")
				If (n > 0) Then
					Dim id As String = var_name.Substring(0, n)
					Dim v As Integer = 0
					If (Integer.TryParse(id, v)) Then
						group_id = v
					End If
				End If
				points_data.Add(New With {.id = group_id, .values = points})
			Next
			' Empty only when the chart has no curves; then no data file is written and the
			' counter stays put, though the meta file already exists.
			If (points_data.Count = 0) Then Exit Sub

			' D6 pads the counter to six digits, giving names such as plot_000007.json.
			Dim filename_data As String = IO.Path.Combine(_temp_folder, String.Format("plot_{0:D6}.json", _save_counter))
			Dim json_data As String = Newtonsoft.Json.JsonConvert.SerializeObject(points_data, Newtonsoft.Json.Formatting.Indented)
			File.WriteAllText(filename_data, json_data, System.Text.Encoding.UTF8)

			' Rebuilt after the points pass so each last_x holds the value just stored.
			Dim curves_meta_updated As Generic.List(Of Object) = New Generic.List(Of Object)
			For icurve As Integer = 0 To _z.GraphPane.CurveList.Count - 1
				Dim current_var As ZedGraphVar = _vars(icurve)
				Dim var_name As String = current_var.Name
				Dim group_id As Object = var_name
				Dim var_full_name As String = var_name
				Dim n As Integer = var_name.IndexOf("__")
				If (n > 0) Then
					Dim id As String = var_name.Substring(0, n)
					Dim actual_var_name As String = var_name.Substring(n + 2)
					Dim v As Integer = 0
					If (Integer.TryParse(id, v)) Then
						group_id = v
						var_full_name = actual_var_name
					End If
				End If

				Dim refer_to As Object = Nothing
				If (current_var.ReferTo IsNot Nothing) Then
					Dim rt_var_name As String = current_var.ReferTo.Name
					Dim rt_id As Object = rt_var_name
					Dim m As Integer = rt_var_name.IndexOf("__")
					If (m > 0) Then
						Dim id As String = rt_var_name.Substring(0, m)
						Dim v As Integer = 0
						If (Integer.TryParse(id, v)) Then
							rt_id = v
						End If
					End If
					refer_to = rt_id
				End If

				Dim p_color As String = ColorTranslator.ToHtml(current_var.PlotColor)
				Dim p_width As Single = current_var.PlotWidth
				Dim p_min, p_max As Object
				p_min = Nothing
				p_max = Nothing
				If (current_var.ReferTo Is Nothing) Then
					p_min = Convert.ToDouble(current_var.PlotYaxisMin)
					p_max = Convert.ToDouble(current_var.PlotYaxisMax)
				End If
				curves_meta_updated.Add(New With {
								.name = var_full_name,
								.unit = current_var.Unit,
								.id = group_id,
								.refer_to = refer_to,
								.last_x = current_var.LastX,
								.color = p_color,
								.width = p_width,
								.y_min = p_min,
								.y_max = p_max})
			Next
			json_meta = Newtonsoft.Json.JsonConvert.SerializeObject(curves_meta_updated, Newtonsoft.Json.Formatting.Indented)
			File.WriteAllText(filename_meta, json_meta, System.Text.Encoding.UTF8)
			' Advanced only after both files are written, so a failed write reuses the same file
			' number next time.
			Me._save_counter += 1
			Me._last_save = DateTime.Now

		Catch ex As IOException
		End Try
	End Sub
End Class
