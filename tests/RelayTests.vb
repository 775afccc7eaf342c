''' <summary>
''' Checks the relay between the two ports. Lines are passed on whole and shown in the monitor with
''' a prefix for each direction; unterminated data is flushed; the main window's send boxes expand
''' mnemonics. Each test uses CR as the newline, sends through a device's far end and waits on the
''' other device's received text.
''' </summary>
Public Class RelayTests

    <Fact>
    Public Sub LinesFromCOMAGoToCOMBAndAreShown()
        Using P As New Program()
            P.StartRelay()
            P.A.Send("hello" & vbCr & "wor")
            ' wor has no CR yet, so only hello and its CR reach B.
            Assert.Equal("hello" & vbCr, P.B.WaitFor(vbCr))
            Assert.Contains("   > hello[CR]", P.Monitor())
        End Using
    End Sub

    <Fact>
    Public Sub LinesFromCOMBGoToCOMAAndAreShown()
        Using P As New Program()
            P.StartRelay()
            P.B.Send("back" & vbCr)
            Assert.Equal("back" & vbCr, P.A.WaitFor(vbCr))
            Assert.Contains("      < back[CR]", P.Monitor())
        End Using
    End Sub

    <Fact>
    Public Sub UnterminatedDataIsFlushedAtBufferSizeAndAfterTheTimeout()
        Using P As New Program()
            P.StartRelay()
            P.A.Send(New String("x"c, 1030))
            Threading.Thread.Sleep(500)
            ' The first 1024 x's go out at once when the buffer fills; the last 6 go only after
            ' the newline timeout, so B holds 1024 after half a second and 1030 later.
            Assert.Equal(1024, P.B.Text.Length)
            Assert.Equal(1030, Program.WaitFor(Function() If(P.B.Text.Length = 1030, 1030, 0)))
        End Using
    End Sub

    <Fact>
    Public Sub AfterTheBuffersWrapAFlushedTailTakesNoOldLineEnding()
        Using P As New Program()
            P.StartRelay()
            ' "a" and its CR fill slots 0 and 1; the x's run to the end of each ring, which leaves
            ' the CR of the first lap in the slot after the tail "b".
            Dim Pairs As Device()() = {New Device() {P.A, P.B}, New Device() {P.B, P.A}}
            For Each Pair As Device() In Pairs
                Pair(0).Send("a" & vbCr)
                Pair(1).WaitFor(vbCr)
                Pair(0).Send(New String("x"c, 65534))
            Next
            For Each Pair As Device() In Pairs
                ' B then holds 65536 bytes: a, CR and the 65534 x's.
                Program.WaitFor(Function() Pair(1).Text.Length = 65536, 20)
                Pair(0).Send("b")
                Program.WaitFor(Function() Pair(1).Text.Length >= 65537)
                Threading.Thread.Sleep(300)
                ' Only the b is added, 65537 in all, with no CR left over from the first lap.
                Assert.Equal(65537, Pair(1).Text.Length)
                Assert.EndsWith("xb", Pair(1).Text)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub XonXoffBytesGoStraightAcrossAndStayOutOfTheLine()
        Using P As New Program()
            P.StartRelay("<XonXoffHandshake>true</XonXoffHandshake>")
            P.A.Send("a" & ChrW(17) & "b" & vbCr)
            ' With XON/XOFF on, the XON byte (17) is sent across ahead of the line and kept out of
            ' it, so the monitor shows ab.
            Assert.Equal(ChrW(17) & "ab" & vbCr, P.B.WaitFor(vbCr))
            Assert.Contains("   > ab[CR]", P.Monitor())
        End Using
    End Sub

    <Fact>
    Public Sub SendToCOMAExpandsMnemonicsAddsTheNewlineAndKeepsHistory()
        Using P As New Program()
            P.StartRelay()
            P.Ui(Sub()
                     P.Form.MsgToCOMA.Text = "x[STX]y"
                     P.Form.SendToCOMA.PerformClick()
                 End Sub)
            ' [STX] becomes byte 2 and the CR newline is added; << marks what was sent to COM A.
            Assert.Equal("x" & ChrW(2) & "y" & vbCr, P.A.WaitFor(vbCr))
            Assert.Contains("     << x[STX]y[CR]", P.Monitor())
            Assert.Equal("x[STX]y", P.Ui(Function() P.Form.MsgToCOMA.Items(0)))
        End Using
    End Sub

    <Fact>
    Public Sub EnterInMsgToCOMBSendsToCOMB()
        Using P As New Program()
            P.StartRelay()
            P.Ui(Sub()
                     P.Form.MsgToCOMB.Text = "[[STX]"
                     ' Enter is pressed by calling the protected OnKeyDown; [[STX] goes out as the
                     ' literal text [STX], not as byte 2.
                     GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(P.Form.MsgToCOMB, New Object() {New KeyEventArgs(Keys.Enter)})
                 End Sub)
            Assert.Equal("[STX]" & vbCr, P.B.WaitFor(vbCr))
            Assert.Contains("  >> [STX][CR]", P.Monitor())
        End Using
    End Sub

End Class
