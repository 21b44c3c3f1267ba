<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MaxTabbedPanelHoriz

    Inherits MaxTabbedPanelBase

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MaxTabbedPanelHoriz))
        Me.MainPanel = New System.Windows.Forms.Panel()
        Me.subPanel = New System.Windows.Forms.Panel()
        Me.LabelNoButton = New System.Windows.Forms.Label()
        Me.bPanel = New System.Windows.Forms.Panel()
        Me.ButtonLeft = New System.Windows.Forms.Button()
        Me.btnImages = New System.Windows.Forms.ImageList(Me.components)
        Me.ButtonRight = New System.Windows.Forms.Button()
        Me.ExtPanel.SuspendLayout()
        Me.PanelSplitter.Panel1.SuspendLayout()
        Me.PanelSplitter.Panel2.SuspendLayout()
        Me.PanelSplitter.SuspendLayout()
        Me.MainPanel.SuspendLayout()
        Me.subPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ExtPanel
        '
        Me.ExtPanel.Location = New System.Drawing.Point(0, 97)
        Me.ExtPanel.Size = New System.Drawing.Size(800, 639)
        '
        'PanelSplitter
        '
        Me.PanelSplitter.Size = New System.Drawing.Size(800, 615)
        '
        'PanelFixed
        '
        Me.PanelFixed.Size = New System.Drawing.Size(800, 160)
        '
        'PanelContent
        '
        Me.PanelContent.Size = New System.Drawing.Size(800, 453)
        '
        'MainPanel
        '
        Me.MainPanel.BackColor = System.Drawing.Color.Silver
        Me.MainPanel.Controls.Add(Me.subPanel)
        Me.MainPanel.Controls.Add(Me.ButtonLeft)
        Me.MainPanel.Controls.Add(Me.ButtonRight)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(800, 97)
        Me.MainPanel.TabIndex = 0
        '
        'subPanel
        '
        Me.subPanel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.subPanel.BackColor = System.Drawing.Color.WhiteSmoke
        Me.subPanel.Controls.Add(Me.LabelNoButton)
        Me.subPanel.Controls.Add(Me.bPanel)
        Me.subPanel.Location = New System.Drawing.Point(24, 0)
        Me.subPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.subPanel.Name = "subPanel"
        Me.subPanel.Size = New System.Drawing.Size(752, 79)
        Me.subPanel.TabIndex = 1
        '
        'LabelNoButton
        '
        Me.LabelNoButton.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelNoButton.BackColor = System.Drawing.Color.Transparent
        Me.LabelNoButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelNoButton.ForeColor = System.Drawing.Color.Gray
        Me.LabelNoButton.Location = New System.Drawing.Point(0, 0)
        Me.LabelNoButton.Name = "LabelNoButton"
        Me.LabelNoButton.Size = New System.Drawing.Size(752, 79)
        Me.LabelNoButton.TabIndex = 1
        Me.LabelNoButton.Text = "LabelNoButton"
        Me.LabelNoButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'bPanel
        '
        Me.bPanel.BackColor = System.Drawing.Color.Transparent
        Me.bPanel.Location = New System.Drawing.Point(109, 33)
        Me.bPanel.Name = "bPanel"
        Me.bPanel.Size = New System.Drawing.Size(215, 57)
        Me.bPanel.TabIndex = 0
        '
        'ButtonLeft
        '
        Me.ButtonLeft.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ButtonLeft.BackColor = System.Drawing.Color.Silver
        Me.ButtonLeft.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonLeft.FlatAppearance.BorderColor = System.Drawing.Color.DarkGray
        Me.ButtonLeft.FlatAppearance.BorderSize = 0
        Me.ButtonLeft.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonLeft.ImageKey = "ar0h.gif"
        Me.ButtonLeft.ImageList = Me.btnImages
        Me.ButtonLeft.Location = New System.Drawing.Point(0, 0)
        Me.ButtonLeft.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonLeft.Name = "ButtonLeft"
        Me.ButtonLeft.Padding = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ButtonLeft.Size = New System.Drawing.Size(24, 97)
        Me.ButtonLeft.TabIndex = 2
        Me.ButtonLeft.TabStop = False
        Me.ButtonLeft.UseVisualStyleBackColor = False
        '
        'btnImages
        '
        Me.btnImages.ImageStream = CType(resources.GetObject("btnImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.btnImages.TransparentColor = System.Drawing.Color.Transparent
        Me.btnImages.Images.SetKeyName(0, "ar1h.gif")
        Me.btnImages.Images.SetKeyName(1, "ar1hb.gif")
        Me.btnImages.Images.SetKeyName(2, "ar0h.gif")
        Me.btnImages.Images.SetKeyName(3, "ar0hb.gif")
        '
        'ButtonRight
        '
        Me.ButtonRight.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonRight.BackColor = System.Drawing.Color.Silver
        Me.ButtonRight.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.ButtonRight.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.ButtonRight.FlatAppearance.BorderSize = 0
        Me.ButtonRight.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Silver
        Me.ButtonRight.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ButtonRight.ImageKey = "ar1h.gif"
        Me.ButtonRight.ImageList = Me.btnImages
        Me.ButtonRight.Location = New System.Drawing.Point(776, 0)
        Me.ButtonRight.Margin = New System.Windows.Forms.Padding(0)
        Me.ButtonRight.Name = "ButtonRight"
        Me.ButtonRight.Padding = New System.Windows.Forms.Padding(0, 0, 1, 0)
        Me.ButtonRight.Size = New System.Drawing.Size(24, 97)
        Me.ButtonRight.TabIndex = 1
        Me.ButtonRight.TabStop = False
        Me.ButtonRight.UseVisualStyleBackColor = False
        '
        'MaxBar_H
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.MainPanel)
        Me.Name = "MaxBar_H"
        Me.Size = New System.Drawing.Size(800, 736)
        Me.Controls.SetChildIndex(Me.MainPanel, 0)
        Me.Controls.SetChildIndex(Me.ExtPanel, 0)
        Me.ExtPanel.ResumeLayout(False)
        Me.PanelSplitter.Panel1.ResumeLayout(False)
        Me.PanelSplitter.Panel2.ResumeLayout(False)
        Me.PanelSplitter.ResumeLayout(False)
        Me.MainPanel.ResumeLayout(False)
        Me.subPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainPanel As System.Windows.Forms.Panel
    Friend WithEvents bPanel As System.Windows.Forms.Panel
    Friend WithEvents btnImages As System.Windows.Forms.ImageList
    Friend WithEvents ButtonRight As System.Windows.Forms.Button
    Friend WithEvents subPanel As System.Windows.Forms.Panel
    Friend WithEvents ButtonLeft As System.Windows.Forms.Button
    Friend WithEvents LabelNoButton As System.Windows.Forms.Label
End Class
