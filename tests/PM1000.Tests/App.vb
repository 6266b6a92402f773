Imports System.Reflection
Imports System.Threading

''' <summary>
''' Runs the program as its own start does (My.Application.Run, which shows the default Form1) on
''' one UI thread, and runs each test's steps on that thread, where the default form instances
''' live. A WinForms timer on that thread closes every message box the program shows and keeps its
''' text in Messages; Answers, when not empty, chooses the button of the next boxes.
''' </summary>
Friend NotInheritable Class App
    Private Shared UiThread As Thread
    Private Shared ReadOnly Shown As New ManualResetEventSlim()
    Private Shared Main As Form
    Private Shared ReadOnly Gate As New Object()
    Private Shared ReadOnly MessageList As New List(Of String)
    Public Shared ReadOnly Answers As New Queue(Of DialogResult)

    Public Shared Sub Start()
        SyncLock Gate
            If UiThread IsNot Nothing Then Return
            UiThread = New Thread(AddressOf RunProgram)
        End SyncLock
        UiThread.SetApartmentState(ApartmentState.STA)
        UiThread.IsBackground = True
        UiThread.Start()
        If Not Shown.Wait(TimeSpan.FromSeconds(60)) Then Throw New TimeoutException("the main window did not show")
    End Sub

    Private Shared Sub RunProgram()
        Dim Closer As New System.Windows.Forms.Timer With {.Interval = 50}
        AddHandler Closer.Tick, AddressOf CloseMessageBoxes
        Closer.Start()
        AddHandler Application.Idle, AddressOf WatchStart
        PM1000.My.MyProject.Application.Run(New String() {})
    End Sub

    Private Shared Sub WatchStart(sender As Object, e As EventArgs)
        Dim MainForm As Form = PM1000.My.MyProject.Forms.Form1
        If MainForm.Visible Then
            RemoveHandler Application.Idle, AddressOf WatchStart
            Main = MainForm
            Shown.Set()
        End If
    End Sub

    Private Shared Sub CloseMessageBoxes(sender As Object, e As EventArgs)
        For Each Box As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Box.GetType().Name <> "MessageBoxForm" Then Continue For
            Dim Text As String = CStr(Box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Box))
            Dim Buttons() As Button = CType(Box.GetType().GetField("buttons", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Box), Button())
            SyncLock Gate
                MessageList.Add(Text)
                Dim Wanted As DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
                Dim Choice As Button = Buttons.FirstOrDefault(Function(b) b IsNot Nothing AndAlso b.DialogResult = Wanted)
                If Choice Is Nothing Then Choice = Buttons.First(Function(b) b IsNot Nothing)
                Choice.PerformClick()
            End SyncLock
        Next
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

    Public Shared ReadOnly Property Forms As PM1000.My.MyProject.MyForms
        Get
            Return PM1000.My.MyProject.Forms
        End Get
    End Property
End Class
