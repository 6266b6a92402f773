Public Class StartTests
    <Fact>
    Public Sub ProgramStartsInDemoModeWithDeviceTabsDisabled()
        App.Start()
        Assert.Equal("Disconnected", App.StartStatus)
        Assert.Equal(0, App.StartEnabledTabs)
        Assert.Contains("ERROR: Driver not installed or device not connected.", App.StartMessages)
    End Sub
End Class
