<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmtestconnectivity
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmtestconnectivity))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.butclose = New System.Windows.Forms.Button()
        Me.txtpingresponse = New System.Windows.Forms.TextBox()
        Me.buttraceroute = New System.Windows.Forms.Button()
        Me.butping = New System.Windows.Forms.Button()
        Me.lblipaddorhostname = New System.Windows.Forms.Label()
        Me.txtdestination = New System.Windows.Forms.TextBox()
        Me.lbldest = New System.Windows.Forms.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.butclose)
        Me.Panel1.Controls.Add(Me.txtpingresponse)
        Me.Panel1.Controls.Add(Me.buttraceroute)
        Me.Panel1.Controls.Add(Me.butping)
        Me.Panel1.Controls.Add(Me.lblipaddorhostname)
        Me.Panel1.Controls.Add(Me.txtdestination)
        Me.Panel1.Controls.Add(Me.lbldest)
        Me.Panel1.Location = New System.Drawing.Point(21, 21)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(511, 406)
        Me.Panel1.TabIndex = 2
        '
        'butclose
        '
        Me.butclose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butclose.Location = New System.Drawing.Point(417, 372)
        Me.butclose.Name = "butclose"
        Me.butclose.Size = New System.Drawing.Size(78, 24)
        Me.butclose.TabIndex = 6
        Me.butclose.Text = "Close"
        Me.butclose.UseVisualStyleBackColor = True
        '
        'txtpingresponse
        '
        Me.txtpingresponse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtpingresponse.Location = New System.Drawing.Point(9, 127)
        Me.txtpingresponse.Multiline = True
        Me.txtpingresponse.Name = "txtpingresponse"
        Me.txtpingresponse.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtpingresponse.Size = New System.Drawing.Size(486, 229)
        Me.txtpingresponse.TabIndex = 5
        Me.txtpingresponse.WordWrap = False
        '
        'buttraceroute
        '
        Me.buttraceroute.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.buttraceroute.Location = New System.Drawing.Point(388, 82)
        Me.buttraceroute.Name = "buttraceroute"
        Me.buttraceroute.Size = New System.Drawing.Size(107, 27)
        Me.buttraceroute.TabIndex = 4
        Me.buttraceroute.Text = "Traceroute"
        Me.buttraceroute.UseVisualStyleBackColor = True
        '
        'butping
        '
        Me.butping.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butping.Location = New System.Drawing.Point(275, 82)
        Me.butping.Name = "butping"
        Me.butping.Size = New System.Drawing.Size(107, 27)
        Me.butping.TabIndex = 3
        Me.butping.Text = "Ping"
        Me.butping.UseVisualStyleBackColor = True
        '
        'lblipaddorhostname
        '
        Me.lblipaddorhostname.AutoSize = True
        Me.lblipaddorhostname.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblipaddorhostname.Location = New System.Drawing.Point(125, 39)
        Me.lblipaddorhostname.Name = "lblipaddorhostname"
        Me.lblipaddorhostname.Size = New System.Drawing.Size(162, 16)
        Me.lblipaddorhostname.TabIndex = 2
        Me.lblipaddorhostname.Text = "(IP Address or Hostname)"
        '
        'txtdestination
        '
        Me.txtdestination.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdestination.Location = New System.Drawing.Point(128, 13)
        Me.txtdestination.Name = "txtdestination"
        Me.txtdestination.Size = New System.Drawing.Size(213, 22)
        Me.txtdestination.TabIndex = 1
        '
        'lbldest
        '
        Me.lbldest.AutoSize = True
        Me.lbldest.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldest.Location = New System.Drawing.Point(24, 15)
        Me.lbldest.Name = "lbldest"
        Me.lbldest.Size = New System.Drawing.Size(81, 16)
        Me.lbldest.TabIndex = 0
        Me.lbldest.Text = "Destination :"
        '
        'frmtestconnectivity
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(561, 448)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmtestconnectivity"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ping and Traceroute"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents butclose As System.Windows.Forms.Button
    Friend WithEvents txtpingresponse As System.Windows.Forms.TextBox
    Friend WithEvents buttraceroute As System.Windows.Forms.Button
    Friend WithEvents butping As System.Windows.Forms.Button
    Friend WithEvents lblipaddorhostname As System.Windows.Forms.Label
    Friend WithEvents txtdestination As System.Windows.Forms.TextBox
    Friend WithEvents lbldest As System.Windows.Forms.Label
End Class
