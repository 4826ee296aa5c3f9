''' <summary>
''' The About box of the main window (menu and Help popup): name, version and copyright as the
''' main window gives them. OK or Esc closes it.
''' </summary>
Public Class frmabout
End Class
