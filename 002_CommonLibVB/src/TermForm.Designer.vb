<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TermForm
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
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TermForm))
        Me.ButtonSendCHAR = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ComboBoxTxMsgCHAR = New System.Windows.Forms.ComboBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.button_serial_port_name = New System.Windows.Forms.ToolStripDropDownButton()
        Me.button_serial_baud_rate = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.LabelCom = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ComboBoxTxMsgHEX = New System.Windows.Forms.ComboBox()
        Me.ButtonSendHEX = New System.Windows.Forms.Button()
        Me.TextBoxMsg = New System.Windows.Forms.RichTextBox()
        Me.ImageListWithMsg = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListNoMsg = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonSendCHAR
        '
        Me.ButtonSendCHAR.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSendCHAR.Location = New System.Drawing.Point(983, 439)
        Me.ButtonSendCHAR.Name = "ButtonSendCHAR"
        Me.ButtonSendCHAR.Size = New System.Drawing.Size(115, 28)
        Me.ButtonSendCHAR.TabIndex = 3
        Me.ButtonSendCHAR.TabStop = False
        Me.ButtonSendCHAR.Text = "Send CHAR"
        Me.ButtonSendCHAR.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.ToolStrip1.Size = New System.Drawing.Size(1110, 25)
        Me.ToolStrip1.TabIndex = 4
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        '
        'ComboBoxTxMsgCHAR
        '
        Me.ComboBoxTxMsgCHAR.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxTxMsgCHAR.Font = New System.Drawing.Font("Courier New", 12.0!)
        Me.ComboBoxTxMsgCHAR.FormattingEnabled = True
        Me.ComboBoxTxMsgCHAR.Location = New System.Drawing.Point(12, 440)
        Me.ComboBoxTxMsgCHAR.Margin = New System.Windows.Forms.Padding(3, 3, 3, 6)
        Me.ComboBoxTxMsgCHAR.Name = "ComboBoxTxMsgCHAR"
        Me.ComboBoxTxMsgCHAR.Size = New System.Drawing.Size(965, 26)
        Me.ComboBoxTxMsgCHAR.TabIndex = 2
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.button_serial_port_name, Me.button_serial_baud_rate, Me.ToolStripStatusLabel2, Me.LabelCom})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 472)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(1110, 22)
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'button_serial_port_name
        '
        Me.button_serial_port_name.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.button_serial_port_name.Image = CType(resources.GetObject("button_serial_port_name.Image"), System.Drawing.Image)
        Me.button_serial_port_name.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.button_serial_port_name.Name = "button_serial_port_name"
        Me.button_serial_port_name.Size = New System.Drawing.Size(150, 20)
        Me.button_serial_port_name.Text = "button_serial_port_name"
        '
        'button_serial_baud_rate
        '
        Me.button_serial_baud_rate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.button_serial_baud_rate.Image = CType(resources.GetObject("button_serial_baud_rate.Image"), System.Drawing.Image)
        Me.button_serial_baud_rate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.button_serial_baud_rate.Name = "button_serial_baud_rate"
        Me.button_serial_baud_rate.Size = New System.Drawing.Size(145, 20)
        Me.button_serial_baud_rate.Text = "button_serial_baud_rate"
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(669, 17)
        Me.ToolStripStatusLabel2.Spring = True
        '
        'LabelCom
        '
        Me.LabelCom.AutoSize = False
        Me.LabelCom.DoubleClickEnabled = True
        Me.LabelCom.Name = "LabelCom"
        Me.LabelCom.Size = New System.Drawing.Size(100, 17)
        Me.LabelCom.Text = "LabelCom"
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 10
        '
        'ComboBoxTxMsgHEX
        '
        Me.ComboBoxTxMsgHEX.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxTxMsgHEX.Font = New System.Drawing.Font("Courier New", 12.0!)
        Me.ComboBoxTxMsgHEX.FormattingEnabled = True
        Me.ComboBoxTxMsgHEX.Location = New System.Drawing.Point(12, 408)
        Me.ComboBoxTxMsgHEX.Name = "ComboBoxTxMsgHEX"
        Me.ComboBoxTxMsgHEX.Size = New System.Drawing.Size(965, 26)
        Me.ComboBoxTxMsgHEX.TabIndex = 0
        '
        'ButtonSendHEX
        '
        Me.ButtonSendHEX.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonSendHEX.Location = New System.Drawing.Point(983, 407)
        Me.ButtonSendHEX.Name = "ButtonSendHEX"
        Me.ButtonSendHEX.Size = New System.Drawing.Size(115, 28)
        Me.ButtonSendHEX.TabIndex = 1
        Me.ButtonSendHEX.TabStop = False
        Me.ButtonSendHEX.Text = "Send HEX"
        Me.ButtonSendHEX.UseVisualStyleBackColor = True
        '
        'TextBoxMsg
        '
        Me.TextBoxMsg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxMsg.BackColor = System.Drawing.Color.White
        Me.TextBoxMsg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxMsg.Font = New System.Drawing.Font("Courier New", 9.75!)
        Me.TextBoxMsg.Location = New System.Drawing.Point(12, 28)
        Me.TextBoxMsg.Name = "TextBoxMsg"
        Me.TextBoxMsg.ReadOnly = True
        Me.TextBoxMsg.Size = New System.Drawing.Size(1086, 374)
        Me.TextBoxMsg.TabIndex = 8
        Me.TextBoxMsg.TabStop = False
        Me.TextBoxMsg.Text = resources.GetString("TextBoxMsg.Text")
        Me.TextBoxMsg.WordWrap = False
        '
        'ImageListWithMsg
        '
        Me.ImageListWithMsg.ImageStream = CType(resources.GetObject("ImageListWithMsg.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListWithMsg.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListWithMsg.Images.SetKeyName(0, "1.png")
        Me.ImageListWithMsg.Images.SetKeyName(1, "2.png")
        Me.ImageListWithMsg.Images.SetKeyName(2, "3.png")
        Me.ImageListWithMsg.Images.SetKeyName(3, "4.png")
        Me.ImageListWithMsg.Images.SetKeyName(4, "5.png")
        Me.ImageListWithMsg.Images.SetKeyName(5, "6.png")
        Me.ImageListWithMsg.Images.SetKeyName(6, "7.png")
        Me.ImageListWithMsg.Images.SetKeyName(7, "8.png")
        Me.ImageListWithMsg.Images.SetKeyName(8, "9.png")
        Me.ImageListWithMsg.Images.SetKeyName(9, "0.png")
        '
        'ImageListNoMsg
        '
        Me.ImageListNoMsg.ImageStream = CType(resources.GetObject("ImageListNoMsg.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListNoMsg.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListNoMsg.Images.SetKeyName(0, "1.png")
        Me.ImageListNoMsg.Images.SetKeyName(1, "2.png")
        Me.ImageListNoMsg.Images.SetKeyName(2, "3.png")
        Me.ImageListNoMsg.Images.SetKeyName(3, "4.png")
        Me.ImageListNoMsg.Images.SetKeyName(4, "5.png")
        Me.ImageListNoMsg.Images.SetKeyName(5, "6.png")
        Me.ImageListNoMsg.Images.SetKeyName(6, "7.png")
        Me.ImageListNoMsg.Images.SetKeyName(7, "8.png")
        Me.ImageListNoMsg.Images.SetKeyName(8, "9.png")
        Me.ImageListNoMsg.Images.SetKeyName(9, "0.png")
        '
        'TermForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1110, 494)
        Me.Controls.Add(Me.TextBoxMsg)
        Me.Controls.Add(Me.ComboBoxTxMsgHEX)
        Me.Controls.Add(Me.ButtonSendHEX)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.ComboBoxTxMsgCHAR)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.ButtonSendCHAR)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Name = "TermForm"
        Me.Text = "TermForm"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ButtonSendCHAR As Button
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents ComboBoxTxMsgCHAR As ComboBox
    Friend WithEvents ToolStripButton1 As ToolStripButton
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents button_serial_port_name As ToolStripDropDownButton
    Friend WithEvents ToolStripStatusLabel2 As ToolStripStatusLabel
    Friend WithEvents LabelCom As ToolStripStatusLabel
    Friend WithEvents Timer1 As Timer
    Friend WithEvents ComboBoxTxMsgHEX As ComboBox
    Friend WithEvents ButtonSendHEX As Button
    Friend WithEvents TextBoxMsg As RichTextBox
    Friend WithEvents ImageListWithMsg As ImageList
    Friend WithEvents ImageListNoMsg As ImageList
    Friend WithEvents button_serial_baud_rate As ToolStripDropDownButton
End Class
