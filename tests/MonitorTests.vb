''' <summary>
''' Exercises the main window's message monitor and the control line window against relays on
''' pseudo-terminals. The grid always keeps its full set of rows, so tests read lines through
''' Program.Monitor, which skips empty rows. A user's scroll is imitated by setting the first shown
''' row and then calling the grid's protected OnScroll by reflection, which the form answers by
''' entering or leaving history mode.
''' </summary>
Public Class MonitorTests

    ''' <summary>
    ''' FirstRow chooses the top row from the grid: 0 is the top of the buffer, and Rows.Count minus
    ''' the rows shown is the bottom.
    ''' </summary>
    Private Shared Sub Scroll(P As Program, FirstRow As Func(Of DataGridView, Integer))
        P.Ui(Sub()
                 P.Form.MsgArea.FirstDisplayedScrollingRowIndex = FirstRow(P.Form.MsgArea)
                 GetType(DataGridView).GetMethod("OnScroll", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(P.Form.MsgArea, New Object() {New ScrollEventArgs(ScrollEventType.ThumbPosition, 0)})
             End Sub)
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheMonitor()
        Using P As New Program()
            P.StartRelay()
            P.A.Send("gone" & vbCr)
            P.B.WaitFor(vbCr)
            ' The "   > " prefix marks a line passed from COM A to COM B.
            Assert.Equal({"   > gone[CR]"}, Program.WaitFor(Function() If(P.Monitor().Length = 0, Nothing, P.Monitor())))
            P.Ui(Sub() P.Form.電文モニター領域消去ToolStripMenuItem.PerformClick())
            Assert.Empty(P.Monitor())
        End Using
    End Sub

    <Fact>
    Public Sub ScrolledUpTheMonitorShowsTheWholeBufferAndStaysUntilBackAtTheBottom()
        Using P As New Program()
            P.StartRelay()
            P.A.Send("h1" & vbCr & "h2" & vbCr)
            P.B.WaitFor("h2" & vbCr)
            Program.WaitFor(Function() P.Monitor().Length = 2)

            Scroll(P, Function(Grid) 0)
            Assert.True(P.Ui(Function() P.Form.MsgAreaHistoryMode))
            ' Of the 1025 rows, the two lines sit in rows 1022 and 1023, and the last row, 1024,
            ' stays empty.
            Assert.Equal({"   > h1[CR]", "   > h2[CR]", ""}, P.Ui(Function() {P.Form.MsgArea.Rows(1022).Cells(0).Value, P.Form.MsgArea.Rows(1023).Cells(0).Value, P.Form.MsgArea.Rows(1024).Cells(0).Value}))
            P.A.Send("h3" & vbCr)
            P.B.WaitFor("h3" & vbCr)
            ' The pause gives h3 time to reach the monitor; while the view is scrolled up it must
            ' not appear.
            Threading.Thread.Sleep(200)
            Assert.Equal({"   > h1[CR]", "   > h2[CR]"}, P.Monitor())

            Scroll(P, Function(Grid) Grid.Rows.Count - Grid.DisplayedRowCount(False))
            Assert.False(P.Ui(Function() P.Form.MsgAreaHistoryMode))
            ' Back at the bottom, history mode ends and the newest line, h3, takes row 1023.
            Assert.Equal("   > h3[CR]", P.Ui(Function() P.Form.MsgArea.Rows(1023).Cells(0).Value))
        End Using
    End Sub

    <Fact>
    Public Sub ControlLinesShowAnOpenPortAndHoldAClosedPartnersInputsOn()
        Using P As New Program()
            P.StartRelay(WithCOMB:=False)
            P.Ui(Sub() P.Form.制御ラインモニタCToolStripMenuItem.PerformClick())
            Dim Lines As ControlLine = Program.WaitFor(Function() P.Ui(Function() Application.OpenForms.OfType(Of ControlLine)().FirstOrDefault()))
            ' COM A's DCD, DSR and CTS show OK because an open port's inputs follow its own DTR
            ' and RTS; with no COM B, its DCD shows - while its DSR and CTS stay OK.
            Assert.Equal({"OK", "OK", "OK", "-", "OK", "OK"}, P.Ui(Function() {Lines.COMA_DCD.Text, Lines.COMA_DSR.Text, Lines.COMA_CTS.Text, Lines.COMB_DCD.Text, Lines.COMB_DSR.Text, Lines.COMB_CTS.Text}))
            ' COM A's DSR label is enabled and COM B's is not, since COM B is not open.
            Assert.Equal({True, True, True, False}, P.Ui(Function() {P.Form.COMA.DtrEnable, P.Form.COMA.RtsEnable, Lines.COMA_DSR_label.Enabled, Lines.COMB_DSR_label.Enabled}))
        End Using
    End Sub

    <Fact>
    Public Sub EachPortsInputsDriveTheOtherPortsOutputs()
        Using P As New Program()
            P.StartRelay()
            ' Turning off COM A's RTS, which its own CTS follows, must turn off COM B's RTS, while
            ' DTR stays on for both ports.
            P.Ui(Sub() P.Form.COMA.RtsEnable = False)
            Assert.False(Program.WaitFor(Function() P.Ui(Function() If(P.Form.COMB.RtsEnable, Nothing, CObj(False)))))
            Assert.True(P.Ui(Function() P.Form.COMB.DtrEnable AndAlso P.Form.COMA.DtrEnable AndAlso Not P.Form.COMA.RtsEnable))
        End Using
    End Sub

End Class
