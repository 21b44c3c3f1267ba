<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextBrowseFile
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TextBrowseFile))
        Me.txt_filename = New System.Windows.Forms.TextBox()
        Me.btn_browse = New System.Windows.Forms.Button()
        Me.btn_info = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txt_filename
        '
        Me.txt_filename.AllowDrop = True
        Me.txt_filename.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_filename.BackColor = System.Drawing.Color.Moccasin
        Me.txt_filename.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txt_filename.Font = New System.Drawing.Font("Segoe UI", 14.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_filename.ForeColor = System.Drawing.Color.DimGray
        Me.txt_filename.Location = New System.Drawing.Point(0, 0)
        Me.txt_filename.Margin = New System.Windows.Forms.Padding(0)
        Me.txt_filename.Name = "txt_filename"
        Me.txt_filename.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_filename.Size = New System.Drawing.Size(287, 26)
        Me.txt_filename.TabIndex = 208
        Me.txt_filename.Text = "default_text"
        '
        'btn_browse
        '
        Me.btn_browse.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_browse.BackColor = System.Drawing.Color.White
        Me.btn_browse.BackgroundImage = CType(resources.GetObject("btn_browse.BackgroundImage"), System.Drawing.Image)
        Me.btn_browse.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btn_browse.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_browse.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_browse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_browse.ImageKey = "(nessuno)"
        Me.btn_browse.Location = New System.Drawing.Point(290, 0)
        Me.btn_browse.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.btn_browse.Name = "btn_browse"
        Me.btn_browse.Size = New System.Drawing.Size(26, 26)
        Me.btn_browse.TabIndex = 209
        Me.btn_browse.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btn_browse.UseVisualStyleBackColor = False
        '
        'btn_info
        '
        Me.btn_info.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_info.BackColor = System.Drawing.Color.White
        Me.btn_info.BackgroundImage = CType(resources.GetObject("btn_info.BackgroundImage"), System.Drawing.Image)
        Me.btn_info.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btn_info.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btn_info.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn_info.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_info.ImageKey = "(nessuno)"
        Me.btn_info.Location = New System.Drawing.Point(319, 0)
        Me.btn_info.Margin = New System.Windows.Forms.Padding(3, 3, 0, 0)
        Me.btn_info.Name = "btn_info"
        Me.btn_info.Size = New System.Drawing.Size(26, 26)
        Me.btn_info.TabIndex = 210
        Me.btn_info.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.btn_info.UseVisualStyleBackColor = False
        '
        'TextBrowseFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.btn_info)
        Me.Controls.Add(Me.txt_filename)
        Me.Controls.Add(Me.btn_browse)
        Me.Name = "TextBrowseFile"
        Me.Size = New System.Drawing.Size(345, 26)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txt_filename As TextBox
    Friend WithEvents btn_browse As Button
    Friend WithEvents btn_info As Button
End Class
