' A user control that pairs a filename text box with browse and info buttons, and shows a
' placeholder in gray italics when the box holds nothing else. The focus handlers swap the
' placeholder out and back in, and TextFileName hides it from callers by returning an empty
' string. A path arrives either from the browse dialog after an existence check or from one
' dropped file with an allowed extension, and both routes raise FileSelected.
Imports CommonLib
Public Class TextBrowseFile
    Private _txt_backcolor As Color = Color.Moccasin
    Private _default_txt As String = "default text"
    Private _file_type As Dialog.DialogExt.TipoFile
    Private _btn_info_visible As Boolean = False
    Private _color_txt_filename_none As Color = Color.DimGray
    Private _color_txt_filename_selected As Color = Color.Black

    ''' <summary>
    ''' This value and ButtonInfoVisible are pushed to the inner controls only by the Load handler,
    ''' so changing them after load does not restyle the control.
    ''' </summary>
    Public Property TextBackColor() As Color
        Get
            Return _txt_backcolor
        End Get
        Set(ByVal value As Color)
            _txt_backcolor = value
        End Set
    End Property
    Public Property DefaultText() As String
        Get
            Return _default_txt
        End Get

        Set(ByVal value As String)
            _default_txt = value
        End Set
    End Property

    Public Property FileType() As Dialog.DialogExt.TipoFile
        Get
            Return _file_type
        End Get

        Set(ByVal value As Dialog.DialogExt.TipoFile)
            _file_type = value
        End Set
    End Property
    Public Property ButtonInfoVisible() As Boolean
        Get
            Return _btn_info_visible
        End Get

        Set(ByVal value As Boolean)
            _btn_info_visible = value
        End Set
    End Property
    ''' <summary>
    ''' The getter trims the text and returns an empty string for the placeholder, so "  C:\a.txt "
    ''' gives "C:\a.txt". The setter moves the caret to the end and scrolls, which keeps the tail of
    ''' a long path in view.
    ''' </summary>
    Public Property TextFileName() As String
        Get
            If (txt_filename.Text.Trim = _default_txt) Then
                Return ""
            End If
            Return txt_filename.Text.Trim
        End Get

        Set(ByVal value As String)
            txt_filename.Text = value
            txt_filename.SelectionLength = 0
            txt_filename.SelectionStart = txt_filename.TextLength
            txt_filename.ScrollToCaret()
        End Set
    End Property
    ''' <summary>
    ''' Uses the same trimmed comparison as the TextFileName getter.
    ''' </summary>
    Public Function IsDefaultText() As Boolean
            If (txt_filename.Text.Trim = _default_txt) Then
                Return True
            Else
                Return False
            End If
    End Function
    ''' <summary>
    ''' The box is emptied on entry so typing starts clean, and the resulting TextChanged switches
    ''' to black regular text.
    ''' </summary>
    Private Sub txt_filename_GotFocus(sender As Object, e As EventArgs) Handles txt_filename.GotFocus
        If (txt_filename.Text.Trim = _default_txt) Then
            txt_filename.Text = ""
        End If

    End Sub
    ''' <summary>
    ''' A blank box gets the placeholder back, and TextChanged then restores gray italics.
    ''' </summary>
    Private Sub txt_filename_LostFocus(sender As Object, e As EventArgs) Handles txt_filename.LostFocus
        If (txt_filename.Text.Trim = "") Then
            txt_filename.Text = _default_txt
        End If

    End Sub

    Private Sub txt_filename_TextChanged(sender As Object, e As EventArgs) Handles txt_filename.TextChanged
        ' The replaced font is disposed once the box has its handle; before that the box may still
        ' lay out its text with it (as under Mono), so that one is kept.
        Dim _font_old As Font = txt_filename.Font
        ' The new Font copies the current one and changes only the style, so family and size carry
        ' over.
        If (txt_filename.Text.Trim = _default_txt) Then
            txt_filename.ForeColor = _color_txt_filename_none
            Dim _font_normal As New Font(txt_filename.Font, FontStyle.Italic)
            txt_filename.Font = _font_normal
        Else
            txt_filename.ForeColor = _color_txt_filename_selected
            Dim _font_normal As New Font(txt_filename.Font, FontStyle.Regular)
            txt_filename.Font = _font_normal
        End If
        If txt_filename.IsHandleCreated Then _font_old.Dispose()
    End Sub
    ''' <summary>
    ''' A cancelled dialog changes nothing, and a chosen path that no longer exists is rejected with
    ''' a message.
    ''' </summary>
    Private Sub btn_browse_Click(sender As Object, e As EventArgs) Handles btn_browse.Click
        Dim _browse As New Dialog.DialogExt(_file_type, "Select file")
        If (_browse.OpenFile() = DialogResult.OK) Then
            If (IO.File.Exists(_browse.GetFileName()) = False) Then
                MsgBox("File not found", MsgBoxStyle.Information, "Select file")
            Else
                TextFileName = _browse.GetFileName()
                RaiseEvent FileSelected(Me, TextFileName)
            End If
        End If
    End Sub
    Private Sub btn_info_Click(sender As Object, e As EventArgs) Handles btn_info.Click
        RaiseEvent ButtonInfoClick(Me)
    End Sub
    ''' <summary>
    ''' The handler is called directly so the placeholder style is applied at load whether or not
    ''' the assignment raised TextChanged.
    ''' </summary>
    Private Sub TextBrowseFile_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txt_filename.BackColor = _txt_backcolor
        txt_filename.Text = _default_txt
        txt_filename_TextChanged(Nothing, New EventArgs)
        btn_info.Visible = _btn_info_visible
    End Sub

    Public Event FileSelected(ByVal sender As Object, ByVal filename As String)
    Public Event ButtonInfoClick(ByVal sender As Object)

    ''' <summary>
    ''' The drop is accepted only for exactly one file whose name ends with an extension for the
    ''' current file type, compared case-insensitively. For example, "DATA.CSV" matches if the list
    ''' holds ".csv".
    ''' </summary>
    Private Sub txt_filename_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_filename.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
            If (files.Length = 1) Then
                Dim f As String = files(0)
                Dim filetype_allowed As List(Of String) = Dialog.DialogExt.GetTipoFileSupported(_file_type)
                For Each ext As String In filetype_allowed
                    If (f.ToUpper.EndsWith(ext.ToUpper)) Then
                        TextFileName = f
                        RaiseEvent FileSelected(Me, TextFileName)
                    End If
                Next

            End If
        End If

    End Sub
    ''' <summary>
    ''' The copy cursor is offered for any single file, because the extension is checked only when
    ''' the file is dropped.
    ''' </summary>
    Private Sub txt_filename_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_filename.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())

            If (files.Length = 1) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If

        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub txt_filename_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_filename.DragLeave

    End Sub
    Private Sub txt_filename_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles txt_filename.DragOver

    End Sub
End Class
