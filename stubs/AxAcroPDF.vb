' Stand-in for the Acrobat PDF ActiveX control (AxAcroPDFLib.AxAcroPDF). Mono has no ActiveX:
' this is a plain control that keeps the file and the named destination it is given and renders
' nothing.
Namespace Global.AxAcroPDFLib
    Public Class AxAcroPDF
        Inherits System.Windows.Forms.Control
        Public Property src As String
        Public Property NamedDest As String
        Public Function LoadFile(ByVal fileName As String) As Boolean
            src = fileName
            Return System.IO.File.Exists(fileName)
        End Function
        Public Sub gotoFirstPage()
            NamedDest = ""
        End Sub
        Public Sub setNamedDest(ByVal namedDest As String)
            Me.NamedDest = namedDest
        End Sub
    End Class
End Namespace
