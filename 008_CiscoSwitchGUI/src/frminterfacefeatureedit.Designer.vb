<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frminterfacefeatureedit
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frminterfacefeatureedit))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.grpdefgateway = New System.Windows.Forms.GroupBox()
        Me.txtdefgate4 = New System.Windows.Forms.TextBox()
        Me.txtdefgate1 = New System.Windows.Forms.TextBox()
        Me.lbldefgate3 = New System.Windows.Forms.Label()
        Me.lbldefgate1 = New System.Windows.Forms.Label()
        Me.txtdefgate3 = New System.Windows.Forms.TextBox()
        Me.txtdefgate2 = New System.Windows.Forms.TextBox()
        Me.lbldefgate2 = New System.Windows.Forms.Label()
        Me.lbldefgateway = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtloopbacksubmask4 = New System.Windows.Forms.TextBox()
        Me.txtloopbacksubmask1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtloopbacksubmask3 = New System.Windows.Forms.TextBox()
        Me.txtloopbacksubmask2 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblloopbacksubmask = New System.Windows.Forms.Label()
        Me.grploopbackadr = New System.Windows.Forms.GroupBox()
        Me.txtloopback4 = New System.Windows.Forms.TextBox()
        Me.txtloopback1 = New System.Windows.Forms.TextBox()
        Me.lblloopback3 = New System.Windows.Forms.Label()
        Me.lblloopback1 = New System.Windows.Forms.Label()
        Me.txtloopback3 = New System.Windows.Forms.TextBox()
        Me.txtloopback2 = New System.Windows.Forms.TextBox()
        Me.lblloopback2 = New System.Windows.Forms.Label()
        Me.lblloopback = New System.Windows.Forms.Label()
        Me.txtclockrate = New System.Windows.Forms.TextBox()
        Me.txtbandwidth = New System.Windows.Forms.TextBox()
        Me.txtkeepalives = New System.Windows.Forms.TextBox()
        Me.lblclockrate = New System.Windows.Forms.Label()
        Me.lblbandwidth = New System.Windows.Forms.Label()
        Me.lblkeepalive = New System.Windows.Forms.Label()
        Me.cbointstatus = New System.Windows.Forms.ComboBox()
        Me.lblinterfacestatus = New System.Windows.Forms.Label()
        Me.grpsubnetmask = New System.Windows.Forms.GroupBox()
        Me.txtsubnetmask4 = New System.Windows.Forms.TextBox()
        Me.txtsubnetmask1 = New System.Windows.Forms.TextBox()
        Me.lblsubnetmask3 = New System.Windows.Forms.Label()
        Me.lblsubnetmask1 = New System.Windows.Forms.Label()
        Me.txtsubnetmask3 = New System.Windows.Forms.TextBox()
        Me.txtsubnetmask2 = New System.Windows.Forms.TextBox()
        Me.lblsubnetmask2 = New System.Windows.Forms.Label()
        Me.grpstartipadd = New System.Windows.Forms.GroupBox()
        Me.txtipadd4 = New System.Windows.Forms.TextBox()
        Me.txtipadd1 = New System.Windows.Forms.TextBox()
        Me.lblstartipadd3 = New System.Windows.Forms.Label()
        Me.lblstartipadd1 = New System.Windows.Forms.Label()
        Me.txtipadd3 = New System.Windows.Forms.TextBox()
        Me.txtipadd2 = New System.Windows.Forms.TextBox()
        Me.lblstartipadd2 = New System.Windows.Forms.Label()
        Me.lblsubnetmask = New System.Windows.Forms.Label()
        Me.lblipadd2 = New System.Windows.Forms.Label()
        Me.cboipadd = New System.Windows.Forms.ComboBox()
        Me.lblipadd1 = New System.Windows.Forms.Label()
        Me.butcancel = New System.Windows.Forms.Button()
        Me.butok = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.grpdefgateway.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grploopbackadr.SuspendLayout()
        Me.grpsubnetmask.SuspendLayout()
        Me.grpstartipadd.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(5, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(422, 429)
        Me.TabControl1.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(414, 400)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Connection"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.grpdefgateway)
        Me.Panel1.Controls.Add(Me.lbldefgateway)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.lblloopbacksubmask)
        Me.Panel1.Controls.Add(Me.grploopbackadr)
        Me.Panel1.Controls.Add(Me.lblloopback)
        Me.Panel1.Controls.Add(Me.txtclockrate)
        Me.Panel1.Controls.Add(Me.txtbandwidth)
        Me.Panel1.Controls.Add(Me.txtkeepalives)
        Me.Panel1.Controls.Add(Me.lblclockrate)
        Me.Panel1.Controls.Add(Me.lblbandwidth)
        Me.Panel1.Controls.Add(Me.lblkeepalive)
        Me.Panel1.Controls.Add(Me.cbointstatus)
        Me.Panel1.Controls.Add(Me.lblinterfacestatus)
        Me.Panel1.Controls.Add(Me.grpsubnetmask)
        Me.Panel1.Controls.Add(Me.grpstartipadd)
        Me.Panel1.Controls.Add(Me.lblsubnetmask)
        Me.Panel1.Controls.Add(Me.lblipadd2)
        Me.Panel1.Controls.Add(Me.cboipadd)
        Me.Panel1.Controls.Add(Me.lblipadd1)
        Me.Panel1.Location = New System.Drawing.Point(22, 6)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(376, 388)
        Me.Panel1.TabIndex = 2
        '
        'grpdefgateway
        '
        Me.grpdefgateway.Controls.Add(Me.txtdefgate4)
        Me.grpdefgateway.Controls.Add(Me.txtdefgate1)
        Me.grpdefgateway.Controls.Add(Me.lbldefgate3)
        Me.grpdefgateway.Controls.Add(Me.lbldefgate1)
        Me.grpdefgateway.Controls.Add(Me.txtdefgate3)
        Me.grpdefgateway.Controls.Add(Me.txtdefgate2)
        Me.grpdefgateway.Controls.Add(Me.lbldefgate2)
        Me.grpdefgateway.Location = New System.Drawing.Point(148, 347)
        Me.grpdefgateway.Margin = New System.Windows.Forms.Padding(4)
        Me.grpdefgateway.Name = "grpdefgateway"
        Me.grpdefgateway.Padding = New System.Windows.Forms.Padding(4)
        Me.grpdefgateway.Size = New System.Drawing.Size(165, 32)
        Me.grpdefgateway.TabIndex = 30
        Me.grpdefgateway.TabStop = False
        '
        'txtdefgate4
        '
        Me.txtdefgate4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtdefgate4.Location = New System.Drawing.Point(133, 12)
        Me.txtdefgate4.Margin = New System.Windows.Forms.Padding(4)
        Me.txtdefgate4.MaxLength = 3
        Me.txtdefgate4.Name = "txtdefgate4"
        Me.txtdefgate4.Size = New System.Drawing.Size(25, 15)
        Me.txtdefgate4.TabIndex = 15
        '
        'txtdefgate1
        '
        Me.txtdefgate1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtdefgate1.Location = New System.Drawing.Point(8, 12)
        Me.txtdefgate1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtdefgate1.MaxLength = 3
        Me.txtdefgate1.Name = "txtdefgate1"
        Me.txtdefgate1.Size = New System.Drawing.Size(25, 15)
        Me.txtdefgate1.TabIndex = 12
        '
        'lbldefgate3
        '
        Me.lbldefgate3.AutoSize = True
        Me.lbldefgate3.Location = New System.Drawing.Point(119, 12)
        Me.lbldefgate3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbldefgate3.Name = "lbldefgate3"
        Me.lbldefgate3.Size = New System.Drawing.Size(11, 16)
        Me.lbldefgate3.TabIndex = 5
        Me.lbldefgate3.Text = "."
        '
        'lbldefgate1
        '
        Me.lbldefgate1.AutoSize = True
        Me.lbldefgate1.Location = New System.Drawing.Point(37, 12)
        Me.lbldefgate1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbldefgate1.Name = "lbldefgate1"
        Me.lbldefgate1.Size = New System.Drawing.Size(11, 16)
        Me.lbldefgate1.TabIndex = 1
        Me.lbldefgate1.Text = "."
        '
        'txtdefgate3
        '
        Me.txtdefgate3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtdefgate3.Location = New System.Drawing.Point(92, 12)
        Me.txtdefgate3.Margin = New System.Windows.Forms.Padding(4)
        Me.txtdefgate3.MaxLength = 3
        Me.txtdefgate3.Name = "txtdefgate3"
        Me.txtdefgate3.Size = New System.Drawing.Size(23, 15)
        Me.txtdefgate3.TabIndex = 14
        '
        'txtdefgate2
        '
        Me.txtdefgate2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtdefgate2.Location = New System.Drawing.Point(51, 12)
        Me.txtdefgate2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtdefgate2.MaxLength = 3
        Me.txtdefgate2.Name = "txtdefgate2"
        Me.txtdefgate2.Size = New System.Drawing.Size(23, 15)
        Me.txtdefgate2.TabIndex = 13
        '
        'lbldefgate2
        '
        Me.lbldefgate2.AutoSize = True
        Me.lbldefgate2.Location = New System.Drawing.Point(80, 12)
        Me.lbldefgate2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbldefgate2.Name = "lbldefgate2"
        Me.lbldefgate2.Size = New System.Drawing.Size(11, 16)
        Me.lbldefgate2.TabIndex = 3
        Me.lbldefgate2.Text = "."
        '
        'lbldefgateway
        '
        Me.lbldefgateway.AutoSize = True
        Me.lbldefgateway.Location = New System.Drawing.Point(14, 357)
        Me.lbldefgateway.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbldefgateway.Name = "lbldefgateway"
        Me.lbldefgateway.Size = New System.Drawing.Size(112, 16)
        Me.lbldefgateway.TabIndex = 29
        Me.lbldefgateway.Text = "Default Gateway :"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Window
        Me.GroupBox1.Controls.Add(Me.txtloopbacksubmask4)
        Me.GroupBox1.Controls.Add(Me.txtloopbacksubmask1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtloopbacksubmask3)
        Me.GroupBox1.Controls.Add(Me.txtloopbacksubmask2)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(147, 311)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(165, 32)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        '
        'txtloopbacksubmask4
        '
        Me.txtloopbacksubmask4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtloopbacksubmask4.Location = New System.Drawing.Point(133, 13)
        Me.txtloopbacksubmask4.Margin = New System.Windows.Forms.Padding(4)
        Me.txtloopbacksubmask4.MaxLength = 3
        Me.txtloopbacksubmask4.Name = "txtloopbacksubmask4"
        Me.txtloopbacksubmask4.Size = New System.Drawing.Size(25, 15)
        Me.txtloopbacksubmask4.TabIndex = 11
        '
        'txtloopbacksubmask1
        '
        Me.txtloopbacksubmask1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtloopbacksubmask1.Location = New System.Drawing.Point(8, 12)
        Me.txtloopbacksubmask1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtloopbacksubmask1.MaxLength = 3
        Me.txtloopbacksubmask1.Name = "txtloopbacksubmask1"
        Me.txtloopbacksubmask1.Size = New System.Drawing.Size(25, 15)
        Me.txtloopbacksubmask1.TabIndex = 8
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(119, 12)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(11, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(37, 12)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(11, 16)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "."
        '
        'txtloopbacksubmask3
        '
        Me.txtloopbacksubmask3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtloopbacksubmask3.Location = New System.Drawing.Point(92, 12)
        Me.txtloopbacksubmask3.Margin = New System.Windows.Forms.Padding(4)
        Me.txtloopbacksubmask3.MaxLength = 3
        Me.txtloopbacksubmask3.Name = "txtloopbacksubmask3"
        Me.txtloopbacksubmask3.Size = New System.Drawing.Size(23, 15)
        Me.txtloopbacksubmask3.TabIndex = 10
        '
        'txtloopbacksubmask2
        '
        Me.txtloopbacksubmask2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtloopbacksubmask2.Location = New System.Drawing.Point(51, 12)
        Me.txtloopbacksubmask2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtloopbacksubmask2.MaxLength = 3
        Me.txtloopbacksubmask2.Name = "txtloopbacksubmask2"
        Me.txtloopbacksubmask2.Size = New System.Drawing.Size(23, 15)
        Me.txtloopbacksubmask2.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(80, 12)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(11, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "."
        '
        'lblloopbacksubmask
        '
        Me.lblloopbacksubmask.AutoSize = True
        Me.lblloopbacksubmask.Location = New System.Drawing.Point(14, 321)
        Me.lblloopbacksubmask.Name = "lblloopbacksubmask"
        Me.lblloopbacksubmask.Size = New System.Drawing.Size(92, 16)
        Me.lblloopbacksubmask.TabIndex = 27
        Me.lblloopbacksubmask.Text = "Subnet Mask :"
        '
        'grploopbackadr
        '
        Me.grploopbackadr.BackColor = System.Drawing.SystemColors.Window
        Me.grploopbackadr.Controls.Add(Me.txtloopback4)
        Me.grploopbackadr.Controls.Add(Me.txtloopback1)
        Me.grploopbackadr.Controls.Add(Me.lblloopback3)
        Me.grploopbackadr.Controls.Add(Me.lblloopback1)
        Me.grploopbackadr.Controls.Add(Me.txtloopback3)
        Me.grploopbackadr.Controls.Add(Me.txtloopback2)
        Me.grploopbackadr.Controls.Add(Me.lblloopback2)
        Me.grploopbackadr.Location = New System.Drawing.Point(148, 276)
        Me.grploopbackadr.Margin = New System.Windows.Forms.Padding(4)
        Me.grploopbackadr.Name = "grploopbackadr"
        Me.grploopbackadr.Padding = New System.Windows.Forms.Padding(4)
        Me.grploopbackadr.Size = New System.Drawing.Size(165, 32)
        Me.grploopbackadr.TabIndex = 26
        Me.grploopbackadr.TabStop = False
        '
        'txtloopback4
        '
        Me.txtloopback4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtloopback4.Location = New System.Drawing.Point(133, 12)
        Me.txtloopback4.Margin = New System.Windows.Forms.Padding(4)
        Me.txtloopback4.MaxLength = 3
        Me.txtloopback4.Name = "txtloopback4"
        Me.txtloopback4.Size = New System.Drawing.Size(25, 15)
        Me.txtloopback4.TabIndex = 7
        '
        'txtloopback1
        '
        Me.txtloopback1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtloopback1.Location = New System.Drawing.Point(8, 12)
        Me.txtloopback1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtloopback1.MaxLength = 3
        Me.txtloopback1.Name = "txtloopback1"
        Me.txtloopback1.Size = New System.Drawing.Size(25, 15)
        Me.txtloopback1.TabIndex = 4
        '
        'lblloopback3
        '
        Me.lblloopback3.AutoSize = True
        Me.lblloopback3.Location = New System.Drawing.Point(119, 12)
        Me.lblloopback3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblloopback3.Name = "lblloopback3"
        Me.lblloopback3.Size = New System.Drawing.Size(11, 16)
        Me.lblloopback3.TabIndex = 5
        Me.lblloopback3.Text = "."
        '
        'lblloopback1
        '
        Me.lblloopback1.AutoSize = True
        Me.lblloopback1.Location = New System.Drawing.Point(37, 12)
        Me.lblloopback1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblloopback1.Name = "lblloopback1"
        Me.lblloopback1.Size = New System.Drawing.Size(11, 16)
        Me.lblloopback1.TabIndex = 1
        Me.lblloopback1.Text = "."
        '
        'txtloopback3
        '
        Me.txtloopback3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtloopback3.Location = New System.Drawing.Point(92, 12)
        Me.txtloopback3.Margin = New System.Windows.Forms.Padding(4)
        Me.txtloopback3.MaxLength = 3
        Me.txtloopback3.Name = "txtloopback3"
        Me.txtloopback3.Size = New System.Drawing.Size(23, 15)
        Me.txtloopback3.TabIndex = 6
        '
        'txtloopback2
        '
        Me.txtloopback2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtloopback2.Location = New System.Drawing.Point(51, 12)
        Me.txtloopback2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtloopback2.MaxLength = 3
        Me.txtloopback2.Name = "txtloopback2"
        Me.txtloopback2.Size = New System.Drawing.Size(23, 15)
        Me.txtloopback2.TabIndex = 5
        '
        'lblloopback2
        '
        Me.lblloopback2.AutoSize = True
        Me.lblloopback2.Location = New System.Drawing.Point(80, 12)
        Me.lblloopback2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblloopback2.Name = "lblloopback2"
        Me.lblloopback2.Size = New System.Drawing.Size(11, 16)
        Me.lblloopback2.TabIndex = 3
        Me.lblloopback2.Text = "."
        '
        'lblloopback
        '
        Me.lblloopback.AutoSize = True
        Me.lblloopback.Location = New System.Drawing.Point(15, 288)
        Me.lblloopback.Name = "lblloopback"
        Me.lblloopback.Size = New System.Drawing.Size(125, 16)
        Me.lblloopback.TabIndex = 25
        Me.lblloopback.Text = "Loopback address:"
        '
        'txtclockrate
        '
        Me.txtclockrate.Location = New System.Drawing.Point(148, 248)
        Me.txtclockrate.Name = "txtclockrate"
        Me.txtclockrate.Size = New System.Drawing.Size(160, 22)
        Me.txtclockrate.TabIndex = 24
        '
        'txtbandwidth
        '
        Me.txtbandwidth.Location = New System.Drawing.Point(148, 207)
        Me.txtbandwidth.Name = "txtbandwidth"
        Me.txtbandwidth.Size = New System.Drawing.Size(160, 22)
        Me.txtbandwidth.TabIndex = 23
        '
        'txtkeepalives
        '
        Me.txtkeepalives.Location = New System.Drawing.Point(148, 167)
        Me.txtkeepalives.Name = "txtkeepalives"
        Me.txtkeepalives.Size = New System.Drawing.Size(160, 22)
        Me.txtkeepalives.TabIndex = 22
        '
        'lblclockrate
        '
        Me.lblclockrate.AutoSize = True
        Me.lblclockrate.Location = New System.Drawing.Point(14, 248)
        Me.lblclockrate.Name = "lblclockrate"
        Me.lblclockrate.Size = New System.Drawing.Size(71, 16)
        Me.lblclockrate.TabIndex = 21
        Me.lblclockrate.Text = "Clockrate :"
        '
        'lblbandwidth
        '
        Me.lblbandwidth.AutoSize = True
        Me.lblbandwidth.Location = New System.Drawing.Point(14, 210)
        Me.lblbandwidth.Name = "lblbandwidth"
        Me.lblbandwidth.Size = New System.Drawing.Size(76, 16)
        Me.lblbandwidth.TabIndex = 20
        Me.lblbandwidth.Text = "Bandwidth :"
        '
        'lblkeepalive
        '
        Me.lblkeepalive.AutoSize = True
        Me.lblkeepalive.Location = New System.Drawing.Point(14, 173)
        Me.lblkeepalive.Name = "lblkeepalive"
        Me.lblkeepalive.Size = New System.Drawing.Size(82, 16)
        Me.lblkeepalive.TabIndex = 19
        Me.lblkeepalive.Text = "Keepalives :"
        '
        'cbointstatus
        '
        Me.cbointstatus.FormattingEnabled = True
        Me.cbointstatus.Items.AddRange(New Object() {"Enable", "Disable"})
        Me.cbointstatus.Location = New System.Drawing.Point(148, 129)
        Me.cbointstatus.Name = "cbointstatus"
        Me.cbointstatus.Size = New System.Drawing.Size(161, 24)
        Me.cbointstatus.TabIndex = 17
        '
        'lblinterfacestatus
        '
        Me.lblinterfacestatus.AutoSize = True
        Me.lblinterfacestatus.Location = New System.Drawing.Point(14, 129)
        Me.lblinterfacestatus.Name = "lblinterfacestatus"
        Me.lblinterfacestatus.Size = New System.Drawing.Size(102, 16)
        Me.lblinterfacestatus.TabIndex = 16
        Me.lblinterfacestatus.Text = "Interface Status:"
        '
        'grpsubnetmask
        '
        Me.grpsubnetmask.BackColor = System.Drawing.SystemColors.Window
        Me.grpsubnetmask.Controls.Add(Me.txtsubnetmask4)
        Me.grpsubnetmask.Controls.Add(Me.txtsubnetmask1)
        Me.grpsubnetmask.Controls.Add(Me.lblsubnetmask3)
        Me.grpsubnetmask.Controls.Add(Me.lblsubnetmask1)
        Me.grpsubnetmask.Controls.Add(Me.txtsubnetmask3)
        Me.grpsubnetmask.Controls.Add(Me.txtsubnetmask2)
        Me.grpsubnetmask.Controls.Add(Me.lblsubnetmask2)
        Me.grpsubnetmask.Location = New System.Drawing.Point(148, 81)
        Me.grpsubnetmask.Margin = New System.Windows.Forms.Padding(4)
        Me.grpsubnetmask.Name = "grpsubnetmask"
        Me.grpsubnetmask.Padding = New System.Windows.Forms.Padding(4)
        Me.grpsubnetmask.Size = New System.Drawing.Size(165, 32)
        Me.grpsubnetmask.TabIndex = 14
        Me.grpsubnetmask.TabStop = False
        '
        'txtsubnetmask4
        '
        Me.txtsubnetmask4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtsubnetmask4.Location = New System.Drawing.Point(133, 13)
        Me.txtsubnetmask4.Margin = New System.Windows.Forms.Padding(4)
        Me.txtsubnetmask4.MaxLength = 3
        Me.txtsubnetmask4.Name = "txtsubnetmask4"
        Me.txtsubnetmask4.Size = New System.Drawing.Size(25, 15)
        Me.txtsubnetmask4.TabIndex = 11
        '
        'txtsubnetmask1
        '
        Me.txtsubnetmask1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtsubnetmask1.Location = New System.Drawing.Point(8, 12)
        Me.txtsubnetmask1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtsubnetmask1.MaxLength = 3
        Me.txtsubnetmask1.Name = "txtsubnetmask1"
        Me.txtsubnetmask1.Size = New System.Drawing.Size(25, 15)
        Me.txtsubnetmask1.TabIndex = 8
        '
        'lblsubnetmask3
        '
        Me.lblsubnetmask3.AutoSize = True
        Me.lblsubnetmask3.Location = New System.Drawing.Point(119, 12)
        Me.lblsubnetmask3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblsubnetmask3.Name = "lblsubnetmask3"
        Me.lblsubnetmask3.Size = New System.Drawing.Size(11, 16)
        Me.lblsubnetmask3.TabIndex = 5
        Me.lblsubnetmask3.Text = "."
        '
        'lblsubnetmask1
        '
        Me.lblsubnetmask1.AutoSize = True
        Me.lblsubnetmask1.Location = New System.Drawing.Point(37, 12)
        Me.lblsubnetmask1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblsubnetmask1.Name = "lblsubnetmask1"
        Me.lblsubnetmask1.Size = New System.Drawing.Size(11, 16)
        Me.lblsubnetmask1.TabIndex = 1
        Me.lblsubnetmask1.Text = "."
        '
        'txtsubnetmask3
        '
        Me.txtsubnetmask3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtsubnetmask3.Location = New System.Drawing.Point(92, 12)
        Me.txtsubnetmask3.Margin = New System.Windows.Forms.Padding(4)
        Me.txtsubnetmask3.MaxLength = 3
        Me.txtsubnetmask3.Name = "txtsubnetmask3"
        Me.txtsubnetmask3.Size = New System.Drawing.Size(23, 15)
        Me.txtsubnetmask3.TabIndex = 10
        '
        'txtsubnetmask2
        '
        Me.txtsubnetmask2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtsubnetmask2.Location = New System.Drawing.Point(51, 12)
        Me.txtsubnetmask2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtsubnetmask2.MaxLength = 3
        Me.txtsubnetmask2.Name = "txtsubnetmask2"
        Me.txtsubnetmask2.Size = New System.Drawing.Size(23, 15)
        Me.txtsubnetmask2.TabIndex = 9
        '
        'lblsubnetmask2
        '
        Me.lblsubnetmask2.AutoSize = True
        Me.lblsubnetmask2.Location = New System.Drawing.Point(80, 12)
        Me.lblsubnetmask2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblsubnetmask2.Name = "lblsubnetmask2"
        Me.lblsubnetmask2.Size = New System.Drawing.Size(11, 16)
        Me.lblsubnetmask2.TabIndex = 3
        Me.lblsubnetmask2.Text = "."
        '
        'grpstartipadd
        '
        Me.grpstartipadd.BackColor = System.Drawing.SystemColors.Window
        Me.grpstartipadd.Controls.Add(Me.txtipadd4)
        Me.grpstartipadd.Controls.Add(Me.txtipadd1)
        Me.grpstartipadd.Controls.Add(Me.lblstartipadd3)
        Me.grpstartipadd.Controls.Add(Me.lblstartipadd1)
        Me.grpstartipadd.Controls.Add(Me.txtipadd3)
        Me.grpstartipadd.Controls.Add(Me.txtipadd2)
        Me.grpstartipadd.Controls.Add(Me.lblstartipadd2)
        Me.grpstartipadd.Location = New System.Drawing.Point(144, 41)
        Me.grpstartipadd.Margin = New System.Windows.Forms.Padding(4)
        Me.grpstartipadd.Name = "grpstartipadd"
        Me.grpstartipadd.Padding = New System.Windows.Forms.Padding(4)
        Me.grpstartipadd.Size = New System.Drawing.Size(165, 32)
        Me.grpstartipadd.TabIndex = 13
        Me.grpstartipadd.TabStop = False
        '
        'txtipadd4
        '
        Me.txtipadd4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtipadd4.Location = New System.Drawing.Point(133, 12)
        Me.txtipadd4.Margin = New System.Windows.Forms.Padding(4)
        Me.txtipadd4.MaxLength = 3
        Me.txtipadd4.Name = "txtipadd4"
        Me.txtipadd4.Size = New System.Drawing.Size(25, 15)
        Me.txtipadd4.TabIndex = 7
        '
        'txtipadd1
        '
        Me.txtipadd1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtipadd1.Location = New System.Drawing.Point(8, 12)
        Me.txtipadd1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtipadd1.MaxLength = 3
        Me.txtipadd1.Name = "txtipadd1"
        Me.txtipadd1.Size = New System.Drawing.Size(25, 15)
        Me.txtipadd1.TabIndex = 4
        '
        'lblstartipadd3
        '
        Me.lblstartipadd3.AutoSize = True
        Me.lblstartipadd3.Location = New System.Drawing.Point(119, 12)
        Me.lblstartipadd3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblstartipadd3.Name = "lblstartipadd3"
        Me.lblstartipadd3.Size = New System.Drawing.Size(11, 16)
        Me.lblstartipadd3.TabIndex = 5
        Me.lblstartipadd3.Text = "."
        '
        'lblstartipadd1
        '
        Me.lblstartipadd1.AutoSize = True
        Me.lblstartipadd1.Location = New System.Drawing.Point(37, 12)
        Me.lblstartipadd1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblstartipadd1.Name = "lblstartipadd1"
        Me.lblstartipadd1.Size = New System.Drawing.Size(11, 16)
        Me.lblstartipadd1.TabIndex = 1
        Me.lblstartipadd1.Text = "."
        '
        'txtipadd3
        '
        Me.txtipadd3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtipadd3.Location = New System.Drawing.Point(92, 12)
        Me.txtipadd3.Margin = New System.Windows.Forms.Padding(4)
        Me.txtipadd3.MaxLength = 3
        Me.txtipadd3.Name = "txtipadd3"
        Me.txtipadd3.Size = New System.Drawing.Size(23, 15)
        Me.txtipadd3.TabIndex = 6
        '
        'txtipadd2
        '
        Me.txtipadd2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtipadd2.Location = New System.Drawing.Point(51, 12)
        Me.txtipadd2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtipadd2.MaxLength = 3
        Me.txtipadd2.Name = "txtipadd2"
        Me.txtipadd2.Size = New System.Drawing.Size(23, 15)
        Me.txtipadd2.TabIndex = 5
        '
        'lblstartipadd2
        '
        Me.lblstartipadd2.AutoSize = True
        Me.lblstartipadd2.Location = New System.Drawing.Point(80, 12)
        Me.lblstartipadd2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblstartipadd2.Name = "lblstartipadd2"
        Me.lblstartipadd2.Size = New System.Drawing.Size(11, 16)
        Me.lblstartipadd2.TabIndex = 3
        Me.lblstartipadd2.Text = "."
        '
        'lblsubnetmask
        '
        Me.lblsubnetmask.AutoSize = True
        Me.lblsubnetmask.Location = New System.Drawing.Point(18, 89)
        Me.lblsubnetmask.Name = "lblsubnetmask"
        Me.lblsubnetmask.Size = New System.Drawing.Size(92, 16)
        Me.lblsubnetmask.TabIndex = 6
        Me.lblsubnetmask.Text = "Subnet Mask :"
        '
        'lblipadd2
        '
        Me.lblipadd2.AutoSize = True
        Me.lblipadd2.Location = New System.Drawing.Point(22, 53)
        Me.lblipadd2.Name = "lblipadd2"
        Me.lblipadd2.Size = New System.Drawing.Size(76, 16)
        Me.lblipadd2.TabIndex = 3
        Me.lblipadd2.Text = "IP Adrress :"
        '
        'cboipadd
        '
        Me.cboipadd.FormattingEnabled = True
        Me.cboipadd.Items.AddRange(New Object() {"Static IP address"})
        Me.cboipadd.Location = New System.Drawing.Point(144, 15)
        Me.cboipadd.Name = "cboipadd"
        Me.cboipadd.Size = New System.Drawing.Size(168, 24)
        Me.cboipadd.TabIndex = 2
        '
        'lblipadd1
        '
        Me.lblipadd1.AutoSize = True
        Me.lblipadd1.Location = New System.Drawing.Point(22, 15)
        Me.lblipadd1.Name = "lblipadd1"
        Me.lblipadd1.Size = New System.Drawing.Size(70, 16)
        Me.lblipadd1.TabIndex = 1
        Me.lblipadd1.Text = "IP Adrress"
        '
        'butcancel
        '
        Me.butcancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butcancel.Location = New System.Drawing.Point(357, 444)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(65, 23)
        Me.butcancel.TabIndex = 5
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'butok
        '
        Me.butok.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butok.Location = New System.Drawing.Point(286, 444)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(65, 23)
        Me.butok.TabIndex = 4
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'frminterfacefeatureedit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(434, 479)
        Me.Controls.Add(Me.butcancel)
        Me.Controls.Add(Me.butok)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frminterfacefeatureedit"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit interface features"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.grpdefgateway.ResumeLayout(False)
        Me.grpdefgateway.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grploopbackadr.ResumeLayout(False)
        Me.grploopbackadr.PerformLayout()
        Me.grpsubnetmask.ResumeLayout(False)
        Me.grpsubnetmask.PerformLayout()
        Me.grpstartipadd.ResumeLayout(False)
        Me.grpstartipadd.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents grpdefgateway As System.Windows.Forms.GroupBox
    Friend WithEvents txtdefgate4 As System.Windows.Forms.TextBox
    Friend WithEvents txtdefgate1 As System.Windows.Forms.TextBox
    Friend WithEvents lbldefgate3 As System.Windows.Forms.Label
    Friend WithEvents lbldefgate1 As System.Windows.Forms.Label
    Friend WithEvents txtdefgate3 As System.Windows.Forms.TextBox
    Friend WithEvents txtdefgate2 As System.Windows.Forms.TextBox
    Friend WithEvents lbldefgate2 As System.Windows.Forms.Label
    Friend WithEvents lbldefgateway As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtloopbacksubmask4 As System.Windows.Forms.TextBox
    Friend WithEvents txtloopbacksubmask1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtloopbacksubmask3 As System.Windows.Forms.TextBox
    Friend WithEvents txtloopbacksubmask2 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblloopbacksubmask As System.Windows.Forms.Label
    Friend WithEvents grploopbackadr As System.Windows.Forms.GroupBox
    Friend WithEvents txtloopback4 As System.Windows.Forms.TextBox
    Friend WithEvents txtloopback1 As System.Windows.Forms.TextBox
    Friend WithEvents lblloopback3 As System.Windows.Forms.Label
    Friend WithEvents lblloopback1 As System.Windows.Forms.Label
    Friend WithEvents txtloopback3 As System.Windows.Forms.TextBox
    Friend WithEvents txtloopback2 As System.Windows.Forms.TextBox
    Friend WithEvents lblloopback2 As System.Windows.Forms.Label
    Friend WithEvents lblloopback As System.Windows.Forms.Label
    Friend WithEvents txtclockrate As System.Windows.Forms.TextBox
    Friend WithEvents txtbandwidth As System.Windows.Forms.TextBox
    Friend WithEvents txtkeepalives As System.Windows.Forms.TextBox
    Friend WithEvents lblclockrate As System.Windows.Forms.Label
    Friend WithEvents lblbandwidth As System.Windows.Forms.Label
    Friend WithEvents lblkeepalive As System.Windows.Forms.Label
    Friend WithEvents cbointstatus As System.Windows.Forms.ComboBox
    Friend WithEvents lblinterfacestatus As System.Windows.Forms.Label
    Friend WithEvents grpsubnetmask As System.Windows.Forms.GroupBox
    Friend WithEvents txtsubnetmask4 As System.Windows.Forms.TextBox
    Friend WithEvents txtsubnetmask1 As System.Windows.Forms.TextBox
    Friend WithEvents lblsubnetmask3 As System.Windows.Forms.Label
    Friend WithEvents lblsubnetmask1 As System.Windows.Forms.Label
    Friend WithEvents txtsubnetmask3 As System.Windows.Forms.TextBox
    Friend WithEvents txtsubnetmask2 As System.Windows.Forms.TextBox
    Friend WithEvents lblsubnetmask2 As System.Windows.Forms.Label
    Friend WithEvents grpstartipadd As System.Windows.Forms.GroupBox
    Friend WithEvents txtipadd4 As System.Windows.Forms.TextBox
    Friend WithEvents txtipadd1 As System.Windows.Forms.TextBox
    Friend WithEvents lblstartipadd3 As System.Windows.Forms.Label
    Friend WithEvents lblstartipadd1 As System.Windows.Forms.Label
    Friend WithEvents txtipadd3 As System.Windows.Forms.TextBox
    Friend WithEvents txtipadd2 As System.Windows.Forms.TextBox
    Friend WithEvents lblstartipadd2 As System.Windows.Forms.Label
    Friend WithEvents lblsubnetmask As System.Windows.Forms.Label
    Friend WithEvents lblipadd2 As System.Windows.Forms.Label
    Friend WithEvents cboipadd As System.Windows.Forms.ComboBox
    Friend WithEvents lblipadd1 As System.Windows.Forms.Label
    Friend WithEvents butcancel As System.Windows.Forms.Button
    Friend WithEvents butok As System.Windows.Forms.Button
End Class
