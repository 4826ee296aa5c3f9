' TEMPORARY (gui helper's local build only; delete before hand-over)
Partial Public Class frmconsole
    Inherits System.Windows.Forms.Form
End Class
