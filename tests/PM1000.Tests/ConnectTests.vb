Imports PM1000

''' <summary>The connect jobs against the device stand-in: PM over LAN and USB, device info, EPS.</summary>
Public Class ConnectTests
    <Fact>
    Public Sub LanConnectInitialisesFromTheDeviceAndKeepsTheAddress()
        App.ConnectLan()
        Dim Seen = App.Run(Function()
                               Dim Main = App.Forms.Form1
                               Return New With {.Status = Main.Label_Connected.Text, .Tab = Main.TabControl1.TabPages(0).Enabled,
                                                .Firmware = Main.DeviceFirmwareVersion, .Ip = PM1000.My.MySettings.Default.LastIpAddress,
                                                .Log = IO.File.ReadAllText(Main.LOGFILE_FULLPATHNAME)}
                           End Function)
        Assert.Equal("Connected", Seen.Status)
        Assert.True(Seen.Tab)
        Assert.Equal(4181, Seen.Firmware)
        Assert.Equal("127.0.0.1", Seen.Ip)
        Assert.Contains("S/N 4242", Seen.Log)
    End Sub

    <Fact>
    Public Sub LanConnectRejectsAnAddressWithoutThreeDots()
        App.Start()
        App.TakeMessages()
        Dim Result As Integer = App.Run(Function() App.Forms.Form1.Comm.LAN_Connect(New DeviceParams(), "127.0.1"))
        Assert.Equal(0, Result)
        Assert.Contains("Please enter a valid IPv4 format, e.g. 192.168.1.10", App.TakeMessages())
    End Sub

    <Fact>
    Public Sub DeviceInfoShowsNameSerialAndFrequencyRange()
        App.ConnectLan()
        Dim Info As String = App.Run(Function()
                                         App.Handle(App.Forms.Form1, "ButtonShowDeviceInfo_Click")
                                         Return App.Forms.InfoBox.LabelInfo.Text
                                     End Function)
        Assert.Contains("PM1000 STANDIN", Info)
        Assert.Contains("S/N 04242", Info)
        Assert.Contains("Min. extr. Freq.: 186.0 THz", Info)
        Assert.Contains("Max. cal. Freq.:  196.0 THz", Info)
    End Sub

    <Fact>
    Public Sub EpsRefreshListsAndConnectEnablesPdlAndMueller()
        App.ConnectLan()
        Dim Seen = App.Run(Function()
                               Dim Main = App.Forms.Form1
                               App.Handle(Main, "Button_EPS_Refresh_Click")
                               Dim Listed As Boolean = Main.ComboBox_EPS_List.Items.Contains("EPS1000 STANDIN")
                               If Not Main.DevEPS.IsConnectedByUSB Then App.Handle(Main, "Button_EPS_Connect_Click")
                               Return New With {Listed, .Pdl = Main.GroupBox_PDL.Enabled, .Mueller = Main.GroupBox_Mueller.Enabled,
                                                .Connected = Main.DevEPS.IsConnectedByUSB}
                           End Function)
        Assert.True(Seen.Listed)
        Assert.True(Seen.Connected)
        Assert.True(Seen.Pdl And Seen.Mueller)
    End Sub

    <Fact>
    Public Sub PmOverUsbReadsTheSameAsOverLanAndDisconnects()
        App.ConnectLan()
        Dim Seen = App.Run(Function()
                               Dim Main = App.Forms.Form1
                               Main.ComPortBox1.SelectedItem = "PM1000 STANDIN"
                               Dim Comm = Main.Comm, Dev = Main.DevPM
                               ' Both links are open; the dispatchers take LAN first, so USB is read with the LAN flag off.
                               Dim Both = Function(Read As Func(Of Object)) As Object()
                                              Dim Lan As Object = Read()
                                              Dev.IsConnectedByLAN = False
                                              Dim OverUsb As Object = Read()
                                              Dev.IsConnectedByLAN = True
                                              Return {OverUsb, Lan}
                                          End Function
                               Dim Serial = Both(Function()
                                                     Dim Value As UShort
                                                     Comm.ReadRegister(Dev, 645, Value)
                                                     Return Value
                                                 End Function)
                               Dim Words = Both(Function()
                                                    Dim Values(3) As UShort
                                                    Comm.ReadRegisterUSB(Dev, {640US, 656US, 790US, 585US}, Values)
                                                    If Dev.IsConnectedByLAN Then Comm.ReadRegisterLAN(Dev, {640US, 656US, 790US, 585US}, Values)
                                                    Return Values
                                                End Function)
                               Dim Memory = Both(Function()
                                                     Dim Values(4 * 16 - 1) As UShort
                                                     Comm.ReadRegisterHS(Dev, 0, 16, Values)
                                                     Return Values
                                                 End Function)
                               Comm.WriteRegister(Dev, 871, 300)
                               Dim Mask(1) As UShort
                               Comm.ReadRegister(Dev, {874US, 875US}, Mask)
                               Dim Tile As Integer = Enumerable.Range(0, 25).First(Function(t) ((CInt(Mask(1)) << 16 Or Mask(0)) >> t And 1) = 1)
                               Dim Tiles = Both(Function()
                                                    Dim Values(4095) As Byte
                                                    Comm.ReadRegisterFr(Dev, Tile, Values)
                                                    Return Values
                                                End Function)
                               Dim Usb = New With {.Connected = Dev.IsConnectedByUSB, .Status = Main.Label_Connected.Text}
                               App.Handle(Main, "DisconnectToolStripMenuItem_Click")
                               Return New With {Serial, Words, Memory, Tiles, Usb,
                                                .AfterDisconnect = Main.Label_Connected.Text, .UsbAfter = Dev.IsConnectedByUSB}
                           End Function)
        Assert.True(Seen.Usb.Connected)
        Assert.Equal("Connected", Seen.Usb.Status)
        Assert.Equal(4242US, Seen.Serial(0))
        Assert.Equal(Seen.Serial(1), Seen.Serial(0))
        Assert.Equal(Seen.Words(1), Seen.Words(0))
        Assert.Equal(Seen.Memory(1), Seen.Memory(0))
        Assert.Contains(CType(Seen.Tiles(0), Byte()), Function(b) b <> 0)
        Assert.Equal(Seen.Tiles(1), Seen.Tiles(0))
        Assert.Equal("Disconnected", Seen.AfterDisconnect)
        Assert.False(Seen.UsbAfter)
        ' The PM unplugged after it was listed: its open fails.
        App.TakeMessages()
        App.Device.Stop()
        Dim Unplugged = App.Run(Function()
                                    Dim Main = App.Forms.Form1
                                    Main.ComPortBox1.SelectedItem = "PM1000 STANDIN"
                                    Return New With {.Status = Main.Label_Connected.Text, .Usb = Main.DevPM.IsConnectedByUSB}
                                End Function)
        App.Device.Start(5025, 15026)
        Assert.Equal("Disconnected", Unplugged.Status)
        Assert.False(Unplugged.Usb)
        Assert.Contains(App.TakeMessages(), Function(m) m.StartsWith("Usb Connection failed."))
    End Sub
End Class
