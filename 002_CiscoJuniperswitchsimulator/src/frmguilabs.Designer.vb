<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmguilabs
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.trguilabs = New System.Windows.Forms.TreeView()
        Me.butloadlab = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'trguilabs
        '
        Me.trguilabs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trguilabs.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.trguilabs.HideSelection = False
        Me.trguilabs.Location = New System.Drawing.Point(12, 12)
        Me.trguilabs.Name = "trguilabs"
        Me.trguilabs.ShowNodeToolTips = True
        Me.trguilabs.Size = New System.Drawing.Size(476, 400)
        '
        'butloadlab
        '
        Me.butloadlab.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butloadlab.Location = New System.Drawing.Point(388, 420)
        Me.butloadlab.Name = "butloadlab"
        Me.butloadlab.Size = New System.Drawing.Size(100, 25)
        Me.butloadlab.Text = "Load Lab"
        '
        'frmguilabs
        '
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(500, 455)
        Me.Controls.Add(Me.trguilabs)
        Me.Controls.Add(Me.butloadlab)
        Me.Name = "frmguilabs"
        Me.Text = "Lab Exercises (GUI Based)"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents trguilabs As System.Windows.Forms.TreeView
    Friend WithEvents butloadlab As System.Windows.Forms.Button
End Class
