''' <summary>
''' Starts the program and checks that the USB device list, the selected device, the connection
''' status and the enabled tabs show a connected device, with no driver error.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub ProgramStartListsTheUsbPmAndConnectsIt()
        App.Start()
        Assert.Equal({"Please select device...", "PM1000 STANDIN"}, App.StartUsbDevices)
        Assert.Equal("PM1000 STANDIN", App.StartUsbDevice)
        Assert.Equal("Connected", App.StartStatus)
        Assert.True(App.StartEnabledTabs > 0)
        Assert.DoesNotContain("ERROR: Driver not installed or device not connected.", App.StartMessages)
    End Sub
End Class
