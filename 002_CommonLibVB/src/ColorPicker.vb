Namespace ColorPicker

    ''' <summary>
    ''' A drop-down list of colours, each drawn as a swatch with its name. The last item is the
    ''' custom colour: a colour that is not in the list is shown there.
    ''' </summary>
    Public Class gColorComboBox
        Inherits ComboBox

        Private Shared ReadOnly _colors As Color() = {Color.White, Color.Silver, Color.Gray, Color.Red, Color.Orange, Color.Yellow,
                                                      Color.Lime, Color.Green, Color.Cyan, Color.DodgerBlue, Color.Blue, Color.Magenta,
                                                      Color.Purple, Color.Brown}

        ''' <summary>
        ''' True selects the first colour when the control is created.
        ''' </summary>
        Public Property InitializeColor As Boolean = True

        Public Sub New()
            DrawMode = DrawMode.OwnerDrawFixed
            DropDownStyle = ComboBoxStyle.DropDownList
            For Each c As Color In _colors
                Items.Add(c)
            Next
            Items.Add(Color.White)
        End Sub

        Public Property CustomColor As Color
            Get
                Return CType(Items(_colors.Length), Color)
            End Get
            Set(value As Color)
                Items(_colors.Length) = value
            End Set
        End Property

        Public ReadOnly Property IsCustomColor As Boolean
            Get
                Return SelectedIndex = _colors.Length
            End Get
        End Property

        ''' <summary>
        ''' A colour of the list selects its item; any other colour becomes the custom colour.
        ''' </summary>
        Public Property SelectedColor As Color
            Get
                If SelectedIndex < 0 Then Return Color.Empty
                Return CType(Items(SelectedIndex), Color)
            End Get
            Set(value As Color)
                Dim i As Integer = Array.FindIndex(_colors, Function(c) c.ToArgb() = value.ToArgb())
                If i < 0 Then
                    CustomColor = value
                    i = _colors.Length
                End If
                SelectedIndex = i
            End Set
        End Property

        ''' <summary>
        ''' The selected colour as 0x00BBGGRR, the form ColorDialog.CustomColors takes.
        ''' </summary>
        Public Function SelectedColorToInt32() As Integer
            Return ColorTranslator.ToWin32(SelectedColor)
        End Function

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            If InitializeColor AndAlso SelectedIndex < 0 Then SelectedIndex = 0
        End Sub

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 Then
                Dim c As Color = CType(Items(e.Index), Color)
                Dim swatch As New Rectangle(e.Bounds.X + 2, e.Bounds.Y + 2, 30, e.Bounds.Height - 5)
                Using b As New SolidBrush(c)
                    e.Graphics.FillRectangle(b, swatch)
                End Using
                e.Graphics.DrawRectangle(Pens.Black, swatch)
                Dim text As String = If(e.Index = _colors.Length, "Custom", c.Name)
                TextRenderer.DrawText(e.Graphics, text, e.Font, New Point(swatch.Right + 4, e.Bounds.Y + 1), e.ForeColor)
            End If
            e.DrawFocusRectangle()
        End Sub

    End Class

End Namespace
