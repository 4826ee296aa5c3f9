<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmvstpconfiguration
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmvstpconfiguration))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cbovlanid = New System.Windows.Forms.ComboBox()
        Me.chkportfast = New System.Windows.Forms.CheckBox()
        Me.lblportfast = New System.Windows.Forms.Label()
        Me.chkbackbonefast = New System.Windows.Forms.CheckBox()
        Me.lblbackbonefast = New System.Windows.Forms.Label()
        Me.cbostpmode = New System.Windows.Forms.ComboBox()
        Me.lblstpmode = New System.Windows.Forms.Label()
        Me.chkuplinkfast = New System.Windows.Forms.CheckBox()
        Me.lbluplinkfast = New System.Windows.Forms.Label()
        Me.butcancel = New System.Windows.Forms.Button()
        Me.butok = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.cbovlanid)
        Me.Panel1.Controls.Add(Me.chkportfast)
        Me.Panel1.Controls.Add(Me.lblportfast)
        Me.Panel1.Controls.Add(Me.chkbackbonefast)
        Me.Panel1.Controls.Add(Me.lblbackbonefast)
        Me.Panel1.Controls.Add(Me.cbostpmode)
        Me.Panel1.Controls.Add(Me.lblstpmode)
        Me.Panel1.Controls.Add(Me.chkuplinkfast)
        Me.Panel1.Controls.Add(Me.lbluplinkfast)
        Me.Panel1.Location = New System.Drawing.Point(26, 43)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(458, 194)
        Me.Panel1.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(37, 149)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(82, 16)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Select Vlan :"
        '
        'cbovlanid
        '
        Me.cbovlanid.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbovlanid.FormattingEnabled = True
        Me.cbovlanid.Location = New System.Drawing.Point(227, 149)
        Me.cbovlanid.Name = "cbovlanid"
        Me.cbovlanid.Size = New System.Drawing.Size(137, 24)
        Me.cbovlanid.TabIndex = 21
        '
        'chkportfast
        '
        Me.chkportfast.AutoSize = True
        Me.chkportfast.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkportfast.Location = New System.Drawing.Point(227, 82)
        Me.chkportfast.Name = "chkportfast"
        Me.chkportfast.Size = New System.Drawing.Size(72, 20)
        Me.chkportfast.TabIndex = 20
        Me.chkportfast.Text = "Portfast"
        Me.chkportfast.UseVisualStyleBackColor = True
        '
        'lblportfast
        '
        Me.lblportfast.AutoSize = True
        Me.lblportfast.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblportfast.Location = New System.Drawing.Point(37, 82)
        Me.lblportfast.Name = "lblportfast"
        Me.lblportfast.Size = New System.Drawing.Size(145, 16)
        Me.lblportfast.TabIndex = 19
        Me.lblportfast.Text = "Spanning-tree portfast :"
        '
        'chkbackbonefast
        '
        Me.chkbackbonefast.AutoSize = True
        Me.chkbackbonefast.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkbackbonefast.Location = New System.Drawing.Point(227, 51)
        Me.chkbackbonefast.Name = "chkbackbonefast"
        Me.chkbackbonefast.Size = New System.Drawing.Size(110, 20)
        Me.chkbackbonefast.TabIndex = 18
        Me.chkbackbonefast.Text = "Backbonefast"
        Me.chkbackbonefast.UseVisualStyleBackColor = True
        '
        'lblbackbonefast
        '
        Me.lblbackbonefast.AutoSize = True
        Me.lblbackbonefast.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblbackbonefast.Location = New System.Drawing.Point(37, 52)
        Me.lblbackbonefast.Name = "lblbackbonefast"
        Me.lblbackbonefast.Size = New System.Drawing.Size(183, 16)
        Me.lblbackbonefast.TabIndex = 17
        Me.lblbackbonefast.Text = "Spanning-tree backbonefast :"
        '
        'cbostpmode
        '
        Me.cbostpmode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbostpmode.FormattingEnabled = True
        Me.cbostpmode.Items.AddRange(New Object() {"pvst"})
        Me.cbostpmode.Location = New System.Drawing.Point(227, 116)
        Me.cbostpmode.Name = "cbostpmode"
        Me.cbostpmode.Size = New System.Drawing.Size(137, 24)
        Me.cbostpmode.TabIndex = 5
        '
        'lblstpmode
        '
        Me.lblstpmode.AutoSize = True
        Me.lblstpmode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblstpmode.Location = New System.Drawing.Point(37, 116)
        Me.lblstpmode.Name = "lblstpmode"
        Me.lblstpmode.Size = New System.Drawing.Size(142, 16)
        Me.lblstpmode.TabIndex = 3
        Me.lblstpmode.Text = "Spanning-Tree Mode :"
        '
        'chkuplinkfast
        '
        Me.chkuplinkfast.AutoSize = True
        Me.chkuplinkfast.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkuplinkfast.Location = New System.Drawing.Point(227, 22)
        Me.chkuplinkfast.Name = "chkuplinkfast"
        Me.chkuplinkfast.Size = New System.Drawing.Size(86, 20)
        Me.chkuplinkfast.TabIndex = 2
        Me.chkuplinkfast.Text = "Uplinkfast"
        Me.chkuplinkfast.UseVisualStyleBackColor = True
        '
        'lbluplinkfast
        '
        Me.lbluplinkfast.AutoSize = True
        Me.lbluplinkfast.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbluplinkfast.Location = New System.Drawing.Point(37, 23)
        Me.lbluplinkfast.Name = "lbluplinkfast"
        Me.lbluplinkfast.Size = New System.Drawing.Size(157, 16)
        Me.lbluplinkfast.TabIndex = 0
        Me.lbluplinkfast.Text = "Spanning-tree uplinkfast :"
        '
        'butcancel
        '
        Me.butcancel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butcancel.Location = New System.Drawing.Point(417, 247)
        Me.butcancel.Name = "butcancel"
        Me.butcancel.Size = New System.Drawing.Size(67, 26)
        Me.butcancel.TabIndex = 16
        Me.butcancel.Text = "Cancel"
        Me.butcancel.UseVisualStyleBackColor = True
        '
        'butok
        '
        Me.butok.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butok.Location = New System.Drawing.Point(346, 247)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(65, 26)
        Me.butok.TabIndex = 15
        Me.butok.Text = "OK"
        Me.butok.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(25, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(343, 16)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Per- VLAN Spanning Tree Protocol Configuration"
        '
        'frmvstpconfiguration
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(510, 289)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.butok)
        Me.Controls.Add(Me.butcancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmvstpconfiguration"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "PVSTP Configuration"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents butcancel As System.Windows.Forms.Button
    Friend WithEvents butok As System.Windows.Forms.Button
    Friend WithEvents cbostpmode As System.Windows.Forms.ComboBox
    Friend WithEvents lblstpmode As System.Windows.Forms.Label
    Friend WithEvents chkuplinkfast As System.Windows.Forms.CheckBox
    Friend WithEvents lbluplinkfast As System.Windows.Forms.Label
    Friend WithEvents chkbackbonefast As System.Windows.Forms.CheckBox
    Friend WithEvents lblbackbonefast As System.Windows.Forms.Label
    Friend WithEvents chkportfast As System.Windows.Forms.CheckBox
    Friend WithEvents lblportfast As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cbovlanid As System.Windows.Forms.ComboBox
End Class
