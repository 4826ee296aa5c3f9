<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmabout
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
        Me.lblproduct = New System.Windows.Forms.Label()
        Me.lblversion = New System.Windows.Forms.Label()
        Me.lblcopyright = New System.Windows.Forms.Label()
        Me.butok = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblproduct
        '
        Me.lblproduct.AutoSize = True
        Me.lblproduct.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblproduct.Location = New System.Drawing.Point(20, 20)
        Me.lblproduct.Name = "lblproduct"
        Me.lblproduct.Text = "Switch Simulator"
        '
        'lblversion
        '
        Me.lblversion.AutoSize = True
        Me.lblversion.Location = New System.Drawing.Point(20, 55)
        Me.lblversion.Name = "lblversion"
        Me.lblversion.Text = "Version 4.1.0"
        '
        'lblcopyright
        '
        Me.lblcopyright.AutoSize = True
        Me.lblcopyright.Location = New System.Drawing.Point(20, 80)
        Me.lblcopyright.Name = "lblcopyright"
        Me.lblcopyright.Text = "Copyright © 2022 CalsaTo.com. All rights reserved"
        '
        'butok
        '
        Me.butok.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.butok.Location = New System.Drawing.Point(285, 115)
        Me.butok.Name = "butok"
        Me.butok.Size = New System.Drawing.Size(75, 25)
        Me.butok.Text = "OK"
        '
        'frmabout
        '
        Me.AcceptButton = Me.butok
        Me.CancelButton = Me.butok
        Me.ClientSize = New System.Drawing.Size(380, 155)
        Me.Controls.Add(Me.lblproduct)
        Me.Controls.Add(Me.lblversion)
        Me.Controls.Add(Me.lblcopyright)
        Me.Controls.Add(Me.butok)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmabout"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About Switch Simulator"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblproduct As System.Windows.Forms.Label
    Friend WithEvents lblversion As System.Windows.Forms.Label
    Friend WithEvents lblcopyright As System.Windows.Forms.Label
    Friend WithEvents butok As System.Windows.Forms.Button
End Class
