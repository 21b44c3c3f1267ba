Partial Class TabbedPanel
    Inherits System.Windows.Forms.UserControl

    Private Sub InitializeComponent()
        SuspendLayout()
        ' 
        ' TabbedPanel
        ' 
        Name = "TabbedPanel"
        Size = New Size(828, 625)
        ResumeLayout(False)
    End Sub

End Class
