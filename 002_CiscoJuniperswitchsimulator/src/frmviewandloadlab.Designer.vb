<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmviewandloadlab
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
        Me.lbllabname = New System.Windows.Forms.Label()
        Me.butviewlab = New System.Windows.Forms.Button()
        Me.butloadlab = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lbllabname
        '
        Me.lbllabname.Location = New System.Drawing.Point(12, 15)
        Me.lbllabname.Name = "lbllabname"
        Me.lbllabname.Size = New System.Drawing.Size(356, 40)
        '
        'butviewlab
        '
        Me.butviewlab.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.butviewlab.Location = New System.Drawing.Point(100, 65)
        Me.butviewlab.Name = "butviewlab"
        Me.butviewlab.Size = New System.Drawing.Size(85, 25)
        Me.butviewlab.Text = "View Lab"
        '
        'butloadlab
        '
        Me.butloadlab.Location = New System.Drawing.Point(195, 65)
        Me.butloadlab.Name = "butloadlab"
        Me.butloadlab.Size = New System.Drawing.Size(85, 25)
        Me.butloadlab.Text = "Load Lab"
        '
        'frmviewandloadlab
        '
        Me.CancelButton = Me.butviewlab
        Me.ClientSize = New System.Drawing.Size(380, 105)
        Me.Controls.Add(Me.lbllabname)
        Me.Controls.Add(Me.butviewlab)
        Me.Controls.Add(Me.butloadlab)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmviewandloadlab"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Lab Exercises"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lbllabname As System.Windows.Forms.Label
    Friend WithEvents butviewlab As System.Windows.Forms.Button
    Friend WithEvents butloadlab As System.Windows.Forms.Button
End Class
