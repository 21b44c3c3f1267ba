' Lays out weighted items as a squarified treemap inside a panel and shows each item as a colored
' Label whose area matches its share of the total. AddItem, UpdateItem, RemoveItem and Load all
' run _refresh. _refresh sorts the collection by descending Num and recomputes each item's
' fraction. _refresh_area then places the items in strips, and _show_result rebuilds the labels. A
' resize reruns only the area and label steps. Each item holds its own position and size, so the
' layout pass and the display share the collection. Save and Load store the collection with a
' binary formatter, and a binder limits which types a file may contain.
Option Explicit On

Public Class PanelMap
    Inherits Panel

    ''' <summary>
    ''' Keeps the items in layout order. Perc and PixelArea are derived fields: UpdatePerc must run
    ''' before UpdatePixelArea, because the pixel area is Perc times the panel area.
    ''' </summary>
    <Serializable>
    Public Class PanelItemCollection
        Inherits Generic.List(Of PanelItem)

        Public ReadOnly Property TotalNum As Double
            Get
                ' calcola la somma totale
                Dim sum As Double = 0
                For x As Integer = 0 To Count - 1
                    sum += Me.Item(x).Num
                Next
                Return sum
            End Get
        End Property

        ' ricalcola il percento
        Public Sub UpdatePerc()
            For x As Integer = 0 To Count - 1
                ' Each fraction is Num over the current total, which is summed again for each
                ' item; Nums 60 and 40 give fractions 0.6 and 0.4.
                Me.Item(x).Perc = Me.Item(x).Num / TotalNum
            Next
        End Sub

        ' torna il valore maggiore (come valore)
        Public Function MaxValue() As Double
            ' Because the maximum starts at 0, an empty collection or one holding only negative
            ' numbers reports 0.
            Dim max As Double = 0
            For x As Integer = 0 To Count - 1
                If max < Me.Item(x).Num Then max = Me.Item(x).Num
            Next
            Return max
        End Function

        ''' <summary>
        ''' Scales each fraction to pixels: in a 200 by 100 panel, an item with Perc 0.6 gets an
        ''' area of 12000 square pixels.
        ''' </summary>
        Public Sub UpdatePixelArea(p_total_area As Double)
            ' super luper ottimizzazione per non calcolare tutto per ogni chiamata recorsiva
            For x As Integer = 0 To Count - 1
                Me.Item(x).PixelArea = Me.Item(x).Perc * p_total_area
            Next
        End Sub

    End Class

    ''' <summary>
    ''' One treemap cell. Num is the weight; the layout pass writes the location and size fields,
    ''' and label building reads them back.
    ''' </summary>
    <Serializable>
    Public Class PanelItem
        Implements IComparable(Of PanelItem)

        Public DueDate As DateTime = DateTime.Now.Add(TimeSpan.FromDays(7))
        Public ID As Integer = 0
        Public Text As String = ""
        Public Num As Double = 0
        Public Perc As Double = 0
        Public PixelArea As Double = 0

        Public CellLocationF As PointF = New PointF(0, 0)
        ''' <summary>
        ''' Gives an integer view of the float location. CInt rounds to nearest, while _show_result
        ''' takes the ceiling instead.
        ''' </summary>
        Public ReadOnly Property CellLocation As Point
            Get
                Return New Point(CInt(CellLocationF.X), CInt(CellLocationF.Y))
            End Get
        End Property

        Public CellSizeF As SizeF = New SizeF(1, 1)
        Public ReadOnly Property CellSize As Size
            Get
                Return New Size(CInt(CellSizeF.Width), CInt(CellSizeF.Height))
            End Get
        End Property

        ''' <summary>
        ''' X, Y, W and H are Double wrappers over the single-precision PointF and SizeF fields, so
        ''' values set through them are stored as Single.
        ''' </summary>
        Public Property X As Double
            Get
                Return CellLocationF.X
            End Get
            Set(value As Double)
                CellLocationF.X = value
            End Set
        End Property
        Public Property Y As Double
            Get
                Return CellLocationF.Y
            End Get
            Set(value As Double)
                CellLocationF.Y = value
            End Set
        End Property
        Public Property W As Double
            Get
                Return CellSizeF.Width
            End Get
            Set(value As Double)
                CellSizeF.Width = value
            End Set
        End Property
        Public Property H As Double
            Get
                Return CellSizeF.Height
            End Get
            Set(value As Double)
                CellSizeF.Height = value
            End Set
        End Property

        ''' <summary>
        ''' Snapshot used to undo a trial layout. StoreSize saves the cell size before the row is
        ''' recomputed with one more item, and RestoreSize puts it back when that wider row is
        ''' rejected.
        ''' </summary>
        Private _stored_size As SizeF = New SizeF(1, 1)
        Public Sub StoreSize()
            _stored_size = CellSizeF
        End Sub

        Public Sub RestoreSize()
            CellSizeF = _stored_size
        End Sub

        Public Sub New(p_name As String, p_num As Double)
            Me.Text = p_name
            Me.Num = p_num
        End Sub

        Public Function CompareTo(other As PanelItem) As Integer Implements IComparable(Of PanelItem).CompareTo
            ' A larger Num sorts first, so List.Sort gives descending order; equal Num falls back
            ' to ascending Text order.
            If Me.Num < other.Num Then Return 1 ' inversione!
            If Me.Num > other.Num Then Return -1 ' inversione!
            Return Me.Text.CompareTo(other.Text)
        End Function

        Public ReadOnly Property MaxAspectRatio As Double
            Get
                ' Returns the longer side over the shorter, so 1 is a square; a 120 by 100 cell
                ' gives 1.2.
                Dim a = W / H, b = H / W
                If a > b Then Return a
                Return b
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Starting ratio for each strip. It is large enough that the first test in the layout loop
    ''' passes for any item whose aspect ratio is smaller.
    ''' </summary>
    Private Const _MAX_RATIO As Double = 9999

    ' The Squarified Treemap algorithm. 
    ' NOTA: item deve gia essere ordinato in modo descrescente
    Private Sub _refresh()
        ' imposta il perecnto totale
        _refresh_perc()
        ' Area must come after perc, because the pixel areas are derived from the fractions just
        ' set.
        _refresh_area()
    End Sub

    Private Sub _refresh_perc()
        ' per prima cosa si riordina in modo descrescente
        _items.Sort()
        _items.UpdatePerc()
    End Sub

    ''' <summary>
    ''' Fills the free rectangle x, y, w, h one strip at a time. Each strip starts at item i and
    ''' takes one more item while item i's aspect ratio improves, then keeps the last better row and
    ''' shrinks the free rectangle by the strip's thickness. Example: in 200 by 100 with Nums 60 and
    ''' 40, item 0 alone is 120 by 100 (ratio 1.2). Adding item 1 makes it 200 by 60 (ratio 3.33),
    ''' so item 0 keeps 120 by 100 at 0,0 and item 1 fills the remaining 80 by 100 at 120,0.
    ''' </summary>
    Private Sub _refresh_area()
        Dim w As Double = Me.Width
        Dim h As Double = Me.Height

        ' nothing to do
        If w = 0 OrElse h = 0 Then Return

        ' Uses the full panel area before any strip is cut; w and h are then reused as the
        ' shrinking free space.
        _items.UpdatePixelArea(w * h)

        Dim x As Double = 0, y As Double = 0, index As Integer
        Dim i As Integer = 0
        Do While i < _items.Count
            index = i
            ' When the free space is wider than tall, the row becomes a vertical strip of height h
            ' at the left edge; otherwise the else branch lays a horizontal strip of width w along
            ' the top.
            If h < w Then ' dx rectangle
                _items.Item(i).W = _items.Item(i).PixelArea / h
                _items.Item(i).H = h

                Dim ratio As Double = _MAX_RATIO
                Dim total_h As Double = h

                Dim h_row As Double = 0
                Dim new_y As Double
                ' Only item i's ratio is compared. The loop stops once adding the item at index
                ' makes that ratio worse or equal, or when no items remain.
                Do While ratio > _items.Item(i).MaxAspectRatio
                    ratio = _items.Item(i).MaxAspectRatio
                    index += 1

                    ' store colpo grosso
                    For z As Integer = i To index - 1
                        ' Saves the row's sizes from before the item at index is added, so they
                        ' can be restored if the wider row is rejected.
                        _items.Item(z).StoreSize()
                    Next

                    ' Past the last item there is nothing to add; setting ratio to 0 ends the loop
                    ' and keeps the stored sizes of the current row.
                    If index < _items.Count Then
                        ' calcola l'area complessiva
                        Dim total_a As Double = 0
                        For z As Integer = i To index
                            total_a += _items.Item(z).PixelArea
                        Next
                        ' Strip thickness is the row's total area over the free height, so every
                        ' item in the row gets that width and a height proportional to its own
                        ' area.
                        h_row = total_a / total_h

                        ' imposta la larghezza
                        For z As Integer = i To index
                            _items.Item(z).W = h_row
                            _items.Item(z).H = _items.Item(z).PixelArea / h_row
                        Next
                    Else
                        ' basta esce
                        ratio = 0
                    End If
                Loop

                new_y = y
                ' Items i to index - 1 form the accepted row; each gets back its stored size and
                ' is stacked downward from y.
                For z As Integer = i To index - 1
                    ' reset colpo grosso
                    _items.Item(z).RestoreSize()
                    _items.Item(z).X = x
                    _items.Item(z).Y = new_y
                    new_y += _items.Item(z).H
                Next

                ' Every item in the row shares item i's width, so the free area loses that width
                ' on its left side.
                w -= _items.Item(i).W
                x += _items.Item(i).W
            Else
                ' Mirrors the branch above with width and height swapped: the row is a horizontal
                ' strip stacked rightward from x, and the free area loses its height at the top.
                _items.Item(i).H = _items.Item(i).PixelArea / w
                _items.Item(i).W = w

                Dim ratio As Double = _MAX_RATIO
                Dim total_w As Double = w

                Dim w_row As Double = 0
                Dim new_x As Double
                Do While ratio > _items.Item(i).MaxAspectRatio
                    ratio = _items.Item(i).MaxAspectRatio
                    index += 1

                    ' store colpo grosso
                    For z As Integer = i To index - 1
                        _items.Item(z).StoreSize()
                    Next

                    If index < _items.Count Then
                        ' calcola l'area complessiva
                        Dim total_a As Double = 0
                        For z As Integer = i To index
                            total_a += _items.Item(z).PixelArea
                        Next
                        w_row = total_a / total_w

                        ' imposta la larghezza
                        For z As Integer = i To index
                            _items.Item(z).H = w_row
                            _items.Item(z).W = _items.Item(z).PixelArea / w_row
                        Next
                    Else
                        ' basta esce
                        ratio = 0
                    End If
                Loop

                new_x = x
                For z As Integer = i To index - 1
                    ' reset colpo grosso
                    _items.Item(z).RestoreSize()
                    _items.Item(z).X = new_x
                    _items.Item(z).Y = y
                    new_x += _items.Item(z).W
                Next

                h -= _items.Item(i).H
                y += _items.Item(i).H
            End If
            ' If the loop never ran, index still equals i, and taking at least i + 1 keeps the
            ' outer loop moving; otherwise index is the first item not yet placed.
            i = Math.Max(index, i + 1)
        Loop

        ' Labels are rebuilt after every layout, including each resize.
        _show_result()
    End Sub

    Private Sub _show_result()
        Dim max As Double = _items.MaxValue

        ' Copies the controls into an array before clearing, so each old label can be disposed
        ' after it leaves the collection.
        Dim old_labels As Control() = Me.Controls.Cast(Of Control)().ToArray()
        Me.Controls.Clear()
        For Each old As Control In old_labels
            old.Dispose()
        Next
        For x As Integer = 0 To _items.Count - 1
            Dim l As Label = New Label
            ' The item's position in the sorted collection is stored in the name, so
            ' _label_DoubleClick can recover it.
            l.Name = "Label_" & x
            If _debug_text Then
                l.Text = "[" & _items.Item(x).Num.ToString("F0") & "]" & vbNewLine &
                         _items.Item(x).Text & vbNewLine &
                         "Num = " & _items.Item(x).Num.ToString("F1") & vbNewLine &
                         "PixelArea = " & _items.Item(x).PixelArea.ToString("F1") & vbNewLine &
                         (_items.Item(x).Perc * 100).ToString("F2") & "%" & vbNewLine &
                         _items.Item(x).W.ToString("F0") & " x " & _items.Item(x).H.ToString("F0") & vbNewLine &
                         "" ' <- just for add the last newline
            Else
                l.Text = "[" & _items.Item(x).Num.ToString("F0") & "]" & vbNewLine &
                         _items.Item(x).Text
            End If
            l.Visible = True
            l.AutoSize = False
            ' Ceiling turns fractional positions and sizes into whole pixels, so neighbouring
            ' labels may overlap by one pixel instead of leaving gaps.
            l.Top = CInt(Math.Ceiling(_items.Item(x).Y))
            l.Left = CInt(Math.Ceiling(_items.Item(x).X))
            l.Width = CInt(Math.Ceiling(_items.Item(x).W))
            l.Height = CInt(Math.Ceiling(_items.Item(x).H))
            l.BorderStyle = BorderStyle.FixedSingle
            l.BackColor = _get_color(max, _items.Item(x).Num)

            AddHandler l.DoubleClick, AddressOf _label_DoubleClick

            Me.Controls.Add(l)
        Next
    End Sub

    ''' <summary>
    ''' Brightness falls from 1 toward 0.4 as the value nears the largest one: with max 100, a value
    ''' of 50 gives 1 - 0.5 * 0.6 = 0.7.
    ''' </summary>
    Private Function _get_color(max_value As Double, curr_value As Double) As Color
        ' schema 1
        Return RGBHSL.SetBrightness(Color.YellowGreen, 1 - ((curr_value / max_value) * 0.6))
    End Function

    Public Delegate Sub PanelMapDoubleClickEventHandler(ByVal sender As Object, ByVal index As Integer)
    Public Event PanelMapDoubleClick As PanelMapDoubleClickEventHandler

    Private Sub _label_DoubleClick(sender As Object, e As EventArgs)
        ' Removes the Label_ prefix and parses the rest back into the item index set in
        ' _show_result.
        Dim index As Integer = CInt(CType(sender, Label).Name.Replace("Label_", ""))
        RaiseEvent PanelMapDoubleClick(Me, index)
    End Sub

    Private Sub PanelMap_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Only the area is recomputed on resize; the order and fractions from the last _refresh
        ' are reused.
        _refresh_area()
    End Sub


    ' data
    Private _items As PanelItemCollection = New PanelItemCollection
    ''' <summary>
    ''' Returns the live collection, so edits made through it are not laid out until a mutator, Load
    ''' or a resize runs.
    ''' </summary>
    Public ReadOnly Property Items As PanelItemCollection
        Get
            Return _items
        End Get
    End Property

    Public Sub RemoveItem(index As Integer)
        _items.RemoveAt(index)
        _refresh()
    End Sub
    Public Sub UpdateItem(index As Integer, p_text As String, p_num As Double)
        UpdateItem(index, New PanelItem(p_text, p_num))
    End Sub
    ''' <summary>
    ''' Copies only Text and Num into the existing item, then re-sorts the collection and lays out
    ''' the whole map again.
    ''' </summary>
    Public Sub UpdateItem(index As Integer, r As PanelItem)
        _items.Item(index).Text = r.Text
        _items.Item(index).Num = r.Num
        _refresh()
    End Sub
    Public Sub AddItem(p_text As String, p_num As Double)
        AddItem(New PanelItem(p_text, p_num))
    End Sub
    Public Sub AddItem(r As PanelItem)
        _items.Add(r)
        _refresh()
    End Sub

    Public Function Load(nome_file As String, ByRef error_msg As String) As Boolean
        Try
            Using stream As IO.Stream = IO.File.Open(nome_file, IO.FileMode.Open)
                Dim formatter As Runtime.Serialization.Formatters.Binary.BinaryFormatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                formatter.Binder = New PanelItemBinder()
                ' If deserialization throws, _items keeps its old contents and the message is
                ' returned instead.
                _items = CType(formatter.Deserialize(stream), PanelItemCollection)
            End Using
        Catch ex As Exception
            error_msg = ex.Message
            Return False
        End Try
        _refresh()
        error_msg = ""
        Return True
    End Function
    Public Function Save(nome_file As String, ByRef error_msg As String) As Boolean
        Try
            ' FileMode.Create replaces any existing file.
            Dim stream As IO.Stream = IO.File.Open(nome_file, IO.FileMode.Create)
            Dim formatter As Runtime.Serialization.Formatters.Binary.BinaryFormatter = New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            formatter.Serialize(stream, _items)
            stream.Close()
        Catch ex As Exception
            error_msg = ex.Message
            Return False
        End Try
        error_msg = ""
        Return True
    End Function

    Private NotInheritable Class PanelItemBinder
        Inherits Runtime.Serialization.SerializationBinder

        ''' <summary>
        ''' Resolves the requested type and strips array levels to check the element type. Only the
        ''' map's own types, PointF, SizeF, primitives, strings, dates and decimals are allowed; any
        ''' other type, or one that cannot be resolved, stops the load with an exception.
        ''' </summary>
        Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
            Dim t As Type = Type.GetType(typeName & ", " & assemblyName, False)
            Dim e As Type = t
            While e IsNot Nothing AndAlso e.IsArray
                e = e.GetElementType()
            End While
            If e IsNot Nothing AndAlso (e Is GetType(PanelItemCollection) OrElse e Is GetType(PanelItem) OrElse
                                        e Is GetType(PointF) OrElse e Is GetType(SizeF) OrElse
                                        e.IsPrimitive OrElse e Is GetType(String) OrElse
                                        e Is GetType(DateTime) OrElse e Is GetType(Decimal)) Then
                Return t
            End If
            Throw New Runtime.Serialization.SerializationException("Unexpected type in file: " & typeName)
        End Function
    End Class

    Private _debug_text As Boolean = False

    Public Sub New()
        Me.BackColor = Color.LightGray
        Me.BorderStyle = BorderStyle.None

        Me.Dock = DockStyle.Fill

        ' Starts the map with one item, so a new panel shows a single full-size cell.
        Me.AddItem("first item", 100)
    End Sub
End Class
