<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frminterfaceipconfiguration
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frminterfaceipconfiguration))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbllinkmode = New System.Windows.Forms.Label()
        Me.cbolinkmode = New System.Windows.Forms.ComboBox()
        Me.cboclockrate = New System.Windows.Forms.ComboBox()
        Me.cbospeed = New System.Windows.Forms.ComboBox()
        Me.lblclockrate = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtdownholdtime = New System.Windows.Forms.TextBox()
        Me.txtupholdtime = New System.Windows.Forms.TextBox()
        Me.lblholdtime = New System.Windows.Forms.Label()
        Me.txtkeepaliveupcount = New System.Windows.Forms.TextBox()
        Me.txtkeepalivedowncount = New System.Windows.Forms.TextBox()
        Me.txtkeepaliveinterval = New System.Windows.Forms.TextBox()
        Me.lblkeepalive = New System.Windows.Forms.Label()
        Me.txtbandwidth = New System.Windows.Forms.TextBox()
        Me.lblbandwidth = New System.Windows.Forms.Label()
        Me.cboencapsulation = New System.Windows.Forms.ComboBox()
        Me.lblencapsulation = New System.Windows.Forms.Label()
        Me.cbointstatus = New System.Windows.Forms.ComboBox()
        Me.lblintstatus = New System.Windows.Forms.Label()
        Me.butcancel = New System.Windows.Forms.Button()
        Me.butok = New System.Windows.Forms.Button()
        Me.txtprefix = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.grpstartipadd = New System.Windows.Forms.GroupBox()
        Me.txtipadd4 = New System.Windows.Forms.TextBox()
        Me.txtipadd1 = New System.Windows.Forms.TextBox()
        Me.lblstartipadd3 = New System.Windows.Forms.Label()
        Me.lblstartipadd1 = New System.Windows.Forms.Label()
        Me.txtipadd3 = New System.Windows.Forms.TextBox()
        Me.txtipadd2 = New System.Windows.Forms.TextBox()
        Me.lblstartipadd2 = New System.Windows.Forms.Label()
        Me.lblipv4addandprefix = New System.Windows.Forms.Label()
        Me.txtdescription = New System.Windows.Forms.TextBox()
        Me.lblintdes = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.grpstartipadd.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Window
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lbllinkmode)
        Me.Panel1.Controls.Add(Me.cbolinkmode)
        Me.Panel1.Controls.Add(Me.cboclockrate)
        Me.Panel1.Controls.Add(Me.cbospeed)
        Me.Panel1.Controls.Add(Me.lblclockrate)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtdownholdtime)
        Me.Panel1.Controls.Add(Me.txtupholdtime)
        Me.Panel1.Controls.Add(Me.lblholdtime)
        Me.Panel1.Controls.Add(Me.txtkeepaliveupcount)
        Me.Panel1.Controls.Add(Me.txtkeepalivedowncount)
        Me.Panel1.Controls.Add(Me.txtkeepaliveinterval)
        Me.Panel1.Controls.Add(Me.lblkeepalive)
        Me.Panel1.Controls.Add(Me.txtbandwidth)
        Me.Panel1.Controls.Add(Me.lblbandwidth)
        Me.Panel1.Controls.Add(Me.cboencapsulation)
        Me.Panel1.Controls.Add(Me.lblencapsulation)
        Me.Panel1.Controls.Add(Me.cbointstatus)
        Me.Panel1.Controls.Add(Me.lblintstatus)
        Me.Panel1.Controls.Add(Me.butcancel)
        Me.Panel1.Controls.Add(Me.butok)
        Me.Panel1.Controls.Add(Me.txtprefix)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.grpstartipadd)
        Me.Panel1.Controls.Add(Me.lblipv4addandprefix)
        Me.Panel1.Controls.Add(Me.txtdescription)
        Me.Panel1.Controls.Add(Me.lblintdes)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(15, 21)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(473, 423)
        Me.Panel1.TabIndex = 2
        '
        'lbllinkmode
        '
        Me.lbllinkmode.AutoSize = True
        Me.lbllinkmode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllinkmode.Location = New System.Drawing.Point(35, 342)
        Me.lbllinkmode.Name = "lbllinkmode"
        Me.lbllinkmode.Size = New System.Drawing.Size(76, 16)
        Me.lbllinkmode.TabIndex = 32
        Me.lbllinkmode.Text = "Link Mode :"
        '
        'cbolinkmode
        '
        Me.cbolinkmode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbolinkmode.FormattingEnabled = True
        Me.cbolinkmode.Items.AddRange(New Object() {"automatic", "full-duplex", "half-duplex"})
        Me.cbolinkmode.Location = New System.Drawing.Point(219, 339)
        Me.cbolinkmode.Name = "cbolinkmode"
        Me.cbolinkmode.Size = New System.Drawing.Size(165, 24)
        Me.cbolinkmode.TabIndex = 31
        '
        'cboclockrate
        '
        Me.cboclockrate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboclockrate.FormattingEnabled = True
        Me.cboclockrate.Items.AddRange(New Object() {"2.048mhz", "2.341mhz", "2.731mhz", "3.277mhz", "4.096mhz", "5.461mhz", "8.192mhz", "16.384mhz"})
        Me.cboclockrate.Location = New System.Drawing.Point(219, 309)
        Me.cboclockrate.Name = "cboclockrate"
        Me.cboclockrate.Size = New System.Drawing.Size(165, 24)
        Me.cboclockrate.TabIndex = 17
        '
        'cbospeed
        '
        Me.cbospeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbospeed.FormattingEnabled = True
        Me.cbospeed.Location = New System.Drawing.Point(219, 276)
        Me.cbospeed.Name = "cbospeed"
        Me.cbospeed.Size = New System.Drawing.Size(165, 24)
        Me.cbospeed.TabIndex = 16
        '
        'lblclockrate
        '
        Me.lblclockrate.AutoSize = True
        Me.lblclockrate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblclockrate.Location = New System.Drawing.Point(33, 309)
        Me.lblclockrate.Name = "lblclockrate"
        Me.lblclockrate.Size = New System.Drawing.Size(74, 16)
        Me.lblclockrate.TabIndex = 30
        Me.lblclockrate.Text = "Clock rate :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(33, 279)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 16)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "Speed :"
        '
        'txtdownholdtime
        '
        Me.txtdownholdtime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdownholdtime.Location = New System.Drawing.Point(284, 215)
        Me.txtdownholdtime.Name = "txtdownholdtime"
        Me.txtdownholdtime.Size = New System.Drawing.Size(64, 22)
        Me.txtdownholdtime.TabIndex = 14
        '
        'txtupholdtime
        '
        Me.txtupholdtime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtupholdtime.Location = New System.Drawing.Point(219, 215)
        Me.txtupholdtime.Name = "txtupholdtime"
        Me.txtupholdtime.Size = New System.Drawing.Size(59, 22)
        Me.txtupholdtime.TabIndex = 13
        '
        'lblholdtime
        '
        Me.lblholdtime.AutoSize = True
        Me.lblholdtime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblholdtime.Location = New System.Drawing.Point(33, 215)
        Me.lblholdtime.Name = "lblholdtime"
        Me.lblholdtime.Size = New System.Drawing.Size(68, 16)
        Me.lblholdtime.TabIndex = 25
        Me.lblholdtime.Text = "Holdtime :"
        '
        'txtkeepaliveupcount
        '
        Me.txtkeepaliveupcount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtkeepaliveupcount.Location = New System.Drawing.Point(353, 177)
        Me.txtkeepaliveupcount.Name = "txtkeepaliveupcount"
        Me.txtkeepaliveupcount.Size = New System.Drawing.Size(58, 22)
        Me.txtkeepaliveupcount.TabIndex = 12
        '
        'txtkeepalivedowncount
        '
        Me.txtkeepalivedowncount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtkeepalivedowncount.Location = New System.Drawing.Point(283, 177)
        Me.txtkeepalivedowncount.Name = "txtkeepalivedowncount"
        Me.txtkeepalivedowncount.Size = New System.Drawing.Size(64, 22)
        Me.txtkeepalivedowncount.TabIndex = 11
        '
        'txtkeepaliveinterval
        '
        Me.txtkeepaliveinterval.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtkeepaliveinterval.Location = New System.Drawing.Point(219, 177)
        Me.txtkeepaliveinterval.Name = "txtkeepaliveinterval"
        Me.txtkeepaliveinterval.Size = New System.Drawing.Size(59, 22)
        Me.txtkeepaliveinterval.TabIndex = 10
        '
        'lblkeepalive
        '
        Me.lblkeepalive.AutoSize = True
        Me.lblkeepalive.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblkeepalive.Location = New System.Drawing.Point(33, 183)
        Me.lblkeepalive.Name = "lblkeepalive"
        Me.lblkeepalive.Size = New System.Drawing.Size(82, 16)
        Me.lblkeepalive.TabIndex = 21
        Me.lblkeepalive.Text = "Keepalives :"
        '
        'txtbandwidth
        '
        Me.txtbandwidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtbandwidth.Location = New System.Drawing.Point(217, 149)
        Me.txtbandwidth.Name = "txtbandwidth"
        Me.txtbandwidth.Size = New System.Drawing.Size(165, 22)
        Me.txtbandwidth.TabIndex = 9
        '
        'lblbandwidth
        '
        Me.lblbandwidth.AutoSize = True
        Me.lblbandwidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblbandwidth.Location = New System.Drawing.Point(33, 155)
        Me.lblbandwidth.Name = "lblbandwidth"
        Me.lblbandwidth.Size = New System.Drawing.Size(76, 16)
        Me.lblbandwidth.TabIndex = 19
        Me.lblbandwidth.Text = "Bandwidth :"
        '
        'cboencapsulation
        '
        Me.cboencapsulation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboencapsulation.FormattingEnabled = True
        Me.cboencapsulation.Items.AddRange(New Object() {"ppp"})
        Me.cboencapsulation.Location = New System.Drawing.Point(216, 119)
        Me.cboencapsulation.Name = "cboencapsulation"
        Me.cboencapsulation.Size = New System.Drawing.Size(165, 24)
        Me.cboencapsulation.TabIndex = 8
        '
        'lblencapsulation
        '
        Me.lblencapsulation.AutoSize = True
        Me.lblencapsulation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblencapsulation.Location = New System.Drawing.Point(33, 127)
        Me.lblencapsulation.Name = "lblencapsulation"
        Me.lblencapsulation.Size = New System.Drawing.Size(99, 16)
        Me.lblencapsulation.TabIndex = 17
        Me.lblencapsulation.Text = "Encapsulation :"
        '
        'cbointstatus
        '
        Me.cbointstatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbointstatus.FormattingEnabled = True
        Me.cbointstatus.Items.AddRange(New Object() {"Enable", "Disable"})
        Me.cbointstatus.Location = New System.Drawing.Point(217, 243)
        Me.cbointstatus.Name = "cbointstatus"
        Me.cbointstatus.Size = New System.Drawing.Size(165, 24)
        Me.cbointstatus.TabIndex = 15
        '
        'lblintstatus
        '
        Me.lblintstatus.AutoSize = True
        Me.lblintstatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblintstatus.Location = New System.Drawing.Point(33, 246)
        Me.lblintstatus.Name = "lblintstatus"
        Me.lblintstatus.Size = New System.Drawing.Size(105, 16)
        Me.lblintstatus.TabIndex = 15
        Me.lblintstatus.Text = "Interface Status :"
        '
        'butcancel
        '
        Me.butcancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butcancel.Location = New System.Drawing.Point(392, 386)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(68, 23)
        Me.butcancel.TabIndex = 19
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'butok
        '
        Me.butok.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butok.Location = New System.Drawing.Point(316, 386)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(68, 23)
        Me.butok.TabIndex = 18
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'txtprefix
        '
        Me.txtprefix.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtprefix.Location = New System.Drawing.Point(407, 88)
        Me.txtprefix.Name = "txtprefix"
        Me.txtprefix.Size = New System.Drawing.Size(31, 22)
        Me.txtprefix.TabIndex = 7
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(389, 91)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(12, 16)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "/"
        '
        'grpstartipadd
        '
        Me.grpstartipadd.Controls.Add(Me.txtipadd4)
        Me.grpstartipadd.Controls.Add(Me.txtipadd1)
        Me.grpstartipadd.Controls.Add(Me.lblstartipadd3)
        Me.grpstartipadd.Controls.Add(Me.lblstartipadd1)
        Me.grpstartipadd.Controls.Add(Me.txtipadd3)
        Me.grpstartipadd.Controls.Add(Me.txtipadd2)
        Me.grpstartipadd.Controls.Add(Me.lblstartipadd2)
        Me.grpstartipadd.Location = New System.Drawing.Point(217, 80)
        Me.grpstartipadd.Margin = New System.Windows.Forms.Padding(4)
        Me.grpstartipadd.Name = "grpstartipadd"
        Me.grpstartipadd.Padding = New System.Windows.Forms.Padding(4)
        Me.grpstartipadd.Size = New System.Drawing.Size(165, 32)
        Me.grpstartipadd.TabIndex = 2
        Me.grpstartipadd.TabStop = False
        '
        'txtipadd4
        '
        Me.txtipadd4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtipadd4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtipadd4.Location = New System.Drawing.Point(133, 12)
        Me.txtipadd4.Margin = New System.Windows.Forms.Padding(4)
        Me.txtipadd4.MaxLength = 3
        Me.txtipadd4.Name = "txtipadd4"
        Me.txtipadd4.Size = New System.Drawing.Size(25, 15)
        Me.txtipadd4.TabIndex = 6
        '
        'txtipadd1
        '
        Me.txtipadd1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtipadd1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtipadd1.Location = New System.Drawing.Point(8, 12)
        Me.txtipadd1.Margin = New System.Windows.Forms.Padding(4)
        Me.txtipadd1.MaxLength = 3
        Me.txtipadd1.Name = "txtipadd1"
        Me.txtipadd1.Size = New System.Drawing.Size(25, 15)
        Me.txtipadd1.TabIndex = 3
        '
        'lblstartipadd3
        '
        Me.lblstartipadd3.AutoSize = True
        Me.lblstartipadd3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.lblstartipadd1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.txtipadd3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtipadd3.Location = New System.Drawing.Point(92, 12)
        Me.txtipadd3.Margin = New System.Windows.Forms.Padding(4)
        Me.txtipadd3.MaxLength = 3
        Me.txtipadd3.Name = "txtipadd3"
        Me.txtipadd3.Size = New System.Drawing.Size(23, 15)
        Me.txtipadd3.TabIndex = 5
        '
        'txtipadd2
        '
        Me.txtipadd2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtipadd2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtipadd2.Location = New System.Drawing.Point(51, 12)
        Me.txtipadd2.Margin = New System.Windows.Forms.Padding(4)
        Me.txtipadd2.MaxLength = 3
        Me.txtipadd2.Name = "txtipadd2"
        Me.txtipadd2.Size = New System.Drawing.Size(23, 15)
        Me.txtipadd2.TabIndex = 4
        '
        'lblstartipadd2
        '
        Me.lblstartipadd2.AutoSize = True
        Me.lblstartipadd2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblstartipadd2.Location = New System.Drawing.Point(80, 12)
        Me.lblstartipadd2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblstartipadd2.Name = "lblstartipadd2"
        Me.lblstartipadd2.Size = New System.Drawing.Size(11, 16)
        Me.lblstartipadd2.TabIndex = 3
        Me.lblstartipadd2.Text = "."
        '
        'lblipv4addandprefix
        '
        Me.lblipv4addandprefix.AutoSize = True
        Me.lblipv4addandprefix.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblipv4addandprefix.Location = New System.Drawing.Point(27, 91)
        Me.lblipv4addandprefix.Name = "lblipv4addandprefix"
        Me.lblipv4addandprefix.Size = New System.Drawing.Size(186, 16)
        Me.lblipv4addandprefix.TabIndex = 3
        Me.lblipv4addandprefix.Text = "IPv4 Addresses and Prefixes :"
        '
        'txtdescription
        '
        Me.txtdescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdescription.Location = New System.Drawing.Point(216, 51)
        Me.txtdescription.Name = "txtdescription"
        Me.txtdescription.Size = New System.Drawing.Size(222, 22)
        Me.txtdescription.TabIndex = 1
        '
        'lblintdes
        '
        Me.lblintdes.AutoSize = True
        Me.lblintdes.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblintdes.Location = New System.Drawing.Point(27, 51)
        Me.lblintdes.Name = "lblintdes"
        Me.lblintdes.Size = New System.Drawing.Size(183, 16)
        Me.lblintdes.TabIndex = 1
        Me.lblintdes.Text = "Logical Interface Description :"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(16, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(148, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Interface Information"
        '
        'frminterfaceipconfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(507, 466)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frminterfaceipconfiguration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configure Interfaces"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.grpstartipadd.ResumeLayout(False)
        Me.grpstartipadd.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lbllinkmode As System.Windows.Forms.Label
    Friend WithEvents cbolinkmode As System.Windows.Forms.ComboBox
    Friend WithEvents cboclockrate As System.Windows.Forms.ComboBox
    Friend WithEvents cbospeed As System.Windows.Forms.ComboBox
    Friend WithEvents lblclockrate As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtdownholdtime As System.Windows.Forms.TextBox
    Friend WithEvents txtupholdtime As System.Windows.Forms.TextBox
    Friend WithEvents lblholdtime As System.Windows.Forms.Label
    Friend WithEvents txtkeepaliveupcount As System.Windows.Forms.TextBox
    Friend WithEvents txtkeepalivedowncount As System.Windows.Forms.TextBox
    Friend WithEvents txtkeepaliveinterval As System.Windows.Forms.TextBox
    Friend WithEvents lblkeepalive As System.Windows.Forms.Label
    Friend WithEvents txtbandwidth As System.Windows.Forms.TextBox
    Friend WithEvents lblbandwidth As System.Windows.Forms.Label
    Friend WithEvents cboencapsulation As System.Windows.Forms.ComboBox
    Friend WithEvents lblencapsulation As System.Windows.Forms.Label
    Friend WithEvents cbointstatus As System.Windows.Forms.ComboBox
    Friend WithEvents lblintstatus As System.Windows.Forms.Label
    Friend WithEvents butcancel As System.Windows.Forms.Button
    Friend WithEvents butok As System.Windows.Forms.Button
    Friend WithEvents txtprefix As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents grpstartipadd As System.Windows.Forms.GroupBox
    Friend WithEvents txtipadd4 As System.Windows.Forms.TextBox
    Friend WithEvents txtipadd1 As System.Windows.Forms.TextBox
    Friend WithEvents lblstartipadd3 As System.Windows.Forms.Label
    Friend WithEvents lblstartipadd1 As System.Windows.Forms.Label
    Friend WithEvents txtipadd3 As System.Windows.Forms.TextBox
    Friend WithEvents txtipadd2 As System.Windows.Forms.TextBox
    Friend WithEvents lblstartipadd2 As System.Windows.Forms.Label
    Friend WithEvents lblipv4addandprefix As System.Windows.Forms.Label
    Friend WithEvents txtdescription As System.Windows.Forms.TextBox
    Friend WithEvents lblintdes As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
