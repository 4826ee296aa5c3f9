<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmcliterminal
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmcliterminal))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtconsole = New System.Windows.Forms.RichTextBox()
        Me.butclose = New System.Windows.Forms.Button()
        Me.panelnetdgm = New System.Windows.Forms.Panel()
        Me.NetworkDiagramPicture = New System.Windows.Forms.PictureBox()
        Me.tmrPingDisplay = New System.Windows.Forms.Timer(Me.components)
        Me.TableLayoutPanel1.SuspendLayout()
        Me.panelnetdgm.SuspendLayout()
        CType(Me.NetworkDiagramPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 45.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 55.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.txtconsole, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.butclose, 1, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.panelnetdgm, 0, 0)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 41.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(667, 440)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'txtconsole
        '
        Me.txtconsole.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtconsole.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtconsole.Location = New System.Drawing.Point(303, 3)
        Me.txtconsole.Name = "txtconsole"
        Me.txtconsole.Size = New System.Drawing.Size(361, 393)
        Me.txtconsole.TabIndex = 1
        Me.txtconsole.Text = ""
        Me.txtconsole.WordWrap = False
        '
        'butclose
        '
        Me.butclose.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.butclose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butclose.Location = New System.Drawing.Point(539, 404)
        Me.butclose.Name = "butclose"
        Me.butclose.Size = New System.Drawing.Size(125, 30)
        Me.butclose.TabIndex = 2
        Me.butclose.Text = "Close"
        Me.butclose.UseVisualStyleBackColor = True
        '
        'panelnetdgm
        '
        Me.panelnetdgm.AutoScroll = True
        Me.panelnetdgm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelnetdgm.Controls.Add(Me.NetworkDiagramPicture)
        Me.panelnetdgm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelnetdgm.Location = New System.Drawing.Point(3, 3)
        Me.panelnetdgm.Name = "panelnetdgm"
        Me.panelnetdgm.Size = New System.Drawing.Size(294, 393)
        Me.panelnetdgm.TabIndex = 3
        '
        'NetworkDiagramPicture
        '
        Me.NetworkDiagramPicture.Location = New System.Drawing.Point(17, 41)
        Me.NetworkDiagramPicture.Name = "NetworkDiagramPicture"
        Me.NetworkDiagramPicture.Size = New System.Drawing.Size(256, 183)
        Me.NetworkDiagramPicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.NetworkDiagramPicture.TabIndex = 0
        Me.NetworkDiagramPicture.TabStop = False
        '
        'tmrPingDisplay
        '
        Me.tmrPingDisplay.Interval = 1000
        '
        'frmcliterminal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(667, 440)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmcliterminal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CLI Terminal"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.panelnetdgm.ResumeLayout(False)
        Me.panelnetdgm.PerformLayout()
        CType(Me.NetworkDiagramPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtconsole As System.Windows.Forms.RichTextBox
    Friend WithEvents butclose As System.Windows.Forms.Button
    Friend WithEvents panelnetdgm As System.Windows.Forms.Panel
    Friend WithEvents NetworkDiagramPicture As System.Windows.Forms.PictureBox
    Friend WithEvents tmrPingDisplay As System.Windows.Forms.Timer
End Class
