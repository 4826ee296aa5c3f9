<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmciscojunosmain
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmciscojunosmain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.mnusim = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuciscoswsim = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnujuniperswsim = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuciscoswsimgui = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnujuniperswsimgui = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnubackuplabconf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnurestorelabconf = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuexit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnumanual = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnulabex = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuguilabex = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuhelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnucont = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnudisc = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnureg = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuabout = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnucheckforupdates = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.butrestorelabconf = New System.Windows.Forms.Button()
        Me.butbackuplabconf = New System.Windows.Forms.Button()
        Me.butopennetsimconsole = New System.Windows.Forms.Button()
        Me.butciscoswsimgui = New System.Windows.Forms.Button()
        Me.butjuniperswsimgui = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.butopennetsimgui = New System.Windows.Forms.Button()
        Me.butlabexconsolebased = New System.Windows.Forms.Button()
        Me.butlabexguibased = New System.Windows.Forms.Button()
        Me.butexit = New System.Windows.Forms.Button()
        Me.buthelp = New System.Windows.Forms.Button()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.lbltemptext = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Btn6 = New System.Windows.Forms.Button()
        Me.Btn5 = New System.Windows.Forms.Button()
        Me.Btn4 = New System.Windows.Forms.Button()
        Me.Btn3 = New System.Windows.Forms.Button()
        Me.Btn2 = New System.Windows.Forms.Button()
        Me.Btn1 = New System.Windows.Forms.Button()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblmainfeatures = New System.Windows.Forms.Label()
        Me.lblrecentupdates = New System.Windows.Forms.Label()
        Me.lblrecentupdates1 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblmainfeatures1 = New System.Windows.Forms.Label()
        Me.popupmenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnucontents = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnudisclaimer = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuregister = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuabt = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuchecforupdates1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label5 = New System.Windows.Forms.Label()
        Me.MenuStrip1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.popupmenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnusim, Me.mnumanual, Me.mnuhelp})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(767, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'mnusim
        '
        Me.mnusim.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuciscoswsim, Me.mnujuniperswsim, Me.mnuciscoswsimgui, Me.mnujuniperswsimgui, Me.mnubackuplabconf, Me.mnurestorelabconf, Me.mnuexit})
        Me.mnusim.Name = "mnusim"
        Me.mnusim.Size = New System.Drawing.Size(108, 20)
        Me.mnusim.Text = "Switch Simulator"
        '
        'mnuciscoswsim
        '
        Me.mnuciscoswsim.Name = "mnuciscoswsim"
        Me.mnuciscoswsim.Size = New System.Drawing.Size(292, 22)
        Me.mnuciscoswsim.Text = "Cisco Switch Simulator (Console Based)"
        '
        'mnujuniperswsim
        '
        Me.mnujuniperswsim.Name = "mnujuniperswsim"
        Me.mnujuniperswsim.Size = New System.Drawing.Size(292, 22)
        Me.mnujuniperswsim.Text = "Juniper Switch Simulator (Console Based)"
        '
        'mnuciscoswsimgui
        '
        Me.mnuciscoswsimgui.Name = "mnuciscoswsimgui"
        Me.mnuciscoswsimgui.Size = New System.Drawing.Size(292, 22)
        Me.mnuciscoswsimgui.Text = "Cisco Switch Simulator (GUI Based)"
        '
        'mnujuniperswsimgui
        '
        Me.mnujuniperswsimgui.Name = "mnujuniperswsimgui"
        Me.mnujuniperswsimgui.Size = New System.Drawing.Size(292, 22)
        Me.mnujuniperswsimgui.Text = "Juniper Switch Simulator (GUI Based)"
        '
        'mnubackuplabconf
        '
        Me.mnubackuplabconf.Name = "mnubackuplabconf"
        Me.mnubackuplabconf.Size = New System.Drawing.Size(292, 22)
        Me.mnubackuplabconf.Text = "Backup Labconfiguration"
        '
        'mnurestorelabconf
        '
        Me.mnurestorelabconf.Name = "mnurestorelabconf"
        Me.mnurestorelabconf.Size = New System.Drawing.Size(292, 22)
        Me.mnurestorelabconf.Text = "Restore Labconfiguration"
        '
        'mnuexit
        '
        Me.mnuexit.Name = "mnuexit"
        Me.mnuexit.Size = New System.Drawing.Size(292, 22)
        Me.mnuexit.Text = "Exit"
        '
        'mnumanual
        '
        Me.mnumanual.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnulabex, Me.mnuguilabex})
        Me.mnumanual.Name = "mnumanual"
        Me.mnumanual.Size = New System.Drawing.Size(88, 20)
        Me.mnumanual.Text = "Lab Exercises"
        '
        'mnulabex
        '
        Me.mnulabex.Name = "mnulabex"
        Me.mnulabex.Size = New System.Drawing.Size(231, 22)
        Me.mnulabex.Text = "Lab Exercises (Console Based)"
        '
        'mnuguilabex
        '
        Me.mnuguilabex.Name = "mnuguilabex"
        Me.mnuguilabex.Size = New System.Drawing.Size(231, 22)
        Me.mnuguilabex.Text = "Lab Exercises (GUI Based)"
        '
        'mnuhelp
        '
        Me.mnuhelp.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnucont, Me.mnudisc, Me.mnureg, Me.mnuabout, Me.mnucheckforupdates})
        Me.mnuhelp.Name = "mnuhelp"
        Me.mnuhelp.Size = New System.Drawing.Size(44, 20)
        Me.mnuhelp.Text = "Help"
        '
        'mnucont
        '
        Me.mnucont.Name = "mnucont"
        Me.mnucont.Size = New System.Drawing.Size(171, 22)
        Me.mnucont.Text = "Contents"
        '
        'mnudisc
        '
        Me.mnudisc.Name = "mnudisc"
        Me.mnudisc.Size = New System.Drawing.Size(171, 22)
        Me.mnudisc.Text = "Disclaimer"
        '
        'mnureg
        '
        Me.mnureg.Name = "mnureg"
        Me.mnureg.Size = New System.Drawing.Size(171, 22)
        Me.mnureg.Text = "Register"
        '
        'mnuabout
        '
        Me.mnuabout.Name = "mnuabout"
        Me.mnuabout.Size = New System.Drawing.Size(171, 22)
        Me.mnuabout.Text = "About"
        '
        'mnucheckforupdates
        '
        Me.mnucheckforupdates.Name = "mnucheckforupdates"
        Me.mnucheckforupdates.Size = New System.Drawing.Size(171, 22)
        Me.mnucheckforupdates.Text = "Check for Updates"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 3
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 290.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 235.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel3, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel4, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel5, 2, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 24)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(767, 585)
        Me.TableLayoutPanel1.TabIndex = 3
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TableLayoutPanel1.SetColumnSpan(Me.PictureBox1, 3)
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(761, 104)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.TableLayoutPanel4)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 113)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(284, 469)
        Me.Panel3.TabIndex = 4
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 1
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.butrestorelabconf, 0, 8)
        Me.TableLayoutPanel4.Controls.Add(Me.butbackuplabconf, 0, 7)
        Me.TableLayoutPanel4.Controls.Add(Me.butopennetsimconsole, 0, 1)
        Me.TableLayoutPanel4.Controls.Add(Me.butciscoswsimgui, 0, 3)
        Me.TableLayoutPanel4.Controls.Add(Me.butjuniperswsimgui, 0, 4)
        Me.TableLayoutPanel4.Controls.Add(Me.Label3, 0, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.butopennetsimgui, 0, 2)
        Me.TableLayoutPanel4.Controls.Add(Me.butlabexconsolebased, 0, 5)
        Me.TableLayoutPanel4.Controls.Add(Me.butlabexguibased, 0, 6)
        Me.TableLayoutPanel4.Controls.Add(Me.butexit, 0, 10)
        Me.TableLayoutPanel4.Controls.Add(Me.buthelp, 0, 9)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 12
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 33.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 39.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(282, 467)
        Me.TableLayoutPanel4.TabIndex = 1
        '
        'butrestorelabconf
        '
        Me.butrestorelabconf.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butrestorelabconf.Location = New System.Drawing.Point(3, 309)
        Me.butrestorelabconf.Name = "butrestorelabconf"
        Me.butrestorelabconf.Size = New System.Drawing.Size(275, 33)
        Me.butrestorelabconf.TabIndex = 13
        Me.butrestorelabconf.Text = "Restore Labconfiguration"
        Me.ToolTip1.SetToolTip(Me.butrestorelabconf, "Allows to restore lab configuration" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "from previous backup file.")
        Me.butrestorelabconf.UseVisualStyleBackColor = True
        '
        'butbackuplabconf
        '
        Me.butbackuplabconf.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butbackuplabconf.Location = New System.Drawing.Point(3, 270)
        Me.butbackuplabconf.Name = "butbackuplabconf"
        Me.butbackuplabconf.Size = New System.Drawing.Size(275, 33)
        Me.butbackuplabconf.TabIndex = 12
        Me.butbackuplabconf.Text = "Backup Labconfiguration"
        Me.ToolTip1.SetToolTip(Me.butbackuplabconf, "Allows to take full backup" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "of Lab configuration." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.butbackuplabconf.UseVisualStyleBackColor = True
        '
        'butopennetsimconsole
        '
        Me.butopennetsimconsole.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butopennetsimconsole.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butopennetsimconsole.Location = New System.Drawing.Point(3, 36)
        Me.butopennetsimconsole.Name = "butopennetsimconsole"
        Me.butopennetsimconsole.Size = New System.Drawing.Size(275, 33)
        Me.butopennetsimconsole.TabIndex = 0
        Me.butopennetsimconsole.Text = "Cisco Switch Simulator (Console based)"
        Me.ToolTip1.SetToolTip(Me.butopennetsimconsole, "Opens Cisco Switch Simulator console based default lab" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.butopennetsimconsole.UseVisualStyleBackColor = True
        '
        'butciscoswsimgui
        '
        Me.butciscoswsimgui.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butciscoswsimgui.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butciscoswsimgui.Location = New System.Drawing.Point(3, 114)
        Me.butciscoswsimgui.Name = "butciscoswsimgui"
        Me.butciscoswsimgui.Size = New System.Drawing.Size(275, 33)
        Me.butciscoswsimgui.TabIndex = 2
        Me.butciscoswsimgui.Text = "Cisco Switch Simulator (GUI based)"
        Me.ToolTip1.SetToolTip(Me.butciscoswsimgui, "Opens Cisco Switch Simulator GUI based default lab." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.butciscoswsimgui.UseVisualStyleBackColor = True
        '
        'butjuniperswsimgui
        '
        Me.butjuniperswsimgui.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butjuniperswsimgui.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butjuniperswsimgui.Location = New System.Drawing.Point(3, 153)
        Me.butjuniperswsimgui.Name = "butjuniperswsimgui"
        Me.butjuniperswsimgui.Size = New System.Drawing.Size(275, 33)
        Me.butjuniperswsimgui.TabIndex = 3
        Me.butjuniperswsimgui.Text = "Juniper Switch Simulator (GUI based)"
        Me.ToolTip1.SetToolTip(Me.butjuniperswsimgui, "Opens Juniper Switch Simulator GUI based default lab." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.butjuniperswsimgui.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Green
        Me.Label3.Location = New System.Drawing.Point(3, 6)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(135, 20)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Starts Here --->"
        '
        'butopennetsimgui
        '
        Me.butopennetsimgui.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butopennetsimgui.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butopennetsimgui.Location = New System.Drawing.Point(3, 75)
        Me.butopennetsimgui.Name = "butopennetsimgui"
        Me.butopennetsimgui.Size = New System.Drawing.Size(275, 33)
        Me.butopennetsimgui.TabIndex = 1
        Me.butopennetsimgui.Text = "Juniper Switch Simulator (Console based)"
        Me.ToolTip1.SetToolTip(Me.butopennetsimgui, "Opens Juniper Switch Simulator Console based default lab." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.butopennetsimgui.UseVisualStyleBackColor = True
        '
        'butlabexconsolebased
        '
        Me.butlabexconsolebased.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butlabexconsolebased.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butlabexconsolebased.Location = New System.Drawing.Point(3, 192)
        Me.butlabexconsolebased.Name = "butlabexconsolebased"
        Me.butlabexconsolebased.Size = New System.Drawing.Size(275, 33)
        Me.butlabexconsolebased.TabIndex = 9
        Me.butlabexconsolebased.Text = "Lab Exercises (Console Based)"
        Me.ToolTip1.SetToolTip(Me.butlabexconsolebased, "Opens Console based Lab Manual." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.butlabexconsolebased.UseVisualStyleBackColor = True
        '
        'butlabexguibased
        '
        Me.butlabexguibased.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.butlabexguibased.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butlabexguibased.Location = New System.Drawing.Point(3, 231)
        Me.butlabexguibased.Name = "butlabexguibased"
        Me.butlabexguibased.Size = New System.Drawing.Size(275, 33)
        Me.butlabexguibased.TabIndex = 10
        Me.butlabexguibased.Text = "Lab Exercises (GUI based)"
        Me.ToolTip1.SetToolTip(Me.butlabexguibased, "Opens GUI based Lab Manual." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10))
        Me.butlabexguibased.UseVisualStyleBackColor = True
        '
        'butexit
        '
        Me.butexit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butexit.Location = New System.Drawing.Point(3, 387)
        Me.butexit.Name = "butexit"
        Me.butexit.Size = New System.Drawing.Size(276, 33)
        Me.butexit.TabIndex = 4
        Me.butexit.Text = "Exit"
        Me.butexit.UseVisualStyleBackColor = True
        '
        'buthelp
        '
        Me.buthelp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.buthelp.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.buthelp.Location = New System.Drawing.Point(3, 348)
        Me.buthelp.Name = "buthelp"
        Me.buthelp.Size = New System.Drawing.Size(276, 33)
        Me.buthelp.TabIndex = 6
        Me.buthelp.Text = "Help"
        Me.buthelp.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.TableLayoutPanel3)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel4.Location = New System.Drawing.Point(293, 113)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(236, 469)
        Me.Panel4.TabIndex = 5
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 3
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 45.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.Label5, 0, 5)
        Me.TableLayoutPanel3.Controls.Add(Me.Label2, 0, 4)
        Me.TableLayoutPanel3.Controls.Add(Me.PictureBox2, 1, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.lbltemptext, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.Label4, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Panel6, 0, 3)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 6
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 59.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 32.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 100.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(234, 467)
        Me.TableLayoutPanel3.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label2.AutoSize = True
        Me.TableLayoutPanel3.SetColumnSpan(Me.Label2, 3)
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 333)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(228, 32)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Copyright © 2022 CalsaTo.com. All rights reserved         Version 4.1.0"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Snow
        Me.PictureBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox2.Location = New System.Drawing.Point(48, 94)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(148, 203)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'lbltemptext
        '
        Me.lbltemptext.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbltemptext.AutoSize = True
        Me.TableLayoutPanel3.SetColumnSpan(Me.lbltemptext, 3)
        Me.lbltemptext.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltemptext.Location = New System.Drawing.Point(4, 59)
        Me.lbltemptext.Name = "lbltemptext"
        Me.lbltemptext.Size = New System.Drawing.Size(225, 32)
        Me.lbltemptext.TabIndex = 5
        Me.lbltemptext.Text = "Network Simulator Console based"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.TableLayoutPanel3.SetColumnSpan(Me.Label4, 3)
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(200, 40)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Important features at a glance"
        '
        'Panel6
        '
        Me.TableLayoutPanel3.SetColumnSpan(Me.Panel6, 3)
        Me.Panel6.Controls.Add(Me.Btn6)
        Me.Panel6.Controls.Add(Me.Btn5)
        Me.Panel6.Controls.Add(Me.Btn4)
        Me.Panel6.Controls.Add(Me.Btn3)
        Me.Panel6.Controls.Add(Me.Btn2)
        Me.Panel6.Controls.Add(Me.Btn1)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel6.Location = New System.Drawing.Point(3, 303)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(228, 26)
        Me.Panel6.TabIndex = 6
        '
        'Btn6
        '
        Me.Btn6.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Btn6.BackColor = System.Drawing.Color.White
        Me.Btn6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn6.Location = New System.Drawing.Point(129, 4)
        Me.Btn6.Name = "Btn6"
        Me.Btn6.Size = New System.Drawing.Size(19, 13)
        Me.Btn6.TabIndex = 11
        Me.Btn6.UseVisualStyleBackColor = False
        '
        'Btn5
        '
        Me.Btn5.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Btn5.BackColor = System.Drawing.Color.White
        Me.Btn5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn5.Location = New System.Drawing.Point(104, 4)
        Me.Btn5.Name = "Btn5"
        Me.Btn5.Size = New System.Drawing.Size(19, 13)
        Me.Btn5.TabIndex = 10
        Me.Btn5.UseVisualStyleBackColor = False
        '
        'Btn4
        '
        Me.Btn4.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Btn4.BackColor = System.Drawing.Color.White
        Me.Btn4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn4.Location = New System.Drawing.Point(79, 4)
        Me.Btn4.Name = "Btn4"
        Me.Btn4.Size = New System.Drawing.Size(19, 13)
        Me.Btn4.TabIndex = 9
        Me.Btn4.UseVisualStyleBackColor = False
        '
        'Btn3
        '
        Me.Btn3.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Btn3.BackColor = System.Drawing.Color.White
        Me.Btn3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn3.Location = New System.Drawing.Point(54, 4)
        Me.Btn3.Name = "Btn3"
        Me.Btn3.Size = New System.Drawing.Size(19, 13)
        Me.Btn3.TabIndex = 8
        Me.Btn3.UseVisualStyleBackColor = False
        '
        'Btn2
        '
        Me.Btn2.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Btn2.BackColor = System.Drawing.Color.White
        Me.Btn2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn2.Location = New System.Drawing.Point(29, 4)
        Me.Btn2.Name = "Btn2"
        Me.Btn2.Size = New System.Drawing.Size(19, 13)
        Me.Btn2.TabIndex = 7
        Me.Btn2.UseVisualStyleBackColor = False
        '
        'Btn1
        '
        Me.Btn1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Btn1.BackColor = System.Drawing.Color.Green
        Me.Btn1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn1.Location = New System.Drawing.Point(4, 4)
        Me.Btn1.Name = "Btn1"
        Me.Btn1.Size = New System.Drawing.Size(19, 13)
        Me.Btn1.TabIndex = 6
        Me.Btn1.UseVisualStyleBackColor = False
        '
        'Panel5
        '
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.TableLayoutPanel2)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel5.Location = New System.Drawing.Point(535, 113)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(229, 469)
        Me.Panel5.TabIndex = 6
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 1
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.lblmainfeatures, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.lblrecentupdates, 0, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.lblrecentupdates1, 0, 3)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 0, 4)
        Me.TableLayoutPanel2.Controls.Add(Me.lblmainfeatures1, 0, 1)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 5
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 221.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 275.0!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 21.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(227, 467)
        Me.TableLayoutPanel2.TabIndex = 2
        '
        'lblmainfeatures
        '
        Me.lblmainfeatures.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblmainfeatures.AutoSize = True
        Me.lblmainfeatures.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmainfeatures.Location = New System.Drawing.Point(3, 9)
        Me.lblmainfeatures.Name = "lblmainfeatures"
        Me.lblmainfeatures.Size = New System.Drawing.Size(106, 16)
        Me.lblmainfeatures.TabIndex = 0
        Me.lblmainfeatures.Text = "Main Features"
        '
        'lblrecentupdates
        '
        Me.lblrecentupdates.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblrecentupdates.AutoSize = True
        Me.lblrecentupdates.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblrecentupdates.Location = New System.Drawing.Point(3, 265)
        Me.lblrecentupdates.Name = "lblrecentupdates"
        Me.lblrecentupdates.Size = New System.Drawing.Size(120, 16)
        Me.lblrecentupdates.TabIndex = 3
        Me.lblrecentupdates.Text = "Recent Updates"
        '
        'lblrecentupdates1
        '
        Me.lblrecentupdates1.AutoSize = True
        Me.lblrecentupdates1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblrecentupdates1.Location = New System.Drawing.Point(3, 291)
        Me.lblrecentupdates1.Name = "lblrecentupdates1"
        Me.lblrecentupdates1.Size = New System.Drawing.Size(221, 176)
        Me.lblrecentupdates1.TabIndex = 5
        Me.lblrecentupdates1.Text = resources.GetString("lblrecentupdates1.Text")
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 568)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Version 2.1.0"
        Me.Label1.Visible = False
        '
        'lblmainfeatures1
        '
        Me.lblmainfeatures1.AutoSize = True
        Me.lblmainfeatures1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblmainfeatures1.Location = New System.Drawing.Point(3, 35)
        Me.lblmainfeatures1.Name = "lblmainfeatures1"
        Me.lblmainfeatures1.Size = New System.Drawing.Size(216, 80)
        Me.lblmainfeatures1.TabIndex = 4
        Me.lblmainfeatures1.Text = "1. Lab exercises - currently 100+ labs are included for both Console and GUI bas" & _
    "ed." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2.  Lab exercises - Switch simulator for cisco and Juniper are" & _
    " provided" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'popupmenu
        '
        Me.popupmenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnucontents, Me.mnudisclaimer, Me.mnuregister, Me.mnuabt, Me.mnuchecforupdates1})
        Me.popupmenu.Name = "popupmenu"
        Me.popupmenu.Size = New System.Drawing.Size(172, 114)
        '
        'mnucontents
        '
        Me.mnucontents.Name = "mnucontents"
        Me.mnucontents.Size = New System.Drawing.Size(171, 22)
        Me.mnucontents.Text = "Contents"
        '
        'mnudisclaimer
        '
        Me.mnudisclaimer.Name = "mnudisclaimer"
        Me.mnudisclaimer.Size = New System.Drawing.Size(171, 22)
        Me.mnudisclaimer.Text = "Disclaimer"
        '
        'mnuregister
        '
        Me.mnuregister.Name = "mnuregister"
        Me.mnuregister.Size = New System.Drawing.Size(171, 22)
        Me.mnuregister.Text = "Register"
        '
        'mnuabt
        '
        Me.mnuabt.Name = "mnuabt"
        Me.mnuabt.Size = New System.Drawing.Size(171, 22)
        Me.mnuabt.Text = "About"
        '
        'mnuchecforupdates1
        '
        Me.mnuchecforupdates1.Name = "mnuchecforupdates1"
        Me.mnuchecforupdates1.Size = New System.Drawing.Size(171, 22)
        Me.mnuchecforupdates1.Text = "Check for Updates"
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.TableLayoutPanel3.SetColumnSpan(Me.Label5, 3)
        Me.Label5.Font = New System.Drawing.Font("Times New Roman", 9.75!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(3, 367)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(226, 100)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = resources.GetString("Label5.Text")
        '
        'frmciscojunosmain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(767, 609)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmciscojunosmain"
        Me.Text = "Switch Simulator"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel6.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.popupmenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents mnusim As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuciscoswsim As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnujuniperswsim As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuexit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnumanual As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnulabex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuhelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnucont As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnudisc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnureg As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuabout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuguilabex As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuciscoswsimgui As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnujuniperswsimgui As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel4 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents butopennetsimconsole As System.Windows.Forms.Button
    Friend WithEvents butciscoswsimgui As System.Windows.Forms.Button
    Friend WithEvents butjuniperswsimgui As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents butopennetsimgui As System.Windows.Forms.Button
    Friend WithEvents butexit As System.Windows.Forms.Button
    Friend WithEvents buthelp As System.Windows.Forms.Button
    Friend WithEvents butlabexconsolebased As System.Windows.Forms.Button
    Friend WithEvents butlabexguibased As System.Windows.Forms.Button
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents lbltemptext As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Btn6 As System.Windows.Forms.Button
    Friend WithEvents Btn5 As System.Windows.Forms.Button
    Friend WithEvents Btn4 As System.Windows.Forms.Button
    Friend WithEvents Btn3 As System.Windows.Forms.Button
    Friend WithEvents Btn2 As System.Windows.Forms.Button
    Friend WithEvents Btn1 As System.Windows.Forms.Button
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblmainfeatures As System.Windows.Forms.Label
    Friend WithEvents lblrecentupdates As System.Windows.Forms.Label
    Friend WithEvents lblrecentupdates1 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblmainfeatures1 As System.Windows.Forms.Label
    Friend WithEvents popupmenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnucontents As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnudisclaimer As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuregister As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuabt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents mnucheckforupdates As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuchecforupdates1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnubackuplabconf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnurestorelabconf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents butrestorelabconf As System.Windows.Forms.Button
    Friend WithEvents butbackuplabconf As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
