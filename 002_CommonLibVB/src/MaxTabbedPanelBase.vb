' Implements a WinForms user control that shows a set of keyed items as radio buttons, with a
' gradient title strip and kinetic drag-scrolling of the button strip. The item collection is
' created in MaxBar_Load, and until then Items is Nothing, so most members return early. A radio's
' Checked state is the only record of the selection: SelectedIndex, SelectedKey and SelectedItem
' all scan the items for the checked radio, and radio_CheckedChanged updates the title picture and
' text from it. A drag is tracked by radio_MouseDown/MouseMove/MouseUp, and after release a 25 ms
' timer keeps calling MovePanel with a shrinking speed. Layout, scrolling and visibility are left
' to Overridable hooks that do nothing here.
Imports System.ComponentModel
Imports CommonLib

Public Class MaxTabbedPanelBase
	Inherits UserControl

       ''' <summary>
       ''' Default look of the item buttons; each public setter stores its value and then calls
       ''' OnItemChanged(Nothing), so a derived class can restyle or relayout every button at once.
       ''' </summary>
       Private _button_width As Integer = 128
       Private _button_height As Integer = 96
       Private _buttons_space As Integer = 5
       Private _buttons_mouse_down_back_color As Color = Color.FromArgb(255, 255, 192)
       Private _buttons_mouse_over_back_color As Color = Color.FromArgb(255, 255, 162)
       Private _buttons_border_color As Color = Color.LightGray
       Private _buttons_border_size As Integer = 1
       Private _buttons_checked_back_color As Color = Color.FromArgb(255, 255, 192)
       Private _buttons_back_color As Color = Color.Silver
       Private _buttons_fore_color As Color = Color.Black
       Private _buttons_font As New Font("Microsoft Sans Serif", 10.0F, FontStyle.Regular, GraphicsUnit.Point)
       Private _buttons_text_image_relation As TextImageRelation = TextImageRelation.ImageAboveText
       Private _buttons_image_align As ContentAlignment = ContentAlignment.TopCenter
       Private _buttons_text_align As ContentAlignment = ContentAlignment.MiddleCenter

       ''' <summary>
       ''' Border size and color of the inner frame; SetScrollButtonProp also uses the color as
       ''' every color of a scroll button.
       ''' </summary>
       Private _InternalBorderSize As Integer = 1
       Private _InternalBorderColor As Color = Color.DimGray

       Private _TitleBackColor As Color = Color.YellowGreen
       Private _TitleBackColor2 As Color = Color.WhiteSmoke
       Private _TitleForeColor As Color = Color.Black
       ''' <summary>
       ''' Stays Nothing until MaxBar_Load calls CreateItemCollection, which is why the selection
       ''' and removal members check Items for Nothing first.
       ''' </summary>
       Private _items As MaxTabbedItemCollection = Nothing

       ''' <summary>
       ''' ItemChanged fires from radio_CheckedChanged only when some item is checked; ItemMouseUp
       ''' fires on every radio mouse-up, drag or not; ItemClick forwards the radio's Click.
       ''' </summary>
       Public Event ItemChanged(ByVal item As MaxTabbedItem, ByVal e As EventArgs)
       Public Event ItemMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
       Public Event ItemClick(ByVal sender As Object, ByVal e As EventArgs)

       ''' <summary>
       ''' Stored only; nothing in this class reads it.
       ''' </summary>
       Private _label_no_buttons_text As String = ""

       Private _IsHorizontal As Boolean = True

       Public Property LabelNoButtonsText As String
           Get
               Return _label_no_buttons_text
           End Get
           Set(value As String)
               _label_no_buttons_text = value
           End Set
       End Property

       ''' <summary>
       ''' Drives the inertial scroll after a drag: it is started on mouse-down and stops itself in
       ''' _kine_move once the speed reaches zero.
       ''' </summary>
       Private WithEvents _timScrollF As New Timer

       Private _PanelBackColor As Color = Color.WhiteSmoke
       Public Property PanelBackColor As Color
           Get
               Return _PanelBackColor
           End Get
           Set(ByVal Value As Color)
               Me._PanelBackColor = Value
               ' Panel color and border changes go through the OnPanelChanged hook, which does
               ' nothing here, so a derived class must apply them.
               OnPanelChanged()
           End Set
       End Property

       Private _PanelBorderStyle As BorderStyle = BorderStyle.None
       Public Property PanelBorderStyle As BorderStyle
           Get
               Return _PanelBorderStyle
           End Get
           Set(ByVal Value As BorderStyle)
               Me._PanelBorderStyle = Value
               OnPanelChanged()
           End Set
       End Property

       Public Property IsHorizontal As Boolean
           Get
               Return _IsHorizontal
           End Get
           Set(value As Boolean)
               ' Only chooses which mouse axis the drag code reads (X when True, Y when False);
               ' setting it triggers no relayout.
               _IsHorizontal = value
           End Set
       End Property


       '''<summary>
       '''Returns the collection of items associated with this control.
       '''</summary>
       <Description("Returns the collection of items associated with this control.")>
       Public ReadOnly Property Items As MaxTabbedItemCollection
           Get
               Return Me._items
           End Get
       End Property

       Public Property TitlePanelVisible As Boolean
           Get
               Return TitlePanel.Visible
           End Get
           Set(value As Boolean)
               TitlePanel.Visible = value
               ' Invalidate makes TitlePanel_Paint redraw the gradient.
               TitlePanel.Invalidate()
           End Set
       End Property

       Public Property TitleForeColor As Color
           Get
               Return _TitleForeColor
           End Get
           Set(value As Color)
               _TitleForeColor = value
               ' OnTitleChanged pushes the fore color to the label and repaints the gradient, so
               ' both title colors take effect at once.
               OnTitleChanged()
           End Set
       End Property

       Public Property TitleBackColor As Color
           Get
               Return _TitleBackColor
           End Get
           Set(value As Color)
               _TitleBackColor = value
               OnTitleChanged()
           End Set
       End Property

       Public Property TitleBackColor2 As Color
           Get
               Return _TitleBackColor2
           End Get
           Set(value As Color)
               _TitleBackColor2 = value
               OnTitleChanged()
           End Set
       End Property

       Private _buttons_panel_back_color As Color = Color.White
       Public Property ButtonsPanelBackColor As Color
           Get
               Return Me._buttons_panel_back_color
           End Get
           Set(ByVal Value As Color)
               Me._buttons_panel_back_color = Value
               ' Nothing as the item means a change that touches every button rather than one
               ' item.
               OnItemChanged(Nothing)
           End Set
       End Property

       Public Property InternalBorderSize As Integer
           Get
               Return _InternalBorderSize
           End Get
           Set(value As Integer)
               _InternalBorderSize = value
               OnItemChanged(Nothing)
           End Set
       End Property

       Public Property InternalBorderColor As Color
           Get
               Return _InternalBorderColor
           End Get
           Set(value As Color)
               _InternalBorderColor = value
               OnItemChanged(Nothing)
           End Set
       End Property

       Public Property ButtonWidth As Integer
           Get
               Return Me._button_width
           End Get
           Set(ByVal Value As Integer)
               Me._button_width = Value
               OnItemChanged(Nothing)
           End Set
       End Property
       Public Property ButtonHeight As Integer
           Get
               Return Me._button_height
           End Get
           Set(ByVal Value As Integer)
               Me._button_height = Value
               OnItemChanged(Nothing)
           End Set
       End Property
       Public Property ButtonsSpace As Integer
           Get
               Return Me._buttons_space
           End Get
           Set(ByVal Value As Integer)
               Me._buttons_space = Value
               OnItemChanged(Nothing)
           End Set
       End Property
       Public Property ButtonsMouseDownBackColor As Color
           Get
               Return Me._buttons_mouse_down_back_color
           End Get
           Set(ByVal Value As Color)
               Me._buttons_mouse_down_back_color = Value
               OnItemChanged(Nothing)
           End Set
       End Property
       Public Property ButtonsMouseOverBackColor As Color
           Get
               Return Me._buttons_mouse_over_back_color
           End Get
           Set(ByVal Value As Color)
               Me._buttons_mouse_over_back_color = Value
               OnItemChanged(Nothing)
           End Set
       End Property
       Public Property ButtonsBorderColor As Color
           Get
               Return Me._buttons_border_color
           End Get
           Set(ByVal Value As Color)
               Me._buttons_border_color = Value
               OnItemChanged(Nothing)
           End Set
       End Property
       Public Property ButtonsBorderSize As Integer
           Get
               Return Me._buttons_border_size
           End Get
           Set(ByVal Value As Integer)
               Me._buttons_border_size = Value
               OnItemChanged(Nothing)
           End Set
       End Property
       Public Property ButtonsCheckedBackColor As Color
           Get
               Return Me._buttons_checked_back_color
           End Get
           Set(ByVal Value As Color)
               Me._buttons_checked_back_color = Value
               OnItemChanged(Nothing)
           End Set
       End Property
       Public Property ButtonsBackColor As Color
           Get
               Return Me._buttons_back_color
           End Get
           Set(ByVal Value As Color)
               Me._buttons_back_color = Value
               OnItemChanged(Nothing)
           End Set
       End Property
       Public Property ButtonsForeColor As Color
           Get
               Return Me._buttons_fore_color
           End Get
           Set(ByVal Value As Color)
               Me._buttons_fore_color = Value
               OnItemChanged(Nothing)
           End Set
       End Property
       Public Property ButtonsFont As Font
           Get
               Return Me._buttons_font
           End Get
           Set(ByVal Value As Font)
               Me._buttons_font = Value
               OnItemChanged(Nothing)
           End Set
       End Property
       Public Property ButtonsTextImageRelation As TextImageRelation
           Get
               Return Me._buttons_text_image_relation
           End Get
           Set(ByVal Value As TextImageRelation)
               Me._buttons_text_image_relation = Value
               OnItemChanged(Nothing)
           End Set
       End Property
       Public Property ButtonsImageAlign As ContentAlignment
           Get
               Return Me._buttons_image_align
           End Get
           Set(ByVal Value As ContentAlignment)
               Me._buttons_image_align = Value
               OnItemChanged(Nothing)
           End Set
       End Property
       Public Property ButtonsTextAlign As ContentAlignment
           Get
               Return Me._buttons_text_align
           End Get
           Set(ByVal Value As ContentAlignment)
               Me._buttons_text_align = Value
               OnItemChanged(Nothing)
           End Set
       End Property


       ''' <summary>
       ''' The getter returns the key of the first checked item, or "" when none is checked or the
       ''' collection does not exist yet.
       ''' </summary>
       Public Property SelectedKey As String
           Get
               If Me.Items Is Nothing Then
                   Return ""
               End If
               For Each Item As MaxTabbedItem In Me.Items
                   If Item.Radio.Checked Then
                       Return Item.Key
                   End If
               Next
               Return ""
           End Get
           Set(ByVal value As String)
               If Me.Items Is Nothing Then
                   Return
               End If
               Dim Item As MaxTabbedItem

               For Each Item In Me.Items
                   ' The first item with a matching key is selected; with no match the selection
                   ' is left as it is.
                   If Item.Key = value Then
                       ' Setting Checked raises CheckedChanged, which runs radio_CheckedChanged
                       ' and updates the title.
                       Item.Radio.Checked = True
                       Return
                   End If
               Next
           End Set
       End Property
       ''' <summary>
       ''' The getter returns -1 when no radio is checked, and callers such as IsButton rely on
       ''' that.
       ''' </summary>
       Public Property SelectedIndex As Integer
           Get
               If Me.Items Is Nothing Then
                   Return -1
               End If
               For index As Integer = 0 To Me.Items.Count - 1
                   If Me.Items(index).Radio.Checked Then
                       Return index
                   End If
               Next
               Return -1
           End Get
           Set(ByVal value As Integer)
               If Me.Items Is Nothing OrElse Me.Items.Count = 0 Then
                   Return
               End If
               ' An out-of-range value is clamped, not rejected: with 5 items, 7 selects index 4
               ' and -3 selects index 0, so SelectNext and SelectPrevious stop at the ends.
               If value > Me.Items.Count - 1 Then
                   value = Me.Items.Count - 1
               End If
               If value < 0 Then
                   value = 0
               End If
               Me.Items(value).Radio.Checked = True
           End Set
       End Property
       ''' <summary>
       ''' The items are iterated as Object, so Radio is reached by late binding here.
       ''' </summary>
       Public Property SelectedItem As MaxTabbedItem
           Get
               If Me.Items Is Nothing Then
                   Return Nothing
               End If
               Dim Item As Object

               For Each Item In Me.Items
                   If Item.Radio.Checked Then
                       Return Item
                   End If
               Next
               Return Nothing
           End Get
           Set(ByVal value As MaxTabbedItem)
               If Me.Items Is Nothing Then
                   Return
               End If
               ' Checks the given item's radio directly, so the item is not looked up in Items.
               value.Radio.Checked = True
           End Set
       End Property

       Public Sub New()
           MyBase.New()
           InitializeComponent()
       End Sub

       ''' <summary>
       ''' Called to create the internal item collection for this control.
       ''' </summary>
       <System.ComponentModel.Description("Called to create the internal item collection for this control.")>
       Protected Overridable Function CreateItemCollection() As MaxTabbedItemCollection
           ' Passes Me as the owner; override this to make MaxBar_Load use a derived collection
           ' type.
           Return New MaxTabbedItemCollection(Me)
       End Function


       ''' <summary>
       ''' Must run before any selection or item member can act, since it creates the collection; it
       ''' also sets the double-buffered, user-painted style and leaves the scroll timer stopped.
       ''' </summary>
       Public Sub MaxBar_Load(sender As System.Object, e As System.EventArgs)
           Me._items = CreateItemCollection()

           Me.TabStop = True

           Me.SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw, True)

           ' 25 ms gives about 40 inertia steps per second, each moving by the current
           ' _kine_speed.
           _timScrollF.Interval = 25
           _timScrollF.Stop()
       End Sub

       Private Sub TitlePanel_Paint(sender As Object, e As PaintEventArgs) Handles TitlePanel.Paint
           Dim g As Graphics = e.Graphics

           g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
           Dim brush As Drawing2D.LinearGradientBrush = Nothing
           Dim bound As Rectangle = TitlePanel.ClientRectangle

           ' Vertical gradient from TitleBackColor at the top to TitleBackColor2 at the bottom;
           ' the brush is disposed after each paint.
           brush = New Drawing2D.LinearGradientBrush(bound, TitleBackColor, TitleBackColor2, Drawing2D.LinearGradientMode.Vertical)
           g.FillRectangle(brush, bound)
           brush.Dispose()
       End Sub


       ''' <summary>
       ''' Empty hook called by the panel color and border setters.
       ''' </summary>
       Public Overridable Sub OnPanelChanged()
       End Sub

       ''' <summary>
       ''' Empty hook called with Nothing by every button-style setter and by SwapItems.
       ''' </summary>
       Public Overridable Sub OnItemChanged(ByVal item As MaxTabbedItem)
       End Sub

       Public Overridable Sub OnTitleChanged()
           lblTitle.ForeColor = TitleForeColor
           TitlePanel.Invalidate()
       End Sub


       '''<summary>
       '''Removes all current buttons from the canvas.
       '''</summary>
       Public Sub ClearButtons()
           If Me.Items Is Nothing Then
               Return
           End If
           ' FindButton takes this variable ByRef and replaces it with the item's own radio, so
           ' the Dispose below disposes each item's button, found by matching its Name to the item
           ' key.
           Dim dummy_radio As New RadioButton


           For Each Item As MaxTabbedItem In Me.Items
               If FindButton(Item.Key, dummy_radio) Then
                   dummy_radio.Dispose()
               End If
           Next
       End Sub

       Public Sub RemoveAll()
           If Me.Items Is Nothing Then
               Return
           End If

           ClearButtons()
           ' The buttons are disposed before the items are dropped, because FindButton needs the
           ' items to reach them.
           Me.Items.Clear()
       End Sub

       Public Sub Remove(ByVal key As String)
           If Me.Items Is Nothing Then
               Return
           End If
           ' Same pattern as ClearButtons: FindButton overwrites _rad with the matching item's
           ' radio, which is then disposed before the key is removed from Items.
           Dim _rad As New RadioButton
           If FindButton(key, _rad) Then
               _rad.Dispose()
           End If
           Me.Items.Remove(key)
       End Sub


       Private Function _copy_item(b As MaxTabbedItem) As MaxTabbedItem
           ' The copy carries key, text, image string, enabled and visible flags, and shares the
           ' same Radio and Owner objects with the original.
           Dim ret As New MaxTabbedItem(b.Key, b.Text, b.StringaImmagine, b.Enabled, b.Visibile)
           ret.Radio = b.Radio
           ret.Owner = b.Owner
           Return ret
       End Function
       Public Sub SwapItems(pos1 As Integer, pos2 As Integer)
           Dim b1 As MaxTabbedItem = Me.Items(pos1)
           Dim b2 As MaxTabbedItem = Me.Items(pos2)

           ' Each position gets a fresh copy of the other item, so the radios move with their
           ' items; OnItemChanged then lets a derived class redraw the order.
           Me.Items(pos1) = _copy_item(b2)
           Me.Items(pos2) = _copy_item(b1)
           OnItemChanged(Nothing)
       End Sub

       Public Sub radio_CheckedChanged(sender As Object, e As System.EventArgs)

           ' Runs for every radio whose Checked value changes, including the one being unchecked;
           ' when no item is checked the index is -1 and IsButton turns the handler into a no-op.
           Dim index As Integer = Me.SelectedIndex
           If IsButton(index) Then
               ButtonEnsureVisible(index)

               RaiseEvent ItemChanged(Me.SelectedItem, e)

               ' GetThumbnailImage requires an abort callback; ThumbnailCallback always returns
               ' False, so the thumbnail is never aborted.
               Dim _tfunc As New Image.GetThumbnailImageAbort(AddressOf ThumbnailCallback)
               Dim _im As Image = Me.Items(Me.SelectedIndex).Immagine
               ' The previous title image is disposed first, because each selection makes a new
               ' 20x20 thumbnail owned by picTitle.
               If picTitle.Image IsNot Nothing Then picTitle.Image.Dispose()
               If _im Is Nothing Then
                   picTitle.Image = Nothing
               Else
                   _im = _im.GetThumbnailImage(20, 20, _tfunc, IntPtr.Zero)
                   picTitle.Image = _im
               End If

               lblTitle.Text = Me.Items(Me.SelectedIndex).Text
           End If

       End Sub

       Public Sub radio_Click(sender As Object, e As System.EventArgs)
           ' A nonzero speed means a drag has just set up an inertial scroll, so the
           ' scroll-into-view is skipped and does not fight it; ItemClick is raised either way.
           If _kine_speed = 0 Then
               ButtonEnsureVisible(Me.SelectedIndex)
           End If

           RaiseEvent ItemClick(sender, e)
       End Sub

       ''' <summary>
       ''' Called with True to attach the drag, click and selection handlers to a radio, or with
       ''' False to detach them.
       ''' </summary>
       Public Sub radio_Handlers(ByRef r As RadioButton, ByVal add_handler As Boolean)
           If add_handler Then

               ' Removing first means that calling this twice with True still leaves one
               ' subscription per event, so a selection is not handled twice.
               radio_Handlers(r, False)

               AddHandler r.MouseDown, AddressOf radio_MouseDown
               AddHandler r.MouseMove, AddressOf radio_MouseMove
               AddHandler r.MouseUp, AddressOf radio_MouseUp

               AddHandler r.Click, AddressOf radio_Click
               AddHandler r.CheckedChanged, AddressOf radio_CheckedChanged
           Else
               ' Removing a handler that was never added does nothing, and any exception from the
               ' removal is swallowed.
               Try
                   RemoveHandler r.MouseDown, AddressOf radio_MouseDown
                   RemoveHandler r.MouseMove, AddressOf radio_MouseMove
                   RemoveHandler r.MouseUp, AddressOf radio_MouseUp

                   RemoveHandler r.Click, AddressOf radio_Click
                   RemoveHandler r.CheckedChanged, AddressOf radio_CheckedChanged
               Catch ex As Exception

               End Try
           End If
       End Sub

       ''' <summary>
       ''' Abort callback for GetThumbnailImage; returning False lets the thumbnail finish.
       ''' </summary>
       Public Function ThumbnailCallback() As Boolean
           Return False
       End Function

       ''' <summary>
       ''' Returns the first item whose key matches, or Nothing when there is none or the collection
       ''' does not exist yet.
       ''' </summary>
       Public Function FindItem(ByVal key As String) As MaxTabbedItem
           If Me.Items Is Nothing Then
               Return Nothing
           End If
           Dim item As MaxTabbedItem

           For Each item In Items
               If item.Key = key Then
                   Return item
               End If
           Next
           Return Nothing
       End Function
       ''' <summary>
       ''' Matches on the radio's Name, not on the item key, and skips items that have no radio; on
       ''' a match the ByRef argument is replaced, otherwise it is left unchanged.
       ''' </summary>
       Public Function FindButton(ByVal nome As String, ByRef c As RadioButton) As Boolean
           For Each item As MaxTabbedItem In Items
               If item.Radio IsNot Nothing Then
                   If item.Radio.Name = nome Then
                       c = item.Radio
                       Return True
                   End If
               End If
           Next
           Return False
       End Function
       ''' <summary>
       ''' True only for 0 through Items.Count - 1; for example -1 (no selection) and Count both
       ''' give False.
       ''' </summary>
       Public Function IsButton(ByVal index As Integer) As Boolean
           If index < 0 Then
               Return False
           End If
           If index > Items.Count - 1 Then
               Return False
           End If
           Return True
       End Function

       ''' <summary>
       ''' Border, mouse-down and mouse-over colors are all set to the back color, so a flat scroll
       ''' button shows no hover or press change.
       ''' </summary>
       Public Sub SetScrollButtonProp(ByRef btn As Button)
           btn.BackColor = InternalBorderColor
           btn.FlatAppearance.BorderColor = InternalBorderColor
           btn.FlatAppearance.BorderSize = 0
           btn.FlatAppearance.MouseDownBackColor = InternalBorderColor
           btn.FlatAppearance.MouseOverBackColor = InternalBorderColor
       End Sub

       ''' <summary>
       ''' Counts the items whose Visibile flag is set; hidden items still count toward Items.Count
       ''' and the selection indexes.
       ''' </summary>
       Public Function ButtonsVisible() As Integer
           Dim Cont As Integer = 0
           For index As Integer = 0 To Items.Count - 1
               If Items(index).Visibile Then
                   Cont += 1
               End If
           Next
           Return Cont
       End Function

       ''' <summary>
       ''' Empty hook that a derived class overrides to scroll the button at index into view; every
       ''' Select* method calls it after changing the selection.
       ''' </summary>
       Public Overridable Sub ButtonEnsureVisible(ByVal index As Integer)

       End Sub

       ''' <summary>
       ''' Base answer is always False; a derived class overrides it to report whether a button is
       ''' shown.
       ''' </summary>
       Public Overridable Function ButtonIsVisible(ByVal index As Integer) As Boolean
           Return False
       End Function


       ''' <summary>
       ''' Selects the lowest-index item whose Visibile flag is set; if none is set, nothing
       ''' changes.
       ''' </summary>
       Public Sub SelectFirstVisible()
           If Me.Items Is Nothing Then
               Return
           End If
           For index As Integer = 0 To Me.Items.Count - 1
               If Me.Items(index).Visibile Then
                   Me.SelectedIndex = index
                   ButtonEnsureVisible(SelectedIndex)
                   Return
               End If
           Next
       End Sub

       ''' <summary>
       ''' On an empty collection the SelectedIndex setter returns without checking anything, so
       ''' ButtonEnsureVisible gets -1.
       ''' </summary>
       Public Sub SelectFirst()
           If Me.Items Is Nothing Then
               Return
           End If

           Me.SelectedIndex = 0
           ButtonEnsureVisible(SelectedIndex)

       End Sub
       Public Sub SelectLast()
           If Me.Items Is Nothing Then
               Return
           End If

           ' With no items this passes -1, which the setter also ignores.
           Me.SelectedIndex = Me.Items.Count - 1
           ButtonEnsureVisible(SelectedIndex)
       End Sub

       Public Sub SelectNextToLast()
           If Me.Items Is Nothing Then
               Return
           End If

           ' With fewer than two items the selection is left as it is, and only the scroll to the
           ' current item happens.
           If Me.Items.Count > 1 Then
               Me.SelectedIndex = Me.Items.Count - 2
           End If
           ButtonEnsureVisible(SelectedIndex)
       End Sub


       ''' <summary>
       ''' Relies on the setter's clamping: from the last item the selection stays put, and with
       ''' nothing selected (-1) the first item is chosen.
       ''' </summary>
       Public Sub SelectNext()
           Dim ind As Integer = Me.SelectedIndex
           ind += 1
           Me.SelectedIndex = ind
           ButtonEnsureVisible(SelectedIndex)
       End Sub
       Public Sub SelectPrevious()
           ' From index 0 or from no selection the value becomes negative and is clamped to 0.
           Dim ind As Integer = Me.SelectedIndex
           ind -= 1
           Me.SelectedIndex = ind
           ButtonEnsureVisible(SelectedIndex)
       End Sub

       ''' <summary>
       ''' All three tests compare against SelectedIndex, which is -1 with nothing checked; so on an
       ''' empty collection SelectedIsLast is True, and with one unchecked item SelectedIsNextToLast
       ''' is True.
       ''' </summary>
       Public Function SelectedIsFirst() As Boolean
           Return (Me.SelectedIndex = 0)
       End Function
       Public Function SelectedIsLast() As Boolean
           Return (Me.SelectedIndex = Me.Items.Count - 1)
       End Function
       Public Function SelectedIsNextToLast() As Boolean
           Return (Me.SelectedIndex = Me.Items.Count - 2)
       End Function

       ''' <summary>
       ''' Drag state: _kine_moving is True between mouse-down and mouse-up, _kine_speed is the
       ''' pixels moved per timer tick after release, and _kine_dir keeps the sign the speed had
       ''' when the drag ended.
       ''' </summary>
       Private _kine_moving As Boolean = False
       Private _kine_speed As Integer = 0
       Private _kine_dir As Boolean = True     'True=destra

       Public Property KineMoving As Boolean
           Get
               Return _kine_moving
           End Get
           Set(ByVal Value As Boolean)
               _kine_moving = Value
           End Set
       End Property

       ''' <summary>
       ''' This class only clears and reads this list; radio_MouseUp treats its entries as
       ''' successive positions and uses the differences of the last eight.
       ''' </summary>
       Private _kine_steps As New List(Of Integer)
       Public Property KineSteps As List(Of Integer)
           Get
               Return _kine_steps
           End Get
           Set(value As List(Of Integer))
               _kine_steps = value
           End Set
       End Property

       ''' <summary>
       ''' Mouse coordinate inside the radio at the time of the press, on the axis chosen by
       ''' IsHorizontal.
       ''' </summary>
       Dim _kine_start As Integer = 0
       Public Sub radio_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)

           ' Only a left press starts a drag; any leftover inertia is cancelled by zeroing the
           ' speed.
           If e.Button = Windows.Forms.MouseButtons.Left Then
               If IsHorizontal Then
                   _kine_start = e.Location.X
               Else
                   _kine_start = e.Location.Y
               End If
               _kine_speed = 0

               ' The timer starts here already, but _kine_move does nothing while KineMoving is
               ' True and stops the timer once the speed is zero after release.
               KineSteps.Clear()
               KineMoving = True
               If Not _timScrollF.Enabled Then
                   _timScrollF.Start()
               End If
           End If
       End Sub


       Public Sub radio_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs)
           If KineMoving Then
               If IsHorizontal Then
                   ' MovePanel receives the total offset from the press point, not the change
                   ' since the last move event.
                   MovePanel(e.Location.X - _kine_start)
               Else
                   MovePanel(e.Location.Y - _kine_start)
               End If
           End If
       End Sub

       Public Sub radio_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
           If KineMoving Then
               KineMoving = False
               ' steps(0) is never assigned and stays 0; steps(1) to steps(7) get the newest to
               ' oldest differences between entries of KineSteps, and are 0 once the list runs
               ' out.
               Dim arr As Integer = 8
               Dim steps(arr - 1) As Integer
               'V0=(X1-X0)/T
               Dim pos As Integer = KineSteps.Count - 1


               ' pos walks back from the last entry; for KineSteps = {0, 10, 30, 60} this gives
               ' steps(1..3) = 30, 20, 10 and zeros after.
               For index As Integer = 1 To arr - 1
                   Dim fpos As Integer = 0
                   If pos > 0 Then
                       fpos = KineSteps.Item(pos) - KineSteps.Item(pos - 1)
                       pos -= 1
                   End If
                   steps(index) = fpos
               Next

               ' Each difference is divided by index + 1, so the newest weighs 1/2 and older ones
               ' less: for the example above V0 = 30/2 + 20/3 + 10/4 ≈ 24.17.
               Dim V0 As Double = 0
               For index As Integer = 0 To arr - 1
                   V0 += steps(index) / (index + 1)
               Next

               ' Halved and clamped to ±100; the example gives CInt(12.08) = 12.
               _kine_speed = CInt(V0 / 2)
               Dim MaxSpeed As Integer = 100
               If _kine_speed > MaxSpeed Then
                   _kine_speed = MaxSpeed
               End If
               If _kine_speed < -MaxSpeed Then
                   _kine_speed = -MaxSpeed
               End If

               ' Records the release direction so _kine_move can stop at zero instead of
               ' reversing; a speed of 0 counts as False.
               _kine_dir = True
               If _kine_speed <= 0 Then
                   _kine_dir = False
               End If

           End If

           ' Raised for every mouse-up, whether or not a drag was in progress.
           RaiseEvent ItemMouseUp(sender, e)
       End Sub

       ''' <summary>
       ''' Each tick moves by the speed and then brings it 4 closer to zero; starting at 12 it moves
       ''' 12, 8 and 4, and on the next tick the speed is 0 and the timer stops.
       ''' </summary>
       Private Sub _kine_move()
           If Not KineMoving Then

               If _kine_speed > 0 Then
                   ' If the deceleration pushes the speed past zero to the opposite sign of
                   ' _kine_dir, the speed is zeroed instead of moving backward; starting at 10 the
                   ' moves are 10, 6, 2, then -2 is caught here.
                   If Not _kine_dir Then
                       _kine_speed = 0
                       Return
                   End If

                   MovePanel(_kine_speed)
                   _kine_speed -= 4

               ElseIf _kine_speed < 0 Then
                   If _kine_dir Then
                       _kine_speed = 0
                       Return
                   End If

                   MovePanel(_kine_speed)
                   _kine_speed += 4

               Else
                   ' Only a speed of exactly zero stops the timer, so a sign crossing needs one
                   ' more tick after being zeroed above.
                   _timScrollF.Stop()
               End If
           End If

       End Sub

       ''' <summary>
       ''' Overridable so a derived class can add work per tick; the base version only advances the
       ''' inertia.
       ''' </summary>
       Public Overridable Sub timScroll_Tick(sender As Object, e As EventArgs) Handles _timScrollF.Tick
           _kine_move()
       End Sub

       ''' <summary>
       ''' Empty hook that receives drag offsets and inertia steps in pixels; a derived class moves
       ''' its buttons here.
       ''' </summary>
       Public Overridable Sub MovePanel(delta As Integer)
       End Sub

       ''' <summary>
       ''' Lays out the title picture and label from a left margin of SPACE * 2, which is 10 pixels.
       ''' </summary>
       Private Sub _centra_titolo()
           Dim awidth As Integer = picTitle.Width
           Dim bwidth As Integer = lblTitle.Width
           Dim SPACE As Integer = 5

           Dim wTesto As Integer
           If picTitle.Image Is Nothing Then
               wTesto = bwidth
           Else
               wTesto = awidth + bwidth + SPACE
           End If

           Dim sx As Double = (TitlePanel.Width - wTesto) / 2

           sx = SPACE * 2

           ' Without an image the picture goes to 0 and the label to 10; with a 20-pixel-wide
           ' picture the label starts at 10 + 20 + 5 = 35.
           If picTitle.Image Is Nothing Then
               picTitle.Left = 0
               lblTitle.Left = CInt(sx)
           Else
               picTitle.Left = CInt(sx)
               lblTitle.Left = CInt(sx + awidth + SPACE)
           End If

       End Sub

       ''' <summary>
       ''' Width changes of the title panel re-run the layout.
       ''' </summary>
       Private Sub TitlePanel_Resize(sender As Object, e As EventArgs)
           _centra_titolo()
       End Sub

       ''' <summary>
       ''' The label moves again when its size changes, for example when an autosized label gets a
       ''' longer text.
       ''' </summary>
       Private Sub lblTitle_SizeChanged(sender As Object, e As EventArgs)
           _centra_titolo()
       End Sub

       ''' <summary>
       ''' A new title text goes through the same layout as a size change.
       ''' </summary>
       Private Sub lblTitle_TextChanged(sender As Object, e As EventArgs)
           _centra_titolo()
       End Sub
   End Class
