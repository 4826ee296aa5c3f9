' Stand-in for the licence DLL clsRegMain (not in the repository). The licence server cannot be
' reached, so the check always refuses: no key, setting or date passes it.
Namespace Global.clsRegMain
    Public Class clsReg
        Public Function IsMainValid(ByVal productCode As String, ByVal appPath As String, ByVal drive As String) As Boolean
            Return False
        End Function
    End Class
End Namespace
