Partial Public Class ZedGraphFormLegend
    Inherits Form

    '**********************************************************************************************
    '*** Public
    '**********************************************************************************************


    Public Event AxisChanged(legend_name As String, new_axis_legend_index As String)
    ''' <summary>
    ''' legend_name in every event is the row Tag, which holds the var's LegendText, not the
    ''' TranslationText shown in the Name column.
    ''' </summary>
    Public Event VisChanged(legend_name As String, v As Boolean)
    Public Event EnChanged(legend_name As String, v As Boolean)
    Public Event LegendNameDoubleClick(legend_name As String, p As Point)

    Private Const _LEGEND_COLOR_WIDTH As Integer = 20


    Private Const _STR_COLOR_ As String = "COLOR_"
    Private Const _STR_AXIS__ As String = "AXIS__"
    Private Const _STR_NAME__ As String = "NAME__"
    Private Const _STR_VIS___ As String = "CHK_VIS__"
    Private Const _STR_EN____ As String = "CHK_EN__"
    Private Const _STR_VALUE_ As String = "VALUE__"

    ''' <summary>
    ''' Filled in vars order, the same order as the Axis combo items, so an item index from a combo
    ''' is also an index into this list.
    ''' </summary>
    Private _var_colors As New List(Of Color)

    Public Sub New()
        InitializeComponent()
        ' Set before the window exists: changed in Load, it recreates the window, and under Mono
        ' the first one stays on screen.
        Me.ShowInTaskbar = False
    End Sub

    ''' <summary>
    ''' While False, FormClosing cancels the close and hides the form instead, so the close button
    ''' and Escape only hide the legend.
    ''' </summary>
    Private _closing As Boolean = False
    Private _showValueColumn As Boolean = False
    Private _hideEnColumn As Boolean = False

    ''' <summary>
    ''' Sets _closing first so FormClosing lets this close go through; it is the only path in this
    ''' class that really closes the form.
    ''' </summary>
    Public Sub ForceClose()
        _closing = True
        Me.Close()
    End Sub

    Private _grid As DataGridView

    ' Sorting state tracking
    Private _originalOrder As New List(Of DataGridViewRow)
    ''' <summary>
    ''' Only one of the two sort states is non-zero at a time; clicking one header resets the other
    ''' to 0.
    ''' </summary>
    Private _nameSortState As Integer = 0  ' 0=original, 1=ascending, 2=descending
    Private _axisSortState As Integer = 0  ' 0=original, 1=ascending, 2=descending

    ' Hash for detecting changes in variables
    Private _lastVarsHash As Integer = 0

    ' Minimum form width to display all columns
    Private _minFormWidth As Integer = 0

    ' Class to store checkbox and axis states for restoration
    Private Class CheckboxState
        ''' <summary>
        ''' Snapshot of one row's checkboxes and axis, keyed by Tag in _restoreOriginalOrder so the
        ''' current En/Vis/Axis survive a rebuild from the cached rows.
        ''' </summary>
        Public Property EnValue As Boolean
        Public Property VisValue As Boolean
        Public Property AxisValue As Object

        Public Sub New(enVal As Boolean, visVal As Boolean)
            EnValue = enVal
            VisValue = visVal
        End Sub
    End Class
    ''' <summary>
    ''' Kept as a flag so that rows created by later full rebuilds in UpdateLegend also come out
    ''' read-only and greyed.
    ''' </summary>
    Private _DisableEnButtons As Boolean = False

    ''' <summary>
    ''' Hiding keeps the grid, sort state and _lastVarsHash alive, so the next UpdateLegend can take
    ''' the fast path.
    ''' </summary>
    Private Sub Form_EPR_Plot_Legend_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        If _closing = False Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    Private Sub Form_EPR_Plot_Legend_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview is set in the designer, so Escape reaches the form even while a grid cell has
        ' focus.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub Form_EPR_Plot_Legend_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
    End Sub

    ''' <summary>
    ''' The Resize handler is attached after _initGrid, so building the grid does not run
    ''' Form_Resize.
    ''' </summary>
    Private Sub Form_EPR_Plot_Legend_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = "Legend"

        ' Initialize grid on load
        _initGrid()

        ' Handle form resize to dynamically adjust grid
        AddHandler Me.Resize, AddressOf Form_Resize
    End Sub

    ''' <summary>
    ''' Initialize the DataGridView grid and its columns (call once when form loads)
    ''' </summary>
    Private Sub _initGrid()
        ' Guard makes the call repeatable; UpdateLegend also calls it if it runs before Load.
        If _grid Is Nothing Then
            _grid = New DataGridView()
            _grid.Dock = DockStyle.Fill
            _grid.AllowUserToAddRows = False
            _grid.AllowUserToDeleteRows = False
            _grid.RowHeadersVisible = False
            _grid.MultiSelect = False
            _grid.SelectionMode = DataGridViewSelectionMode.CellSelect
            ' Fill mode divides spare width by FillWeight, with MinimumWidth as the floor that
            ' _minFormWidth is built from.
            _grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            _grid.EnableHeadersVisualStyles = False   ' Prevents Windows theme from highlighting the header
            _grid.EditMode = DataGridViewEditMode.EditOnEnter
            _grid.ReadOnly = False
            _grid.BackgroundColor = Color.White
            _grid.BorderStyle = BorderStyle.None
            _grid.CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal
            _grid.AllowUserToResizeColumns = False
            _grid.AllowUserToResizeRows = False
            _grid.RowTemplate.Height = 22
            _grid.Font = New Font(SystemFonts.DefaultFont.FontFamily, SystemFonts.DefaultFont.Size + 1.5F, FontStyle.Regular)
            _grid.DefaultCellStyle.Font = _grid.Font
            _grid.ColumnHeadersDefaultCellStyle.Font = New Font(_grid.Font, FontStyle.Bold)
            _grid.ScrollBars = ScrollBars.Vertical

            ' Clear selection when it occurs to prevent blue highlighting
            AddHandler _grid.SelectionChanged, Sub(sender, e)
                                                   _grid.ClearSelection()
                                               End Sub

            ' Header click event (single-click to restore original order on Name/Axis columns)
            AddHandler _grid.ColumnHeaderMouseClick, AddressOf _grid_ColumnHeaderMouseClick

            ' Header double-click event (select all checkboxes)
            AddHandler _grid.ColumnHeaderMouseDoubleClick, AddressOf _grid_ColumnHeaderMouseDoubleClick

            ' Add grid to Panel1 if it exists, otherwise to the form
            If PanelLabels IsNot Nothing Then
                PanelLabels.Visible = False
            End If
            If LabelSize IsNot Nothing Then
                LabelSize.Visible = False
            End If
            If Panel1 IsNot Nothing Then
                ' Clearing Panel1 detaches the designer's PanelLabels and LabelSize, leaving the
                ' grid as its only child.
                Panel1.Controls.Clear()
                Panel1.Padding = New Padding(0)
                Panel1.BackColor = Color.White
                Panel1.AutoScroll = False
                Panel1.Controls.Add(_grid)
            Else
                Me.Controls.Add(_grid)
            End If

            ' En checkbox column (apply _hideEnColumn setting)
            Dim checkboxCol As New DataGridViewCheckBoxColumn()
            checkboxCol.Name = "En"
            checkboxCol.HeaderText = "En"
            checkboxCol.MinimumWidth = 40
            checkboxCol.FillWeight = 10
            checkboxCol.Resizable = DataGridViewTriState.False
            checkboxCol.SortMode = DataGridViewColumnSortMode.NotSortable
            ' Read once at creation; HideEnColumn called after this point changes the column
            ' directly.
            checkboxCol.Visible = Not _hideEnColumn  ' Respect column visibility setting
            _grid.Columns.Add(checkboxCol)

            ' Vis Checkbox column
            Dim visCheckboxCol As New DataGridViewCheckBoxColumn()
            visCheckboxCol.Name = "Vis"
            visCheckboxCol.HeaderText = "Vis"
            visCheckboxCol.MinimumWidth = 40
            visCheckboxCol.FillWeight = 10
            visCheckboxCol.Resizable = DataGridViewTriState.False
            visCheckboxCol.SortMode = DataGridViewColumnSortMode.NotSortable
            _grid.Columns.Add(visCheckboxCol)

            ' Column 2: Color (text box - read only, shows only the colour)
            Dim colorCol As New DataGridViewTextBoxColumn()
            colorCol.Name = "Color"
            colorCol.HeaderText = ""
            colorCol.MinimumWidth = 30
            colorCol.FillWeight = 8
            colorCol.ReadOnly = True
            colorCol.Resizable = DataGridViewTriState.False
            colorCol.SortMode = DataGridViewColumnSortMode.NotSortable
            _grid.Columns.Add(colorCol)

            ' Column 3: Axis (editable combo box with axis legend names)
            Dim axisCol As New DataGridViewComboBoxColumn()
            axisCol.Name = "Axis"
            axisCol.HeaderText = "Axis"
            axisCol.MinimumWidth = 120
            axisCol.FillWeight = 30
            axisCol.Resizable = DataGridViewTriState.False
            ' Programmatic means a header click does not sort by itself;
            ' _grid_ColumnHeaderMouseClick does the sorting.
            axisCol.SortMode = DataGridViewColumnSortMode.Programmatic
            _grid.Columns.Add(axisCol)

            ' Column 4: Name (read only)
            Dim nameCol As New DataGridViewTextBoxColumn()
            nameCol.Name = "Name"
            nameCol.HeaderText = "Name"
            nameCol.MinimumWidth = 140
            nameCol.FillWeight = 30
            nameCol.ReadOnly = True
            nameCol.Resizable = DataGridViewTriState.False
            nameCol.SortMode = DataGridViewColumnSortMode.Programmatic
            _grid.Columns.Add(nameCol)

            ' Column 5: Value (read only)
            Dim valueCol As New DataGridViewTextBoxColumn()
            valueCol.Name = "Value"
            valueCol.HeaderText = "Value"
            valueCol.MinimumWidth = 70
            valueCol.FillWeight = 17
            valueCol.ReadOnly = True
            valueCol.Visible = _showValueColumn  ' Respect column visibility setting
            valueCol.Resizable = DataGridViewTriState.False
            valueCol.SortMode = DataGridViewColumnSortMode.NotSortable
            valueCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            _grid.Columns.Add(valueCol)

            ' Column 6: Unit (read only)
            Dim unitCol As New DataGridViewTextBoxColumn()
            unitCol.Name = "Unit"
            unitCol.HeaderText = "Unit"
            unitCol.MinimumWidth = 60
            unitCol.FillWeight = 15
            unitCol.ReadOnly = True
            unitCol.Resizable = DataGridViewTriState.False
            unitCol.SortMode = DataGridViewColumnSortMode.NotSortable
            _grid.Columns.Add(unitCol)

            ' Events
            AddHandler _grid.CellValueChanged, AddressOf _grid_CellValueChanged
            AddHandler _grid.CellDoubleClick, AddressOf _grid_CellDoubleClick
            ' handler for committing edits immediately (namely the checkboxes)
            AddHandler _grid.CurrentCellDirtyStateChanged, AddressOf _grid_CurrentCellDirtyStateChanged
            ' EditOnEnter opens an editor as soon as a cell is entered, so read-only cells are
            ' also refused here.
            AddHandler _grid.CellBeginEdit, AddressOf _grid_CellBeginEdit
        End If
    End Sub


    ''' <summary>
    ''' Update the legend with new variables - only clear/rebuild if vars changed
    ''' </summary>
    Public Sub UpdateLegend(ByVal vars As ZedGraphVarCollection)
        ' Ensure grid is initialized
        If _grid Is Nothing Then
            _initGrid()
        End If

        ' Check if vars have actually changed
        Dim currentHash As Integer = _calculateVarsHash(vars)
        ' _lastVarsHash starts at 0, and an empty collection also hashes to 0, so a first call
        ' with no vars takes this path and never sizes the form.
        If currentHash = _lastVarsHash AndAlso _grid.Rows.Count = vars.Count Then
            ' No structural change - just update visibility/en without rebuilding
            For Each v As ZedGraphVar In vars
                ' Rows are matched to vars by Tag, as sorting reorders them. Each assignment raises
                ' CellValueChanged, which raises EnChanged or VisChanged.
                Dim row = _grid.Rows.Cast(Of DataGridViewRow)().FirstOrDefault(Function(r) CStr(r.Tag) = v.LegendText)
                If row IsNot Nothing Then
                    row.Cells("En").Value = v.En
                    row.Cells("Vis").Value = v.Visible
                    ' Value column is typically read-only and updated via UpdateLabelValue
                End If
            Next
            ' Colors and other properties stay the same
            Return
        End If

        ' Vars have changed - full rebuild
        _lastVarsHash = currentHash
        _grid.SuspendLayout()

        ' Clear existing data
        _grid.Rows.Clear()
        _var_colors.Clear()
        _originalOrder.Clear()
        _nameSortState = 0
        _axisSortState = 0

        ' Get axis list for Axis dropdown (editable legend name comboboxes)
        Dim axisList(vars.Count - 1) As String
        Dim idx As Integer = 0
        For Each v As ZedGraphVar In vars
            ' Item i of axisList and entry i of _var_colors describe the same var.
            axisList(idx) = v.TranslationText
            ' Also store color
            _var_colors.Add(v.PlotColor)
            idx += 1
        Next

        ' Add zed_graph_vars with properties
        For Each v As ZedGraphVar In vars

            ' Index of the variable this one refers to
            Dim ref_index As Integer = vars.IndexOf(v.ReferTo)

            Dim y As Integer = _grid.Rows.Add()
            Dim row = _grid.Rows(y)
            ' Tag is set before any cell value, so the CellValueChanged raised by the assignments
            ' below already carries the legend name.
            row.Tag = v.LegendText

            ' En
            row.Cells("En").Value = v.En
            row.Cells("En").ReadOnly = _DisableEnButtons

            ' Vis checkbox (always editable)
            row.Cells("Vis").Value = v.Visible
            row.Cells("Vis").ReadOnly = False

            ' Axis - dropdown with legends available
            Dim axisCell As DataGridViewComboBoxCell = CType(row.Cells("Axis"), DataGridViewComboBoxCell)
            ' Items are filled before Value because a combo cell value must be one of its items.
            axisCell.Items.Clear()
            axisCell.Items.AddRange(axisList)
            ' ref_index is -1 when ReferTo is Nothing or not in vars; the row then shows itself as
            ' its own axis.
            axisCell.Value = If(ref_index = -1, v.TranslationText, vars(ref_index).TranslationText)

            ' Name
            row.Cells("Name").Value = v.TranslationText
            row.Cells("Name").ReadOnly = True


            ' Unit
            row.Cells("Unit").Value = v.Unit
            row.Cells("Unit").ReadOnly = True

            ' Value (hidden by default)
            If _showValueColumn Then
                ' Set only if the column is shown at rebuild time; turning ShowValueColumn on
                ' later leaves these cells empty until UpdateLabelValue fills them.
                row.Cells("Value").Value = "0.00"
                row.Cells("Value").Style.Alignment = DataGridViewContentAlignment.MiddleRight
                row.Cells("Value").ReadOnly = True
            End If

            ' Colour swatch (background colour only)
            Dim colorValue As Color = If(ref_index = -1, v.PlotColor, _var_colors(ref_index))
            ' The swatch shows the colour of the axis var, while the Name cell below always shows
            ' the row's own colour.
            row.Cells("Color").Style.BackColor = colorValue
            row.Cells("Color").Style.SelectionBackColor = colorValue  ' Prevents selection highlighting
            row.Cells("Color").ReadOnly = True  ' Ensures keyboard navigation skips it without highlighting
            row.Cells("Name").Style.BackColor = v.PlotColor
            row.Cells("Name").Style.SelectionBackColor = v.PlotColor
            row.Cells("Name").Style.ForeColor = Color.Black

            ' Disable En checkbox if buttons are disabled
            If _DisableEnButtons Then
                row.Cells("En").Style.BackColor = Color.LightGray
                row.Cells("En").Style.ForeColor = Color.DimGray
            End If

        Next

        ' Capture original order
        For Each row As DataGridViewRow In _grid.Rows
            ' These row objects are kept after later Rows.Clear calls and are the template
            ' _restoreOriginalOrder rebuilds from.
            _originalOrder.Add(row)
        Next

        ' Clear any selection
        _grid.ClearSelection()

        _grid.ResumeLayout()

        ' Calculate and set minimum form width to display all columns

        ' Calculate height needed for grid based on combined height of header+rows+Scrollbar
        Dim headerHeight As Integer = _grid.ColumnHeadersHeight
        ' Example: a 25 px header, 10 rows of 22 and a 17 px scrollbar give 25 + 220 + 17 + 30 =
        ' 292.
        Dim rowsHeight As Integer = _grid.RowCount * _grid.RowTemplate.Height

        ' Total desired client height of the DataGridView plus a margin
        Dim desiredHeight As Integer = headerHeight + rowsHeight + SystemInformation.HorizontalScrollBarHeight + 30

        ' Calculate minimum width based on sum of column MinimumWidths (not automatic)
        Dim minColumnWidthSum As Integer = 0
        For Each col As DataGridViewColumn In _grid.Columns
            If col.Visible Then
                minColumnWidthSum += col.MinimumWidth
            End If
        Next
        ' Example with Value hidden: 40 + 40 + 30 + 120 + 140 + 60 = 430, plus a 17 px scrollbar
        ' and 6 gives 453.
        _minFormWidth = minColumnWidthSum + SystemInformation.VerticalScrollBarWidth + 6

        ' Pack all legend items and resize the window
        Me.ClientSize = New Size(_minFormWidth, Math.Min(desiredHeight, 800))
        ' Keeps the user from narrowing the form below the column minimums.
        Me.MinimumSize = New Size(_minFormWidth, 150)
        ' The form cannot be stretched taller than its content.
        Me.MaximumSize = New Size(Screen.PrimaryScreen.WorkingArea.Width, desiredHeight)
    End Sub

    ''' <summary>
    ''' Calculate a simple hash of the variables to detect changes
    ''' </summary>
    Private Function _calculateVarsHash(ByVal vars As ZedGraphVarCollection) As Integer
        ' XOR ignores order, so reordering vars keeps the hash. Two vars with the same LegendText
        ' and no ReferTo cancel out: 2 Xor h Xor h = 2.
        Dim hash As Integer = vars.Count
        For Each v As ZedGraphVar In vars
            ' A var with a Nothing LegendText throws here.
            hash = hash Xor v.LegendText.GetHashCode()
            If v.ReferTo IsNot Nothing Then
                hash = hash Xor v.ReferTo.LegendText.GetHashCode()
            End If
        Next
        Return hash
    End Function


#Region "Labels"
    ''' <summary>
    ''' Update the value shown in the legend for a given var name.
    ''' </summary>
    ''' <param name="legendText">Legend lookup key columns</param>
    ''' <param name="newValue">The new number as string</param>
    Public Sub UpdateLabelValue(legendText As String, newValue As String)
        ' Matches Tag ignoring case and updates only the first matching row.
        If _grid Is Nothing Then Return
        For Each row As DataGridViewRow In _grid.Rows
            If row.Tag IsNot Nothing AndAlso
               String.Equals(CStr(row.Tag), legendText, StringComparison.OrdinalIgnoreCase) Then

                ' A match with the Value column hidden still ends the search without writing
                ' anything.
                If Me._showValueColumn = False Then Return

                row.Cells("Value").Value = newValue
                Return
            End If
        Next
    End Sub

    Public Sub UpdateLegendColor(legendText As String, newColor As Color)
        If _grid Is Nothing Then Return
        ' Find the grid row whose Tag matches the legend text
        Dim targetRowIndex As Integer = -1
        For i As Integer = 0 To _grid.Rows.Count - 1
            Dim row = _grid.Rows(i)
            If row.Tag IsNot Nothing AndAlso
               String.Equals(CStr(row.Tag), legendText, StringComparison.OrdinalIgnoreCase) Then
                targetRowIndex = i
                Exit For
            End If
        Next
        If targetRowIndex = -1 Then Return
        Dim targetRow = _grid.Rows(targetRowIndex)
        ' Update the Name cell background colour (always exists)
        targetRow.Cells("Name").Style.BackColor = newColor
        targetRow.Cells("Name").Style.SelectionBackColor = newColor
        targetRow.Cells("Name").Style.ForeColor = Color.Black
        ' Update the original-order list and _var_colors for sorting restores
        For i As Integer = 0 To _originalOrder.Count - 1
            If _originalOrder(i).Tag IsNot Nothing AndAlso
               String.Equals(CStr(_originalOrder(i).Tag), legendText, StringComparison.OrdinalIgnoreCase) Then
                ' Position in _originalOrder equals var index, so this keeps the colour that Axis
                ' selections use in _grid_CellValueChanged current.
                If i < _var_colors.Count Then _var_colors(i) = newColor
                Exit For
            End If
        Next
        ' Update Color cell only when the row represents the axis's own variable
        Dim axisLegendName As String = CStr(targetRow.Cells("Axis").Value)
        Dim myName As String = CStr(targetRow.Cells("Name").Value)
        ' The swatch follows this colour only when the row is its own axis; rows pointing at
        ' another var keep that var's colour.
        If String.Equals(axisLegendName, myName, StringComparison.OrdinalIgnoreCase) Then
            targetRow.Cells("Color").Style.BackColor = newColor
            targetRow.Cells("Color").Style.SelectionBackColor = newColor
        End If
        ' Update the cached originalOrder rows as well
        For Each origRow As DataGridViewRow In _originalOrder
            ' After a sort or restore the displayed rows are new objects, so the cached row needs
            ' the same change for a later restore.
            If origRow.Tag IsNot Nothing AndAlso
               String.Equals(CStr(origRow.Tag), legendText, StringComparison.OrdinalIgnoreCase) Then
                If origRow.Cells.Count > 0 Then
                    For Each cell As DataGridViewCell In origRow.Cells
                        If cell.OwningColumn IsNot Nothing AndAlso cell.OwningColumn.Name = "Name" Then
                            cell.Style.BackColor = newColor
                            cell.Style.SelectionBackColor = newColor
                            cell.Style.ForeColor = Color.Black
                        ElseIf cell.OwningColumn IsNot Nothing AndAlso cell.OwningColumn.Name = "Color" Then
                            If String.Equals(axisLegendName, myName, StringComparison.OrdinalIgnoreCase) Then
                                cell.Style.BackColor = newColor
                                cell.Style.SelectionBackColor = newColor
                            End If
                        End If
                    Next
                End If
                Exit For
            End If
        Next
    End Sub


    Public Property ShowValueColumn As Boolean
        Get
            Return _showValueColumn
        End Get
        Set(value As Boolean)
            ' Existing rows are not given the "0.00" placeholder; the column only becomes visible.
            _showValueColumn = value

            ' Update Value column visibility if grid exists
            If _grid IsNot Nothing AndAlso _grid.Columns.Contains("Value") Then
                _grid.Columns("Value").Visible = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Dynamically resize form while keeping grid content visible
    ''' </summary>
    Private Sub Form_Resize(ByVal sender As Object, ByVal e As EventArgs)
        ' With no rows, no size limits are enforced.
        If _grid Is Nothing OrElse _grid.RowCount = 0 Then Return

        ' Enforce minimum width to keep all columns visible
        If Me.ClientSize.Width < _minFormWidth Then
            ' Setting ClientSize raises Resize again; the width then equals _minFormWidth and
            ' passes this check.
            Me.ClientSize = New Size(_minFormWidth, Me.ClientSize.Height)
            Return
        End If

        ' Calculate minimum height needed to display all rows without scrollbar
        Dim headerHeight As Integer = _grid.ColumnHeadersHeight
        Dim rowsHeight As Integer = _grid.RowCount * _grid.RowTemplate.Height
        ' The margin is 8 here but 30 in UpdateLegend, so any resize trims the extra 22 px left by
        ' UpdateLegend.
        Dim desiredHeight As Integer = headerHeight + rowsHeight + SystemInformation.HorizontalScrollBarHeight + 8

        ' Only reduce form height if it is larger than needed to display everything 
        If Me.ClientSize.Height > desiredHeight Then
            Me.ClientSize = New Size(Me.ClientSize.Width, desiredHeight)
        End If
    End Sub

    'handler for immediate en events when checkbox is checked
    Private Sub _grid_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs)
        ' A checkbox change stays pending until the cell loses focus; committing here raises
        ' CellValueChanged on the click itself.
        If _grid.IsCurrentCellDirty Then
            _grid.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If
    End Sub


    ''' <summary>
    ''' This also fires for values set in code, not only user edits, so every En, Vis or Axis
    ''' assignment in this class reaches the events below.
    ''' </summary>
    Private Sub _grid_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        ' Only act on user edits in actual data cells
        If e.RowIndex < 0 Then Return

        Dim row As DataGridViewRow = _grid.Rows(e.RowIndex)
        Dim lbl As String = CStr(row.Tag)
        Dim col As String = _grid.Columns(e.ColumnIndex).Name

        Select Case col
            Case "En"
                Dim enabled As Boolean = Convert.ToBoolean(row.Cells("En").Value)
                RaiseEvent EnChanged(lbl, enabled)

            Case "Vis"
                Dim vis As Boolean = Convert.ToBoolean(row.Cells("Vis").Value)
                RaiseEvent VisChanged(lbl, vis)

            Case "Axis"
                Dim cell As DataGridViewComboBoxCell = CType(row.Cells("Axis"), DataGridViewComboBoxCell)
                Dim legend_text As String = CStr(cell.Value)          ' new legend name
                ' The item index equals the var index at the last rebuild, which is also the index
                ' into _var_colors.
                Dim new_axis_index As Integer = cell.Items.IndexOf(legend_text)

                If new_axis_index >= 0 Then
                    ' Update Color column
                    If new_axis_index < _var_colors.Count Then
                        ' Overwrites the swatch style copied during a sort or restore, since Axis
                        ' is set after Color in those copy loops.
                        row.Cells("Color").Style.BackColor = _var_colors(new_axis_index)
                        row.Cells("Color").Style.SelectionBackColor = _var_colors(new_axis_index)
                    End If
                    RaiseEvent AxisChanged(lbl, CStr(new_axis_index))
                End If

        End Select
    End Sub

    Private Sub _grid_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        If e.RowIndex >= 0 Then
            Dim colName As String = _grid.Columns(e.ColumnIndex).Name
            If colName = "Name" OrElse colName = "Color" Then
                Dim row As DataGridViewRow = _grid.Rows(e.RowIndex)
                Dim legendText As String = CStr(row.Tag)

                ' For color column, if axis is set, send axis legend name instead of own legend
                If colName = "Color" Then
                    ' The Axis value is a TranslationText; its item index is the index of the axis
                    ' var, whose cached row Tag holds the LegendText that the event sends.
                    Dim axisCell As DataGridViewComboBoxCell = CType(row.Cells("Axis"), DataGridViewComboBoxCell)
                    Dim axisIndex As Integer = axisCell.Items.IndexOf(axisCell.Value)
                    If axisIndex >= 0 Then
                        legendText = CStr(_originalOrder(axisIndex).Tag)
                    End If
                End If

                ' Screen coordinates 5 px right of the legend window, near its top edge.
                Dim p As New Point(Me.Location.X + Me.Width + 5, Me.Location.Y + 5)
                RaiseEvent LegendNameDoubleClick(legendText, p)
            End If
        End If
    End Sub

    Private Sub _grid_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs)
        ' Prevent editing cells that are marked as read-only
        If _grid.Rows(e.RowIndex).Cells(e.ColumnIndex).ReadOnly Then
            ' Covers cells such as En after DisableEnButtons, whose column is editable but whose
            ' cell is not.
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' A first click on Name or Axis sorts ascending, a second descending, and a third restores the
    ''' original order.
    ''' </summary>
    Private Sub _grid_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        Dim colName As String = _grid.Columns(e.ColumnIndex).Name
        Dim didSort As Boolean = False

        ' Handle Name column - cycle through sort states: original -> ascending -> descending -> original
        If colName = "Name" Then
            ' Cycle to next name sort state
            _axisSortState = 0
            ' Mod 3 wraps descending (2) back to original (0).
            _nameSortState = (_nameSortState + 1) Mod 3

            Select Case _nameSortState
                Case 0  ' Restore original order
                    _restoreOriginalOrder()
                Case 1  ' Ascending
                    _sortByColumn("Name", True)
                Case 2  ' Descending
                    _sortByColumn("Name", False)
            End Select
            didSort = True

            ' Handle Axis column - same cycling behavior
        ElseIf colName = "Axis" Then
            _nameSortState = 0
            _axisSortState = (_axisSortState + 1) Mod 3

            Select Case _axisSortState
                Case 0  ' Restore original order
                    _restoreOriginalOrder()
                Case 1  ' Ascending
                    _sortByColumn("Axis", True)
                Case 2  ' Descending
                    _sortByColumn("Axis", False)
            End Select
            didSort = True
        End If

        ' After sorting, properly set selection/focus by selecting row first, then a cell
        ' This tells the DataGridView which row is "active" - fixes selection/copy issues
        If didSort Then
            ' The first cell of the rebuilt rows may be in edit with the value it had before its
            ' value was copied (Mono does so); cancelling keeps the copied En instead of that one.
            _grid.CancelEdit()
            ' Clear selection first
            _grid.ClearSelection()
            ' Resume layout to allow UI update
            _grid.ResumeLayout()
            ' Now set current cell - DataGridView will automatically mark the row as selected
            If _grid.Rows.Count > 0 Then
                ' First set to 'Vis' cell which will select the first row
                _grid.CurrentCell = _grid.Rows(0).Cells("Vis")
                ' Process the UI change
                Application.DoEvents()
                ' Now set to the 'En' cell - selection follows the active row
                _grid.CurrentCell = _grid.Rows(0).Cells("En")
            End If
            ' Force a repaint to ensure checkboxes update correctly
            _grid.Refresh()
            _grid.Invalidate()
            _grid.Update()
        End If
    End Sub

#End Region


#Region "Column handling"

    ''' <summary>
    ''' Toggles a whole checkbox column at once: checks all unless every row is already checked.
    ''' </summary>
    Private Sub _grid_ColumnHeaderMouseDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs)
        ' Only handle double-click on Vis or En columns
        If _grid Is Nothing OrElse _grid.Rows.Count = 0 Then Return

        Dim colName As String = _grid.Columns(e.ColumnIndex).Name
        ' Other columns keep the default header double-click behaviour.
        If colName <> "En" AndAlso colName <> "Vis" Then Return

        ' A pending edit is committed first so the count below sees the value the user just
        ' clicked.
        If _grid.IsCurrentCellInEditMode Then
            _grid.EndEdit()
            _grid.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If

        ' Break the current-cell reference so it doesn't follow after suspension.
        _grid.CurrentCell = Nothing
        _grid.ClearSelection()

        ' Determine whether to check or uncheck all
        Dim checkedCount As Integer = 0
        Dim totalCount As Integer = _grid.Rows.Count

        ' Example: 3 of 5 checked gives shouldCheck True and all become checked. 5 of 5 gives
        ' False and all become unchecked.
        For Each row As DataGridViewRow In _grid.Rows
            Dim val = row.Cells(colName).Value
            If val IsNot Nothing AndAlso Convert.ToBoolean(val) Then
                checkedCount += 1
            End If
        Next

        ' If not all are checked, check all; otherwise uncheck all
        Dim shouldCheck As Boolean = (checkedCount < totalCount)

        ' Suspend layout so targeted controls can paint in a coherent state
        _grid.SuspendLayout()
        For Each row As DataGridViewRow In _grid.Rows
            Dim cell As DataGridViewCell = row.Cells(colName)
            ' Read-only cells keep their value and raise no event, but they still count in
            ' totalCount above.
            If cell.ReadOnly Then Continue For
            cell.Value = shouldCheck
            Dim lbl As String = CStr(row.Tag)
            If colName = "En" Then
                RaiseEvent EnChanged(lbl, shouldCheck)
            ElseIf colName = "Vis" Then
                RaiseEvent VisChanged(lbl, shouldCheck)
            End If

        Next
        _grid.ResumeLayout()

        ' Force repaint 
        _grid.Refresh()
        _grid.Invalidate()
        _grid.Update()

        ' Reapply checkbox cell foreground colour
        For Each row As DataGridViewRow In _grid.Rows
            row.Cells(colName).Style.ForeColor = row.Cells(colName).Style.ForeColor
        Next
    End Sub

    ''' <summary>
    ''' Only En, Vis and Axis carry over from the current display; Value and styles come from the
    ''' cached rows.
    ''' </summary>
    Private Sub _restoreOriginalOrder()
        ' Restore the original order of zed_graph_vars - preserving membership from _originalOrder only

        ' End edit mode before refreshing data
        If _grid.IsCurrentCellInEditMode Then
            _grid.EndEdit()
            _grid.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If

        _grid.CurrentCell = Nothing
        _grid.ClearSelection()

        _grid.SuspendLayout()

        ' Save current checkbox states before clearing
        Dim savedValues As New Dictionary(Of String, ZedGraphFormLegend.CheckboxState)
        ' Read before Rows.Clear, because afterwards the displayed values are gone.
        For Each row As DataGridViewRow In _grid.Rows
            If row.Tag IsNot Nothing Then
                Dim lbl As String = CStr(row.Tag)
                Dim enState As Boolean = If(row.Cells("En").Value IsNot Nothing, Convert.ToBoolean(row.Cells("En").Value), False)
                Dim visState As Boolean = If(row.Cells("Vis").Value IsNot Nothing, Convert.ToBoolean(row.Cells("Vis").Value), False)
                ' The dictionary compares keys case-sensitively and the last row with a given Tag
                ' wins.
                savedValues(lbl) = New ZedGraphFormLegend.CheckboxState(enState, visState) With {.AxisValue = row.Cells("Axis").Value}
            End If
        Next

        ' Clearing fires no value events. The rebuild below does, so the chart gets En, Vis and
        ' Axis events for every row again.
        _grid.Rows.Clear()

        ' Rebuild grid from _originalOrder list (this preserves only what was originally in the grid)
        For Each origRow As DataGridViewRow In _originalOrder
            Dim y As Integer = _grid.Rows.Add()
            Dim row = _grid.Rows(y)
            row.Tag = origRow.Tag

            ' Preserve checkbox states from previous grid display
            Dim enValue As Boolean = False
            Dim visValue As Boolean = False
            Dim axisValue As Object = origRow.Cells(_grid.Columns("Axis").Index).Value
            ' A cached row with no saved state comes back with both boxes unchecked and its cached
            ' axis.
            If origRow.Tag IsNot Nothing AndAlso savedValues.ContainsKey(CStr(origRow.Tag)) Then
                enValue = savedValues(CStr(origRow.Tag)).EnValue
                visValue = savedValues(CStr(origRow.Tag)).VisValue
                axisValue = savedValues(CStr(origRow.Tag)).AxisValue
            End If

            ' Copy all cell values from original row and preserve styling
            For colIdx As Integer = 0 To origRow.Cells.Count - 1
                ' Assumes the cached rows have the same column order as the grid, since both come
                ' from the same grid.
                Dim colName As String = _grid.Columns(colIdx).Name
                If colName = "En" Then
                    row.Cells(colIdx).Value = enValue
                ElseIf colName = "Vis" Then
                    row.Cells(colIdx).Value = visValue
                Else
                    ' Values written by UpdateLabelValue to sorted copies are not in the cached
                    ' rows, so they revert until the next update.
                    row.Cells(colIdx).Value = origRow.Cells(colIdx).Value
                End If
                row.Cells(colIdx).Style.BackColor = origRow.Cells(colIdx).Style.BackColor
                row.Cells(colIdx).Style.SelectionBackColor = origRow.Cells(colIdx).Style.SelectionBackColor
                row.Cells(colIdx).Style.ForeColor = origRow.Cells(colIdx).Style.ForeColor
                row.Cells(colIdx).Style.Alignment = origRow.Cells(colIdx).Style.Alignment
                ' Combining the two keeps a disabled En cell read-only even though the column is
                ' editable.
                row.Cells(colIdx).ReadOnly = _grid.Columns(colIdx).ReadOnly Or origRow.Cells(colIdx).ReadOnly

                ' Re-populate combobox items and set value for Axis column
                If TypeOf origRow.Cells(colIdx) Is DataGridViewComboBoxCell Then
                    ' Items are copied before Value because a combo value outside its items is
                    ' rejected.
                    Dim origCombo As DataGridViewComboBoxCell = CType(origRow.Cells(colIdx), DataGridViewComboBoxCell)
                    Dim newCombo As DataGridViewComboBoxCell = CType(row.Cells(colIdx), DataGridViewComboBoxCell)
                    newCombo.Items.Clear()
                    For Each item In origCombo.Items
                        newCombo.Items.Add(item)
                    Next
                    ' Raises CellValueChanged for Axis, which re-raises AxisChanged and resets the
                    ' swatch from _var_colors.
                    newCombo.Value = axisValue
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the grid with new rows. The previous row objects stay referenced by rowList and by
    ''' _originalOrder.
    ''' </summary>
    Private Sub _sortByColumn(ByVal columnName As String, ByVal ascending As Boolean)
        ' End edit mode before sorting
        If _grid.IsCurrentCellInEditMode Then
            _grid.EndEdit()
            _grid.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If

        _grid.CurrentCell = Nothing
        _grid.ClearSelection()

        ' Suspend layout for smooth sorting
        _grid.SuspendLayout()

        ' Collect all rows into a list
        Dim rowList As New List(Of DataGridViewRow)
        ' Rows are collected before Rows.Clear so they remain available as the copy source
        ' afterwards.
        For Each row As DataGridViewRow In _grid.Rows
            rowList.Add(row)
        Next

        ' Sort the list based on column
        If ascending Then
            ' List.Sort is not stable, so rows with equal keys, such as several on one axis, can
            ' come out in any order.
            rowList.Sort(Function(r1, r2) String.Compare(CStr(r1.Cells(columnName).Value),
                                                         CStr(r2.Cells(columnName).Value),
                                                         StringComparison.OrdinalIgnoreCase))
        Else
            rowList.Sort(Function(r1, r2) String.Compare(CStr(r2.Cells(columnName).Value),
                                                         CStr(r1.Cells(columnName).Value),
                                                         StringComparison.OrdinalIgnoreCase))
        End If

        ' Clear and re-add rows in sorted order, preserving cell values and styles
        _grid.Rows.Clear()
        ' Every value copied below raises CellValueChanged, so sorting re-sends En, Vis and Axis
        ' events for each row.
        For Each sortedRow As DataGridViewRow In rowList
            Dim y As Integer = _grid.Rows.Add()
            Dim newRow = _grid.Rows(y)
            newRow.Tag = sortedRow.Tag

            ' Copy all cell values from sorted row and preserve styling
            For colIdx As Integer = 0 To sortedRow.Cells.Count - 1
                newRow.Cells(colIdx).Value = sortedRow.Cells(colIdx).Value
                newRow.Cells(colIdx).Style.BackColor = sortedRow.Cells(colIdx).Style.BackColor
                newRow.Cells(colIdx).Style.SelectionBackColor = sortedRow.Cells(colIdx).Style.SelectionBackColor
                newRow.Cells(colIdx).Style.ForeColor = sortedRow.Cells(colIdx).Style.ForeColor
                newRow.Cells(colIdx).Style.Alignment = sortedRow.Cells(colIdx).Style.Alignment
                newRow.Cells(colIdx).ReadOnly = _grid.Columns(colIdx).ReadOnly Or sortedRow.Cells(colIdx).ReadOnly

                ' Re-populate combobox items and set value for Axis column
                If TypeOf sortedRow.Cells(colIdx) Is DataGridViewComboBoxCell Then
                    Dim sourceCombo As DataGridViewComboBoxCell = CType(sortedRow.Cells(colIdx), DataGridViewComboBoxCell)
                    Dim targetCombo As DataGridViewComboBoxCell = CType(newRow.Cells(colIdx), DataGridViewComboBoxCell)
                    targetCombo.Items.Clear()
                    For Each item In sourceCombo.Items
                        targetCombo.Items.Add(item)
                    Next
                    targetCombo.Value = sourceCombo.Value
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Also affects rows created by later rebuilds through _DisableEnButtons. En values already set
    ''' stay as they are.
    ''' </summary>
    Friend Sub DisableEnButtons()
        ' Disable En checkboxes in all rows
        _DisableEnButtons = True
        ' If the grid does not exist yet, only the flag is set, and UpdateLegend applies it.
        If _grid IsNot Nothing Then

            ' Disable individual cell checkboxes
            For Each row As DataGridViewRow In _grid.Rows
                row.Cells("En").ReadOnly = True
                row.Cells("En").Style.BackColor = Color.LightGray
                row.Cells("En").Style.ForeColor = Color.DimGray
            Next
        End If
    End Sub

    ''' <summary>
    ''' If called before the grid exists, the flag is read by _initGrid when it builds the column.
    ''' </summary>
    Friend Sub HideEnColumn()
        ' Hide the En checkbox column
        _hideEnColumn = True
        ' This changes only visibility. _minFormWidth is recalculated only on the next full
        ' rebuild.
        If _grid IsNot Nothing AndAlso _grid.Columns.Contains("En") Then
            _grid.Columns("En").Visible = False
        End If
    End Sub

#End Region


End Class
