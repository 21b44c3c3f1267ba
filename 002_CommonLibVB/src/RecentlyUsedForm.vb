''' <summary>
''' Shows a pick-from-recent dialog for either a folder or a file, backed by a plain text file with
''' one entry per line. The constructor stores the list path, mode and caption, and Load fills the
''' combo from that file. Browse opens a folder or file picker and puts its result into the combo
''' text. OK saves the trimmed entry at the top of the list, followed by up to nine other stored
''' entries, then closes. FormClosing maps the private OK flag to DialogResult, so CurrentSelection
''' is meaningful only after an OK result.
''' </summary>
Public Class RecentlyUsedForm
    ''' <summary>
    ''' Path of the recent list, read in Load and overwritten in ButtonOk_Click.
    ''' </summary>
    Private _file_name        As String = ""
    Private _folder_mode      As Boolean = True
    Private _current_selection As String = ""
    Private _title            As String = ""
    ''' <summary>
    ''' Set only by a successful OK, just before closing.
    ''' </summary>
    Private _ok_result        As Boolean = False

    Public Property FolderMode() As Boolean
        Get
            Return _folder_mode
        End Get
        Set(value As Boolean)
            _folder_mode = value
        End Set
    End Property

    Public ReadOnly Property CurrentSelection() As String
        Get
            Return _current_selection
        End Get
    End Property

    Public Property Title() As String
        Get
            Return _title
        End Get
        Set(value As String)
            _title = value
            ' Updates the caption at once; Load also applies _title, so setting it before showing
            ' is enough.
            Me.Text = _title
        End Set
    End Property

    ''' <summary>
    ''' Create
    ''' </summary>
    ''' <param name="p_file_name">Files - this class should store</param>
    ''' <param name="p_folder_mode">Folder mode</param>
    ''' <param name="p_title">Title for dialogue</param>
    Public Sub New(p_file_name As String, p_folder_mode As Boolean, Optional p_title As String = "")

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()
        ' The title is not copied to Text here; Load does that.
        _file_name   = p_file_name
        _folder_mode = p_folder_mode
        _title       = p_title
        ' Добавьте все инициализирующие действия после вызова InitializeComponent().
    End Sub

    ''' <summary>
    ''' Closing
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">event</param>
    Private Sub RecentlyUsedForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

        ' DialogResult is assigned on every close, so Escape or the window's close button report
        ' Cancel unless OK ran first.
        If _ok_result Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If

    End Sub

    ''' <summary>
    ''' Check keydown
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">event</param>
    Private Sub RecentlyUsedForm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode

            Case Keys.Escape
                Me.Close()

            Case Keys.Enter
                ' Enter reuses the OK handler, so blank text leaves the form open.
                ButtonOk_Click(Nothing, New EventArgs)

        End Select

    End Sub


    ''' <summary>
    ''' Load
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">event</param>
    Private Sub RecentlyUsedForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim l_lines() As String = Nothing
        Try
            ' A missing or unreadable file leaves l_lines as Nothing, and the combo simply starts
            ' empty.
            l_lines = IO.File.ReadAllLines(_file_name)
        Catch ex As Exception
        End Try

        If (l_lines IsNot Nothing) Then
            Me.ComboNames.Items.AddRange(l_lines)
        End If

        If (Me.ComboNames.Items.Count > 0) Then
            ' Index 0 is the most recent pick, because OK writes it first.
            Me.ComboNames.SelectedIndex = 0
        End If

        Me.Text = _title

    End Sub

    ''' <summary>
    ''' Browse
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">event</param>
    Private Sub ButtonBrowse_Click(sender As Object, e As EventArgs) Handles ButtonBrowse.Click

        Dim l_selection As String = Me.ComboNames.Text

        If _folder_mode Then
            If (Not IO.Directory.Exists(l_selection)) Then
                ' Text that is not an existing folder falls back to the Desktop, so the picker
                ' opens at a real location.
                l_selection = My.Computer.FileSystem.SpecialDirectories.Desktop
            End If

            Dim l_dlg As New FolderBrowserDialog
            l_dlg.ShowNewFolderButton = False
            l_dlg.SelectedPath        = l_selection

            If (l_dlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                l_selection = l_dlg.SelectedPath
            Else
                ' Cancelling the picker leaves the combo text unchanged.
                Exit Sub
            End If
        Else
            If (Not IO.File.Exists(l_selection)) Then
                ' In file mode, a path that does not exist is cleared rather than passed to the
                ' dialog.
                l_selection = ""
            End If

            Dim l_dlg As New OpenFileDialog
            l_dlg.FileName = l_selection
            If (l_dlg.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                l_selection = l_dlg.FileName
            Else
                Exit Sub
            End If
        End If

        Me.ComboNames.Text = l_selection
        Me.ComboNames.Focus()

    End Sub

    ''' <summary>
    ''' Ok - save active file with sel directory on top
    ''' </summary>
    ''' <param name="sender">sender</param>
    ''' <param name="e">event</param>
    Private Sub ButtonOk_Click(sender As Object, e As EventArgs) Handles ButtonOk.Click

        ' Whitespace-only text also counts as empty.
        If (Me.ComboNames.Text.Trim = "") Then
            Exit Sub
        End If

        _current_selection = Me.ComboNames.Text.Trim

        Dim l_list As New Generic.List(Of String)
        l_list.Add(_current_selection)

        ' l_cnt starts at 1 to count the selection, so at most 10 lines are written. For example,
        ' with items A, B, C and B selected, the file becomes B, A, C, and items equal to the
        ' selection are dropped.
        Dim l_cnt As Integer = 1
        For Each l_it In Me.ComboNames.Items

            If (_current_selection <> l_it) AndAlso (l_cnt < 10) Then
                l_list.Add(l_it)
                l_cnt += 1
            End If

        Next

        Try
            ' A write failure is swallowed, and the dialog still closes with OK.
            IO.File.WriteAllLines(_file_name, l_list.ToArray)
        Catch ex As Exception
        End Try

        _ok_result = True
        Me.Close()

    End Sub


End Class
