Namespace AnalogClock
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Clock
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                _hourHand.Dispose()
                _center.Dispose()
                _minuteHand.Dispose()
                _secondHand.Dispose()
                _symbols.Dispose()
                _myMatrix.Dispose()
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
        Me.UpdateTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'UpdateTimer
        '
        Me.UpdateTimer.Enabled = True
        Me.UpdateTimer.Interval = 1000
        '
        'Clock
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.DoubleBuffered = True
        Me.Name = "Clock"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents UpdateTimer As System.Windows.Forms.Timer
End Class
End Namespace
