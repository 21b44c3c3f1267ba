Partial Class MaxTabbedPanelBase
    Inherits System.Windows.Forms.UserControl

    Public WithEvents ExtPanel As System.Windows.Forms.Panel
    Public WithEvents PanelSplitter As System.Windows.Forms.SplitContainer
    Public WithEvents PanelFixed As System.Windows.Forms.Panel
    Public WithEvents PanelContent As System.Windows.Forms.Panel
    Friend WithEvents TitlePanel As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents picTitle As System.Windows.Forms.PictureBox

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    Private Sub InitializeComponent()
        Me.ExtPanel = New System.Windows.Forms.Panel()
        Me.PanelSplitter = New System.Windows.Forms.SplitContainer()
        Me.PanelFixed = New System.Windows.Forms.Panel()
        Me.PanelContent = New System.Windows.Forms.Panel()
        Me.TitlePanel = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.picTitle = New System.Windows.Forms.PictureBox()
        Me.ExtPanel.SuspendLayout()
        Me.PanelSplitter.Panel1.SuspendLayout()
        Me.PanelSplitter.Panel2.SuspendLayout()
        Me.PanelSplitter.SuspendLayout()
        Me.TitlePanel.SuspendLayout()
        CType(Me.picTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ExtPanel
        '
        Me.ExtPanel.Controls.Add(Me.PanelSplitter)
        Me.ExtPanel.Controls.Add(Me.TitlePanel)
        Me.ExtPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExtPanel.Location = New System.Drawing.Point(0, 0)
        Me.ExtPanel.Name = "ExtPanel"
        Me.ExtPanel.Size = New System.Drawing.Size(828, 625)
        Me.ExtPanel.TabIndex = 20
        '
        'PanelSplitter
        '
        Me.PanelSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelSplitter.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.PanelSplitter.IsSplitterFixed = True
        Me.PanelSplitter.Location = New System.Drawing.Point(0, 24)
        Me.PanelSplitter.Name = "PanelSplitter"
        Me.PanelSplitter.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'PanelSplitter.Panel1
        '
        Me.PanelSplitter.Panel1.Controls.Add(Me.PanelFixed)
        Me.PanelSplitter.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        '
        'PanelSplitter.Panel2
        '
        Me.PanelSplitter.Panel2.Controls.Add(Me.PanelContent)
        Me.PanelSplitter.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PanelSplitter.Size = New System.Drawing.Size(828, 601)
        Me.PanelSplitter.SplitterDistance = 160
        Me.PanelSplitter.SplitterWidth = 2
        Me.PanelSplitter.TabIndex = 104
        '
        'PanelFixed
        '
        Me.PanelFixed.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelFixed.Location = New System.Drawing.Point(0, 0)
        Me.PanelFixed.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelFixed.Name = "PanelFixed"
        Me.PanelFixed.Size = New System.Drawing.Size(828, 160)
        Me.PanelFixed.TabIndex = 80
        '
        'PanelContent
        '
        Me.PanelContent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelContent.Location = New System.Drawing.Point(0, 0)
        Me.PanelContent.Margin = New System.Windows.Forms.Padding(0)
        Me.PanelContent.Name = "PanelContent"
        Me.PanelContent.Size = New System.Drawing.Size(828, 439)
        Me.PanelContent.TabIndex = 100
        '
        'TitlePanel
        '
        Me.TitlePanel.BackColor = System.Drawing.Color.Transparent
        Me.TitlePanel.Controls.Add(Me.lblTitle)
        Me.TitlePanel.Controls.Add(Me.picTitle)
        Me.TitlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitlePanel.Location = New System.Drawing.Point(0, 0)
        Me.TitlePanel.Margin = New System.Windows.Forms.Padding(0)
        Me.TitlePanel.Name = "TitlePanel"
        Me.TitlePanel.Size = New System.Drawing.Size(828, 24)
        Me.TitlePanel.TabIndex = 16
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.Black
        Me.lblTitle.Location = New System.Drawing.Point(52, 4)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(56, 16)
        Me.lblTitle.TabIndex = 15
        Me.lblTitle.Text = "lblTitle"
        '
        'picTitle
        '
        Me.picTitle.BackColor = System.Drawing.Color.Transparent
        Me.picTitle.Location = New System.Drawing.Point(24, 2)
        Me.picTitle.Name = "picTitle"
        Me.picTitle.Size = New System.Drawing.Size(20, 20)
        Me.picTitle.TabIndex = 14
        Me.picTitle.TabStop = False
        '
        'MaxBar_Base
        '
        Me.Controls.Add(Me.ExtPanel)
        Me.Name = "MaxBar_Base"
        Me.Size = New System.Drawing.Size(828, 625)
        Me.ExtPanel.ResumeLayout(False)
        Me.PanelSplitter.Panel1.ResumeLayout(False)
        Me.PanelSplitter.Panel2.ResumeLayout(False)
        Me.PanelSplitter.ResumeLayout(False)
        Me.TitlePanel.ResumeLayout(False)
        Me.TitlePanel.PerformLayout()
        CType(Me.picTitle, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
