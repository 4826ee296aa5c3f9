Imports System.IO
Imports Xunit
Imports Cisco_Juniper_switchsimulator

Public Class StartupTests
    <Fact>
    Public Sub TheStartStopsAtTheLicenceGate()
        TestSupport.ResetData()
        ' Quoting the path keeps a folder name with spaces as one argument to mono.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(TestSupport.AppDir, "CiscoJuniperswitchsimulator.exe") & """") With {.UseShellExecute = False}
        Using p = Process.Start(psi)
            ' Waits at most 60 seconds; on freshly reset data the program must end by itself with
            ' code 0.
            Assert.True(p.WaitForExit(60000), "the program did not end at the licence gate")
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub

    <Fact>
    Public Sub BehindTheGateTheMainWindowOpensAndCloses()
        TestSupport.ResetData()
        Dim f As New frmciscojunosmain
        ' Wrapped in Messages so any message box shown is answered OK instead of blocking the
        ' test.
        TestSupport.Messages(MsgBoxResult.Ok, Sub() f.Show())
        Assert.True(f.Visible)
        Assert.True(f.Timer1.Enabled)
        Assert.NotNull(f.PictureBox2.Image)
        TestSupport.Messages(MsgBoxResult.Ok, Sub() f.Close())
        ' A form opened with Show is disposed by Close, so this confirms the close completed.
        Assert.True(f.IsDisposed)
    End Sub
End Class
