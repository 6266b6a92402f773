Imports System.Reflection
Imports System.Threading

' One program instance serves all tests, one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as its own start does (My.Application.Run, which shows the default Form1) on
''' one UI thread, and runs each test's steps on that thread, where the default form instances
''' live. A WinForms timer on that thread closes every message box the program shows and keeps its
''' text in Messages, answering OK where the box has it. The device
''' stand-in runs in-process: the PM on its LAN port 5025, all three instruments on USB port 15026.
''' The working folder holds the driver file that Form1_Load looks for, so the program lists the
''' stand-in's USB devices and connects its PM as it starts.
''' </summary>
Friend NotInheritable Class App
    Private Shared UiThread As Thread
    Private Shared ReadOnly Shown As New ManualResetEventSlim()
    Private Shared Main As Form
    Private Shared ReadOnly Gate As New Object()
    Private Shared ReadOnly MessageList As New List(Of String)
    ''' <summary>File names for the next file dialogs; an empty one cancels the dialog.</summary>
    Public Shared ReadOnly FileAnswers As New Queue(Of String)
    Public Shared Device As DeviceStandIn.StandIn
    ''' <summary>The message boxes shown while the program started.</summary>
    Public Shared StartMessages As List(Of String)
    ''' <summary>The status text, the USB device box and the enabled device tabs right after the start.</summary>
    Public Shared StartStatus As String
    Public Shared StartUsbDevices As List(Of String)
    Public Shared StartUsbDevice As String
    Public Shared StartEnabledTabs As Integer

    Public Shared Sub Start()
        SyncLock Gate
            If UiThread IsNot Nothing Then Return
            Environment.SetEnvironmentVariable("PM1000_USB_PORT", "15026")
            Environment.CurrentDirectory = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "pm1000-tests-" & Guid.NewGuid().ToString("N"))).FullName
            ' MONO_IOMAP maps the backslashes when a file is made, so a plain touch makes it.
            Process.Start(New ProcessStartInfo("touch", """C:\WINDOWS\System32\FTD2XX.DLL""") With {.UseShellExecute = False}).WaitForExit()
            Device = New DeviceStandIn.StandIn(DeviceStandIn.Light.Load(Nothing))
            Device.Start(5025, 15026)
            UiThread = New Thread(AddressOf RunProgram)
            UiThread.SetApartmentState(ApartmentState.STA)
            UiThread.IsBackground = True
            UiThread.Start()
            AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf CloseProgram
        End SyncLock
        If Not Shown.Wait(TimeSpan.FromSeconds(60)) Then Throw New TimeoutException("the main window did not show")
    End Sub

    Private Shared Sub RunProgram()
        Dim Closer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler Closer.Tick, AddressOf CloseMessageBoxes
        Closer.Start()
        AddHandler Application.Idle, AddressOf WatchStart
        PM1000.My.MyProject.Application.Run(New String() {})
    End Sub

    ''' <summary>Closes the program's windows on their own thread, so none is left to a finalizer.</summary>
    Private Shared Sub CloseProgram(sender As Object, e As EventArgs)
        Try
            Main.Invoke(Sub() Application.Exit())
            UiThread.Join(5000)
        Catch ex As Exception
        End Try
        Device.Stop()
    End Sub

    Private Shared Sub WatchStart(sender As Object, e As EventArgs)
        Dim MainForm As Form = PM1000.My.MyProject.Forms.Form1
        If MainForm.Visible Then
            RemoveHandler Application.Idle, AddressOf WatchStart
            Main = MainForm
            StartMessages = TakeMessages()
            Dim Started As PM1000.Form1 = CType(MainForm, PM1000.Form1)
            StartStatus = Started.Label_Connected.Text
            StartUsbDevices = Started.ComPortBox1.Items.Cast(Of String).ToList()
            StartUsbDevice = Started.ComPortBox1.Text
            StartEnabledTabs = Started.TabControl1.TabPages.Cast(Of TabPage).Count(Function(p) p.Enabled)
            Shown.Set()
        End If
    End Sub

    Private Shared Sub CloseMessageBoxes(sender As Object, e As EventArgs)
        For Each Box As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Box.GetType().Name = "DialogForm" Then AnswerFileDialog(Box)
            If Box.GetType().Name <> "MessageBoxForm" Then Continue For
            Dim Text As String = CStr(Box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Box))
            Dim Buttons() As Button = CType(Box.GetType().GetField("buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Box), Button())
            SyncLock Gate
                MessageList.Add(Text)
                Dim Choice As Button = Buttons.FirstOrDefault(Function(b) b IsNot Nothing AndAlso b.DialogResult = DialogResult.OK)
                If Choice Is Nothing Then Choice = Buttons.First(Function(b) b IsNot Nothing)
                Choice.PerformClick()
            End SyncLock
        Next
    End Sub

    Private Shared Function Field(ByVal Owner As Object, ByVal Name As String) As Object
        Return Owner.GetType().BaseType.GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Owner)
    End Function

    Private Shared Sub AnswerFileDialog(ByVal Box As Form)
        Dim Dialog As Object = Box.GetType().GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Box)
        If Not TypeOf Dialog Is FileDialog OrElse Not Box.Visible Then Return
        Dim Answer As String
        SyncLock Gate
            Answer = If(FileAnswers.Count > 0, FileAnswers.Dequeue(), "")
        End SyncLock
        If Answer = "" Then
            CType(Field(Dialog, "cancelButton"), Button).PerformClick()
        Else
            CType(Field(Dialog, "fileNameComboBox"), ComboBox).Text = Answer
            CType(Field(Dialog, "openSaveButton"), Button).PerformClick()
        End If
    End Sub

    ''' <summary>The texts of the message boxes shown so far; TakeMessages empties the list.</summary>
    Public Shared Function TakeMessages() As List(Of String)
        SyncLock Gate
            Dim Taken As New List(Of String)(MessageList)
            MessageList.Clear()
            Return Taken
        End SyncLock
    End Function

    ''' <summary>Runs the steps on the program's UI thread and returns their result.</summary>
    Public Shared Function Run(Of T)(ByVal Steps As Func(Of T)) As T
        Start()
        Return CType(Main.Invoke(Steps), T)
    End Function

    Public Shared Sub Run(ByVal Steps As Action)
        Start()
        Main.Invoke(Steps)
    End Sub

    ''' <summary>Lets the UI thread handle its messages (timers, message boxes) for a while.</summary>
    Public Shared Sub Pump(ByVal Milliseconds As Integer)
        Dim Until As DateTime = DateTime.Now.AddMilliseconds(Milliseconds)
        While DateTime.Now < Until
            Run(Sub() Application.DoEvents())
            Thread.Sleep(10)
        End While
    End Sub

    ''' <summary>
    ''' Lets the program run until the condition holds between two timer ticks (a tick that lets
    ''' messages through, as transfers do, is not yet finished), or fails.
    ''' </summary>
    Public Shared Sub WaitUntil(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Integer = 20)
        Dim Until As DateTime = DateTime.Now.AddSeconds(Seconds)
        While Not Run(Function() Not Forms.Form1.UpdateActive AndAlso Condition())
            If DateTime.Now > Until Then Throw New TimeoutException("condition not reached")
            Pump(100)
        End While
    End Sub

    ''' <summary>Runs a Form1 handler (a Private Sub x(sender, e)) as its control's event would.</summary>
    Public Shared Sub Handle(ByVal Target As Object, ByVal Handler As String)
        Target.GetType().GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(Target, {Nothing, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Connects the PM over LAN with the program's own Connect button, once, after Device >
    ''' Disconnect where the PM is connected over USB.
    ''' </summary>
    Public Shared Sub ConnectLan()
        Run(Sub()
                Dim Main = Forms.Form1
                If Main.DevPM.IsConnectedByUSB Then Handle(Main, "DisconnectToolStripMenuItem_Click")
                If Main.DevPM.IsConnectedByLAN And Main.Label_Connected.Text = "Connected" Then Return
                ' A USB disconnect leaves the LAN socket open but the window disconnected.
                If Main.DevPM.IsConnectedByLAN Then Main.Comm.LAN_Disconnect(Main.DevPM)
                Main.TextBoxLanDevice.Text = "127.0.0.1"
                Handle(Main, "ButtonLanConnect_Click")
            End Sub)
    End Sub

    ''' <summary>Connects the PM over USB alone, picking the entry that Form1_Load listed in the USB device box.</summary>
    Public Shared Sub ConnectUsb()
        Run(Sub()
                Dim Main = Forms.Form1
                If Main.DevPM.IsConnectedByLAN Then Main.Comm.LAN_Disconnect(Main.DevPM)
                If Main.DevPM.IsConnectedByUSB Then Return
                Main.ComPortBox1.SelectedIndex = 0
                Main.ComPortBox1.SelectedItem = "PM1000 STANDIN"
            End Sub)
    End Sub

    ''' <summary>
    ''' Sets the stand-in's light (samples "S1 S2 S3 DOP P" and dut_* lines) and returns what
    ''' earlier tests turned back to rest: EPS plates at 0 V, the PM's G matrix the identity.
    ''' </summary>
    Public Shared Sub SetLight(ByVal ParamArray Lines() As String)
        Start()
        Dim File As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(File, Lines)
        Device.Locked(Sub()
                          Device.Pm.Light = DeviceStandIn.Light.Load(File)
                          For Channel As Integer = 0 To 15
                              Device.Eps.Regs(50 + Channel) = 8192
                          Next
                          For Element As Integer = 0 To 15
                              Device.Pm.Regs(790 + Element) = If(Element Mod 5 = 0, 49152US, 32768US)
                          Next
                      End Sub)
    End Sub

    ''' <summary>Saves 1024 samples of one SOP (raw words) at 1000 µW through the program's own SaveData, on the UI thread.</summary>
    Public Shared Sub SaveSteadyFile(ByVal Name As String, ByVal S1 As UShort, ByVal S2 As UShort, ByVal S3 As UShort)
        Dim Samples As New FileParams()
        For i As Integer = 0 To 1023
            Samples.Data1(i) = 1000
            Samples.Data2(i) = S1
            Samples.Data3(i) = S2
            Samples.Data4(i) = S3
        Next
        Forms.Form1.System_Filename = Name
        Forms.Form1.CancelTransfer = False
        Forms.Form1.FileIO.SaveData(Samples)
    End Sub

    Public Shared ReadOnly Property Forms As PM1000.My.MyProject.MyForms
        Get
            Return PM1000.My.MyProject.Forms
        End Get
    End Property
End Class
