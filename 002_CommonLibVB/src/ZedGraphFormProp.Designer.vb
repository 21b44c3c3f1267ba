<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZedGraphFormProp
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.btn_delete_curve = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.num_yaxis_max = New System.Windows.Forms.NumericUpDown()
        Me.num_yaxis_min = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.num_curve_width = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.check_visible = New System.Windows.Forms.CheckBox()
        Me.combo_curve_color = New CommonLibVB.ColorPicker.gColorComboBox()
        Me.btn_custom_curve_color = New System.Windows.Forms.Button()
        Me.check_enabled = New System.Windows.Forms.CheckBox()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.num_yaxis_max, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.num_yaxis_min, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        CType(Me.num_curve_width, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 4
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 93.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 93.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 93.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.btn_delete_curve, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 3, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 2, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(12, 410)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(360, 42)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'btn_delete_curve
        '
        Me.btn_delete_curve.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btn_delete_curve.Location = New System.Drawing.Point(0, 0)
        Me.btn_delete_curve.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.btn_delete_curve.Name = "btn_delete_curve"
        Me.btn_delete_curve.Size = New System.Drawing.Size(90, 42)
        Me.btn_delete_curve.TabIndex = 7
        Me.btn_delete_curve.Text = "DELETE"
        Me.btn_delete_curve.UseVisualStyleBackColor = True
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Cancel_Button.Location = New System.Drawing.Point(270, 0)
        Me.Cancel_Button.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(90, 42)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "Cancel"
        '
        'OK_Button
        '
        Me.OK_Button.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OK_Button.Location = New System.Drawing.Point(177, 0)
        Me.OK_Button.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(90, 42)
        Me.OK_Button.TabIndex = 8
        Me.OK_Button.Text = "OK"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.Label1.Location = New System.Drawing.Point(10, 50)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0, 5, 3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 35)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Max:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel2)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox1.Size = New System.Drawing.Size(360, 118)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Y axis"
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 70.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.Label2, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.num_yaxis_max, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.num_yaxis_min, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 18)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.TableLayoutPanel2.RowCount = 4
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(360, 100)
        Me.TableLayoutPanel2.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.Label2.Location = New System.Drawing.Point(10, 10)
        Me.Label2.Margin = New System.Windows.Forms.Padding(0, 5, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(99, 35)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Min:"
        '
        'num_yaxis_max
        '
        Me.num_yaxis_max.Dock = System.Windows.Forms.DockStyle.Fill
        Me.num_yaxis_max.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.num_yaxis_max.Location = New System.Drawing.Point(115, 49)
        Me.num_yaxis_max.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.num_yaxis_max.Name = "num_yaxis_max"
        Me.num_yaxis_max.Size = New System.Drawing.Size(232, 29)
        Me.num_yaxis_max.TabIndex = 2
        Me.num_yaxis_max.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'num_yaxis_min
        '
        Me.num_yaxis_min.Dock = System.Windows.Forms.DockStyle.Fill
        Me.num_yaxis_min.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.num_yaxis_min.Location = New System.Drawing.Point(115, 9)
        Me.num_yaxis_min.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.num_yaxis_min.Name = "num_yaxis_min"
        Me.num_yaxis_min.Size = New System.Drawing.Size(232, 29)
        Me.num_yaxis_min.TabIndex = 1
        Me.num_yaxis_min.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.TableLayoutPanel3)
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI", 9.75!)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 136)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox2.Size = New System.Drawing.Size(360, 268)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Curve"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 2
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 70.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.Label6, 0, 7)
        Me.TableLayoutPanel3.Controls.Add(Me.Label5, 0, 5)
        Me.TableLayoutPanel3.Controls.Add(Me.Label3, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.num_curve_width, 1, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.Label4, 0, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.check_visible, 1, 5)
        Me.TableLayoutPanel3.Controls.Add(Me.combo_curve_color, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.btn_custom_curve_color, 1, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.check_enabled, 1, 7)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 18)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
        Me.TableLayoutPanel3.RowCount = 8
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 10.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(360, 250)
        Me.TableLayoutPanel3.TabIndex = 6
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.Label6.Location = New System.Drawing.Point(10, 200)
        Me.Label6.Margin = New System.Windows.Forms.Padding(0, 5, 3, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(99, 45)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Enabled:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.Label5.Location = New System.Drawing.Point(10, 150)
        Me.Label5.Margin = New System.Windows.Forms.Padding(0, 5, 3, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(99, 35)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Visible:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.Label3.Location = New System.Drawing.Point(10, 10)
        Me.Label3.Margin = New System.Windows.Forms.Padding(0, 5, 3, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(99, 35)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Color:"
        '
        'num_curve_width
        '
        Me.num_curve_width.Dock = System.Windows.Forms.DockStyle.Fill
        Me.num_curve_width.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.num_curve_width.Location = New System.Drawing.Point(115, 99)
        Me.num_curve_width.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.num_curve_width.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.num_curve_width.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.num_curve_width.Name = "num_curve_width"
        Me.num_curve_width.Size = New System.Drawing.Size(232, 29)
        Me.num_curve_width.TabIndex = 5
        Me.num_curve_width.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.num_curve_width.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.Label4.Location = New System.Drawing.Point(10, 100)
        Me.Label4.Margin = New System.Windows.Forms.Padding(0, 5, 3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(99, 35)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Width:"
        '
        'check_visible
        '
        Me.check_visible.AutoSize = True
        Me.check_visible.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.check_visible.Location = New System.Drawing.Point(115, 149)
        Me.check_visible.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.check_visible.Name = "check_visible"
        Me.check_visible.Size = New System.Drawing.Size(33, 25)
        Me.check_visible.TabIndex = 6
        Me.check_visible.Text = " "
        Me.check_visible.UseVisualStyleBackColor = True
        '
        'combo_curve_color
        '
        Me.combo_curve_color.CustomColor = System.Drawing.Color.White
        Me.combo_curve_color.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.combo_curve_color.DropDownHeight = 250
        Me.combo_curve_color.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combo_curve_color.DropDownWidth = 150
        Me.combo_curve_color.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.combo_curve_color.FormattingEnabled = True
        Me.combo_curve_color.InitializeColor = False
        Me.combo_curve_color.IntegralHeight = False
        Me.combo_curve_color.ItemHeight = 23
        Me.combo_curve_color.Location = New System.Drawing.Point(115, 9)
        Me.combo_curve_color.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.combo_curve_color.MaxDropDownItems = 20
        Me.combo_curve_color.Name = "combo_curve_color"
        Me.combo_curve_color.Size = New System.Drawing.Size(232, 29)
        Me.combo_curve_color.TabIndex = 3
        '
        'btn_custom_curve_color
        '
        Me.btn_custom_curve_color.Font = New System.Drawing.Font("Segoe UI", 8.0!)
        Me.btn_custom_curve_color.Location = New System.Drawing.Point(115, 49)
        Me.btn_custom_curve_color.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.btn_custom_curve_color.Name = "btn_custom_curve_color"
        Me.btn_custom_curve_color.Size = New System.Drawing.Size(232, 29)
        Me.btn_custom_curve_color.TabIndex = 4
        Me.btn_custom_curve_color.Text = "Custom..."
        Me.btn_custom_curve_color.UseVisualStyleBackColor = True
        '
        'check_enabled
        '
        Me.check_enabled.AutoSize = True
        Me.check_enabled.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.check_enabled.Location = New System.Drawing.Point(115, 199)
        Me.check_enabled.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.check_enabled.Name = "check_enabled"
        Me.check_enabled.Size = New System.Drawing.Size(33, 25)
        Me.check_enabled.TabIndex = 9
        Me.check_enabled.Text = " "
        Me.check_enabled.UseVisualStyleBackColor = True
        '
        'ZedGraphFormProp
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(384, 464)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ZedGraphFormProp"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Form_EPR_Plot_Prop"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        CType(Me.num_yaxis_max, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.num_yaxis_min, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        CType(Me.num_curve_width, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TableLayoutPanel1 As TableLayoutPanel
    Friend WithEvents OK_Button As Button
    Friend WithEvents Cancel_Button As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents num_yaxis_min As NumericUpDown
    Friend WithEvents num_yaxis_max As NumericUpDown
    Friend WithEvents Label2 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents btn_custom_curve_color As Button
    Friend WithEvents combo_curve_color As ColorPicker.gColorComboBox
    Friend WithEvents btn_delete_curve As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents num_curve_width As NumericUpDown
    Friend WithEvents TableLayoutPanel2 As TableLayoutPanel
    Friend WithEvents TableLayoutPanel3 As TableLayoutPanel
    Friend WithEvents Label3 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents check_visible As CheckBox
    Friend WithEvents Label6 As Label
    Friend WithEvents check_enabled As CheckBox
End Class
