<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmpoeconfiguration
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmpoeconfiguration))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkenablepoeinterface = New System.Windows.Forms.CheckBox()
        Me.txtmaxpower = New System.Windows.Forms.TextBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.rdopoepriorityall = New System.Windows.Forms.RadioButton()
        Me.rdoselpoepriority = New System.Windows.Forms.RadioButton()
        Me.cbopoeportpriority = New System.Windows.Forms.ComboBox()
        Me.cbopowerpriority = New System.Windows.Forms.ComboBox()
        Me.lblpowerpriority = New System.Windows.Forms.Label()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.rdopoemaxpowerall = New System.Windows.Forms.RadioButton()
        Me.rdoselpoemaxpower = New System.Windows.Forms.RadioButton()
        Me.cbopoemaxpower = New System.Windows.Forms.ComboBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.rdopoeintall = New System.Windows.Forms.RadioButton()
        Me.rdoselpoeinterface = New System.Windows.Forms.RadioButton()
        Me.cbopoeintdisable = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cbopowermanagemode = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtguardband = New System.Windows.Forms.TextBox()
        Me.lblguardand = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.butcancel = New System.Windows.Forms.Button()
        Me.butok = New System.Windows.Forms.Button()
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.chkenablepoeinterface)
        Me.Panel1.Controls.Add(Me.txtmaxpower)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.cbopowerpriority)
        Me.Panel1.Controls.Add(Me.lblpowerpriority)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.cbopowermanagemode)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtguardband)
        Me.Panel1.Controls.Add(Me.lblguardand)
        Me.Panel1.Location = New System.Drawing.Point(32, 40)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(620, 323)
        Me.Panel1.TabIndex = 1
        '
        'chkenablepoeinterface
        '
        Me.chkenablepoeinterface.AutoSize = True
        Me.chkenablepoeinterface.Checked = True
        Me.chkenablepoeinterface.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkenablepoeinterface.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkenablepoeinterface.Location = New System.Drawing.Point(22, 116)
        Me.chkenablepoeinterface.Name = "chkenablepoeinterface"
        Me.chkenablepoeinterface.Size = New System.Drawing.Size(212, 20)
        Me.chkenablepoeinterface.TabIndex = 42
        Me.chkenablepoeinterface.Text = "Disable/Enable POE interface :"
        Me.chkenablepoeinterface.UseVisualStyleBackColor = True
        '
        'txtmaxpower
        '
        Me.txtmaxpower.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtmaxpower.Location = New System.Drawing.Point(138, 194)
        Me.txtmaxpower.Name = "txtmaxpower"
        Me.txtmaxpower.Size = New System.Drawing.Size(150, 22)
        Me.txtmaxpower.TabIndex = 41
        '
        'Panel4
        '
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.rdopoepriorityall)
        Me.Panel4.Controls.Add(Me.rdoselpoepriority)
        Me.Panel4.Controls.Add(Me.cbopoeportpriority)
        Me.Panel4.Location = New System.Drawing.Point(300, 245)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(286, 64)
        Me.Panel4.TabIndex = 40
        '
        'rdopoepriorityall
        '
        Me.rdopoepriorityall.AutoSize = True
        Me.rdopoepriorityall.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdopoepriorityall.Location = New System.Drawing.Point(8, 9)
        Me.rdopoepriorityall.Name = "rdopoepriorityall"
        Me.rdopoepriorityall.Size = New System.Drawing.Size(41, 20)
        Me.rdopoepriorityall.TabIndex = 24
        Me.rdopoepriorityall.TabStop = True
        Me.rdopoepriorityall.Text = "All"
        Me.rdopoepriorityall.UseVisualStyleBackColor = True
        '
        'rdoselpoepriority
        '
        Me.rdoselpoepriority.AutoSize = True
        Me.rdoselpoepriority.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoselpoepriority.Location = New System.Drawing.Point(7, 35)
        Me.rdoselpoepriority.Name = "rdoselpoepriority"
        Me.rdoselpoepriority.Size = New System.Drawing.Size(118, 20)
        Me.rdoselpoepriority.TabIndex = 25
        Me.rdoselpoepriority.TabStop = True
        Me.rdoselpoepriority.Text = "Select Interface"
        Me.rdoselpoepriority.UseVisualStyleBackColor = True
        '
        'cbopoeportpriority
        '
        Me.cbopoeportpriority.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbopoeportpriority.FormattingEnabled = True
        Me.cbopoeportpriority.Location = New System.Drawing.Point(128, 34)
        Me.cbopoeportpriority.Name = "cbopoeportpriority"
        Me.cbopoeportpriority.Size = New System.Drawing.Size(149, 24)
        Me.cbopoeportpriority.TabIndex = 35
        '
        'cbopowerpriority
        '
        Me.cbopowerpriority.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbopowerpriority.FormattingEnabled = True
        Me.cbopowerpriority.Items.AddRange(New Object() {"high", "low"})
        Me.cbopowerpriority.Location = New System.Drawing.Point(138, 265)
        Me.cbopowerpriority.Name = "cbopowerpriority"
        Me.cbopowerpriority.Size = New System.Drawing.Size(150, 24)
        Me.cbopowerpriority.TabIndex = 39
        '
        'lblpowerpriority
        '
        Me.lblpowerpriority.AutoSize = True
        Me.lblpowerpriority.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpowerpriority.Location = New System.Drawing.Point(19, 268)
        Me.lblpowerpriority.Name = "lblpowerpriority"
        Me.lblpowerpriority.Size = New System.Drawing.Size(96, 16)
        Me.lblpowerpriority.TabIndex = 38
        Me.lblpowerpriority.Text = "Power Priority :"
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.rdopoemaxpowerall)
        Me.Panel3.Controls.Add(Me.rdoselpoemaxpower)
        Me.Panel3.Controls.Add(Me.cbopoemaxpower)
        Me.Panel3.Location = New System.Drawing.Point(300, 171)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(286, 64)
        Me.Panel3.TabIndex = 37
        '
        'rdopoemaxpowerall
        '
        Me.rdopoemaxpowerall.AutoSize = True
        Me.rdopoemaxpowerall.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdopoemaxpowerall.Location = New System.Drawing.Point(8, 9)
        Me.rdopoemaxpowerall.Name = "rdopoemaxpowerall"
        Me.rdopoemaxpowerall.Size = New System.Drawing.Size(41, 20)
        Me.rdopoemaxpowerall.TabIndex = 24
        Me.rdopoemaxpowerall.TabStop = True
        Me.rdopoemaxpowerall.Text = "All"
        Me.rdopoemaxpowerall.UseVisualStyleBackColor = True
        '
        'rdoselpoemaxpower
        '
        Me.rdoselpoemaxpower.AutoSize = True
        Me.rdoselpoemaxpower.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoselpoemaxpower.Location = New System.Drawing.Point(7, 35)
        Me.rdoselpoemaxpower.Name = "rdoselpoemaxpower"
        Me.rdoselpoemaxpower.Size = New System.Drawing.Size(118, 20)
        Me.rdoselpoemaxpower.TabIndex = 25
        Me.rdoselpoemaxpower.TabStop = True
        Me.rdoselpoemaxpower.Text = "Select Interface"
        Me.rdoselpoemaxpower.UseVisualStyleBackColor = True
        '
        'cbopoemaxpower
        '
        Me.cbopoemaxpower.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbopoemaxpower.FormattingEnabled = True
        Me.cbopoemaxpower.Location = New System.Drawing.Point(130, 34)
        Me.cbopoemaxpower.Name = "cbopoemaxpower"
        Me.cbopoemaxpower.Size = New System.Drawing.Size(149, 24)
        Me.cbopoemaxpower.TabIndex = 35
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.rdopoeintall)
        Me.Panel2.Controls.Add(Me.rdoselpoeinterface)
        Me.Panel2.Controls.Add(Me.cbopoeintdisable)
        Me.Panel2.Location = New System.Drawing.Point(300, 98)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(286, 60)
        Me.Panel2.TabIndex = 36
        '
        'rdopoeintall
        '
        Me.rdopoeintall.AutoSize = True
        Me.rdopoeintall.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdopoeintall.Location = New System.Drawing.Point(6, 7)
        Me.rdopoeintall.Name = "rdopoeintall"
        Me.rdopoeintall.Size = New System.Drawing.Size(41, 20)
        Me.rdopoeintall.TabIndex = 20
        Me.rdopoeintall.TabStop = True
        Me.rdopoeintall.Text = "All"
        Me.rdopoeintall.UseVisualStyleBackColor = True
        '
        'rdoselpoeinterface
        '
        Me.rdoselpoeinterface.AutoSize = True
        Me.rdoselpoeinterface.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rdoselpoeinterface.Location = New System.Drawing.Point(7, 30)
        Me.rdoselpoeinterface.Name = "rdoselpoeinterface"
        Me.rdoselpoeinterface.Size = New System.Drawing.Size(118, 20)
        Me.rdoselpoeinterface.TabIndex = 21
        Me.rdoselpoeinterface.TabStop = True
        Me.rdoselpoeinterface.Text = "Select Interface"
        Me.rdoselpoeinterface.UseVisualStyleBackColor = True
        '
        'cbopoeintdisable
        '
        Me.cbopoeintdisable.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbopoeintdisable.FormattingEnabled = True
        Me.cbopoeintdisable.Location = New System.Drawing.Point(131, 28)
        Me.cbopoeintdisable.Name = "cbopoeintdisable"
        Me.cbopoeintdisable.Size = New System.Drawing.Size(149, 24)
        Me.cbopoeintdisable.TabIndex = 33
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(19, 195)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(113, 16)
        Me.Label3.TabIndex = 34
        Me.Label3.Text = "Maximum-Power :"
        '
        'cbopowermanagemode
        '
        Me.cbopowermanagemode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbopowermanagemode.FormattingEnabled = True
        Me.cbopowermanagemode.Items.AddRange(New Object() {"class", "static"})
        Me.cbopowermanagemode.Location = New System.Drawing.Point(300, 66)
        Me.cbopowermanagemode.Name = "cbopowermanagemode"
        Me.cbopowermanagemode.Size = New System.Drawing.Size(173, 24)
        Me.cbopowermanagemode.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(19, 69)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(172, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Power Management Mode :"
        '
        'txtguardband
        '
        Me.txtguardband.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtguardband.Location = New System.Drawing.Point(300, 29)
        Me.txtguardband.Name = "txtguardband"
        Me.txtguardband.Size = New System.Drawing.Size(173, 22)
        Me.txtguardband.TabIndex = 1
        '
        'lblguardand
        '
        Me.lblguardand.AutoSize = True
        Me.lblguardand.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblguardand.Location = New System.Drawing.Point(19, 35)
        Me.lblguardand.Name = "lblguardand"
        Me.lblguardand.Size = New System.Drawing.Size(87, 16)
        Me.lblguardand.TabIndex = 0
        Me.lblguardand.Text = "Guard-Band :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(41, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(134, 16)
        Me.Label2.TabIndex = 20
        Me.Label2.Text = "POE Configuration"
        '
        'butcancel
        '
        Me.butcancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butcancel.Location = New System.Drawing.Point(593, 374)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(62, 30)
        Me.butcancel.TabIndex = 22
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'butok
        '
        Me.butok.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butok.Location = New System.Drawing.Point(525, 374)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(62, 31)
        Me.butok.TabIndex = 21
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'frmpoeconfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(686, 412)
        Me.Controls.Add(Me.butcancel)
        Me.Controls.Add(Me.butok)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmpoeconfiguration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "POE Configuration"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chkenablepoeinterface As System.Windows.Forms.CheckBox
    Friend WithEvents txtmaxpower As System.Windows.Forms.TextBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents rdopoepriorityall As System.Windows.Forms.RadioButton
    Friend WithEvents rdoselpoepriority As System.Windows.Forms.RadioButton
    Friend WithEvents cbopoeportpriority As System.Windows.Forms.ComboBox
    Friend WithEvents cbopowerpriority As System.Windows.Forms.ComboBox
    Friend WithEvents lblpowerpriority As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents rdopoemaxpowerall As System.Windows.Forms.RadioButton
    Friend WithEvents rdoselpoemaxpower As System.Windows.Forms.RadioButton
    Friend WithEvents cbopoemaxpower As System.Windows.Forms.ComboBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents rdopoeintall As System.Windows.Forms.RadioButton
    Friend WithEvents rdoselpoeinterface As System.Windows.Forms.RadioButton
    Friend WithEvents cbopoeintdisable As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cbopowermanagemode As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtguardband As System.Windows.Forms.TextBox
    Friend WithEvents lblguardand As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents butcancel As System.Windows.Forms.Button
    Friend WithEvents butok As System.Windows.Forms.Button
End Class
