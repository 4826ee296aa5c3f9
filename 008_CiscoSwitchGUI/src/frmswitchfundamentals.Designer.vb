<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmswitchfundamentals
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtfundamentals = New System.Windows.Forms.TextBox()
        Me.butclose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'txtfundamentals
        '
        Me.txtfundamentals.Font = New System.Drawing.Font("Courier New", 9.0!)
        Me.txtfundamentals.Location = New System.Drawing.Point(12, 12)
        Me.txtfundamentals.Multiline = True
        Me.txtfundamentals.Name = "txtfundamentals"
        Me.txtfundamentals.ReadOnly = True
        Me.txtfundamentals.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtfundamentals.Size = New System.Drawing.Size(560, 320)
        '
        'butclose
        '
        Me.butclose.Location = New System.Drawing.Point(487, 342)
        Me.butclose.Name = "butclose"
        Me.butclose.Size = New System.Drawing.Size(85, 24)
        Me.butclose.Text = "&Close"
        '
        'frmswitchfundamentals
        '
        Me.ClientSize = New System.Drawing.Size(584, 378)
        Me.Controls.Add(Me.txtfundamentals)
        Me.Controls.Add(Me.butclose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frmswitchfundamentals"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Switch Fundamentals"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
    Friend WithEvents txtfundamentals As System.Windows.Forms.TextBox
    Friend WithEvents butclose As System.Windows.Forms.Button
End Class
