<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmswitchsim
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts as Nothing rather than an empty string, as do the other String fields here, so code
    ''' that reads one before it is assigned must handle Nothing.
    ''' </summary>
    Private cmd_response As String
    Private cmd_status As String
    ''' <summary>
    ''' VB array bounds are inclusive, so (9) gives ten slots, indices 0 to 9. The same holds for
    ''' the other sized arrays here: routvbles(3) has four and top_levelcmds(4) has five.
    ''' </summary>
    Private commands(9) As String
    ''' <summary>
    ''' Integer fields and array slots start at 0.
    ''' </summary>
    Private cmdindex(9) As Integer
    Private cmd_typed_split() As String
    Private cmd_typed_words As Integer
    Private cmd_edit As String
    Private ping_host As Boolean
    ''' <summary>
    ''' New Boolean arrays start with every slot False, and the same holds for blnLeafStmt.
    ''' </summary>
    Private cmd_smae_hier(9) As Boolean
    Private blnLeafStmt(9) As Boolean
    Private routvbles(3) As String
    Private intHierMinInd As Integer
    Private statementpathcheck As Boolean
    Private ping_res_display As Boolean
    Private telnet_res_display As Boolean
    Private des_ip As String
    Private tel_dot_num As Integer
    Private tel_dot_max As Integer
    Private configured As Boolean
    ''' <summary>
    ''' Arrays declared without a size stay Nothing until ReDim, so taking their Length or UBound
    ''' before then throws.
    ''' </summary>
    Private cmds_show() As String

    Private Hlp_CmdMid As Boolean
    Private cmd_help As String
    Private cmdhis_time() As String
    Private cmdhis() As String
    Private blnCommited As Boolean
    ''' <summary>
    ''' A class-level Dim is Private, so these fields have the same access as the Private
    ''' declarations around them.
    ''' </summary>
    Dim config_load As Boolean
    Dim up_config As Boolean
    Dim cmd_banner_backup As String
    Dim from_up As Boolean
    Dim from_down As Boolean
    Dim del_response As Boolean

    Private src_dev As String
    Private ip_next As String
    Private ip_prev As String
    Private ip_current As String
    Private currentip_index As Integer
    Private path_intiindex As Integer
    Private all_paths() As String
    Private all_paths_ind() As String
    Private src_ipaddress() As String
    Private path() As String
    Private used_ip() As String
    Private temp_path() As String
    Private path_exists As Boolean
    Private IpAddress() As String

    Private leaset_path_end As Integer
    Private top_levelcmds(4) As String
    Private strconsoleres1 As String

    ''' <summary>
    ''' These control arrays stay Nothing until ReDim, and a control stored in them appears only
    ''' after it is added to a container's Controls collection.
    ''' </summary>
    Private txtlabsteps() As Label
    Private txtincsteps() As TextBox
    Private lblincsteps() As Label

    ''' <summary>
    ''' Controls and the timers are Nothing until InitializeComponent runs, so nothing may touch
    ''' them before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base Form release its handle even if disposing a component throws.
        Try
            ' components holds the tooltip and both timers, so disposing it stops the timers from
            ' ticking on a closed form.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The disposing flag is passed on unchanged so the base Form makes the same
            ' managed-or-not choice as this override.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmswitchsim))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdsaveconf = New System.Windows.Forms.Button()
        Me.cmdloadconfig = New System.Windows.Forms.Button()
        Me.cmdnetwdgm = New System.Windows.Forms.Button()
        Me.cmdexit = New System.Windows.Forms.Button()
        Me.lblconsole = New System.Windows.Forms.Label()
        Me.tmrTimeDisplay = New System.Windows.Forms.Timer(Me.components)
        Me.tmrPingDisplay = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblnote = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.panelnavbut = New System.Windows.Forms.Panel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbltime = New System.Windows.Forms.Label()
        Me.lbldate = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.txtconsole = New System.Windows.Forms.RichTextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lbllabsteps = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelnavbut.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        'cmdsaveconf
        Me.cmdsaveconf.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdsaveconf.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdsaveconf.Location = New System.Drawing.Point(33, 5)
        Me.cmdsaveconf.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdsaveconf.Name = "cmdsaveconf"
        Me.cmdsaveconf.Size = New System.Drawing.Size(121, 28)
        Me.cmdsaveconf.TabIndex = 3
        Me.cmdsaveconf.Text = "&Save Config"
        Me.ToolTip1.SetToolTip(Me.cmdsaveconf, "Use this option to save the configuration" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "for use at a later stage.")
        Me.cmdsaveconf.UseVisualStyleBackColor = True
        'cmdloadconfig
        Me.cmdloadconfig.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdloadconfig.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdloadconfig.Location = New System.Drawing.Point(234, 5)
        Me.cmdloadconfig.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdloadconfig.Name = "cmdloadconfig"
        Me.cmdloadconfig.Size = New System.Drawing.Size(133, 28)
        Me.cmdloadconfig.TabIndex = 4
        Me.cmdloadconfig.Text = "&Load Config"
        Me.ToolTip1.SetToolTip(Me.cmdloadconfig, "Use this option for loading a" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "previously saved configuration.")
        Me.cmdloadconfig.UseVisualStyleBackColor = True
        'cmdnetwdgm
        Me.cmdnetwdgm.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdnetwdgm.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdnetwdgm.Location = New System.Drawing.Point(481, 5)
        Me.cmdnetwdgm.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdnetwdgm.Name = "cmdnetwdgm"
        Me.cmdnetwdgm.Size = New System.Drawing.Size(133, 28)
        Me.cmdnetwdgm.TabIndex = 5
        Me.cmdnetwdgm.Text = "N/W &Diagram"
        Me.ToolTip1.SetToolTip(Me.cmdnetwdgm, "Displays the network diagram " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "being used.")
        Me.cmdnetwdgm.UseVisualStyleBackColor = True
        'cmdexit
        Me.cmdexit.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdexit.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdexit.Location = New System.Drawing.Point(741, 5)
        Me.cmdexit.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.cmdexit.Name = "cmdexit"
        Me.cmdexit.Size = New System.Drawing.Size(132, 28)
        Me.cmdexit.TabIndex = 7
        Me.cmdexit.Text = "E&xit"
        Me.ToolTip1.SetToolTip(Me.cmdexit, "This will exit JUNOS simulator and " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "return to the parent window.")
        Me.cmdexit.UseVisualStyleBackColor = True
        'lblconsole
        Me.lblconsole.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblconsole.AutoSize = True
        Me.lblconsole.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblconsole.Location = New System.Drawing.Point(165, 6)
        Me.lblconsole.Name = "lblconsole"
        Me.lblconsole.Size = New System.Drawing.Size(55, 16)
        Me.lblconsole.TabIndex = 0
        Me.lblconsole.Text = "Console"
        Me.ToolTip1.SetToolTip(Me.lblconsole, " ")
        'TableLayoutPanel1
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.lblnote, 0, 6)
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.panelnavbut, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.ProgressBar1, 0, 4)
        Me.TableLayoutPanel1.Controls.Add(Me.txtconsole, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.Panel2, 0, 5)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 7
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 49.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 35.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 65.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(941, 617)
        Me.TableLayoutPanel1.TabIndex = 1
        'lblnote
        Me.lblnote.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblnote.AutoSize = True
        Me.lblnote.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblnote.Location = New System.Drawing.Point(3, 600)
        Me.lblnote.Name = "lblnote"
        Me.lblnote.Size = New System.Drawing.Size(490, 14)
        Me.lblnote.TabIndex = 10
        Me.lblnote.Text = "Note: Commands like Configure,commit and exit may or may not be considered in the" & _
    " progressbar"
        'PictureBox1
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 4)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(935, 102)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        'panelnavbut
        Me.panelnavbut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelnavbut.Controls.Add(Me.TableLayoutPanel2)
        Me.panelnavbut.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelnavbut.Location = New System.Drawing.Point(3, 114)
        Me.panelnavbut.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.panelnavbut.Name = "panelnavbut"
        Me.panelnavbut.Size = New System.Drawing.Size(935, 41)
        Me.panelnavbut.TabIndex = 2
        'TableLayoutPanel2
        Me.TableLayoutPanel2.ColumnCount = 4
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.25723!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 24.22294!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28.93891!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 26.79528!))
        Me.TableLayoutPanel2.Controls.Add(Me.cmdsaveconf, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdloadconfig, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdnetwdgm, 2, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.cmdexit, 3, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(933, 39)
        Me.TableLayoutPanel2.TabIndex = 0
        'Panel1
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lbltime)
        Me.Panel1.Controls.Add(Me.lbldate)
        Me.Panel1.Controls.Add(Me.lblconsole)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 163)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(935, 27)
        Me.Panel1.TabIndex = 3
        'lbltime
        Me.lbltime.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbltime.AutoSize = True
        Me.lbltime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltime.Location = New System.Drawing.Point(731, 6)
        Me.lbltime.Name = "lbltime"
        Me.lbltime.Size = New System.Drawing.Size(33, 16)
        Me.lbltime.TabIndex = 0
        Me.lbltime.Text = "time"
        'lbldate
        Me.lbldate.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lbldate.AutoSize = True
        Me.lbldate.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldate.Location = New System.Drawing.Point(489, 6)
        Me.lbldate.Name = "lbldate"
        Me.lbldate.Size = New System.Drawing.Size(35, 16)
        Me.lbldate.TabIndex = 0
        Me.lbldate.Text = "date"
        'ProgressBar1
        Me.ProgressBar1.Location = New System.Drawing.Point(3, 516)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(131, 12)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 3
        'txtconsole
        Me.txtconsole.AcceptsTab = True
        Me.txtconsole.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtconsole.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtconsole.Location = New System.Drawing.Point(3, 197)
        Me.txtconsole.Name = "txtconsole"
        Me.txtconsole.Size = New System.Drawing.Size(935, 312)
        Me.txtconsole.TabIndex = 5
        Me.txtconsole.Text = ""
        Me.txtconsole.WordWrap = False
        'Panel2
        Me.Panel2.AutoScroll = True
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.lbllabsteps)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Panel2.Location = New System.Drawing.Point(3, 535)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(935, 59)
        Me.Panel2.TabIndex = 9
        'lbllabsteps
        Me.lbllabsteps.AutoSize = True
        Me.lbllabsteps.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbllabsteps.Location = New System.Drawing.Point(3, 9)
        Me.lbllabsteps.Name = "lbllabsteps"
        Me.lbllabsteps.Size = New System.Drawing.Size(117, 16)
        Me.lbllabsteps.TabIndex = 7
        Me.lbllabsteps.Text = "Lab Progress Bar :"
        'frmswitchsim
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(941, 617)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmswitchsim"
        Me.Text = "Juniper Switch Simulator"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelnavbut.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Created inside components in InitializeComponent, so it is disposed along with the form.
    ''' </summary>
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' WithEvents lets handlers attach through Handles clauses, so renaming a field here breaks
    ''' those clauses.
    ''' </summary>
    Friend WithEvents tmrTimeDisplay As System.Windows.Forms.Timer
    ''' <summary>
    ''' InitializeComponent sets neither Interval nor Enabled on either timer, so both keep the
    ''' WinForms defaults of disabled and 100 ms until other code changes them.
    ''' </summary>
    Friend WithEvents tmrPingDisplay As System.Windows.Forms.Timer
    ''' <summary>
    ''' Of its seven rows, only row 3, which holds txtconsole, is sized by percent; the fixed rows
    ''' take 110+49+35+20+65+20 = 299 pixels, leaving 318 of the 617-pixel client height for the
    ''' console.
    ''' </summary>
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents panelnavbut As System.Windows.Forms.Panel
    ''' <summary>
    ''' Each button is anchored None, so it stays centred in its percent-width column when the form
    ''' is resized.
    ''' </summary>
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdsaveconf As System.Windows.Forms.Button
    Friend WithEvents cmdloadconfig As System.Windows.Forms.Button
    Friend WithEvents cmdnetwdgm As System.Windows.Forms.Button
    Friend WithEvents cmdexit As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Shows the literal text "time" until it is replaced, just as lbldate shows "date".
    ''' </summary>
    Friend WithEvents lbltime As System.Windows.Forms.Label
    Friend WithEvents lbldate As System.Windows.Forms.Label
    Friend WithEvents lblconsole As System.Windows.Forms.Label
    ''' <summary>
    ''' Neither docked nor anchored beyond the default, so it keeps its fixed 131x12 size, and its
    ''' range keeps the default 0 to 100 because nothing here sets Minimum or Maximum.
    ''' </summary>
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' AcceptsTab makes Tab insert into the console instead of moving focus, and WordWrap False
    ''' keeps long lines on one row.
    ''' </summary>
    Friend WithEvents txtconsole As System.Windows.Forms.RichTextBox
    Friend WithEvents lblnote As System.Windows.Forms.Label
    ''' <summary>
    ''' AutoScroll lets content taller than the 65-pixel row scroll rather than being clipped.
    ''' </summary>
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lbllabsteps As System.Windows.Forms.Label

End Class
