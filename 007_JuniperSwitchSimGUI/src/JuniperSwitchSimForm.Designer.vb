<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JuniperSwitchSimForm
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbocomumember = New System.Windows.Forms.ComboBox()
        Me.trdevconf = New System.Windows.Forms.TreeView()
        Me.lblnetdes = New System.Windows.Forms.Label()
        Me.lbllabsteps = New System.Windows.Forms.Label()
        Me.lbllabprogress = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.butexit = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Device"
        '
        'cbocomumember
        '
        Me.cbocomumember.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbocomumember.Location = New System.Drawing.Point(70, 12)
        Me.cbocomumember.Name = "cbocomumember"
        Me.cbocomumember.Size = New System.Drawing.Size(160, 21)
        Me.cbocomumember.TabIndex = 0
        '
        'trdevconf
        '
        Me.trdevconf.Location = New System.Drawing.Point(12, 45)
        Me.trdevconf.Name = "trdevconf"
        Me.trdevconf.Size = New System.Drawing.Size(260, 300)
        Me.trdevconf.TabIndex = 1
        Me.trdevconf.Nodes.Add("CLI Terminal")
        Me.trdevconf.Nodes.Add("CLI Viewer")
        Me.trdevconf.Nodes.Add("System Identity")
        Me.trdevconf.Nodes.Add("Interface Configuration")
        Me.trdevconf.Nodes.Add("Interface Information")
        Me.trdevconf.Nodes(4).Nodes.Add("ib", "Interfaces Brief")
        Me.trdevconf.Nodes(4).Nodes.Add("it", "Interfaces Terse")
        Me.trdevconf.Nodes(4).Nodes.Add("ipv6n", "IPv6 Neighbors")
        Me.trdevconf.Nodes(4).Nodes.Add("poe", "PoE Interfaces")
        Me.trdevconf.Nodes(4).Nodes.Add("vlan", "VLANs")
        Me.trdevconf.Nodes.Add("PoE Configuration")
        Me.trdevconf.Nodes.Add("STP Configuration")
        Me.trdevconf.Nodes.Add("STP Information")
        Me.trdevconf.Nodes.Add("VLAN Configuration")
        Me.trdevconf.Nodes.Add("VSTP Configuration")
        Me.trdevconf.ExpandAll()
        '
        'lblnetdes
        '
        Me.lblnetdes.Location = New System.Drawing.Point(285, 45)
        Me.lblnetdes.Name = "lblnetdes"
        Me.lblnetdes.Size = New System.Drawing.Size(300, 120)
        '
        'lbllabsteps
        '
        Me.lbllabsteps.AutoSize = True
        Me.lbllabsteps.Location = New System.Drawing.Point(285, 180)
        Me.lbllabsteps.Name = "lbllabsteps"
        Me.lbllabsteps.Text = "Lab progress"
        '
        'lbllabprogress
        '
        Me.lbllabprogress.Location = New System.Drawing.Point(285, 200)
        Me.lbllabprogress.Name = "lbllabprogress"
        Me.lbllabprogress.Size = New System.Drawing.Size(300, 60)
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(285, 265)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(300, 16)
        '
        'butexit
        '
        Me.butexit.Location = New System.Drawing.Point(510, 315)
        Me.butexit.Name = "butexit"
        Me.butexit.Size = New System.Drawing.Size(75, 30)
        Me.butexit.TabIndex = 2
        Me.butexit.Text = "Exit"
        '
        'JuniperSwitchSimForm
        '
        Me.ClientSize = New System.Drawing.Size(600, 360)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbocomumember)
        Me.Controls.Add(Me.trdevconf)
        Me.Controls.Add(Me.lblnetdes)
        Me.Controls.Add(Me.lbllabsteps)
        Me.Controls.Add(Me.lbllabprogress)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.butexit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "JuniperSwitchSimForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Juniper Switch Simulator"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbocomumember As System.Windows.Forms.ComboBox
    Friend WithEvents trdevconf As System.Windows.Forms.TreeView
    Friend WithEvents lblnetdes As System.Windows.Forms.Label
    Friend WithEvents lbllabsteps As System.Windows.Forms.Label
    Friend WithEvents lbllabprogress As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents butexit As System.Windows.Forms.Button
End Class
