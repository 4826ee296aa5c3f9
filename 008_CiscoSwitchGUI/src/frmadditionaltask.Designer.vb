<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmadditionaltask
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.butdevproperties = New System.Windows.Forms.Button()
        Me.butclose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'butdevproperties
        '
        Me.butdevproperties.Location = New System.Drawing.Point(12, 12)
        Me.butdevproperties.Name = "butdevproperties"
        Me.butdevproperties.Size = New System.Drawing.Size(200, 28)
        Me.butdevproperties.Text = "&Device Properties"
        '
        'butclose
        '
        Me.butclose.Location = New System.Drawing.Point(127, 52)
        Me.butclose.Name = "butclose"
        Me.butclose.Size = New System.Drawing.Size(85, 24)
        Me.butclose.Text = "&Close"
        '
        'frmadditionaltask
        '
        Me.ClientSize = New System.Drawing.Size(224, 88)
        Me.Controls.Add(Me.butdevproperties)
        Me.Controls.Add(Me.butclose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmadditionaltask"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Router/Switch Options"
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents butdevproperties As System.Windows.Forms.Button
    Friend WithEvents butclose As System.Windows.Forms.Button
End Class
