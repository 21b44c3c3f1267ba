<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class VerticalTabbedPanel
    Inherits TabbedPanel

    'Форма переопределяет dispose для очистки списка компонентов.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VerticalTabbedPanel))
        Me.buttonsImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.BaseButtonsPanel = New System.Windows.Forms.Panel()
        Me.ButtonsPanel = New System.Windows.Forms.Panel()
        Me.ButtonDown = New System.Windows.Forms.Button()
        Me.ButtonUp = New System.Windows.Forms.Button()
        Me.MainPanel.SuspendLayout()
        Me.BaseButtonsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'buttonsImageList
        '
        Me.buttonsImageList.ImageStream = CType(resources.GetObject("buttonsImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.buttonsImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.buttonsImageList.Images.SetKeyName(0, "ar1vb.gif")
        Me.buttonsImageList.Images.SetKeyName(1, "ar0v.gif")
        Me.buttonsImageList.Images.SetKeyName(2, "ar0vb.gif")
        Me.buttonsImageList.Images.SetKeyName(3, "ar1v.gif")
        '
        'MainPanel
        '
        Me.MainPanel.BackColor = System.Drawing.Color.Silver
        Me.MainPanel.Controls.Add(Me.BaseButtonsPanel)
        Me.MainPanel.Controls.Add(Me.ButtonDown)
        Me.MainPanel.Controls.Add(Me.ButtonUp)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(394, 555)
        Me.MainPanel.TabIndex = 0
        '
        'BaseButtonsPanel
        '
        Me.BaseButtonsPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.BaseButtonsPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.BaseButtonsPanel.Controls.Add(Me.ButtonsPanel)
        Me.BaseButtonsPanel.Location = New System.Drawing.Point(0, 24)
        Me.BaseButtonsPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.BaseButtonsPanel.Name = "BasePanel"
        Me.BaseButtonsPanel.Size = New System.Drawing.Size(330, 507)
        Me.BaseButtonsPanel.TabIndex = 1
        '
        'ButtonsPanel
        '
        Me.ButtonsPanel.BackColor = System.Drawing.Color.Transparent
        Me.ButtonsPanel.Location = New System.Drawing.Point(25, 45)
        Me.ButtonsPanel.Name = "ButtonsPanel"
        Me.ButtonsPanel.Size = New System.Drawing.Size(215, 57)
        Me.ButtonsPanel.TabIndex = 0
        '
        'ButtonDown
        '
        Me.ButtonDown.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonDown.BackColor = System.Drawing.Color.Silver
        Me.ButtonDown.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonDown.FlatAppearance.BorderColor = System.Drawing.Color.DarkGray
        Me.ButtonDown.FlatAppearance.BorderSize = 0
        Me.ButtonDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonDown.ImageKey = "ar1v.gif"
        Me.ButtonDown.ImageList = Me.buttonsImageList
        Me.ButtonDown.Location = New System.Drawing.Point(0, 531)
        Me.ButtonDown.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonDown.Name = "ButtonDown"
        Me.ButtonDown.Padding = New System.Windows.Forms.Padding(0, 0, 3, 1)
        Me.ButtonDown.Size = New System.Drawing.Size(394, 24)
        Me.ButtonDown.TabIndex = 2
        Me.ButtonDown.TabStop = False
        Me.ButtonDown.UseVisualStyleBackColor = False
        '
        'ButtonUp
        '
        Me.ButtonUp.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonUp.BackColor = System.Drawing.Color.Silver
        Me.ButtonUp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonUp.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.ButtonUp.FlatAppearance.BorderSize = 0
        Me.ButtonUp.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.ButtonUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonUp.ImageKey = "ar0v.gif"
        Me.ButtonUp.ImageList = Me.buttonsImageList
        Me.ButtonUp.Location = New System.Drawing.Point(0, 0)
        Me.ButtonUp.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonUp.Name = "ButtonUp"
        Me.ButtonUp.Padding = New System.Windows.Forms.Padding(0, 0, 0, 1)
        Me.ButtonUp.Size = New System.Drawing.Size(394, 24)
        Me.ButtonUp.TabIndex = 1
        Me.ButtonUp.TabStop = False
        Me.ButtonUp.UseVisualStyleBackColor = False
        '
        'VerticalTabbedPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(Me.MainPanel)
        Me.Name = "VerticalTabbedPanel"
        Me.Size = New System.Drawing.Size(394, 555)
        Me.MainPanel.ResumeLayout(False)
        Me.BaseButtonsPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents buttonsImageList As System.Windows.Forms.ImageList
    Friend WithEvents ButtonUp As System.Windows.Forms.Button
    Friend WithEvents BaseButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents ButtonDown As System.Windows.Forms.Button
End Class
