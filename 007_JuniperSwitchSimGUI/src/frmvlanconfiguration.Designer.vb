<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmvlanconfiguration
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmvlanconfiguration))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.General = New System.Windows.Forms.TabPage()
        Me.butdelete = New System.Windows.Forms.Button()
        Me.butadd = New System.Windows.Forms.Button()
        Me.dgvlandet = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.txtvlanid = New System.Windows.Forms.TextBox()
        Me.lblvlanid = New System.Windows.Forms.Label()
        Me.txtvlanname = New System.Windows.Forms.TextBox()
        Me.lblvlanname = New System.Windows.Forms.Label()
        Me.Ports = New System.Windows.Forms.TabPage()
        Me.txtmactableagingtime = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboportmode = New System.Windows.Forms.ComboBox()
        Me.cbovlanmember = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkethernetswitching = New System.Windows.Forms.CheckBox()
        Me.cbointerfaceport = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.IPAddress = New System.Windows.Forms.TabPage()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbovlanmember1 = New System.Windows.Forms.ComboBox()
        Me.cbovlanunit1 = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtprefix = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblipv4addandprefix = New System.Windows.Forms.Label()
        Me.grpstartipadd = New System.Windows.Forms.GroupBox()
        Me.txtipadd4 = New System.Windows.Forms.TextBox()
        Me.txtipadd1 = New System.Windows.Forms.TextBox()
        Me.lblstartipadd3 = New System.Windows.Forms.Label()
        Me.lblstartipadd1 = New System.Windows.Forms.Label()
        Me.txtipadd3 = New System.Windows.Forms.TextBox()
        Me.txtipadd2 = New System.Windows.Forms.TextBox()
        Me.lblstartipadd2 = New System.Windows.Forms.Label()
        Me.cbovlanunit = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.butcancel = New System.Windows.Forms.Button()
        Me.butok = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.General.SuspendLayout()
        CType(Me.dgvlandet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Ports.SuspendLayout()
        Me.IPAddress.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpstartipadd.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.General)
        Me.TabControl1.Controls.Add(Me.Ports)
        Me.TabControl1.Controls.Add(Me.IPAddress)
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(523, 325)
        Me.TabControl1.TabIndex = 1
        '
        'General
        '
        Me.General.Controls.Add(Me.butdelete)
        Me.General.Controls.Add(Me.butadd)
        Me.General.Controls.Add(Me.dgvlandet)
        Me.General.Controls.Add(Me.txtvlanid)
        Me.General.Controls.Add(Me.lblvlanid)
        Me.General.Controls.Add(Me.txtvlanname)
        Me.General.Controls.Add(Me.lblvlanname)
        Me.General.Location = New System.Drawing.Point(4, 25)
        Me.General.Name = "General"
        Me.General.Padding = New System.Windows.Forms.Padding(3)
        Me.General.Size = New System.Drawing.Size(515, 296)
        Me.General.TabIndex = 0
        Me.General.Text = "General"
        Me.General.UseVisualStyleBackColor = True
        '
        'butdelete
        '
        Me.butdelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butdelete.Location = New System.Drawing.Point(428, 165)
        Me.butdelete.Name = "butdelete"
        Me.butdelete.Size = New System.Drawing.Size(73, 31)
        Me.butdelete.TabIndex = 12
        Me.butdelete.Text = "Delete"
        Me.butdelete.UseVisualStyleBackColor = True
        '
        'butadd
        '
        Me.butadd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butadd.Location = New System.Drawing.Point(349, 165)
        Me.butadd.Name = "butadd"
        Me.butadd.Size = New System.Drawing.Size(73, 31)
        Me.butadd.TabIndex = 11
        Me.butadd.Text = "Add"
        Me.butadd.UseVisualStyleBackColor = True
        '
        'dgvlandet
        '
        Me.dgvlandet.AllowUserToAddRows = False
        Me.dgvlandet.AllowUserToDeleteRows = False
        Me.dgvlandet.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgvlandet.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvlandet.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvlandet.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgvlandet.Location = New System.Drawing.Point(34, 109)
        Me.dgvlandet.Name = "dgvlandet"
        Me.dgvlandet.ReadOnly = True
        Me.dgvlandet.Size = New System.Drawing.Size(309, 127)
        Me.dgvlandet.TabIndex = 4
        '
        'Column1
        '
        Me.Column1.HeaderText = "VLAN-ID"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 130
        '
        'Column2
        '
        Me.Column2.HeaderText = "VLAN-Name"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Width = 125
        '
        'txtvlanid
        '
        Me.txtvlanid.Location = New System.Drawing.Point(135, 61)
        Me.txtvlanid.Name = "txtvlanid"
        Me.txtvlanid.Size = New System.Drawing.Size(199, 22)
        Me.txtvlanid.TabIndex = 3
        '
        'lblvlanid
        '
        Me.lblvlanid.AutoSize = True
        Me.lblvlanid.Location = New System.Drawing.Point(31, 62)
        Me.lblvlanid.Name = "lblvlanid"
        Me.lblvlanid.Size = New System.Drawing.Size(65, 16)
        Me.lblvlanid.TabIndex = 2
        Me.lblvlanid.Text = "VLAN ID :"
        '
        'txtvlanname
        '
        Me.txtvlanname.Location = New System.Drawing.Point(135, 23)
        Me.txtvlanname.Name = "txtvlanname"
        Me.txtvlanname.Size = New System.Drawing.Size(199, 22)
        Me.txtvlanname.TabIndex = 1
        '
        'lblvlanname
        '
        Me.lblvlanname.AutoSize = True
        Me.lblvlanname.Location = New System.Drawing.Point(31, 25)
        Me.lblvlanname.Name = "lblvlanname"
        Me.lblvlanname.Size = New System.Drawing.Size(89, 16)
        Me.lblvlanname.TabIndex = 0
        Me.lblvlanname.Text = "VLAN Name :"
        '
        'Ports
        '
        Me.Ports.Controls.Add(Me.txtmactableagingtime)
        Me.Ports.Controls.Add(Me.Label8)
        Me.Ports.Controls.Add(Me.Label3)
        Me.Ports.Controls.Add(Me.cboportmode)
        Me.Ports.Controls.Add(Me.cbovlanmember)
        Me.Ports.Controls.Add(Me.Label2)
        Me.Ports.Controls.Add(Me.chkethernetswitching)
        Me.Ports.Controls.Add(Me.cbointerfaceport)
        Me.Ports.Controls.Add(Me.Label1)
        Me.Ports.Location = New System.Drawing.Point(4, 25)
        Me.Ports.Name = "Ports"
        Me.Ports.Padding = New System.Windows.Forms.Padding(3)
        Me.Ports.Size = New System.Drawing.Size(515, 296)
        Me.Ports.TabIndex = 1
        Me.Ports.Text = "Ports"
        Me.Ports.UseVisualStyleBackColor = True
        '
        'txtmactableagingtime
        '
        Me.txtmactableagingtime.Location = New System.Drawing.Point(231, 169)
        Me.txtmactableagingtime.Name = "txtmactableagingtime"
        Me.txtmactableagingtime.Size = New System.Drawing.Size(150, 22)
        Me.txtmactableagingtime.TabIndex = 8
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(59, 172)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(154, 16)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "MAC Table Aging Time :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(59, 139)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Port Mode :"
        '
        'cboportmode
        '
        Me.cboportmode.FormattingEnabled = True
        Me.cboportmode.Items.AddRange(New Object() {"access", "trunk"})
        Me.cboportmode.Location = New System.Drawing.Point(231, 131)
        Me.cboportmode.Name = "cboportmode"
        Me.cboportmode.Size = New System.Drawing.Size(150, 24)
        Me.cboportmode.TabIndex = 5
        '
        'cbovlanmember
        '
        Me.cbovlanmember.FormattingEnabled = True
        Me.cbovlanmember.Location = New System.Drawing.Point(231, 97)
        Me.cbovlanmember.Name = "cbovlanmember"
        Me.cbovlanmember.Size = New System.Drawing.Size(150, 24)
        Me.cbovlanmember.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(59, 100)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "VLAN Member :"
        '
        'chkethernetswitching
        '
        Me.chkethernetswitching.AutoSize = True
        Me.chkethernetswitching.Checked = True
        Me.chkethernetswitching.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkethernetswitching.Location = New System.Drawing.Point(62, 19)
        Me.chkethernetswitching.Name = "chkethernetswitching"
        Me.chkethernetswitching.Size = New System.Drawing.Size(136, 20)
        Me.chkethernetswitching.TabIndex = 2
        Me.chkethernetswitching.Text = "Ethernet-Switching"
        Me.chkethernetswitching.UseVisualStyleBackColor = True
        '
        'cbointerfaceport
        '
        Me.cbointerfaceport.FormattingEnabled = True
        Me.cbointerfaceport.Location = New System.Drawing.Point(231, 61)
        Me.cbointerfaceport.Name = "cbointerfaceport"
        Me.cbointerfaceport.Size = New System.Drawing.Size(150, 24)
        Me.cbointerfaceport.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(59, 61)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(92, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Interface Port :"
        '
        'IPAddress
        '
        Me.IPAddress.Controls.Add(Me.GroupBox1)
        Me.IPAddress.Controls.Add(Me.txtprefix)
        Me.IPAddress.Controls.Add(Me.Label5)
        Me.IPAddress.Controls.Add(Me.lblipv4addandprefix)
        Me.IPAddress.Controls.Add(Me.grpstartipadd)
        Me.IPAddress.Controls.Add(Me.cbovlanunit)
        Me.IPAddress.Controls.Add(Me.Label4)
        Me.IPAddress.Location = New System.Drawing.Point(4, 25)
        Me.IPAddress.Name = "IPAddress"
        Me.IPAddress.Padding = New System.Windows.Forms.Padding(3)
        Me.IPAddress.Size = New System.Drawing.Size(515, 296)
        Me.IPAddress.TabIndex = 2
        Me.IPAddress.Text = "IP Address"
        Me.IPAddress.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.cbovlanmember1)
        Me.GroupBox1.Controls.Add(Me.cbovlanunit1)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(39, 104)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(421, 154)
        Me.GroupBox1.TabIndex = 12
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "l3-interface Configuration"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(81, 65)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(102, 16)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "VLAN Member :"
        '
        'cbovlanmember1
        '
        Me.cbovlanmember1.FormattingEnabled = True
        Me.cbovlanmember1.Location = New System.Drawing.Point(208, 58)
        Me.cbovlanmember1.Name = "cbovlanmember1"
        Me.cbovlanmember1.Size = New System.Drawing.Size(137, 24)
        Me.cbovlanmember1.TabIndex = 3
        '
        'cbovlanunit1
        '
        Me.cbovlanunit1.FormattingEnabled = True
        Me.cbovlanunit1.Location = New System.Drawing.Point(208, 28)
        Me.cbovlanunit1.Name = "cbovlanunit1"
        Me.cbovlanunit1.Size = New System.Drawing.Size(137, 24)
        Me.cbovlanunit1.TabIndex = 2
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(81, 35)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(75, 16)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "VLAN Unit :"
        '
        'txtprefix
        '
        Me.txtprefix.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtprefix.Location = New System.Drawing.Point(429, 61)
        Me.txtprefix.Name = "txtprefix"
        Me.txtprefix.Size = New System.Drawing.Size(31, 22)
        Me.txtprefix.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(411, 64)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(12, 16)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "/"
        '
        'lblipv4addandprefix
        '
        Me.lblipv4addandprefix.AutoSize = True
        Me.lblipv4addandprefix.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblipv4addandprefix.Location = New System.Drawing.Point(36, 64)
        Me.lblipv4addandprefix.Name = "lblipv4addandprefix"
        Me.lblipv4addandprefix.Size = New System.Drawing.Size(186, 16)
        Me.lblipv4addandprefix.TabIndex = 4
        Me.lblipv4addandprefix.Text = "IPv4 Addresses and Prefixes :"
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
        Me.grpstartipadd.Location = New System.Drawing.Point(239, 53)
        Me.grpstartipadd.Margin = New System.Windows.Forms.Padding(4)
        Me.grpstartipadd.Name = "grpstartipadd"
        Me.grpstartipadd.Padding = New System.Windows.Forms.Padding(4)
        Me.grpstartipadd.Size = New System.Drawing.Size(165, 32)
        Me.grpstartipadd.TabIndex = 3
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
        'cbovlanunit
        '
        Me.cbovlanunit.FormattingEnabled = True
        Me.cbovlanunit.Location = New System.Drawing.Point(239, 22)
        Me.cbovlanunit.Name = "cbovlanunit"
        Me.cbovlanunit.Size = New System.Drawing.Size(99, 24)
        Me.cbovlanunit.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(36, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(75, 16)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "VLAN Unit :"
        '
        'butcancel
        '
        Me.butcancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butcancel.Location = New System.Drawing.Point(460, 343)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(73, 31)
        Me.butcancel.TabIndex = 13
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'butok
        '
        Me.butok.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butok.Location = New System.Drawing.Point(381, 343)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(73, 31)
        Me.butok.TabIndex = 12
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'frmvlanconfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(552, 395)
        Me.Controls.Add(Me.butcancel)
        Me.Controls.Add(Me.butok)
        Me.Controls.Add(Me.TabControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmvlanconfiguration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add VLAN"
        Me.TabControl1.ResumeLayout(False)
        Me.General.ResumeLayout(False)
        Me.General.PerformLayout()
        CType(Me.dgvlandet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Ports.ResumeLayout(False)
        Me.Ports.PerformLayout()
        Me.IPAddress.ResumeLayout(False)
        Me.IPAddress.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpstartipadd.ResumeLayout(False)
        Me.grpstartipadd.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents General As System.Windows.Forms.TabPage
    Friend WithEvents butdelete As System.Windows.Forms.Button
    Friend WithEvents butadd As System.Windows.Forms.Button
    Friend WithEvents dgvlandet As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txtvlanid As System.Windows.Forms.TextBox
    Friend WithEvents lblvlanid As System.Windows.Forms.Label
    Friend WithEvents txtvlanname As System.Windows.Forms.TextBox
    Friend WithEvents lblvlanname As System.Windows.Forms.Label
    Friend WithEvents Ports As System.Windows.Forms.TabPage
    Friend WithEvents txtmactableagingtime As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboportmode As System.Windows.Forms.ComboBox
    Friend WithEvents cbovlanmember As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkethernetswitching As System.Windows.Forms.CheckBox
    Friend WithEvents cbointerfaceport As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents IPAddress As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbovlanmember1 As System.Windows.Forms.ComboBox
    Friend WithEvents cbovlanunit1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtprefix As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblipv4addandprefix As System.Windows.Forms.Label
    Friend WithEvents grpstartipadd As System.Windows.Forms.GroupBox
    Friend WithEvents txtipadd4 As System.Windows.Forms.TextBox
    Friend WithEvents txtipadd1 As System.Windows.Forms.TextBox
    Friend WithEvents lblstartipadd3 As System.Windows.Forms.Label
    Friend WithEvents lblstartipadd1 As System.Windows.Forms.Label
    Friend WithEvents txtipadd3 As System.Windows.Forms.TextBox
    Friend WithEvents txtipadd2 As System.Windows.Forms.TextBox
    Friend WithEvents lblstartipadd2 As System.Windows.Forms.Label
    Friend WithEvents cbovlanunit As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents butcancel As System.Windows.Forms.Button
    Friend WithEvents butok As System.Windows.Forms.Button
End Class
