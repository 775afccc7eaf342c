''' <summary>
''' Drives the settings dialogs from the main window's menu and checks that each choice reaches the
''' live settings, the status bar or the controls, and the saved XML file. Each dialog is modal, so
''' it is opened with UiLater, found by Find once visible, then filled and clicked within one Ui
''' call on the program's thread. The port test then relays bytes between two new devices to show
''' the ports reopened with the new settings, and checks that Cancel leaves them as they were.
''' </summary>
Public Class DialogTests

    ''' <summary>
    ''' Polls Application.OpenForms on the program's thread for a visible form of type T, for up to
    ''' WaitFor's five seconds; if none appears in time it gives Nothing, and the caller's next step
    ''' fails on it.
    ''' </summary>
    Private Shared Function Find(Of T As Form)(P As Program) As T
        Return Program.WaitFor(Function() P.Ui(Function() Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(F) F.Visible)))
    End Function

    <Fact>
    Public Sub PortSettingsOkStoresSavesAndReopensAndCancelChangesNothing()
        Using P As New Program()
            P.Start()
            Dim A As Device = P.NewDevice("devA")
            Dim B As Device = P.NewDevice("devB")

            ' UiLater rather than Ui: the click opens a modal dialog, and a blocking Invoke would
            ' not return until the dialog closed.
            P.UiLater(Sub() P.Form.通信設定ToolStripMenuItem.PerformClick())
            Dim Dialog As ComSettings = Find(Of ComSettings)(P)
            P.Ui(Sub()
                     Dialog.COMA_port.SelectedItem = A.DeviceName()
                     Dialog.COMB_port.SelectedItem = B.DeviceName()
                     Dialog.BaudRate.SelectedItem = "115200"
                     Dialog.Parity.SelectedItem = "Even"
                     Dialog.StopBits.SelectedItem = "1.5"
                     Dialog.NewLine.SelectedItem = "CR+LF"
                     Dialog.NewLineTimeout.SelectedItem = "5"
                     Dialog.SetComSettings.PerformClick()
                 End Sub)
            ' The status bar shows 115200 as 115.2K, Even parity as E and the data bits, left at
            ' 8, after the port's device name.
            Dim Expected As String = "COM A:" & A.DeviceName() & ",115.2K,E,8,1.5"
            ' Waiting on the status text, rather than the settings, shows that the OK handling has
            ' finished and the port has reopened.
            Assert.Equal(Expected, Program.WaitFor(Function() P.Ui(Function() If(P.Form.COMAStatus.Text = Expected, Expected, Nothing))))
            Dim Settings As UserSettings = P.Ui(Function() P.Form.UserSettings)
            ' Each selection is stored as a number, and the timeout of 5 chosen in the dialog is
            ' stored as 5000.
            Assert.Equal({2, 3, 2, 5000}, {Settings.Parity, Settings.StopBits, Settings.NewLine, Settings.NewLineTimeout})
            Assert.Equal(vbCrLf, Settings.NewLineString)
            Assert.Contains("<Parity>2</Parity>", File.ReadAllText(P.SettingsFile("L-termDefaultUserSettings.xml")))
            ' With CR+LF as the newline, the lone CR after q must travel with the rest, and the
            ' whole sequence reaches B unchanged, ending at the LF.
            A.Send("q" & vbCr & "r" & vbCrLf)
            Assert.Equal("q" & vbCr & "r" & vbCrLf, B.WaitFor(vbLf))

            P.UiLater(Sub() P.Form.通信設定ToolStripMenuItem.PerformClick())
            Dialog = Find(Of ComSettings)(P)
            P.Ui(Sub()
                     ' A baud rate changed and then cancelled must leave the stored 115200 in
                     ' place.
                     Dialog.BaudRate.SelectedItem = "300"
                     Dialog.CancelComSettings.PerformClick()
                 End Sub)
            ' The handler closes the dialog for good once its modal loop is over.
            Assert.True(Program.WaitFor(Function() P.Ui(Function() Dialog.IsDisposed)))
            Assert.Equal(115200, P.Ui(Function() P.Form.UserSettings.BaudRate))
        End Using
    End Sub

    <Fact>
    Public Sub ReplaceRulesSetInTheDialogRewriteMatchingLines()
        Using P As New Program()
            P.StartRelay()
            P.UiLater(Sub() P.Form.置換設定RToolStripMenuItem.PerformClick())
            Dim Dialog As ReplaceSettings = Find(Of ReplaceSettings)(P)
            P.Ui(Sub()
                     Dim Grid As DataGridView = Dialog.ReplaceSettingsGrid
                     ' Row 0 gets an unchecked rule built around ^skip, and row 1 gets a checked
                     ' rule that turns ping into pong on COM A.
                     For Each Cell In {Tuple.Create(0, 1, CObj(False)), Tuple.Create(0, 3, CObj("^skip")), Tuple.Create(0, 4, CObj("skip")), Tuple.Create(0, 5, CObj("SKIPPED")),
                                       Tuple.Create(1, 1, CObj(True)), Tuple.Create(1, 3, CObj("^ping")), Tuple.Create(1, 4, CObj("ping")), Tuple.Create(1, 5, CObj("pong")), Tuple.Create(1, 6, CObj("COM A"))}
                         Grid.Rows(Cell.Item1).Cells(Cell.Item2).Value = Cell.Item3
                     Next
                     ' Making row 1 the current row selects the rule that the test button tries
                     ' against ping[CR].
                     Grid.CurrentCell = Grid.Rows(1).Cells(3)
                     Dialog.RecvString.Text = "ping[CR]"
                     Dialog.ReplaceTest.PerformClick()
                 End Sub)
            Assert.Equal({"一致", "pong[CR]"}, P.Ui(Function() {Dialog.PatternResult.Text, Dialog.ReplacedResult.Text}))
            P.Ui(Sub() Dialog.ReplaceSet.PerformClick())
            ' Waits until the first two entries of ReplaceCOMAChkList read 2 and 0, which shows
            ' that Set has reached the main window's settings.
            Assert.Equal(Tuple.Create(2, 0), Program.WaitFor(Function() P.Ui(Function() Tuple.Create(P.Form.UserSettings.ReplaceCOMAChkList(0), P.Form.UserSettings.ReplaceCOMAChkList(1)))))

            ' The replaced line goes back out on COM A itself, and the monitor shows it with the
            ' <<< prefix.
            P.A.Send("ping" & vbCr)
            Assert.Equal("pong" & vbCr, P.A.WaitFor(vbCr))
            Assert.Contains("    <<< pong[CR]", P.Monitor())
            ' The skip rule is unchecked, so both lines reach B untouched.
            P.A.Send("skip" & vbCr & "other" & vbCr)
            Assert.Equal("skip" & vbCr & "other" & vbCr, P.B.WaitFor("other" & vbCr))
            Assert.Contains("<string>^ping</string>", File.ReadAllText(P.SettingsFile("L-termDefaultUserSettings.xml")))
        End Using
    End Sub

    <Fact>
    Public Sub FontSizeReachesTheSettingsAndTheControls()
        Using P As New Program()
            P.Start()
            P.UiLater(Sub() P.Form.FontToolStripMenuItem.PerformClick())
            Dim Dialog As FontSettings = Find(Of FontSettings)(P)
            P.Ui(Sub()
                     Dialog.FontSize.SelectedItem = "12"
                     Dialog.SetFontSettings.PerformClick()
                 End Sub)
            ' Waits for the monitor's font to reach 12, then reads the send box's font, so one
            ' value covers both controls.
            Assert.Equal(12.0F, Program.WaitFor(Function() P.Ui(Function() If(P.Form.MsgArea.Font.Size = 12, P.Form.SendToCOMB.Font.Size, 0))))
            Assert.Equal(12, P.Ui(Function() P.Form.SystemSettings.FontSize))
            ' The font size goes to the system settings file, not the user settings file.
            Assert.Contains("<FontSize>12</FontSize>", File.ReadAllText(P.SettingsFile("L-termSystemSettings.xml")))
        End Using
    End Sub

End Class
