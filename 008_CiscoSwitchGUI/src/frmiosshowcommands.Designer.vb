<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmiosshowcommands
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmiosshowcommands))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.cbointport = New System.Windows.Forms.ComboBox()
        Me.txtportnumber = New System.Windows.Forms.TextBox()
        Me.lblportnum = New System.Windows.Forms.Label()
        Me.butshowcmd = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboshowcmd = New System.Windows.Forms.ComboBox()
        Me.txtshowcmd = New System.Windows.Forms.TextBox()
        Me.butclose = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Panel1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtshowcmd, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.butclose, 0, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 358.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(684, 508)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.cbointport)
        Me.Panel1.Controls.Add(Me.txtportnumber)
        Me.Panel1.Controls.Add(Me.lblportnum)
        Me.Panel1.Controls.Add(Me.butshowcmd)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.cboshowcmd)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(678, 103)
        Me.Panel1.TabIndex = 1
        '
        'cbointport
        '
        Me.cbointport.FormattingEnabled = True
        Me.cbointport.Location = New System.Drawing.Point(127, 76)
        Me.cbointport.Name = "cbointport"
        Me.cbointport.Size = New System.Drawing.Size(73, 24)
        Me.cbointport.TabIndex = 5
        '
        'txtportnumber
        '
        Me.txtportnumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtportnumber.Location = New System.Drawing.Point(127, 76)
        Me.txtportnumber.Name = "txtportnumber"
        Me.txtportnumber.Size = New System.Drawing.Size(73, 22)
        Me.txtportnumber.TabIndex = 4
        '
        'lblportnum
        '
        Me.lblportnum.AutoSize = True
        Me.lblportnum.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblportnum.Location = New System.Drawing.Point(32, 79)
        Me.lblportnum.Name = "lblportnum"
        Me.lblportnum.Size = New System.Drawing.Size(89, 16)
        Me.lblportnum.TabIndex = 3
        Me.lblportnum.Text = "Port Number :"
        '
        'butshowcmd
        '
        Me.butshowcmd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butshowcmd.Location = New System.Drawing.Point(280, 45)
        Me.butshowcmd.Name = "butshowcmd"
        Me.butshowcmd.Size = New System.Drawing.Size(72, 23)
        Me.butshowcmd.TabIndex = 2
        Me.butshowcmd.Text = "Show"
        Me.butshowcmd.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(72, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(434, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select a show command from the drop-down list and click ""Show"" button "
        '
        'cboshowcmd
        '
        Me.cboshowcmd.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboshowcmd.FormattingEnabled = True
        Me.cboshowcmd.Location = New System.Drawing.Point(30, 44)
        Me.cboshowcmd.Name = "cboshowcmd"
        Me.cboshowcmd.Size = New System.Drawing.Size(244, 24)
        Me.cboshowcmd.TabIndex = 1
        '
        'txtshowcmd
        '
        Me.txtshowcmd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtshowcmd.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtshowcmd.Location = New System.Drawing.Point(3, 112)
        Me.txtshowcmd.Multiline = True
        Me.txtshowcmd.Name = "txtshowcmd"
        Me.txtshowcmd.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtshowcmd.Size = New System.Drawing.Size(678, 352)
        Me.txtshowcmd.TabIndex = 4
        Me.txtshowcmd.WordWrap = False
        '
        'butclose
        '
        Me.butclose.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.butclose.Location = New System.Drawing.Point(594, 476)
        Me.butclose.Name = "butclose"
        Me.butclose.Size = New System.Drawing.Size(87, 22)
        Me.butclose.TabIndex = 5
        Me.butclose.Text = "Close"
        Me.butclose.UseVisualStyleBackColor = True
        '
        'frmiosshowcommands
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(684, 508)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmiosshowcommands"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "IOS Show Commands"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents cbointport As System.Windows.Forms.ComboBox
    Friend WithEvents txtportnumber As System.Windows.Forms.TextBox
    Friend WithEvents lblportnum As System.Windows.Forms.Label
    Friend WithEvents butshowcmd As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboshowcmd As System.Windows.Forms.ComboBox
    Friend WithEvents txtshowcmd As System.Windows.Forms.TextBox
    Friend WithEvents butclose As System.Windows.Forms.Button
End Class
