<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program from its own start (the assembly's entry point, My.MyApplication) on a thread
''' of its own, with a settings folder of its own and socat pseudo-terminal pairs as serial devices.
''' </summary>
Friend NotInheritable Class Program
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "lterm-" & Guid.NewGuid().ToString("N"))
    Public Form As LTmain
    Private ReadOnly Devices As New List(Of Device)
    Private Runner As Threading.Thread

    Public Sub New()
        Directory.CreateDirectory(Folder)
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Folder)
        ' A file dialog with no initial folder starts on the desktop, and Mono's refuses a missing one.
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", Folder)
    End Sub

    ''' <summary>A settings file's path as the program writes it.</summary>
    Public Function SettingsFile(Name As String) As String
        Return Application.UserAppDataPath & "\" & Name
    End Function

    Public Function NewDevice(Name As String) As Device
        Dim Result As New Device(Path.Combine(Folder, Name))
        Devices.Add(Result)
        Return Result
    End Function

    ''' <summary>Writes the default user settings file: the ports and any further elements.</summary>
    Public Sub WriteSettings(COMA As String, COMB As String, Optional More As String = "")
        File.WriteAllText(SettingsFile("L-termDefaultUserSettings.xml"),
            "<UserSettings><COMA_port>" & COMA & "</COMA_port><COMB_port>" & COMB & "</COMB_port>" & More & "</UserSettings>")
    End Sub

    Public A As Device
    Public B As Device

    ''' <summary>Starts the program with COM A and, unless WithCOMB is False, COM B on new devices, and CR as the newline.</summary>
    Public Sub StartRelay(Optional More As String = "", Optional WithCOMB As Boolean = True)
        A = NewDevice("devA")
        B = If(WithCOMB, NewDevice("devB"), Nothing)
        WriteSettings(A.Port, If(WithCOMB, B.Port, "None"), "<NewLine>0</NewLine>" & More)
        Start()
    End Sub

    Public Sub Start()
        ' Forms of earlier runs may still be listed; this run's is the one that was not. Until Mono
        ' has noted the thread that made its handle, Invoke would run on the calling thread.
        Dim Earlier As List(Of LTmain) = Application.OpenForms.OfType(Of LTmain)().ToList()
        Runner = New Threading.Thread(Sub() GetType(LTmain).Assembly.EntryPoint.Invoke(Nothing, New Object() {New String() {}}))
        Runner.SetApartmentState(Threading.ApartmentState.STA)
        Runner.IsBackground = True
        Runner.Start()
        Form = WaitFor(Function() Application.OpenForms.OfType(Of LTmain)().FirstOrDefault(Function(F) F.InvokeRequired AndAlso Not Earlier.Contains(F)))
        ' Load adds the monitor's rows first and ends by opening the ports, which fills in the status bar.
        WaitFor(Function() Ui(Function() Form.MsgArea.Rows.Count = 1025 AndAlso Form.COMAStatus.Text <> ""))
        ' The display buffer is module state that outlives a run; a new process starts with it empty.
        Ui(Sub() DspBuffClear())
    End Sub

    ''' <summary>The monitor's rows that hold text, top to bottom.</summary>
    Public Function Monitor() As String()
        Return Ui(Function() Form.MsgArea.Rows.Cast(Of DataGridViewRow)().Select(Function(R) CStr(R.Cells(0).Value)).Where(Function(V) V <> "").ToArray())
    End Function

    ''' <summary>Runs the action on the program's thread, as a click or a timer tick would.</summary>
    Public Sub Ui(Action As Action)
        Form.Invoke(Action)
    End Sub

    Public Function Ui(Of T)(Getter As Func(Of T)) As T
        Return DirectCast(Form.Invoke(Getter), T)
    End Function

    ''' <summary>Starts the action on the program's thread without waiting, for a modal dialog.</summary>
    Public Sub UiLater(Action As Action)
        Form.BeginInvoke(Action)
    End Sub

    ''' <summary>
    ''' Answers the dialog that the program shows as a person would: types FileName into a file
    ''' dialog's name box, if given, and clicks the button that says ButtonText.
    ''' </summary>
    Public Sub Answer(ButtonText As String, Optional FileName As String = Nothing)
        Dim Button As Button = WaitFor(Function() Ui(Function() Application.OpenForms.Cast(Of Form)().Where(Function(F) F IsNot Form).SelectMany(Function(F) F.Controls.OfType(Of Button)()).FirstOrDefault(Function(B) B.Text = ButtonText AndAlso B.Visible)))
        Ui(Sub()
               If FileName IsNot Nothing Then
                   Dim Label As Label = Button.Parent.Controls.OfType(Of Label)().First(Function(L) L.Text = "File name:")
                   Button.Parent.Controls.OfType(Of ComboBox)().OrderBy(Function(C) Math.Abs(C.Top - Label.Top)).First().Text = FileName
               End If
               Button.PerformClick()
           End Sub)
    End Sub

    ''' <summary>Waits up to five seconds for the getter to give something other than its default.</summary>
    Public Shared Function WaitFor(Of T)(Getter As Func(Of T), Optional Seconds As Integer = 5) As T
        Dim Until As Date = Now.AddSeconds(Seconds)
        Do
            Dim Value As T = Getter()
            If Not EqualityComparer(Of T).Default.Equals(Value, Nothing) OrElse Now > Until Then Return Value
            Threading.Thread.Sleep(20)
        Loop
    End Function

    ''' <summary>Waits until the file holds Expected, and returns what it holds.</summary>
    Public Shared Function FileText(FileName As String, Expected As String) As String
        WaitFor(Function() File.Exists(FileName) AndAlso File.ReadAllText(FileName).Contains(Expected))
        Return If(File.Exists(FileName), File.ReadAllText(FileName), "")
    End Function

    ''' <summary>Closes the main window as 終了 does and waits for the program to end.</summary>
    Public Sub Close()
        If Form IsNot Nothing AndAlso Runner.IsAlive Then
            Ui(Sub() Form.終了XToolStripMenuItem.PerformClick())
            Runner.Join(10000)
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
        For Each Item As Device In Devices
            Item.Unplug()
        Next
        Directory.Delete(Folder, True)
    End Sub

End Class

''' <summary>
''' A linked pair of pseudo-terminals made by socat: the program opens Port, the test reads and writes
''' the far end.
''' </summary>
Friend NotInheritable Class Device
    Public ReadOnly Port As String
    Private ReadOnly FarEnd As String
    Private Socat As Process
    Private Stream As FileStream
    Private ReadOnly Received As New System.Text.StringBuilder
    Private Shared ReadOnly Latin1 As System.Text.Encoding = System.Text.Encoding.GetEncoding(28591)

    Public Sub New(PortPath As String)
        Port = PortPath
        FarEnd = PortPath & ".far"
        Plug()
    End Sub

    Public Sub Plug()
        File.Delete(Port)
        File.Delete(FarEnd)
        Socat = Process.Start("socat", "pty,raw,echo=0,link=" & Port & " pty,raw,echo=0,link=" & FarEnd)
        Program.WaitFor(Function() File.Exists(Port) AndAlso File.Exists(FarEnd))
        Stream = New FileStream(FarEnd, FileMode.Open, FileAccess.ReadWrite, FileShare.ReadWrite, 1)
        Dim Reading As FileStream = Stream
        Dim Reader As New Threading.Thread(
            Sub()
                Dim Chunk(1023) As Byte
                Try
                    Do
                        Dim Count As Integer = Reading.Read(Chunk, 0, Chunk.Length)
                        If Count <= 0 Then Exit Do
                        SyncLock Received
                            Received.Append(Latin1.GetString(Chunk, 0, Count))
                        End SyncLock
                    Loop
                Catch ex As Exception
                End Try
            End Sub)
        Reader.IsBackground = True
        Reader.Start()
    End Sub

    ''' <summary>The pseudo-terminal that Port links to, as the port settings dialog lists it.</summary>
    Public Function DeviceName() As String
        Dim Readlink As Process = Process.Start(New ProcessStartInfo("readlink", Port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Return Readlink.StandardOutput.ReadToEnd().Trim()
    End Function

    Public Sub Unplug()
        If Socat.HasExited = False Then Socat.Kill()
        Socat.WaitForExit()
        Stream.Dispose()
    End Sub

    Public Sub Send(Data As String)
        Dim Bytes As Byte() = Latin1.GetBytes(Data)
        Stream.Write(Bytes, 0, Bytes.Length)
        Stream.Flush()
    End Sub

    ''' <summary>What the program has written to this device so far, one character a byte.</summary>
    Public ReadOnly Property Text As String
        Get
            SyncLock Received
                Return Received.ToString()
            End SyncLock
        End Get
    End Property

    ''' <summary>Waits until the program has written Expected here, and returns all it wrote.</summary>
    Public Function WaitFor(Expected As String) As String
        Program.WaitFor(Function() Text.Contains(Expected))
        Return Text
    End Function

End Class
