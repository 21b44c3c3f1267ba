<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZedGraphParams
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ZedGraphParams))
        Me._zedgraph = New ZedGraph.ZedGraphControl()
        Me.LabelTip = New System.Windows.Forms.Label()
        Me.ToolStripMain = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonStartRecorder = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonOpenDocument = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonAutoScale = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonHideAxes = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonSetTimeAxis = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonShowLegend = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonShowSymbols = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonShowAll = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonHideAll = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonRemoveAllItems = New System.Windows.Forms.ToolStripButton()
        Me.ImageListMain = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        '_zedgraph
        '
        Me._zedgraph.AllowDrop = True
        Me._zedgraph.Dock = System.Windows.Forms.DockStyle.Fill
        Me._zedgraph.Location = New System.Drawing.Point(0, 42)
        Me._zedgraph.Margin = New System.Windows.Forms.Padding(5)
        Me._zedgraph.Name = "_zedgraph"
        Me._zedgraph.ScrollGrace = 0R
        Me._zedgraph.ScrollMaxX = 0R
        Me._zedgraph.ScrollMaxY = 0R
        Me._zedgraph.ScrollMaxY2 = 0R
        Me._zedgraph.ScrollMinX = 0R
        Me._zedgraph.ScrollMinY = 0R
        Me._zedgraph.ScrollMinY2 = 0R
        Me._zedgraph.Size = New System.Drawing.Size(1107, 616)
        Me._zedgraph.TabIndex = 0
        Me._zedgraph.UseExtendedPrintDialog = True
        '
        'LabelTip
        '
        Me.LabelTip.AutoSize = True
        Me.LabelTip.BackColor = System.Drawing.Color.Yellow
        Me.LabelTip.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.LabelTip.Location = New System.Drawing.Point(657, 434)
        Me.LabelTip.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LabelTip.Name = "LabelTip"
        Me.LabelTip.Padding = New System.Windows.Forms.Padding(4)
        Me.LabelTip.Size = New System.Drawing.Size(96, 33)
        Me.LabelTip.TabIndex = 1
        Me.LabelTip.Text = "LabelTip"
        Me.LabelTip.Visible = False
        '
        'ToolStripMain
        '
        Me.ToolStripMain.AutoSize = False
        Me.ToolStripMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripMain.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonStartRecorder, Me.ToolStripButtonOpenDocument, Me.ToolStripButtonAutoScale, Me.ToolStripSeparator1, Me.ToolStripButtonSetTimeAxis, Me.ToolStripSeparator2, Me.ToolStripButtonHideAxes, Me.ToolStripButtonShowLegend, Me.ToolStripButtonShowSymbols, Me.ToolStripSeparator3, Me.ToolStripButtonShowAll, Me.ToolStripButtonHideAll, Me.ToolStripSeparator4, Me.ToolStripButtonRemoveAllItems})
        Me.ToolStripMain.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripMain.Name = "ToolStripMain"
        Me.ToolStripMain.Padding = New System.Windows.Forms.Padding(0)
        Me.ToolStripMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStripMain.Size = New System.Drawing.Size(1107, 42)
        Me.ToolStripMain.TabIndex = 2
        Me.ToolStripMain.Text = "ToolStrip1"
        '
        'ToolStripButtonStartRecorder
        '
        Me.ToolStripButtonStartRecorder.AutoSize = False
        Me.ToolStripButtonStartRecorder.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonStartRecorder.Image = CType(resources.GetObject("ToolStripButtonStartRecorder.Image"), System.Drawing.Image)
        Me.ToolStripButtonStartRecorder.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonStartRecorder.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonStartRecorder.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButtonStartRecorder.Name = "ToolStripButtonStartRecorder"
        Me.ToolStripButtonStartRecorder.Size = New System.Drawing.Size(30, 30)
        Me.ToolStripButtonStartRecorder.Text = "Start recorder"
        '
        'ToolStripButtonOpenDocument
        '
        Me.ToolStripButtonOpenDocument.AutoSize = False
        Me.ToolStripButtonOpenDocument.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonOpenDocument.Image = CType(resources.GetObject("ToolStripButtonOpenDocument.Image"), System.Drawing.Image)
        Me.ToolStripButtonOpenDocument.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonOpenDocument.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonOpenDocument.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButtonOpenDocument.Name = "ToolStripButtonOpenDocument"
        Me.ToolStripButtonOpenDocument.Size = New System.Drawing.Size(30, 30)
        Me.ToolStripButtonOpenDocument.Text = "Load plot"
        Me.ToolStripButtonOpenDocument.Visible = False
        '
        'ToolStripButtonAutoScale
        '
        Me.ToolStripButtonAutoScale.AutoSize = False
        Me.ToolStripButtonAutoScale.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonAutoScale.Image = CType(resources.GetObject("ToolStripButtonAutoScale.Image"), System.Drawing.Image)
        Me.ToolStripButtonAutoScale.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonAutoScale.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonAutoScale.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButtonAutoScale.Name = "ToolStripButtonAutoScale"
        Me.ToolStripButtonAutoScale.Size = New System.Drawing.Size(30, 30)
        Me.ToolStripButtonAutoScale.Text = "Auto scale"
        '
        'ToolStripButtonHideAxes
        '
        Me.ToolStripButtonHideAxes.AutoSize = False
        Me.ToolStripButtonHideAxes.CheckOnClick = True
        Me.ToolStripButtonHideAxes.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonHideAxes.Image = CType(resources.GetObject("ToolStripButtonHideAxes.Image"), System.Drawing.Image)
        Me.ToolStripButtonHideAxes.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonHideAxes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonHideAxes.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButtonHideAxes.Name = "ToolStripButtonHideAxes"
        Me.ToolStripButtonHideAxes.Size = New System.Drawing.Size(30, 30)
        Me.ToolStripButtonHideAxes.Text = "Hide axes"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 42)
        '
        'ToolStripButtonSetTimeAxis
        '
        Me.ToolStripButtonSetTimeAxis.AutoSize = False
        Me.ToolStripButtonSetTimeAxis.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSetTimeAxis.Image = CType(resources.GetObject("ToolStripButtonSetTimeAxis.Image"), System.Drawing.Image)
        Me.ToolStripButtonSetTimeAxis.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonSetTimeAxis.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSetTimeAxis.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButtonSetTimeAxis.Name = "ToolStripButtonSetTimeAxis"
        Me.ToolStripButtonSetTimeAxis.Size = New System.Drawing.Size(30, 30)
        Me.ToolStripButtonSetTimeAxis.Text = "Set time axis"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 42)
        '
        'ToolStripButtonShowLegend
        '
        Me.ToolStripButtonShowLegend.AutoSize = False
        Me.ToolStripButtonShowLegend.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonShowLegend.Image = CType(resources.GetObject("ToolStripButtonShowLegend.Image"), System.Drawing.Image)
        Me.ToolStripButtonShowLegend.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonShowLegend.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonShowLegend.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButtonShowLegend.Name = "ToolStripButtonShowLegend"
        Me.ToolStripButtonShowLegend.Size = New System.Drawing.Size(30, 30)
        Me.ToolStripButtonShowLegend.Text = "Show legend"
        '
        'ToolStripButtonShowSymbols
        '
        Me.ToolStripButtonShowSymbols.AutoSize = False
        Me.ToolStripButtonShowSymbols.CheckOnClick = True
        Me.ToolStripButtonShowSymbols.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonShowSymbols.Image = CType(resources.GetObject("ToolStripButtonShowSymbols.Image"), System.Drawing.Image)
        Me.ToolStripButtonShowSymbols.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonShowSymbols.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonShowSymbols.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButtonShowSymbols.Name = "ToolStripButtonShowSymbols"
        Me.ToolStripButtonShowSymbols.Size = New System.Drawing.Size(30, 30)
        Me.ToolStripButtonShowSymbols.Text = "Show symbols"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 42)
        '
        'ToolStripButtonShowAll
        '
        Me.ToolStripButtonShowAll.AutoSize = False
        Me.ToolStripButtonShowAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonShowAll.Image = CType(resources.GetObject("ToolStripButtonShowAll.Image"), System.Drawing.Image)
        Me.ToolStripButtonShowAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonShowAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonShowAll.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButtonShowAll.Name = "ToolStripButtonShowAll"
        Me.ToolStripButtonShowAll.Size = New System.Drawing.Size(30, 30)
        Me.ToolStripButtonShowAll.Text = "Show all items"
        '
        'ToolStripButtonHideAll
        '
        Me.ToolStripButtonHideAll.AutoSize = False
        Me.ToolStripButtonHideAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonHideAll.Image = CType(resources.GetObject("ToolStripButtonHideAll.Image"), System.Drawing.Image)
        Me.ToolStripButtonHideAll.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonHideAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonHideAll.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButtonHideAll.Name = "ToolStripButtonHideAll"
        Me.ToolStripButtonHideAll.Size = New System.Drawing.Size(30, 30)
        Me.ToolStripButtonHideAll.Text = "Hide all items"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(6, 42)
        '
        'ToolStripButtonRemoveAllItems
        '
        Me.ToolStripButtonRemoveAllItems.AutoSize = False
        Me.ToolStripButtonRemoveAllItems.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRemoveAllItems.Image = CType(resources.GetObject("ToolStripButtonRemoveAllItems.Image"), System.Drawing.Image)
        Me.ToolStripButtonRemoveAllItems.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.ToolStripButtonRemoveAllItems.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRemoveAllItems.Margin = New System.Windows.Forms.Padding(0, 0, 2, 0)
        Me.ToolStripButtonRemoveAllItems.Name = "ToolStripButtonRemoveAllItems"
        Me.ToolStripButtonRemoveAllItems.Size = New System.Drawing.Size(30, 30)
        Me.ToolStripButtonRemoveAllItems.Text = "Remove all items"
        '
        'ImageListMain
        '
        Me.ImageListMain.ImageStream = CType(resources.GetObject("ImageListMain.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMain.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListMain.Images.SetKeyName(0, "StartRecorder")
        Me.ImageListMain.Images.SetKeyName(1, "StopRecorder")
        Me.ImageListMain.Images.SetKeyName(2, "StopRecorder2")
        '
        'ZedGraphParams
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LabelTip)
        Me.Controls.Add(Me._zedgraph)
        Me.Controls.Add(Me.ToolStripMain)
        Me.DoubleBuffered = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "ZedGraphParams"
        Me.Size = New System.Drawing.Size(1107, 658)
        Me.ToolStripMain.ResumeLayout(False)
        Me.ToolStripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _zedgraph As ZedGraph.ZedGraphControl
    Friend WithEvents LabelTip As System.Windows.Forms.Label
    Friend WithEvents ToolStripMain As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonStartRecorder As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonShowLegend As System.Windows.Forms.ToolStripButton
    Friend WithEvents ImageListMain As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripButtonRemoveAllItems As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonAutoScale As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonSetTimeAxis As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonOpenDocument As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonShowSymbols As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonShowAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonHideAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonHideAxes As ToolStripButton
End Class
