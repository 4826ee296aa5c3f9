<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VstpConfigurationForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VstpConfigurationForm))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.butok = New System.Windows.Forms.Button()
        Me.butcancel = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.grpintsel = New System.Windows.Forms.GroupBox()
        Me.rdoallinterface = New System.Windows.Forms.RadioButton()
        Me.rdoselinterface = New System.Windows.Forms.RadioButton()
        Me.cboselinterface = New System.Windows.Forms.ComboBox()
        Me.chknorootport = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtportpriority = New System.Windows.Forms.TextBox()
        Me.chkdisinterface = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.cbobpduaction = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cbostpmode = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtcost = New System.Windows.Forms.TextBox()
        Me.grpvlansel = New System.Windows.Forms.GroupBox()
        Me.rdoallvlan = New System.Windows.Forms.RadioButton()
        Me.cboselvlan = New System.Windows.Forms.ComboBox()
        Me.rdoselvlan = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtbridgepriority = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtmaxage = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txthellotime = New System.Windows.Forms.TextBox()
        Me.txtforwarddelay = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpintsel.SuspendLayout()
        Me.grpvlansel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.butok)
        Me.Panel1.Controls.Add(Me.butcancel)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.grpvlansel)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.txtbridgepriority)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtmaxage)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.txthellotime)
        Me.Panel1.Controls.Add(Me.txtforwarddelay)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Location = New System.Drawing.Point(20, 12)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(555, 485)
        Me.Panel1.TabIndex = 1
        '
        'butok
        '
        Me.butok.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butok.Location = New System.Drawing.Point(405, 444)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(62, 28)
        Me.butok.TabIndex = 19
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'butcancel
        '
        Me.butcancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butcancel.Location = New System.Drawing.Point(473, 445)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(62, 27)
        Me.butcancel.TabIndex = 20
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.grpintsel)
        Me.GroupBox1.Controls.Add(Me.chknorootport)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtportpriority)
        Me.GroupBox1.Controls.Add(Me.chkdisinterface)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.cbobpduaction)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.cbostpmode)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.txtcost)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(21, 215)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(358, 257)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Interface Port Configuration"
        '
        'grpintsel
        '
        Me.grpintsel.Controls.Add(Me.rdoallinterface)
        Me.grpintsel.Controls.Add(Me.rdoselinterface)
        Me.grpintsel.Controls.Add(Me.cboselinterface)
        Me.grpintsel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpintsel.Location = New System.Drawing.Point(18, 22)
        Me.grpintsel.Name = "grpintsel"
        Me.grpintsel.Size = New System.Drawing.Size(332, 67)
        Me.grpintsel.TabIndex = 31
        Me.grpintsel.TabStop = False
        Me.grpintsel.Text = "Interface Selection"
        '
        'rdoallinterface
        '
        Me.rdoallinterface.AutoSize = True
        Me.rdoallinterface.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoallinterface.Location = New System.Drawing.Point(17, 19)
        Me.rdoallinterface.Name = "rdoallinterface"
        Me.rdoallinterface.Size = New System.Drawing.Size(44, 20)
        Me.rdoallinterface.TabIndex = 0
        Me.rdoallinterface.TabStop = True
        Me.rdoallinterface.Text = "All "
        Me.rdoallinterface.UseVisualStyleBackColor = True
        '
        'rdoselinterface
        '
        Me.rdoselinterface.AutoSize = True
        Me.rdoselinterface.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoselinterface.Location = New System.Drawing.Point(17, 42)
        Me.rdoselinterface.Name = "rdoselinterface"
        Me.rdoselinterface.Size = New System.Drawing.Size(118, 20)
        Me.rdoselinterface.TabIndex = 1
        Me.rdoselinterface.TabStop = True
        Me.rdoselinterface.Text = "Select Interface"
        Me.rdoselinterface.UseVisualStyleBackColor = True
        '
        'cboselinterface
        '
        Me.cboselinterface.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboselinterface.FormattingEnabled = True
        Me.cboselinterface.Location = New System.Drawing.Point(166, 37)
        Me.cboselinterface.Name = "cboselinterface"
        Me.cboselinterface.Size = New System.Drawing.Size(153, 24)
        Me.cboselinterface.TabIndex = 21
        '
        'chknorootport
        '
        Me.chknorootport.AutoSize = True
        Me.chknorootport.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chknorootport.Location = New System.Drawing.Point(23, 234)
        Me.chknorootport.Name = "chknorootport"
        Me.chknorootport.Size = New System.Drawing.Size(99, 20)
        Me.chknorootport.TabIndex = 32
        Me.chknorootport.Text = "No-root-port"
        Me.chknorootport.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(24, 188)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(82, 16)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = "Port Priority :"
        '
        'txtportpriority
        '
        Me.txtportpriority.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtportpriority.Location = New System.Drawing.Point(184, 186)
        Me.txtportpriority.Name = "txtportpriority"
        Me.txtportpriority.Size = New System.Drawing.Size(156, 22)
        Me.txtportpriority.TabIndex = 34
        '
        'chkdisinterface
        '
        Me.chkdisinterface.AutoSize = True
        Me.chkdisinterface.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkdisinterface.Location = New System.Drawing.Point(23, 212)
        Me.chkdisinterface.Name = "chkdisinterface"
        Me.chkdisinterface.Size = New System.Drawing.Size(128, 20)
        Me.chkdisinterface.TabIndex = 29
        Me.chkdisinterface.Text = "Disable Interface"
        Me.chkdisinterface.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(20, 98)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(133, 16)
        Me.Label7.TabIndex = 23
        Me.Label7.Text = "Bpdu-timeout-action :"
        '
        'cbobpduaction
        '
        Me.cbobpduaction.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbobpduaction.FormattingEnabled = True
        Me.cbobpduaction.Items.AddRange(New Object() {"block", "log"})
        Me.cbobpduaction.Location = New System.Drawing.Point(184, 98)
        Me.cbobpduaction.Name = "cbobpduaction"
        Me.cbobpduaction.Size = New System.Drawing.Size(153, 24)
        Me.cbobpduaction.TabIndex = 24
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(24, 132)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 16)
        Me.Label8.TabIndex = 26
        Me.Label8.Text = "Mode :"
        '
        'cbostpmode
        '
        Me.cbostpmode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbostpmode.FormattingEnabled = True
        Me.cbostpmode.Items.AddRange(New Object() {"point-to-point", "shared"})
        Me.cbostpmode.Location = New System.Drawing.Point(184, 129)
        Me.cbostpmode.Name = "cbostpmode"
        Me.cbostpmode.Size = New System.Drawing.Size(153, 24)
        Me.cbostpmode.TabIndex = 25
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(24, 161)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(41, 16)
        Me.Label9.TabIndex = 27
        Me.Label9.Text = "Cost :"
        '
        'txtcost
        '
        Me.txtcost.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtcost.Location = New System.Drawing.Point(184, 159)
        Me.txtcost.Name = "txtcost"
        Me.txtcost.Size = New System.Drawing.Size(156, 22)
        Me.txtcost.TabIndex = 28
        '
        'grpvlansel
        '
        Me.grpvlansel.Controls.Add(Me.rdoallvlan)
        Me.grpvlansel.Controls.Add(Me.cboselvlan)
        Me.grpvlansel.Controls.Add(Me.rdoselvlan)
        Me.grpvlansel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpvlansel.Location = New System.Drawing.Point(23, 25)
        Me.grpvlansel.Name = "grpvlansel"
        Me.grpvlansel.Size = New System.Drawing.Size(332, 67)
        Me.grpvlansel.TabIndex = 30
        Me.grpvlansel.TabStop = False
        Me.grpvlansel.Text = "VLAN Selection"
        '
        'rdoallvlan
        '
        Me.rdoallvlan.AutoSize = True
        Me.rdoallvlan.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoallvlan.Location = New System.Drawing.Point(17, 21)
        Me.rdoallvlan.Name = "rdoallvlan"
        Me.rdoallvlan.Size = New System.Drawing.Size(78, 20)
        Me.rdoallvlan.TabIndex = 0
        Me.rdoallvlan.TabStop = True
        Me.rdoallvlan.Text = "All Vlans"
        Me.rdoallvlan.UseVisualStyleBackColor = True
        '
        'cboselvlan
        '
        Me.cboselvlan.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboselvlan.FormattingEnabled = True
        Me.cboselvlan.Location = New System.Drawing.Point(164, 38)
        Me.cboselvlan.Name = "cboselvlan"
        Me.cboselvlan.Size = New System.Drawing.Size(149, 24)
        Me.cboselvlan.TabIndex = 2
        '
        'rdoselvlan
        '
        Me.rdoselvlan.AutoSize = True
        Me.rdoselvlan.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoselvlan.Location = New System.Drawing.Point(17, 42)
        Me.rdoselvlan.Name = "rdoselvlan"
        Me.rdoselvlan.Size = New System.Drawing.Size(94, 20)
        Me.rdoselvlan.TabIndex = 1
        Me.rdoselvlan.TabStop = True
        Me.rdoselvlan.Text = "Select Vlan"
        Me.rdoselvlan.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(20, 190)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(98, 16)
        Me.Label5.TabIndex = 20
        Me.Label5.Text = "Bridge Priority :"
        '
        'txtbridgepriority
        '
        Me.txtbridgepriority.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtbridgepriority.Location = New System.Drawing.Point(187, 187)
        Me.txtbridgepriority.Name = "txtbridgepriority"
        Me.txtbridgepriority.Size = New System.Drawing.Size(156, 22)
        Me.txtbridgepriority.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(20, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(143, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "VSTP Configuration"
        '
        'txtmaxage
        '
        Me.txtmaxage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtmaxage.Location = New System.Drawing.Point(187, 156)
        Me.txtmaxage.Name = "txtmaxage"
        Me.txtmaxage.Size = New System.Drawing.Size(156, 22)
        Me.txtmaxage.TabIndex = 18
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(20, 159)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(74, 16)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Max  -Age :"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(20, 131)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 16)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Hello Time :"
        '
        'txthellotime
        '
        Me.txthellotime.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txthellotime.Location = New System.Drawing.Point(187, 128)
        Me.txthellotime.Name = "txthellotime"
        Me.txthellotime.Size = New System.Drawing.Size(156, 22)
        Me.txthellotime.TabIndex = 15
        '
        'txtforwarddelay
        '
        Me.txtforwarddelay.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtforwarddelay.Location = New System.Drawing.Point(187, 100)
        Me.txtforwarddelay.Name = "txtforwarddelay"
        Me.txtforwarddelay.Size = New System.Drawing.Size(156, 22)
        Me.txtforwarddelay.TabIndex = 14
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(20, 102)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(103, 16)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "Forward-Delay :"
        '
        'VstpConfigurationForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(595, 509)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "VstpConfigurationForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VSTP Configuration"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpintsel.ResumeLayout(False)
        Me.grpintsel.PerformLayout()
        Me.grpvlansel.ResumeLayout(False)
        Me.grpvlansel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents butok As System.Windows.Forms.Button
    Friend WithEvents butcancel As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents grpintsel As System.Windows.Forms.GroupBox
    Friend WithEvents rdoallinterface As System.Windows.Forms.RadioButton
    Friend WithEvents rdoselinterface As System.Windows.Forms.RadioButton
    Friend WithEvents cboselinterface As System.Windows.Forms.ComboBox
    Friend WithEvents chknorootport As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtportpriority As System.Windows.Forms.TextBox
    Friend WithEvents chkdisinterface As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cbobpduaction As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cbostpmode As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtcost As System.Windows.Forms.TextBox
    Friend WithEvents grpvlansel As System.Windows.Forms.GroupBox
    Friend WithEvents rdoallvlan As System.Windows.Forms.RadioButton
    Friend WithEvents cboselvlan As System.Windows.Forms.ComboBox
    Friend WithEvents rdoselvlan As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtbridgepriority As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtmaxage As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txthellotime As System.Windows.Forms.TextBox
    Friend WithEvents txtforwarddelay As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
