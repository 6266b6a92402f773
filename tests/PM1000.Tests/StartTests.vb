Public Class StartTests
    <Fact>
    Public Sub ProgramStartsInDemoModeWithDeviceTabsDisabled()
        App.Start()
        Dim Seen = App.Run(Function()
                               Dim Main = App.Forms.Form1
                               Return New With {.Status = Main.Label_Connected.Text,
                                                .TabsEnabled = Main.TabControl1.TabPages.Cast(Of TabPage).Count(Function(p) p.Enabled),
                                                .Controls = Main.GroupBoxControls.Enabled}
                           End Function)
        Assert.Equal("Disconnected", Seen.Status)
        Assert.Equal(0, Seen.TabsEnabled)
        Assert.Contains("ERROR: Driver not installed or device not connected.", App.TakeMessages())
    End Sub
End Class
