' A user control that puts a check box (myCheckBox) in a panel and can show a help icon
' (myPicture) beside it. Setting HelpMessage or Font rebuilds the icon through _load_help_image,
' which scales the help resource to the measured text height. An empty or whitespace-only message
' hides the icon and collapses its width to zero. Appearance properties are forwarded to the inner
' panel and check box, and OnPaint copies the panel's size onto the control. Check-box events are
' re-raised with this control as sender, and clicking the icon opens a modal help form near the
' pointer.
Imports CommonLib

Public Class CheckBoxPlus
    Public Sub New()
        ' 此為設計工具所需的呼叫。
        InitializeComponent()

        ' 在 InitializeComponent() 呼叫之後加入任何初始設定。
        Me.AutoSize = True
    End Sub

    Private Sub CheckBoxPlus_Load(sender As Object, e As EventArgs) Handles Me.Load
        _load_help_image()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        ' Copying the panel's size on every paint keeps the control's bounds following the
        ' auto-sized panel after any property setter calls Invalidate.
        Size = myPanel.Size
    End Sub

    ''' <summary>
    ''' The icon becomes a square whose side is the text height. For example, if MeasureString
    ''' returns 14.6, _MeasureText adds 1 to give 15.6, and CInt rounds that to a 16x16 bitmap.
    ''' </summary>
    Private Sub _load_help_image()
        ' Whitespace-only messages count as empty, so no icon is shown and it takes no width.
        If _help_message.Trim = "" Then
            myPicture.BackgroundImage = Nothing
            myPicture.Visible = False
            myPicture.Width = 0
            Exit Sub
        End If

        Dim msf As SizeF
        Using g As Graphics = Me.CreateGraphics
            msf = _MeasureText(g, Me.Text, Me.Font, 1000)
        End Using
        ' The old bitmap is kept until its replacement is assigned and is disposed only after
        ' that. The icon and its temporary bitmap are released by Using, because _ResizeBitmap
        ' draws them into a new bitmap.
        Dim old_image As Image = myPicture.BackgroundImage
        Using help_icon As Icon = My.Resources.help, source As Bitmap = help_icon.ToBitmap
            myPicture.BackgroundImage = _ResizeBitmap(source, CInt(msf.Height), CInt(msf.Height))
        End Using
        If old_image IsNot Nothing Then old_image.Dispose()
        myPicture.Visible = True
        myPicture.Width = CInt(msf.Height)
        ' The icon's width follows the text height, while its height matches the check box.
        myPicture.Height = myCheckBox.Height
    End Sub

    '-------------------------------------------------------
    '屬性
    '-------------------------------------------------------

    Public Overloads Property Font As Font
        Get
            Return myPanel.Font
        End Get
        Set(value As Font)
            myPanel.Font = value
            myCheckBox.Font = value
            ' A new font changes the measured text height, so the icon is rebuilt at the new size.
            _load_help_image()
            Invalidate()
        End Set
    End Property

    Public Overloads Property ForeColor As Color
        Get
            Return myPanel.ForeColor
        End Get
        Set(value As Color)
            myPanel.ForeColor = value
            myCheckBox.ForeColor = value
            Invalidate()
        End Set
    End Property

    Public Overloads Property BackColor As Color
        Get
            Return myPanel.BackColor
        End Get
        Set(value As Color)
            myPanel.BackColor = value
            myCheckBox.BackColor = value
            Invalidate()
        End Set
    End Property

    Public Property CheckAlign As ContentAlignment
        Get
            Return myCheckBox.CheckAlign
        End Get
        Set(ByVal value As ContentAlignment)
            myCheckBox.CheckAlign = value
            Invalidate()
        End Set
    End Property

    Public Property Checked As Boolean
        Get
            Return myCheckBox.Checked
        End Get
        Set(ByVal value As Boolean)
            myCheckBox.Checked = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor sets this to True, so the panel and check box size themselves to their
    ''' content by default.
    ''' </summary>
    Public Overloads Property AutoSize As Boolean
        Get
            Return myPanel.AutoSize
        End Get
        Set(ByVal value As Boolean)
            myPanel.AutoSize = value
            myCheckBox.AutoSize = value
        End Set
    End Property

    Public Overloads Property Text As String
        Get
            Return myCheckBox.Text
        End Get
        Set(value As String)
            myCheckBox.Text = value
            Invalidate()
        End Set
    End Property

    Dim _help_message As String = ""
    Public Overloads Property HelpMessage As String
        Get
            Return _help_message
        End Get
        Set(value As String)
            _help_message = value
            _load_help_image()
            Invalidate()
        End Set
    End Property

    '-------------------------------------------------------
    '事件
    '-------------------------------------------------------
    Public Event HelpMouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Event CheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
    ''' <summary>
    ''' This hides the base MouseDown, so subscribers receive only presses on the inner check box,
    ''' with this control as sender.
    ''' </summary>
    Public Shadows Event MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)

    Private Sub myCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles myCheckBox.CheckedChanged
        RaiseEvent CheckedChanged(Me, e)
    End Sub

    Private Sub myCheckBox_MouseDown(sender As Object, e As MouseEventArgs) Handles myCheckBox.MouseDown
        RaiseEvent MouseDown(Me, e)
    End Sub

    Private Sub myPicture_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles myPicture.MouseClick
        ' HelpMouseClick is raised on every icon click, even when there is no message and no
        ' dialog will open.
        RaiseEvent HelpMouseClick(Me, e)

        If HelpMessage.Trim = "" Then
            Exit Sub
        End If

        Dim ea As MaxLabelPlus.HelpClickedEventArgs = New MaxLabelPlus.HelpClickedEventArgs(Text, HelpMessage, e.Location)

        Dim frmLabelPlus As Form = New MaxLabelPlusHelp(ea)

        ' The dialog is placed at the icon's location converted to screen coordinates, plus the
        ' click point, plus 5 pixels. An icon at screen (300,200) clicked at (4,6) puts the dialog
        ' at (309,211).
        Dim location As Point = PointToScreen(myPicture.Location)
        location.Offset(e.Location)
        location.Offset(New Point(5, 5))

        frmLabelPlus.Location = location
        ' ShowDialog blocks until the help form closes, and the form is then disposed.
        frmLabelPlus.ShowDialog()
        frmLabelPlus.Dispose()
    End Sub

    Private Shared Function _ResizeBitmap(ByVal b As Bitmap, ByVal nWidth As Integer, ByVal nHeight As Integer) As Bitmap
        Dim result As New Bitmap(nWidth, nHeight)
        Using g As Graphics = Graphics.FromImage(result)
            g.DrawImage(b, 0, 0, nWidth, nHeight)
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Text is measured on one line, with no wrapping or trimming, within maxWidth. One pixel is
    ''' added in each direction as a margin.
    ''' </summary>
    Private Shared Function _MeasureText(g As Graphics, text As String, f As Font, maxWidth As Integer) As SizeF
        Dim sf As StringFormat = New StringFormat(StringFormat.GenericTypographic)

        ' Adjust for the nuances of DrawString which Graphics.MeasureString doesn't account for.
        sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap Or StringFormatFlags.NoClip Or StringFormatFlags.FitBlackBox

        sf.Trimming = StringTrimming.None

        ' Measure string.
        Dim proposedSize As SizeF = g.MeasureString(text, f, maxWidth, sf)
        sf.Dispose()
        proposedSize.Width = proposedSize.Width + 1
        proposedSize.Height = proposedSize.Height + 1
        Return proposedSize
    End Function

    Private Sub myPicture_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myPicture.MouseEnter
        ' The hand cursor marks the icon as clickable. Leaving the icon resets the cursor to
        ' Arrow, not to any earlier cursor.
        Me.Cursor = Cursors.Hand
    End Sub

    Private Sub myPicture_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles myPicture.MouseLeave
        Me.Cursor = Cursors.Arrow
    End Sub

End Class
