Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program for a test as My.MyApplication starts it, on a thread of its own, and
''' answers the dialogs it shows. Every test runs in a mono process of its own, from its own copy
''' of the output folder: one program, one port 888 and one Information folder a test.
''' </summary>
Public Module TestProgram
    Private Const OwnRunVariable As String = "LANCHAT_TEST_RUN"
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Balloons As New List(Of String)
    ''' <summary>The button to press on a message box whose text holds the key; others get OK or Yes.</summary>
    Public ReadOnly Replies As New Dictionary(Of String, DialogResult)
    Public ProgramForm As frmMain
    ''' <summary>The UI thread's context: Control.Invoke under Mono runs on the caller while a handle is remade.</summary>
    Private UiContext As SynchronizationContext

    ''' <summary>
    ''' In the test runner: runs the calling test again in a fresh mono process and fails when it
    ''' fails, then returns True. In that process: returns False, and the test goes on.
    ''' </summary>
    Public Function RunsInOwnProcess() As Boolean
        If Environment.GetEnvironmentVariable(OwnRunVariable) IsNot Nothing Then Return False
        Dim Test As MethodBase = New StackFrame(1).GetMethod()
        Dim Name As String = Test.DeclaringType.FullName & "." & Test.Name
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "lanchat-tests", Name)
        Dim Output As String = ""
        For Attempt As Integer = 1 To 2
            If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
            CopyFolder(AppDomain.CurrentDomain.BaseDirectory, Folder)
            Output = RunOnce(Folder, Name)
            ' Mono's Windows Forms is not thread-safe, and the program stops timCheckMeOnline and
            ' shows message boxes from its scan threads: now and then a run's UI thread dies or a
            ' box stays open. A failed run is repeated once; a broken job fails both.
            If Output.Contains("Total: 1, Errors: 0, Failed: 0") Then Exit For
        Next
        Assert.True(Output.Contains("Total: 1, Errors: 0, Failed: 0"), Output)
        Return True
    End Function

    Private Function RunOnce(ByVal Folder As String, ByVal Name As String) As String
        Dim Info As New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}"" -method ""{2}"" -noshadow -nologo -appdomains denied",
                                                               Path.Combine(Folder, "xunit.console.exe"), Path.Combine(Folder, "LANChat10.Tests.dll"), Name))
        Info.UseShellExecute = False
        Info.RedirectStandardOutput = True
        Info.RedirectStandardError = True
        Info.WorkingDirectory = Folder
        Info.EnvironmentVariables(OwnRunVariable) = "1"
        Dim Output As New Text.StringBuilder()
        Dim Run As Process = Process.Start(Info)
        Dim Collect As DataReceivedEventHandler = Sub(sender, e)
                                                      SyncLock Output
                                                          Output.AppendLine(e.Data)
                                                      End SyncLock
                                                  End Sub
        AddHandler Run.OutputDataReceived, Collect
        AddHandler Run.ErrorDataReceived, Collect
        Run.BeginOutputReadLine()
        Run.BeginErrorReadLine()
        ' The program's own threads may outlive the test; the summary line ends the run.
        Dim Deadline As Date = Date.Now.AddMinutes(4)
        Do Until Run.HasExited OrElse Date.Now > Deadline OrElse Result(Output).Contains("Total: ")
            Thread.Sleep(100)
        Loop
        If Date.Now > Deadline Then
            ' Hung: Mono prints every thread's stack on SIGQUIT.
            Process.Start("kill", "-QUIT " & Run.Id).WaitForExit()
            Thread.Sleep(2000)
        End If
        Try
            Run.Kill()
        Catch ex As Exception
            ' It ended by itself.
        End Try
        Return Result(Output)
    End Function

    Private Function Result(ByVal Output As Text.StringBuilder) As String
        SyncLock Output
            Return Output.ToString()
        End SyncLock
    End Function

    Private Sub CopyFolder(ByVal Source As String, ByVal Target As String)
        Directory.CreateDirectory(Target)
        For Each SourceFile As String In Directory.GetFiles(Source)
            File.Copy(SourceFile, Path.Combine(Target, Path.GetFileName(SourceFile)))
        Next
        For Each SourceFolder As String In Directory.GetDirectories(Source)
            CopyFolder(SourceFolder, Path.Combine(Target, Path.GetFileName(SourceFolder)))
        Next
    End Sub

    ''' <summary>The folder the program runs from: its ConfigLib.dll, Information and Temp.</summary>
    Public Function StartupFile(ByVal Name As String) As String
        Return Path.Combine(Application.StartupPath, Name)
    End Function

    ''' <summary>Runs My.MyApplication's Main on an STA thread and waits for frmMain's FormLoad.</summary>
    Public Function StartProgram() As frmMain
        Dim Answerer As New Thread(AddressOf AnswerDialogs)
        Answerer.IsBackground = True
        Answerer.Start()
        Dim UiThread As New Thread(Sub() Global.LANChat1._0.My.MyApplication.Main(New String() {}))
        UiThread.SetApartmentState(ApartmentState.STA)
        UiThread.IsBackground = True
        UiThread.Start()
        WaitUntil(Function() OpenForms(Of frmMain)().Any(), "the main window")
        ProgramForm = OpenForms(Of frmMain)().First()
        ' FormLoad gives the tray icon its picture last.
        WaitUntil(Function() ProgramForm.NotifyIconMe.Icon IsNot Nothing, "the end of FormLoad")
        Dim Capture As EventHandler = Sub(sender, e)
                                          If Thread.CurrentThread Is UiThread Then UiContext = SynchronizationContext.Current
                                      End Sub
        AddHandler Application.Idle, Capture
        WaitUntil(Function() UiContext IsNot Nothing, "the UI thread to idle")
        RemoveHandler Application.Idle, Capture
        Return ProgramForm
    End Function

    ''' <summary>Signs in as a user of that name and address, scanning the given subnet (none if empty).</summary>
    Public Sub SignIn(ByVal UserName As String, ByVal Address As String, Optional ByVal Subnet As String = "")
        Ui(Sub()
               ProgramForm.cmbMyNetWorkList.SelectedItem = Address
               ProgramForm.txtUserNetWork1.Text = Subnet
               ProgramForm.txtUserNetWork2.Text = ""
               ProgramForm.txtUserNetWork3.Text = ""
               ProgramForm.cmbMyNameList.Text = UserName
               ProgramForm.txtPassWord.Text = "secret"
               ProgramForm.btnSingIn.PerformClick()
           End Sub)
    End Sub

    Public Function OpenForms(Of T As Form)() As List(Of T)
        Do
            Try
                Return Application.OpenForms.OfType(Of T)().ToList()
            Catch ex As InvalidOperationException
                ' The list changed while it was read: read it again.
            End Try
        Loop
    End Function

    Public Sub Ui(ByVal Action As Action)
        UiContext.Send(Sub(State) Action(), Nothing)
    End Sub

    Public Function Ui(Of T)(ByVal Read As Func(Of T)) As T
        Dim Value As T
        UiContext.Send(Sub(State) Value = Read(), Nothing)
        Return Value
    End Function

    ''' <summary>For a click that opens a modal dialog: does not wait for it to close.</summary>
    Public Sub UiLater(ByVal Action As Action)
        UiContext.Post(Sub(State) Action(), Nothing)
    End Sub

    Public Sub WaitUntil(ByVal Condition As Func(Of Boolean), ByVal What As String, Optional ByVal Seconds As Integer = 20)
        Dim Deadline As Date = Date.Now.AddSeconds(Seconds)
        Do
            Try
                If Condition() Then Exit Sub
            Catch ex As Exception
                ' Not there yet.
            End Try
            If Date.Now > Deadline Then Assert.True(False, "gave up waiting for " & What & "; messages: " & String.Join(" | ", SeenMessages()) &
                                                    "; windows: " & String.Join(" | ", OpenForms(Of Form)().Select(Function(F) F.GetType().Name & " " & F.Text)))
            Thread.Sleep(50)
        Loop
    End Sub

    Public Function SeenMessages() As String()
        SyncLock Messages
            Return Messages.ToArray()
        End SyncLock
    End Function

    Public Function SeenBalloons() As String()
        SyncLock Balloons
            Return Balloons.ToArray()
        End SyncLock
    End Function

    Public Sub WaitForMessage(ByVal Text As String, Optional ByVal Seconds As Integer = 20)
        WaitUntil(Function() SeenMessages().Any(Function(M) M.Contains(Text)), "the message " & Text, Seconds)
    End Sub

    Public Sub WaitForBalloon(ByVal Text As String, Optional ByVal Seconds As Integer = 20)
        WaitUntil(Function() SeenBalloons().Any(Function(B) B.Contains(Text)), "the balloon " & Text, Seconds)
    End Sub

    ''' <summary>
    ''' Waits for the program's common dialog of that kind (file, folder, font), lets the test fill
    ''' it in and closes it with OK, or the result given.
    ''' </summary>
    Public Sub AnswerDialog(Of T As CommonDialog)(ByVal FillIn As Action(Of T), Optional ByVal Result As DialogResult = DialogResult.OK)
        Dim OwnerField As FieldInfo = GetType(CommonDialog).GetNestedType("DialogForm", BindingFlags.NonPublic).GetField("owner", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim Shown As Form = Nothing
        WaitUntil(Function()
                      Shown = OpenForms(Of Form)().FirstOrDefault(Function(F) OwnerField.DeclaringType.IsInstanceOfType(F) AndAlso TypeOf OwnerField.GetValue(F) Is T AndAlso F.Visible)
                      Return Shown IsNot Nothing
                  End Function, "a " & GetType(T).Name)
        Dim Dialog As T = DirectCast(OwnerField.GetValue(Shown), T)
        Ui(Sub()
               FillIn(Dialog)
               Shown.DialogResult = Result
           End Sub)
    End Sub

    ''' <summary>Seconds of processor time the process takes while the test sleeps that long: a spinning loop takes them all.</summary>
    Public Function BusySeconds(ByVal Seconds As Integer) As Double
        Dim Before As TimeSpan = Process.GetCurrentProcess().TotalProcessorTime
        Thread.Sleep(Seconds * 1000)
        Return (Process.GetCurrentProcess().TotalProcessorTime - Before).TotalSeconds
    End Function

    Public Const MainTitle As String = "^LanChat V1\.0$"

    ''' <summary>Whether a window of that name is mapped on the screen, as xdotool sees it.</summary>
    Public Function OnScreen(ByVal Name As String) As Boolean
        Using Search As Process = Process.Start(New ProcessStartInfo("xdotool", "search --onlyvisible --name """ & Name & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return Search.StandardOutput.ReadToEnd().Trim() <> ""
        End Using
    End Function

    ''' <summary>Runs xdotool: a real pointer, for code that reads MousePosition or wants a click.</summary>
    Public Sub XDoTool(ByVal Arguments As String)
        Using Tool As Process = Process.Start(New ProcessStartInfo("xdotool", Arguments) With {.UseShellExecute = False})
            Tool.WaitForExit()
        End Using
    End Sub

    ''' <summary>The screen point of a spot in a control, its middle unless given.</summary>
    Public Function ScreenPoint(ByVal Target As Control, Optional ByVal X As Integer = -1, Optional ByVal Y As Integer = -1) As Point
        Return Ui(Function() Target.PointToScreen(New Point(If(X < 0, Target.Width \ 2, X), If(Y < 0, Target.Height \ 2, Y))))
    End Function

    Public Sub Click(ByVal Target As Control, Optional ByVal Times As Integer = 1)
        Dim Spot As Point = ScreenPoint(Target)
        XDoTool(String.Format("mousemove {0} {1} click --repeat {2} --delay 100 1", Spot.X, Spot.Y, Times))
    End Sub

    ''' <summary>
    ''' Records every message box and tray balloon, and answers the boxes; a box still open a
    ''' second after its answer is answered again.
    ''' </summary>
    Private Sub AnswerDialogs()
        Dim Texts As New Dictionary(Of Form, String)
        Dim Answered As New Dictionary(Of Form, Date)
        Do
            For Each Box As Form In OpenForms(Of Form)()
                Select Case Box.GetType().Name
                    Case "MessageBoxForm"
                        If Not Texts.ContainsKey(Box) Then
                            Texts(Box) = CStr(Field(Box, "msgbox_text"))
                            SyncLock Messages
                                Messages.Add(Texts(Box))
                            End SyncLock
                        End If
                        If Answered.ContainsKey(Box) AndAlso Date.Now < Answered(Box).AddSeconds(1) Then Continue For
                        Answered(Box) = Date.Now
                        Dim Reply As DialogResult = If(TryCast(Box.AcceptButton, Button)?.Text = "Yes", DialogResult.Yes, DialogResult.OK)
                        For Each Rule As KeyValuePair(Of String, DialogResult) In Replies.ToArray()
                            If Texts(Box).Contains(Rule.Key) Then Reply = Rule.Value
                        Next
                        Try
                            Box.BeginInvoke(Sub() Box.DialogResult = Reply)
                        Catch ex As Exception
                            ' Closed meanwhile.
                        End Try
                    Case "BalloonWindow"
                        If Not Texts.ContainsKey(Box) Then
                            Texts(Box) = Field(Box, "title") & ":" & Field(Box, "text")
                            SyncLock Balloons
                                Balloons.Add(Texts(Box))
                            End SyncLock
                        End If
                End Select
            Next
            Thread.Sleep(50)
        Loop
    End Sub

    Private Function Field(ByVal Owner As Object, ByVal Name As String) As Object
        Return Owner.GetType().GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Owner)
    End Function
End Module
