<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmeditdynamicrouting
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
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmeditdynamicrouting))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chkenrip = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.dgripinterfacelist = New System.Windows.Forms.DataGridView()
        Me.colinterface = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colinterfacepassive = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.butripdelete = New System.Windows.Forms.Button()
        Me.butripadd = New System.Windows.Forms.Button()
        Me.grpnetworklist = New System.Windows.Forms.GroupBox()
        Me.txtripnetwork = New System.Windows.Forms.TextBox()
        Me.rdoripdefault = New System.Windows.Forms.RadioButton()
        Me.rdoripvers2 = New System.Windows.Forms.RadioButton()
        Me.rdoripvers1 = New System.Windows.Forms.RadioButton()
        Me.lblripvers = New System.Windows.Forms.Label()
        Me.butcancel = New System.Windows.Forms.Button()
        Me.butok = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgripinterfacelist, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpnetworklist.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TabControl1.Location = New System.Drawing.Point(5, 4)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(511, 428)
        Me.TabControl1.TabIndex = 2
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.chkenrip)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(503, 399)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "RIP"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'chkenrip
        '
        Me.chkenrip.AutoSize = True
        Me.chkenrip.Location = New System.Drawing.Point(45, 13)
        Me.chkenrip.Name = "chkenrip"
        Me.chkenrip.Size = New System.Drawing.Size(95, 20)
        Me.chkenrip.TabIndex = 1
        Me.chkenrip.Text = "Enable RIP"
        Me.chkenrip.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.dgripinterfacelist)
        Me.GroupBox1.Controls.Add(Me.butripdelete)
        Me.GroupBox1.Controls.Add(Me.butripadd)
        Me.GroupBox1.Controls.Add(Me.grpnetworklist)
        Me.GroupBox1.Controls.Add(Me.rdoripdefault)
        Me.GroupBox1.Controls.Add(Me.rdoripvers2)
        Me.GroupBox1.Controls.Add(Me.rdoripvers1)
        Me.GroupBox1.Controls.Add(Me.lblripvers)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 14)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(487, 380)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'dgripinterfacelist
        '
        Me.dgripinterfacelist.AllowUserToAddRows = False
        Me.dgripinterfacelist.AllowUserToDeleteRows = False
        Me.dgripinterfacelist.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgripinterfacelist.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgripinterfacelist.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colinterface, Me.colinterfacepassive})
        Me.dgripinterfacelist.Location = New System.Drawing.Point(18, 232)
        Me.dgripinterfacelist.Name = "dgripinterfacelist"
        Me.dgripinterfacelist.ReadOnly = True
        Me.dgripinterfacelist.Size = New System.Drawing.Size(435, 133)
        Me.dgripinterfacelist.TabIndex = 7
        '
        'colinterface
        '
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.colinterface.DefaultCellStyle = DataGridViewCellStyle2
        Me.colinterface.HeaderText = "Available Interface List"
        Me.colinterface.Name = "colinterface"
        Me.colinterface.ReadOnly = True
        Me.colinterface.Width = 175
        '
        'colinterfacepassive
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.NullValue = False
        Me.colinterfacepassive.DefaultCellStyle = DataGridViewCellStyle3
        Me.colinterfacepassive.HeaderText = "Make the Interface Passive"
        Me.colinterfacepassive.Name = "colinterfacepassive"
        Me.colinterfacepassive.ReadOnly = True
        Me.colinterfacepassive.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colinterfacepassive.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colinterfacepassive.Width = 200
        '
        'butripdelete
        '
        Me.butripdelete.Location = New System.Drawing.Point(386, 114)
        Me.butripdelete.Name = "butripdelete"
        Me.butripdelete.Size = New System.Drawing.Size(78, 30)
        Me.butripdelete.TabIndex = 6
        Me.butripdelete.Text = "Delete"
        Me.butripdelete.UseVisualStyleBackColor = True
        '
        'butripadd
        '
        Me.butripadd.Location = New System.Drawing.Point(386, 78)
        Me.butripadd.Name = "butripadd"
        Me.butripadd.Size = New System.Drawing.Size(78, 30)
        Me.butripadd.TabIndex = 5
        Me.butripadd.Text = "Add"
        Me.butripadd.UseVisualStyleBackColor = True
        '
        'grpnetworklist
        '
        Me.grpnetworklist.Controls.Add(Me.txtripnetwork)
        Me.grpnetworklist.Location = New System.Drawing.Point(20, 70)
        Me.grpnetworklist.Name = "grpnetworklist"
        Me.grpnetworklist.Size = New System.Drawing.Size(356, 149)
        Me.grpnetworklist.TabIndex = 4
        Me.grpnetworklist.TabStop = False
        Me.grpnetworklist.Text = "IP Network List"
        '
        'txtripnetwork
        '
        Me.txtripnetwork.BackColor = System.Drawing.SystemColors.Window
        Me.txtripnetwork.Location = New System.Drawing.Point(16, 29)
        Me.txtripnetwork.Multiline = True
        Me.txtripnetwork.Name = "txtripnetwork"
        Me.txtripnetwork.ReadOnly = True
        Me.txtripnetwork.Size = New System.Drawing.Size(323, 101)
        Me.txtripnetwork.TabIndex = 0
        '
        'rdoripdefault
        '
        Me.rdoripdefault.AutoSize = True
        Me.rdoripdefault.Checked = True
        Me.rdoripdefault.Location = New System.Drawing.Point(116, 30)
        Me.rdoripdefault.Name = "rdoripdefault"
        Me.rdoripdefault.Size = New System.Drawing.Size(68, 20)
        Me.rdoripdefault.TabIndex = 3
        Me.rdoripdefault.TabStop = True
        Me.rdoripdefault.Text = "Default"
        Me.rdoripdefault.UseVisualStyleBackColor = True
        '
        'rdoripvers2
        '
        Me.rdoripvers2.AutoSize = True
        Me.rdoripvers2.Location = New System.Drawing.Point(199, 30)
        Me.rdoripvers2.Name = "rdoripvers2"
        Me.rdoripvers2.Size = New System.Drawing.Size(79, 20)
        Me.rdoripvers2.TabIndex = 2
        Me.rdoripvers2.Text = "Version2"
        Me.rdoripvers2.UseVisualStyleBackColor = True
        '
        'rdoripvers1
        '
        Me.rdoripvers1.AutoSize = True
        Me.rdoripvers1.Location = New System.Drawing.Point(284, 30)
        Me.rdoripvers1.Name = "rdoripvers1"
        Me.rdoripvers1.Size = New System.Drawing.Size(79, 20)
        Me.rdoripvers1.TabIndex = 1
        Me.rdoripvers1.Text = "Version1"
        Me.rdoripvers1.UseVisualStyleBackColor = True
        Me.rdoripvers1.Visible = False
        '
        'lblripvers
        '
        Me.lblripvers.AutoSize = True
        Me.lblripvers.Location = New System.Drawing.Point(21, 30)
        Me.lblripvers.Name = "lblripvers"
        Me.lblripvers.Size = New System.Drawing.Size(79, 16)
        Me.lblripvers.TabIndex = 0
        Me.lblripvers.Text = "RIP Version"
        '
        'butcancel
        '
        Me.butcancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butcancel.Location = New System.Drawing.Point(435, 442)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(78, 24)
        Me.butcancel.TabIndex = 5
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'butok
        '
        Me.butok.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butok.Location = New System.Drawing.Point(351, 442)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(78, 24)
        Me.butok.TabIndex = 4
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'frmeditdynamicrouting
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(520, 478)
        Me.Controls.Add(Me.butcancel)
        Me.Controls.Add(Me.butok)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmeditdynamicrouting"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit IP Dynamic Routing"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.dgripinterfacelist, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpnetworklist.ResumeLayout(False)
        Me.grpnetworklist.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents chkenrip As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents dgripinterfacelist As System.Windows.Forms.DataGridView
    Friend WithEvents colinterface As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colinterfacepassive As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents butripdelete As System.Windows.Forms.Button
    Friend WithEvents butripadd As System.Windows.Forms.Button
    Friend WithEvents grpnetworklist As System.Windows.Forms.GroupBox
    Friend WithEvents txtripnetwork As System.Windows.Forms.TextBox
    Friend WithEvents rdoripdefault As System.Windows.Forms.RadioButton
    Friend WithEvents rdoripvers2 As System.Windows.Forms.RadioButton
    Friend WithEvents rdoripvers1 As System.Windows.Forms.RadioButton
    Friend WithEvents lblripvers As System.Windows.Forms.Label
    Friend WithEvents butcancel As System.Windows.Forms.Button
    Friend WithEvents butok As System.Windows.Forms.Button
End Class
