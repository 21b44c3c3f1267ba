' Implements a scrollable strip of selectable items: each item is a radio button drawn as a push
' button, kept in a key-unique collection, and the checked item is the selection. radio_Handlers
' hooks an item's mouse, click and checked events to this panel, which raises them again as
' item-level events. Dragging an item scrolls with momentum: MouseDown records the start
' coordinate and starts the timer, MouseMove passes the drag offset to MovePanel, and MouseUp
' derives a speed from KineSteps. Each timer tick then moves the panel by that speed and cuts it
' by 4 until it reaches zero. Layout and scrolling are left to the overridable Build,
' MakeButtonVisible, IsButtonVisible and MovePanel, which do nothing here.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.IO

Partial Public Class TabbedPanel

    ''' <summary>
    ''' Keeps the items that are visible in the Bar.
    ''' </summary>
    Protected _Buttons As New ButtonCollection

    ''' <summary>
    ''' Drives the momentum glide after a drag. Its Tick reaches _kine_move through timScroll_Tick,
    ''' and _kine_move stops it once the speed is zero.
    ''' </summary>
    Private WithEvents _timer_scroll As New Timer

    ''' <summary>
    ''' Occurs when an item is mouse up on
    ''' </summary>
    Public Event ItemMouseUp As ItemMouseUpEventHandler

    ''' <summary>
    ''' Occurs when an item is selected
    ''' </summary>
    Public Event ItemChanged As ItemChangedEventHandler

    ''' <summary>
    ''' Occurs when the user clicks on an item
    ''' </summary>
    Public Event ItemClick As ItemClickEventHandler

    ''' <summary>
    ''' Occurs when the mouse pointer enters an item
    ''' </summary>
    Public Event ItemMouseEnter As ItemMouseEnterEventHandler

    ''' <summary>
    ''' Occurs when the mouse pointer leave an item
    ''' </summary>
    Public Event ItemMouseLeave As ItemMouseLeaveEventHandler

    Private _LabelNoButtonsText As String = ""
    ''' <summary>
    ''' Text that HorizontalTabbedPanel shows when no button is visible.
    ''' </summary>
    Public Property LabelNoButtonsText As String
        Get
            Return _LabelNoButtonsText
        End Get
        Set(value As String)
            _LabelNoButtonsText = value
        End Set
    End Property

    Private _IsHorizontal As Boolean = True
    ''' <summary>
    ''' Chooses whether drag code reads the X or the Y coordinate of the mouse.
    ''' </summary>
    Public Property IsHorizontal As Boolean
        Get
            Return _IsHorizontal
        End Get
        Set(value As Boolean)
            _IsHorizontal = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the collection of items associated with this control.
    ''' </summary>
    <Description("Returns the collection of items associated with this control.")>
    Public ReadOnly Property Buttons As ButtonCollection
        Get
            Return _Buttons
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the key of the first checked item, or "" when none is checked. The setter
    ''' checks only the first item whose key matches and leaves the selection as it is for an
    ''' unknown key. It does not uncheck the other items itself.
    ''' </summary>
    Public Property SelectedKey As String
        Get
            If Buttons Is Nothing Then Return ""
            For Each _btn As Button In Buttons
                If _btn.Checked Then Return _btn.Key
            Next
            Return ""
        End Get
        Set(value As String)
            If Buttons Is Nothing Then Return
            For Each _btn As Button In Buttons
                If _btn.Key = value Then
                    _btn.Checked = True
                    Return
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the position of the first checked item, or -1. The setter clamps to the
    ''' valid range, so with 5 items a value of 7 checks item 4 and -1 checks item 0. An empty
    ''' collection is ignored.
    ''' </summary>
    Public Property SelectedIndex As Integer
        Get
            If Buttons Is Nothing Then Return -1
            For i As Integer = 0 To Buttons.Count - 1
                If Buttons(i).Checked Then Return i
            Next
            Return -1
        End Get
        Set(value As Integer)
            If Buttons Is Nothing Then Return
            If Buttons.Count = 0 Then Return
            If value > Buttons.Count - 1 Then value = Buttons.Count - 1
            If value < 0 Then value = 0
            Buttons(value).Checked = True
        End Set
    End Property
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub


    ''' <summary>
    ''' Sets owner-drawn, double-buffered painting and a 25 ms tick, about 40 glide steps per
    ''' second. The timer is left stopped until a drag begins.
    ''' </summary>
    Sub MaxBar_Load(sender As Object, e As EventArgs)
        TabStop = True
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        _timer_scroll.Interval = 25
        _timer_scroll.Stop()
    End Sub

    Public Overridable Sub Build()

    End Sub

    Public Sub RemoveButtons()
        If Buttons IsNot Nothing Then
            Buttons.Clear()
        End If
    End Sub

    Public Sub RemoveButton(p_key As String)
        If Buttons IsNot Nothing Then
            Buttons.Remove(p_key)
        End If
    End Sub


    ''' <summary>
    ''' Builds a new item from key, text, encoded image, enabled, visible and owner. Checked state,
    ''' background image and event handlers are not carried over.
    ''' </summary>
    Private Function _copy_item(b As Button) As Button
        Return New Button(b.Key, b.Text, b.ImageString, b.Enabled, b.Visible) With {.Owner = b.Owner}

    End Function

    ''' <summary>
    ''' Replaces both slots with fresh copies, so the original controls leave the collection and the
    ''' copies start unchecked and without handlers. Positions outside 0..Count-1 make the
    ''' collection indexer throw.
    ''' </summary>
    Public Sub SwapItems(pos1 As Integer, pos2 As Integer)
        Dim b1 As Button = Buttons(pos1)
        Dim b2 As Button = Buttons(pos2)
        Buttons(pos1) = _copy_item(b2)
        Buttons(pos2) = _copy_item(b1)
    End Sub

    ''' <summary>
    ''' Runs for the item being unchecked as well as the one being checked. It reads the selection
    ''' from SelectedIndex rather than from the sender, and raises ItemChanged only while some item
    ''' is checked. The sender must be a TabbedPanel.Button for the cast.
    ''' </summary>
    Public Sub radio_CheckedChanged(sender As Object, e As EventArgs)
        Dim _index As Integer = SelectedIndex
        If _is_valid_index(_index) Then
            MakeButtonVisible(_index)
            RaiseEvent ItemChanged(CType(sender, Button), e)
        End If
    End Sub

    ''' <summary>
    ''' A click that ends a flick leaves _kine_speed non-zero, so the selection is scrolled into
    ''' view only when no glide is pending.
    ''' </summary>
    Public Sub radio_Click(sender As Object, e As EventArgs)
        If _kine_speed = 0 Then
            MakeButtonVisible(SelectedIndex)
        End If
        RaiseEvent ItemClick(CType(sender, Button), e)
    End Sub

    Public Sub radio_MouseEnter(sender As Object, e As EventArgs)
        RaiseEvent ItemMouseEnter(CType(sender, Button), e)
    End Sub

    Public Sub radio_MouseLeave(sender As Object, e As EventArgs)
        RaiseEvent ItemMouseLeave(CType(sender, Button), e)
    End Sub

    ''' <summary>
    ''' When adding, the handlers are first removed so that a second call never subscribes the same
    ''' item twice. Removing handlers that were never attached does nothing, and any exception
    ''' during removal is swallowed.
    ''' </summary>
    Public Sub radio_Handlers(ByRef r As RadioButton, add_handler As Boolean)
        If add_handler Then
            radio_Handlers(r, False)
            AddHandler r.MouseDown, AddressOf radio_MouseDown
            AddHandler r.MouseMove, AddressOf radio_MouseMove
            AddHandler r.MouseUp, AddressOf radio_MouseUp
            AddHandler r.Click, AddressOf radio_Click
            AddHandler r.CheckedChanged, AddressOf radio_CheckedChanged
            AddHandler r.MouseEnter, AddressOf radio_MouseEnter
            AddHandler r.MouseLeave, AddressOf radio_MouseLeave
        Else
            Try
                RemoveHandler r.MouseDown, AddressOf radio_MouseDown
                RemoveHandler r.MouseMove, AddressOf radio_MouseMove
                RemoveHandler r.MouseUp, AddressOf radio_MouseUp
                RemoveHandler r.Click, AddressOf radio_Click
                RemoveHandler r.CheckedChanged, AddressOf radio_CheckedChanged
                RemoveHandler r.MouseEnter, AddressOf radio_MouseEnter
                RemoveHandler r.MouseLeave, AddressOf radio_MouseLeave
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Returns the first item with the given key, or Nothing. Keys stay unique as long as items go
    ''' in through ButtonCollection.Add.
    ''' </summary>
    Public Function FindItem(key As String) As Button
        If Buttons Is Nothing Then Return Nothing
        For Each itm As Button In Buttons
            If itm.Key = key Then Return itm
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Valid range is 0 to Count-1. Buttons must not be Nothing here.
    ''' </summary>
    Protected Function _is_valid_index(index As Integer) As Boolean
        If index < 0 Then Return False
        If index > Buttons.Count - 1 Then Return False
        Return True
    End Function


    ''' <summary>
    ''' Gives normal, hover and pressed states the same color, so a scroll button does not change
    ''' appearance when pointed at or pressed.
    ''' </summary>
    Public Sub SetScrollButtonProp(ByRef btn As System.Windows.Forms.Button)
        btn.BackColor = Defaults.InternalBorderColor
        btn.FlatAppearance.BorderColor = Defaults.InternalBorderColor
        btn.FlatAppearance.BorderSize = 0
        btn.FlatAppearance.MouseDownBackColor = Defaults.InternalBorderColor
        btn.FlatAppearance.MouseOverBackColor = Defaults.InternalBorderColor
    End Sub

    ''' <summary>
    ''' Counts by the Visible property, which WinForms also reports as False while a parent control
    ''' is hidden.
    ''' </summary>
    Public Function CountButtonsVisible() As Integer
        Dim _i As Integer = 0
        For i As Integer = 0 To Buttons.Count - 1
            If Buttons(i).Visible Then _i += 1
        Next
        Return _i
    End Function

    Public Overridable Sub MakeButtonVisible(index As Integer)

    End Sub

    Public Overridable Function IsButtonVisible(index As Integer) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' If no item is visible, the selection stays unchanged and nothing is scrolled.
    ''' </summary>
    Public Sub SelectFirstVisible()
        If Buttons Is Nothing Then Return
        For i As Integer = 0 To Buttons.Count - 1
            If Buttons(i).Visible Then
                SelectedIndex = i
                MakeButtonVisible(SelectedIndex)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' On an empty collection the setter ignores the assignment, so MakeButtonVisible receives -1.
    ''' Overrides must accept that value.
    ''' </summary>
    Public Sub SelectFirst()
        If Buttons Is Nothing Then Return
        SelectedIndex = 0
        MakeButtonVisible(SelectedIndex)
    End Sub

    Public Sub SelectLast()
        If Buttons Is Nothing Then Return
        SelectedIndex = Buttons.Count - 1
        MakeButtonVisible(SelectedIndex)
    End Sub

    ''' <summary>
    ''' With two or fewer items the selection is left unchanged, but the current selection is still
    ''' scrolled into view.
    ''' </summary>
    Public Sub SelectNextToLast()
        If Buttons Is Nothing Then Return
        If Buttons.Count > 2 Then SelectedIndex = Buttons.Count - 2
        MakeButtonVisible(SelectedIndex)
    End Sub

    ''' <summary>
    ''' Relies on the setter's clamping: at the last item the selection stays put, and with nothing
    ''' selected (-1) it moves to item 0.
    ''' </summary>
    Public Sub SelectNext()
        Dim _index As Integer = SelectedIndex
        _index += 1
        SelectedIndex = _index
        MakeButtonVisible(SelectedIndex)
    End Sub

    ''' <summary>
    ''' Going back from item 0, or from no selection (-1 becomes -2), clamps to item 0.
    ''' </summary>
    Public Sub SelectPrevious()
        Dim _index As Integer = SelectedIndex
        _index -= 1
        SelectedIndex = _index
        MakeButtonVisible(SelectedIndex)
    End Sub

    Public Function IsFirstSelected() As Boolean
        Return SelectedIndex = 0
    End Function

    ''' <summary>
    ''' With no items and nothing selected, -1 equals Count-1, so this returns True.
    ''' </summary>
    Public Function IsLastSelected() As Boolean
        Return SelectedIndex = Buttons.Count - 1
    End Function

    ''' <summary>
    ''' With one unselected item, -1 equals Count-2, so this returns True.
    ''' </summary>
    Public Function IsNextToLastSelected() As Boolean
        Return SelectedIndex = Buttons.Count - 2
    End Function


    ''KINETIC'''''''''''''''''''''''''
    Private _kine_moving As Boolean = False
    ''' <summary>
    ''' Signed glide distance per tick, clamped to ±100 when the mouse is released.
    ''' </summary>
    Private _kine_speed As Integer = 0
    ''' <summary>
    ''' Direction at release. A tick that finds the speed on the other side of zero stops the glide
    ''' instead of reversing it.
    ''' </summary>
    Private _kine_dir As Boolean = True
    ''' <summary>
    ''' Pointer positions sampled during a drag. MouseUp reads differences between consecutive
    ''' entries, newest first.
    ''' </summary>
    Private _kine_steps As New List(Of Integer)
    ''' <summary>
    ''' Coordinate inside the pressed item where the drag began.
    ''' </summary>
    Private _kine_start As Integer = 0

    Public Property KineMoving As Boolean
        Get
            Return _kine_moving
        End Get
        Set(value As Boolean)
            _kine_moving = value
        End Set
    End Property

    Public Property KineSteps As List(Of Integer)
        Get
            Return _kine_steps
        End Get
        Set(value As List(Of Integer))
            _kine_steps = value
        End Set
    End Property

    ''' <summary>
    ''' Only the left button starts a drag. Any glide left over is cancelled and old samples are
    ''' cleared. The timer runs throughout the drag, but _kine_move returns early until the mouse is
    ''' released.
    ''' </summary>
    Public Sub radio_MouseDown(sender As Object, e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If IsHorizontal Then
                _kine_start = e.Location.X
            Else
                _kine_start = e.Location.Y
            End If
            _kine_speed = 0
            KineSteps.Clear()
            KineMoving = True
            If Not _timer_scroll.Enabled Then
                _timer_scroll.Start()
            End If
        End If

    End Sub

    ''' <summary>
    ''' e.Location is in the pressed item's own coordinates, so MovePanel receives the pointer's
    ''' distance from where it was pressed on that item.
    ''' </summary>
    Public Sub radio_MouseMove(sender As Object, e As MouseEventArgs)
        If KineMoving Then
            If IsHorizontal Then
                MovePanel(e.Location.X - _kine_start)
            Else
                MovePanel(e.Location.Y - _kine_start)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses up to seven differences between the newest KineSteps entries, newest first, each
    ''' weighted by 1/(i+1); slot 0 always stays 0. The sum is halved, rounded and clamped to ±100.
    ''' Example: steps {0,10,20} give 10/2 + 10/3 ≈ 8.33, halved and rounded to speed 4, direction
    ''' True. Fewer than two samples give speed 0. ItemMouseUp is raised for every mouse button,
    ''' whether or not a drag was under way.
    ''' </summary>
    Public Sub radio_MouseUp(sender As Object, e As MouseEventArgs)
        If KineMoving Then
            KineMoving = False
            Dim _N As Integer = 8
            Dim _deltas(_N - 1) As Integer
            Dim j As Integer = KineSteps.Count - 1
            For i As Integer = 1 To _N - 1
                Dim _delta As Integer = 0
                If j > 0 Then
                    _delta = KineSteps(j) - KineSteps(j - 1)
                    j -= 1
                End If
                _deltas(i) = _delta
            Next
            Dim _average As Double = 0
            For i As Integer = 0 To _N - 1
                _average += _deltas(i) / (i + 1)
            Next

            _kine_speed = CInt(_average / 2)
            Dim _max As Integer = 100
            If _kine_speed > _max Then _kine_speed = _max
            If _kine_speed < -_max Then _kine_speed = -_max
            If _kine_speed > 0 Then
                _kine_dir = True
            Else
                _kine_dir = False
            End If
        End If
        RaiseEvent ItemMouseUp(CType(sender, Button), e)
    End Sub

    ''' <summary>
    ''' Example: speed 10 moves 10, 6, then 2. The next decay gives -2, which is opposite to the
    ''' forward direction, so speed resets to 0 and the following tick stops the timer.
    ''' </summary>
    Private Sub _kine_move()
        If KineMoving Then Return
        If _kine_speed > 0 Then
            If Not _kine_dir Then
                _kine_speed = 0
            Else
                MovePanel(_kine_speed)
                _kine_speed -= 4
            End If
        ElseIf _kine_speed < 0 Then
            If _kine_dir Then
                _kine_speed = 0
            Else
                MovePanel(_kine_speed)
                _kine_speed += 4
            End If
        Else
            _timer_scroll.Stop()
        End If
    End Sub


    Public Overridable Sub timScroll_Tick(sender As Object, e As EventArgs) Handles _timer_scroll.Tick
        _kine_move()
    End Sub

    ''' <summary>
    ''' Receives a signed offset in pixels along the active axis.
    ''' </summary>
    Public Overridable Sub MovePanel(delta As Integer)

    End Sub

    ''' <summary>
    ''' Selectable item identified by Key, styled from Defaults when constructed. Setting Key,
    ''' ImageString or BackGroundImageString calls OnItemChanged on Owner. Because Owner is typed
    ''' Object, that call is resolved at run time, so an owner without that method fails then.
    ''' </summary>
    Public Class Button
        Inherits RadioButton
        Implements ICloneable

        Public Sub New()
            _nuovo("", "", "", True, True, "")
        End Sub

        Public Sub New(p_key As String, p_text As String)
            _nuovo(p_key, p_text, "", True, True, "")
        End Sub

        Public Sub New(p_key As String, p_text As String, p_image_string As String)
            _nuovo(p_key, p_text, p_image_string, True, True, "")
        End Sub

        Public Sub New(p_key As String, p_text As String, p_image_string As String, p_enabled As Boolean, p_visible As Boolean)
            _nuovo(p_key, p_text, p_image_string, p_enabled, p_visible, "")
        End Sub

        Public Sub New(p_key As String, p_text As String, p_image_string As String, p_enabled As Boolean, p_visible As Boolean, p_bg_image_string As String)
            _nuovo(p_key, p_text, p_image_string, p_enabled, p_visible, p_bg_image_string)
        End Sub

        ''' <summary>
        ''' Passes "" so the string decoder yields no image, then assigns the Image object directly.
        ''' </summary>
        Public Sub New(p_key As String, p_text As String, p_image As Image, p_enabled As Boolean, p_visible As Boolean)
            _nuovo(p_key, p_text, "", p_enabled, p_visible, "")
            Image = p_image
        End Sub

        Public Sub New(p_key As String, p_text As String, p_image As Image, p_enabled As Boolean, p_visible As Boolean, p_bg_image As Image)
            _nuovo(p_key, p_text, "", p_enabled, p_visible, "")
            Image = p_image
            BackgroundImage = p_bg_image
        End Sub

        ''' <summary>
        ''' Runs before Owner can be set, so assigning Key here never notifies an owner. Items take
        ''' no tab stops of their own.
        ''' </summary>
        Private Sub _nuovo(p_key As String, p_text As String, p_image_string As String, p_enabled As Boolean, p_visibile As Boolean, p_bg_image_string As String)
            Key = p_key
            Text = p_text
            Image = StringToImage(p_image_string)
            Enabled = p_enabled
            Visible = p_visibile
            BackgroundImage = StringToImage(p_bg_image_string)
            AutoSize = False
            Me.Appearance = Windows.Forms.Appearance.Button
            Font = Defaults.ButtonsFont
            ForeColor = Defaults.ButtonsForeColor
            FlatStyle = FlatStyle.Flat
            FlatAppearance.MouseOverBackColor = Defaults.ButtonsMouseOverBackColor
            FlatAppearance.MouseDownBackColor = Defaults.ButtonsMouseDownBackColor
            FlatAppearance.BorderColor = Defaults.ButtonsBorderColor
            FlatAppearance.BorderSize = Defaults.ButtonsBorderSize
            FlatAppearance.CheckedBackColor = Defaults.ButtonsCheckedBackColor

            BackColor = Defaults.ButtonsBackColor
            TextImageRelation = Defaults.ButtonsTextImageRelation
            ImageAlign = Defaults.ButtonsImageAlign
            TextAlign = Defaults.ButtonsTextAlign
            BackgroundImageLayout = ImageLayout.Zoom
            TabStop = False
        End Sub

        ''' <summary>
        ''' Passes the same Image objects to the new item. Checked state, Owner and handlers are not
        ''' carried over.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Return New Button(Key, Text, Image, Enabled, Visible, BackgroundImage)
        End Function

        Private _key As String = ""
        Public Property Key As String
            Get
                Return _key
            End Get
            Set(value As String)
                _key = value
                If _owner IsNot Nothing Then
                    _owner.OnItemChanged(Me)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Re-encodes the current image as PNG on every read, so the string read back may differ
        ''' from the one that was set.
        ''' </summary>
        Public Property ImageString As String
            Get
                If Image Is Nothing Then Return ""
                Return ImageToString(Image)
            End Get
            Set(value As String)
                Image = StringToImage(value)
                If _owner IsNot Nothing Then
                    _owner.OnItemChanged(Me)
                End If
            End Set
        End Property

        Public Property BackGroundImageString As String
            Get
                If BackgroundImage Is Nothing Then Return ""
                Return ImageToString(BackgroundImage)
            End Get
            Set(value As String)
                BackgroundImage = StringToImage(value)
                If _owner IsNot Nothing Then
                    _owner.OnItemChanged(Me)
                End If
            End Set
        End Property


        Private _owner As Object = Nothing
        Public Property Owner As Object
            Get
                Return _owner
            End Get
            Set(value As Object)
                _owner = value
            End Set
        End Property
        ''' <summary>
        ''' Returns an empty string for Nothing or when saving fails.
        ''' </summary>
        Public Shared Function ImageToString(img As Image) As String
            Try
                If img Is Nothing Then Return ""
                Dim mstream As New MemoryStream()
                img.Save(mstream, Imaging.ImageFormat.Png)
                Return Convert.ToBase64String(mstream.ToArray())

            Catch ex As Exception
                Return ""
            End Try

        End Function

        ''' <summary>
        ''' A Nothing argument throws inside the Try and, like blank text or invalid Base64, yields
        ''' Nothing. The stream is not disposed, because Image.FromStream needs its stream kept open
        ''' for the lifetime of the image.
        ''' </summary>
        Public Shared Function StringToImage(s As String) As Image
            Try
                If s.Trim = "" Then Return Nothing
                Dim b() As Byte = Convert.FromBase64String(s)
                Dim mstream As New MemoryStream
                mstream.Write(b, 0, b.Length)
                Dim img As Image = Image.FromStream(mstream)
                Return img
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

    End Class

    ''' <summary>
    ''' Keyed lookups are linear scans comparing Key with =. Only this Add and AddRange check for
    ''' duplicate keys; Insert and the indexer setter inherited from Collection do not.
    ''' </summary>
    Public Class ButtonCollection
        Inherits Collection(Of Button)

        Public Sub New()
        End Sub

        Public Overloads Function Find(p_key As String) As Button
            For i As Integer = 0 To Count - 1
                If Items(i).Key = p_key Then Return Items(i)
            Next
            Return Nothing
        End Function

        Public Overloads Function IndexOf(p_key As String) As Integer
            For i As Integer = 0 To Count - 1
                If Items(i).Key = p_key Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' A key that is not present leaves the collection unchanged.
        ''' </summary>
        Public Overloads Sub Remove(p_key As String)
            Dim i As Integer = IndexOf(p_key)
            If i <> -1 Then Me.RemoveAt(i)
        End Sub

        Public Function Exists(p_key As String) As Boolean
            For i As Integer = 0 To Count - 1
                If Items(i).Key = p_key Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' An item whose key already exists is dropped without notice. A Nothing item throws when
        ''' its Key is read.
        ''' </summary>
        Public Overloads Sub Add(p_item As Button)
            If Not Exists(p_item.Key) Then
                MyBase.Add(p_item)
            End If
        End Sub

        ''' <summary>
        ''' Each item goes through the duplicate check, so the first item with a given key wins.
        ''' </summary>
        Public Overloads Sub AddRange(p_items As Collection(Of Button))
            For Each _i As Button In p_items
                Add(_i)
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Item events pass the item typed as Button instead of the usual sender Object.
    ''' </summary>
    Public Delegate Sub ItemChangedEventHandler(item As Button, e As EventArgs)
    Public Delegate Sub ItemClickEventHandler(item As Button, e As EventArgs)
    Public Delegate Sub ItemMouseEnterEventHandler(item As Button, e As EventArgs)
    Public Delegate Sub ItemMouseLeaveEventHandler(item As Button, e As EventArgs)
    Public Delegate Sub ItemMouseUpEventHandler(item As Button, e As MouseEventArgs)
    ''' <summary>
    ''' Shared, writable styling values. Items read them in _nuovo when constructed, so changes
    ''' affect only items created afterwards. SetScrollButtonProp reads InternalBorderColor each
    ''' time it is called.
    ''' </summary>
    Public Class Defaults

        Public Shared InternalBorderSize As Integer = 0
        Public Shared InternalBorderColor As Color = Color.DimGray
        Public Shared ButtonsPanelBackColor As Color = Color.White
        Public Shared ButtonWidth As Integer = 128
        Public Shared ButtonHeight As Integer = 96
        Public Shared ButtonsSpace As Integer = 5
        Public Shared ButtonsMouseDownBackColor As Color = Color.FromArgb(255, 255, 192)
        Public Shared ButtonsMouseOverBackColor As Color = Color.FromArgb(255, 255, 162)
        Public Shared ButtonsBorderColor As Color = Color.LightGray
        Public Shared ButtonsBorderSize As Integer = 1
        Public Shared ButtonsCheckedBackColor As Color = Color.FromArgb(255, 255, 192)
        Public Shared ButtonsBackColor As Color = Color.Silver
        Public Shared ButtonsForeColor As Color = Color.Black
        Public Shared ButtonsFont As Font = New Font("Microsoft Sans Serif", 10, FontStyle.Regular, GraphicsUnit.Point)
        Public Shared ButtonsTextImageRelation As TextImageRelation = TextImageRelation.ImageAboveText
        Public Shared ButtonsImageAlign As ContentAlignment = ContentAlignment.TopCenter
        Public Shared ButtonsTextAlign As ContentAlignment = ContentAlignment.MiddleCenter

    End Class

End Class
