<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class CiscoSwitchSimForm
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
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.butconfigure = New System.Windows.Forms.Button()
        Me.butconsole = New System.Windows.Forms.Button()
        Me.cmdnetwdgm = New System.Windows.Forms.Button()
        Me.butexit = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbocomumember = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbldate = New System.Windows.Forms.Label()
        Me.lbltime = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.navpanel1 = New System.Windows.Forms.Panel()
        Me.trdevconf = New System.Windows.Forms.TreeView()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.lbllabsteps = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.navpanel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.ProgressBar1, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel4, 0, 5)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 6
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 40.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 36.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 69.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(784, 561)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Cisco Switch Simulator"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 4
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.butconfigure, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.butconsole, 1, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.cmdnetwdgm, 2, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.butexit, 3, 0)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 1
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        '
        'butconfigure
        '
        Me.butconfigure.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butconfigure.Name = "butconfigure"
        Me.butconfigure.Size = New System.Drawing.Size(130, 28)
        Me.butconfigure.Text = "&Configure"
        Me.ToolTip1.SetToolTip(Me.butconfigure, "Enables the task list for the selected device.")
        Me.butconfigure.UseVisualStyleBackColor = True
        '
        'butconsole
        '
        Me.butconsole.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butconsole.Name = "butconsole"
        Me.butconsole.Size = New System.Drawing.Size(130, 28)
        Me.butconsole.Text = "C&onsole"
        Me.butconsole.UseVisualStyleBackColor = True
        '
        'cmdnetwdgm
        '
        Me.cmdnetwdgm.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdnetwdgm.Name = "cmdnetwdgm"
        Me.cmdnetwdgm.Size = New System.Drawing.Size(130, 28)
        Me.cmdnetwdgm.Text = "N/W &Diagram"
        Me.cmdnetwdgm.UseVisualStyleBackColor = True
        '
        'butexit
        '
        Me.butexit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butexit.Name = "butexit"
        Me.butexit.Size = New System.Drawing.Size(130, 28)
        Me.butexit.Text = "E&xit"
        Me.butexit.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.TableLayoutPanel4)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Name = "Panel2"
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 5
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 140.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 180.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 200.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 80.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.Label2, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.cbocomumember, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.Label3, 2, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.lbldate, 3, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.lbltime, 4, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label2.AutoSize = True
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Community Member :"
        '
        'cbocomumember
        '
        Me.cbocomumember.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cbocomumember.Name = "cbocomumember"
        Me.cbocomumember.Size = New System.Drawing.Size(170, 21)
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Label3.AutoSize = True
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Date :"
        '
        'lbldate
        '
        Me.lbldate.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lbldate.AutoSize = True
        Me.lbldate.Name = "lbldate"
        '
        'lbltime
        '
        Me.lbltime.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lbltime.AutoSize = True
        Me.lbltime.Name = "lbltime"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.navpanel1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Name = "Panel3"
        '
        'navpanel1
        '
        Me.navpanel1.Controls.Add(Me.trdevconf)
        Me.navpanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.navpanel1.Name = "navpanel1"
        '
        'trdevconf
        '
        Me.trdevconf.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trdevconf.Name = "trdevconf"
        Me.trdevconf.Nodes.Add("Interface and Connections")
        Me.trdevconf.Nodes.Add("Static Routing")
        Me.trdevconf.Nodes.Add("Dynamic Routing")
        Me.trdevconf.Nodes.Add("Ping and Traceroute")
        Me.trdevconf.Nodes.Add("IOS show commands")
        Me.trdevconf.Nodes.Add("Router/Switch Options")
        Me.trdevconf.Nodes.Add("User Accounts/View")
        Me.trdevconf.Nodes.Add("VTY")
        Me.trdevconf.Nodes.Add("DHCP Pools")
        Me.trdevconf.Nodes.Add("DHCP Bindings")
        Me.trdevconf.Nodes.Add("Save Running config to PC")
        Me.trdevconf.Nodes.Add("ACL Editor")
        Me.trdevconf.Nodes.Add("MPLS")
        Me.trdevconf.Nodes.Add("Default Routing")
        Me.trdevconf.Nodes.Add("Frame-Relay Configuration")
        Me.trdevconf.Nodes.Add("Save Configuration")
        Me.trdevconf.Nodes.Add("Load Configuration")
        Me.trdevconf.Nodes.Add("Basic NAT")
        Me.trdevconf.Nodes.Add("Switch Fundamentals")
        Me.trdevconf.Nodes.Add("STP")
        Me.trdevconf.Nodes.Add("VLAN Database")
        Me.trdevconf.Nodes.Add("PVSTP")
        Me.trdevconf.Nodes.Add("Route Redistribution")
        Me.trdevconf.Nodes.Add("Open Exported File")
        Me.trdevconf.Nodes.Add("IPV6 Configuration")
        Me.trdevconf.Nodes.Add("RIP")
        Me.trdevconf.Nodes.Add("EIGRP")
        Me.trdevconf.Nodes.Add("OSPF")
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProgressBar1.Name = "ProgressBar1"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.lbllabsteps)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Name = "Panel4"
        '
        'lbllabsteps
        '
        Me.lbllabsteps.AutoSize = True
        Me.lbllabsteps.Location = New System.Drawing.Point(3, 14)
        Me.lbllabsteps.Name = "lbllabsteps"
        Me.lbllabsteps.Text = "Lab Progress Bar :"
        '
        'CiscoSwitchSimForm
        '
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Name = "CiscoSwitchSimForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cisco Switch Simulator"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.navpanel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents butconsole As System.Windows.Forms.Button
    Friend WithEvents cmdnetwdgm As System.Windows.Forms.Button
End Class
