<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ZedGraphViewer
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ZedGraphViewer))
        Me._my_graph = New ZedGraphParams()
        Me.SuspendLayout()
        '
        '_my_graph
        '
        Me._my_graph.Dock = System.Windows.Forms.DockStyle.Fill
        Me._my_graph.Location = New System.Drawing.Point(0, 0)
        Me._my_graph.Name = "_my_graph"
        Me._my_graph.Size = New System.Drawing.Size(624, 441)
        Me._my_graph.TabIndex = 0
        '
        'ZedGraphViewer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(624, 441)
        Me.Controls.Add(Me._my_graph)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(640, 480)
        Me.Name = "ZedGraphViewer"
        Me.Text = "Viewer"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents _my_graph As ZedGraphParams
End Class
