' How the tests run the program. Mono takes Application.StartupPath from the command line, so a
' test that runs the program's own code runs in a child process of this assembly started from the
' test folder, where the build put the program, its databases and its bmp folder: Run in the
' test, then Start, Ui, WaitUntil and Finish inside the child. Message boxes and file dialogs
' that the program opens are answered by a background thread, from Answers and FileName.
Imports System.Reflection

' Every test that runs the program uses the same folder, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module Host

    ''' <summary>The child process: args(0) is "Class.Method" of a Shared Sub of the tests.</summary>
    Public Function Main(ByVal args As String()) As Integer
        Dim code As Integer = 0
        Try
            Dim names As String() = args(0).Split("."c)
            GetType(Host).Assembly.GetType("CalibrationStation.Tests." & names(0), True) _
                .GetMethod(names(1)).Invoke(Nothing, Nothing)
            Finish()
        Catch ex As TargetInvocationException
            Console.WriteLine(ex.InnerException.ToString())
            code = 1
        End Try
        ' The program's own threads (polling) may still run after a failure.
        Environment.Exit(code)
        Return code
    End Function

    Private ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory

    ''' <summary>
    ''' In a test: runs body ("Class.Method") in a child process, with args on the program's command
    ''' line, and fails with the child's output when the child fails. Unless fresh is False, the
    ''' files the program keeps beside itself are first put back as the build left them.
    ''' </summary>
    Public Sub Run(ByVal body As String, Optional ByVal args As String = "", Optional ByVal fresh As Boolean = True)
        If fresh Then
            File.Copy(Path.Combine(Folder, "CStationSys.orig"), Path.Combine(Folder, "CStationSys.mdb"), True)
            For Each name As String In New String() {"CStationLog.mdb", "CStation.ini", "station.txt", "CStation.upd"}
                File.Delete(Path.Combine(Folder, name))
            Next
            For Each name As String In New String() {"log", "CStationLog_Trend", "out"}
                If Directory.Exists(Path.Combine(Folder, name)) Then Directory.Delete(Path.Combine(Folder, name), True)
            Next
        End If
        ' Mono's file dialog opens on the desktop folder and stops at a message box where it is missing.
        Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
        Dim info As New ProcessStartInfo("mono", "--debug """ & Path.Combine(Folder, "CalibrationStation.Tests.exe") & """ " & body & " " & args)
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.WorkingDirectory = Folder
        Using child As Process = Process.Start(info)
            Dim output As Threading.Tasks.Task(Of String) = child.StandardOutput.ReadToEndAsync()
            If Not child.WaitForExit(300000) Then
                ' Mono writes the stacks of all threads to standard output on SIGQUIT.
                Shell("kill -QUIT " & child.Id)
                child.WaitForExit(5000)
                child.Kill()
            End If
            child.WaitForExit()
            Assert.True(child.ExitCode = 0, output.Result)
        End Using
    End Sub

    ''' <summary>What the next message boxes are answered with, in order; OK (or Yes) when empty.</summary>
    Public ReadOnly Answers As New Queue(Of DialogResult)
    ''' <summary>The text of every message box the program showed.</summary>
    Public ReadOnly Messages As New List(Of String)
    ''' <summary>The file name given to the next file dialog.</summary>
    Public FileName As String

    Private m_Main As Threading.Thread
    Private m_Stop As Boolean

    ''' <summary>Starts the program as its Sub Main does and waits for the main window.</summary>
    Public Sub Start(ByVal ParamArray args As String())
        Dim answerer As New Threading.Thread(AddressOf AnswerDialogs)
        answerer.IsBackground = True
        answerer.Start()
        m_Main = New Threading.Thread(AddressOf mdlCalibrationStation.Main)
        m_Main.SetApartmentState(Threading.ApartmentState.STA)
        m_Main.IsBackground = True
        m_Main.Start()
        WaitUntil(Function() g_MainForm IsNot Nothing AndAlso g_MainForm.IsHandleCreated AndAlso g_MainForm.Visible, 60)
        ' Its Load handler ends by starting the polling thread; a call on the window thread can run
        ' before that.
        Dim polling As FieldInfo = GetType(frmMain).GetField("m_PollingThread", BindingFlags.NonPublic Or BindingFlags.Instance)
        WaitUntil(Function() polling.GetValue(g_MainForm) IsNot Nothing, 60)
        Ui(Sub() g_MainForm.Update())
    End Sub

    ''' <summary>Closes the main window (answering its confirmation) and waits for Sub Main to end.</summary>
    Public Sub Finish()
        If m_Main Is Nothing Then Return
        If m_Main.IsAlive Then
            Answers.Clear()
            Ui(Sub() g_MainForm.Close())
            m_Main.Join(60000)
        End If
        m_Stop = True
        m_Main = Nothing
    End Sub

    ''' <summary>Runs action on the main window's thread, as a click does.</summary>
    Public Sub Ui(ByVal action As Action)
        g_MainForm.Invoke(action)
    End Sub

    Public Function Ui(Of T)(ByVal func As Func(Of T)) As T
        Return CType(g_MainForm.Invoke(func), T)
    End Function

    ''' <summary>Presses keys on a form as the keyboard does (its KeyDown handlers run).</summary>
    Public Sub Press(ByVal form As Form, ByVal keys As Keys)
        Dim onKeyDown As MethodInfo = GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        form.Invoke(Sub() onKeyDown.Invoke(form, New Object() {New KeyEventArgs(keys)}))
    End Sub

    ''' <summary>Raises an event of a control as the mouse or keyboard does (a click, a drag, a column click).</summary>
    Public Sub Raise(ByVal control As Control, ByVal method As String, ByVal args As EventArgs)
        Dim info As MethodInfo = control.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {args.GetType()}, Nothing)
        Ui(Sub() info.Invoke(control, New Object() {args}))
    End Sub

    Public Sub WaitUntil(ByVal condition As Func(Of Boolean), ByVal seconds As Integer)
        Dim limit As DateTime = Now.AddSeconds(seconds)
        Do Until condition()
            If Now > limit Then Throw New TimeoutException("Waited " & seconds & " s in vain; messages: " & String.Join(" | ", Messages.ToArray()))
            Threading.Thread.Sleep(200)
        Loop
    End Sub

    ''' <summary>
    ''' Writes the stand-in station's file (stubs/Station): which detectors are docked. The station
    ''' reads it before every frame; a write that meets that read (a sharing violation) is tried again.
    ''' </summary>
    Public Sub Station(ByVal ParamArray lines As String())
        Try
            File.WriteAllLines(Path.Combine(Folder, "station.txt"), lines)
        Catch ex As IOException
            Threading.Thread.Sleep(50)
            Station(lines)
        End Try
    End Sub

    ''' <summary>The printer is CUPS's PDF queue: .ci/run sets it up, else it is set up here (as root).</summary>
    Public Sub Printer()
        Assert.Equal("", Shell("lpstat -p PDF >/dev/null 2>&1 || { " & _
            "for i in $(seq 40); do lpstat -r 2>/dev/null | grep -q ""scheduler is running"" && break; pgrep -x cupsd >/dev/null || /usr/sbin/cupsd; sleep 0.5; done; " & _
            "lpadmin -p PDF -v cups-pdf:/ -E -m lsb/usr/cups-pdf/CUPS-PDF_opt.ppd; } >/dev/null 2>&1; lpstat -p PDF >/dev/null 2>&1 || echo no PDF queue"))
    End Sub

    ''' <summary>
    ''' Clicks a print button (OK to its question) and gives the text, spaces removed, of the PDF
    ''' that cups-pdf writes into $HOME/PDF holding marker; pages are parted by form feeds.
    ''' </summary>
    Public Function Printed(ByVal click As Action, ByVal marker As String) As String
        Dim pdfFolder As String = Path.Combine(Environment.GetEnvironmentVariable("HOME"), "PDF")
        Dim pdfs As Func(Of String()) = Function() If(Directory.Exists(pdfFolder), Directory.GetFiles(pdfFolder, "*.pdf"), New String() {})
        Dim before As String() = pdfs()
        Ui(click)
        Dim text As String = Nothing
        WaitUntil(Function()
                      For Each pdf As String In pdfs().Except(before)
                          Dim t As String = Shell("pdftotext -layout '" & pdf & "' - 2>/dev/null").Replace(" ", "")
                          If t.Contains(marker) Then text = t
                      Next
                      Return text IsNot Nothing
                  End Function, 60)
        Return text
    End Function

    ''' <summary>Runs a bash command line and gives its output.</summary>
    Public Function Shell(ByVal command As String) As String
        Dim info As New ProcessStartInfo("bash", "-c """ & command.Replace("""", "\""") & """")
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        Using p As Process = Process.Start(info)
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>The rows a query gives: the values of each, space separated.</summary>
    Public Function Rows(ByVal database As String, ByVal sql As String) As String()
        Dim con As New General.OleDbCon(database, "", 1000, 10)
        Dim result As New List(Of String)
        Dim reader = con.SelectSql(sql)
        Do While reader.Read()
            Dim values(reader.FieldCount - 1) As String
            For i As Integer = 0 To reader.FieldCount - 1
                values(i) = CStr(reader.GetValue(i))
            Next
            result.Add(String.Join(" ", values))
        Loop
        reader.Close()
        con.Disconnect()
        Return result.ToArray()
    End Function

    Private Sub AnswerDialogs()
        Do Until m_Stop
            Threading.Thread.Sleep(300)
            ' A form can open or close while the list is read or the form answered; the next pass
            ' sees it again. An exception left to end this thread would end the process.
            Try
                Dim forms As New List(Of Form)
                SyncLock Messages
                    For Each f As Form In Application.OpenForms
                        forms.Add(f)
                    Next
                End SyncLock
                For Each f As Form In forms
                    Dim kind As String = f.GetType().Name
                    If kind = "MessageBoxForm" Then
                        f.Invoke(Sub() AnswerMessage(f))
                    ElseIf kind = "DialogForm" Then
                        f.Invoke(Sub() AnswerFile(f))
                    End If
                Next
            Catch ex As Exception
            End Try
        Loop
    End Sub

    Private Sub AnswerMessage(ByVal box As Form)
        If box.IsDisposed OrElse Not box.Visible Then Return
        Dim text As String = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
        Messages.Add(text)
        Dim answer As DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.None)
        For Each b As Button In AllControls(box).OfType(Of Button)()
            If b.DialogResult = answer OrElse (answer = DialogResult.None AndAlso (b.DialogResult = DialogResult.OK OrElse b.DialogResult = DialogResult.Yes)) Then
                b.PerformClick()
                Return
            End If
        Next
    End Sub

    Private Sub AnswerFile(ByVal dialog As Form)
        If dialog.IsDisposed OrElse Not dialog.Visible OrElse FileName Is Nothing Then Return
        Dim controls As List(Of Control) = AllControls(dialog)
        controls.OfType(Of ComboBox)().First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = FileName
        FileName = Nothing
        controls.OfType(Of Button)().First(Function(b) b.Text.Contains("Save") OrElse b.Text.Contains("Open")).PerformClick()
    End Sub

    Private Function AllControls(ByVal parent As Control) As List(Of Control)
        Dim list As New List(Of Control)
        For Each c As Control In parent.Controls
            list.Add(c)
            list.AddRange(AllControls(c))
        Next
        Return list
    End Function
End Module
