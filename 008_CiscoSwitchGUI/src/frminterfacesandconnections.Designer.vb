<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frminterfacesandconnections
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dginterfaces = New System.Windows.Forms.DataGridView()
        Me.butedit = New System.Windows.Forms.Button()
        Me.butclose = New System.Windows.Forms.Button()
        CType(Me.dginterfaces, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dginterfaces
        '
        Me.dginterfaces.AllowUserToAddRows = False
        Me.dginterfaces.AllowUserToDeleteRows = False
        Me.dginterfaces.ReadOnly = True
        Me.dginterfaces.MultiSelect = False
        Me.dginterfaces.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dginterfaces.ColumnCount = 3
        Me.dginterfaces.Columns(0).HeaderText = "Interface"
        Me.dginterfaces.Columns(1).HeaderText = "IP Address"
        Me.dginterfaces.Columns(2).HeaderText = "Subnet Mask"
        Me.dginterfaces.Location = New System.Drawing.Point(12, 12)
        Me.dginterfaces.Name = "dginterfaces"
        Me.dginterfaces.Size = New System.Drawing.Size(400, 220)
        '
        'butedit
        '
        Me.butedit.Location = New System.Drawing.Point(236, 242)
        Me.butedit.Name = "butedit"
        Me.butedit.Size = New System.Drawing.Size(85, 24)
        Me.butedit.Text = "&Edit"
        '
        'butclose
        '
        Me.butclose.Location = New System.Drawing.Point(327, 242)
        Me.butclose.Name = "butclose"
        Me.butclose.Size = New System.Drawing.Size(85, 24)
        Me.butclose.Text = "&Close"
        '
        'frminterfacesandconnections
        '
        Me.ClientSize = New System.Drawing.Size(424, 278)
        Me.Controls.Add(Me.dginterfaces)
        Me.Controls.Add(Me.butedit)
        Me.Controls.Add(Me.butclose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "frminterfacesandconnections"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Interface and Connections"
        CType(Me.dginterfaces, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
    Friend WithEvents dginterfaces As System.Windows.Forms.DataGridView
    Friend WithEvents butedit As System.Windows.Forms.Button
    Friend WithEvents butclose As System.Windows.Forms.Button
End Class
