<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmconsole
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtconsole = New System.Windows.Forms.RichTextBox()
        Me.panelnavbut = New System.Windows.Forms.Panel()
        Me.lbllabsteps = New System.Windows.Forms.Label()
        Me.cmdnetwdgm = New System.Windows.Forms.Button()
        Me.cmdexit = New System.Windows.Forms.Button()
        Me.panelnavbut.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtconsole
        '
        Me.txtconsole.AcceptsTab = True
        Me.txtconsole.BackColor = System.Drawing.Color.Black
        Me.txtconsole.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtconsole.Font = New System.Drawing.Font("Courier New", 10.0!)
        Me.txtconsole.ForeColor = System.Drawing.Color.White
        Me.txtconsole.Name = "txtconsole"
        Me.txtconsole.TabIndex = 0
        Me.txtconsole.Text = ""
        Me.txtconsole.WordWrap = False
        '
        'panelnavbut
        '
        Me.panelnavbut.Controls.Add(Me.lbllabsteps)
        Me.panelnavbut.Controls.Add(Me.cmdnetwdgm)
        Me.panelnavbut.Controls.Add(Me.cmdexit)
        Me.panelnavbut.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelnavbut.Size = New System.Drawing.Size(704, 36)
        Me.panelnavbut.Name = "panelnavbut"
        '
        'lbllabsteps
        '
        Me.lbllabsteps.AutoSize = True
        Me.lbllabsteps.Location = New System.Drawing.Point(8, 11)
        Me.lbllabsteps.Name = "lbllabsteps"
        Me.lbllabsteps.Text = ""
        '
        'cmdnetwdgm
        '
        Me.cmdnetwdgm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdnetwdgm.Location = New System.Drawing.Point(480, 6)
        Me.cmdnetwdgm.Name = "cmdnetwdgm"
        Me.cmdnetwdgm.Size = New System.Drawing.Size(130, 24)
        Me.cmdnetwdgm.TabIndex = 1
        Me.cmdnetwdgm.Text = "Network Diagram"
        '
        'cmdexit
        '
        Me.cmdexit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdexit.Location = New System.Drawing.Point(616, 6)
        Me.cmdexit.Name = "cmdexit"
        Me.cmdexit.Size = New System.Drawing.Size(80, 24)
        Me.cmdexit.TabIndex = 2
        Me.cmdexit.Text = "Exit"
        '
        'frmconsole
        '
        Me.ClientSize = New System.Drawing.Size(704, 480)
        Me.Controls.Add(Me.txtconsole)
        Me.Controls.Add(Me.panelnavbut)
        Me.Name = "frmconsole"
        Me.Text = "Cisco Switch Simulator - Console"
        Me.panelnavbut.ResumeLayout(False)
        Me.panelnavbut.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtconsole As System.Windows.Forms.RichTextBox
    Friend WithEvents panelnavbut As System.Windows.Forms.Panel
    Friend WithEvents lbllabsteps As System.Windows.Forms.Label
    Friend WithEvents cmdnetwdgm As System.Windows.Forms.Button
    Friend WithEvents cmdexit As System.Windows.Forms.Button
End Class
