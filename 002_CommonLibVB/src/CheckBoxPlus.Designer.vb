<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CheckBoxPlus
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
        myPanel = New System.Windows.Forms.FlowLayoutPanel()
        myCheckBox = New System.Windows.Forms.CheckBox()
        myPicture = New System.Windows.Forms.PictureBox()
        myPanel.SuspendLayout()
        CType(Me.myPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'myPanel
        '
        myPanel.AutoSize = True
        myPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        myPanel.Controls.Add(myCheckBox)
        myPanel.Controls.Add(Me.myPicture)
        myPanel.Location = New System.Drawing.Point(0, 0)
        myPanel.Name = "myPanel"
        myPanel.Size = New System.Drawing.Size(126, 20)
        myPanel.TabIndex = 2
        '
        'myCheckBox
        '
        myCheckBox.AutoSize = True
        myCheckBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        myCheckBox.Location = New System.Drawing.Point(0, 0)
        myCheckBox.Margin = New System.Windows.Forms.Padding(0)
        myCheckBox.Name = "myCheckBox"
        myCheckBox.Size = New System.Drawing.Size(106, 20)
        myCheckBox.TabIndex = 2
        myCheckBox.Text = "myCheckBox"
        myCheckBox.UseVisualStyleBackColor = True
        '
        'myPicture
        '
        Me.myPicture.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.myPicture.Location = New System.Drawing.Point(106, 0)
        Me.myPicture.Margin = New System.Windows.Forms.Padding(0)
        Me.myPicture.Name = "myPicture"
        Me.myPicture.Size = New System.Drawing.Size(20, 20)
        Me.myPicture.TabIndex = 1
        Me.myPicture.TabStop = False
        '
        'ExtCheckBoxPlus
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.Controls.Add(myPanel)
        Me.Name = "ExtCheckBoxPlus"
        Me.Size = New System.Drawing.Size(129, 23)
        myPanel.ResumeLayout(False)
        myPanel.PerformLayout()
        CType(Me.myPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents myPicture As PictureBox
    Friend WithEvents myPanel As FlowLayoutPanel
    Friend WithEvents myCheckBox As CheckBox
End Class
