<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ZedGraphFormLegend
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.PanelLabels = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LabelSize = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelLabels
        '
        Me.PanelLabels.AutoSize = True
        Me.PanelLabels.BackColor = System.Drawing.Color.White
        Me.PanelLabels.Location = New System.Drawing.Point(0, 0)
        Me.PanelLabels.Name = "PanelLabels"
        Me.PanelLabels.Padding = New System.Windows.Forms.Padding(3)
        Me.PanelLabels.Size = New System.Drawing.Size(153, 52)
        Me.PanelLabels.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.AutoSize = True
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.Controls.Add(Me.PanelLabels)
        Me.Panel1.Controls.Add(Me.LabelSize)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(355, 106)
        Me.Panel1.TabIndex = 1
        '
        'LabelSize
        '
        Me.LabelSize.AutoSize = True
        Me.LabelSize.Location = New System.Drawing.Point(225, 59)
        Me.LabelSize.Name = "LabelSize"
        Me.LabelSize.Size = New System.Drawing.Size(53, 13)
        Me.LabelSize.TabIndex = 1
        Me.LabelSize.Text = "LabelSize"
        '
        'Form_EPR_Plot_Legend
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(355, 106)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(200, 140)
        Me.Name = "Form_EPR_Plot_Legend"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form_EPR_Plot_Legend"
        Me.TopMost = True
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PanelLabels As Panel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents LabelSize As Label
End Class
