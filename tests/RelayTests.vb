Public Class RelayTests

    Private Shared Function Relay(Optional More As String = "") As Tuple(Of Program, Device, Device)
        Dim P As New Program()
        Dim A As Device = P.NewDevice("devA")
        Dim B As Device = P.NewDevice("devB")
        P.WriteSettings(A.Port, B.Port, "<NewLine>0</NewLine>" & More)
        P.Start()
        Return Tuple.Create(P, A, B)
    End Function

    <Fact>
    Public Sub LinesFromCOMAGoToCOMBAndAreShown()
        Dim R = Relay()
        Using P As Program = R.Item1
            R.Item2.Send("hello" & vbCr & "wor")
            Assert.Equal("hello" & vbCr, R.Item3.WaitFor(vbCr))
            Assert.Contains("   > hello[CR]", P.Monitor())
        End Using
    End Sub

    <Fact>
    Public Sub LinesFromCOMBGoToCOMAAndAreShown()
        Dim R = Relay()
        Using P As Program = R.Item1
            R.Item3.Send("back" & vbCr)
            Assert.Equal("back" & vbCr, R.Item2.WaitFor(vbCr))
            Assert.Contains("      < back[CR]", P.Monitor())
        End Using
    End Sub

    <Fact>
    Public Sub UnterminatedDataIsFlushedAtBufferSizeAndAfterTheTimeout()
        Dim R = Relay()
        Using P As Program = R.Item1
            R.Item2.Send(New String("x"c, 1030))
            Threading.Thread.Sleep(500)
            Assert.Equal(1024, R.Item3.Text.Length)
            Assert.Equal(1030, Program.WaitFor(Function() If(R.Item3.Text.Length = 1030, 1030, 0)))
        End Using
    End Sub

    <Fact>
    Public Sub XonXoffBytesGoStraightAcrossAndStayOutOfTheLine()
        Dim R = Relay("<XonXoffHandshake>true</XonXoffHandshake>")
        Using P As Program = R.Item1
            R.Item2.Send("a" & ChrW(17) & "b" & vbCr)
            Assert.Equal(ChrW(17) & "ab" & vbCr, R.Item3.WaitFor(vbCr))
            Assert.Contains("   > ab[CR]", P.Monitor())
        End Using
    End Sub

    <Fact>
    Public Sub SendToCOMAExpandsMnemonicsAddsTheNewlineAndKeepsHistory()
        Dim R = Relay()
        Using P As Program = R.Item1
            P.Ui(Sub()
                     P.Form.MsgToCOMA.Text = "x[STX]y"
                     P.Form.SendToCOMA.PerformClick()
                 End Sub)
            Assert.Equal("x" & ChrW(2) & "y" & vbCr, R.Item2.WaitFor(vbCr))
            Assert.Contains("     << x[STX]y[CR]", P.Monitor())
            Assert.Equal("x[STX]y", P.Ui(Function() P.Form.MsgToCOMA.Items(0)))
        End Using
    End Sub

    <Fact>
    Public Sub EnterInMsgToCOMBSendsToCOMB()
        Dim R = Relay()
        Using P As Program = R.Item1
            P.Ui(Sub()
                     P.Form.MsgToCOMB.Text = "[[STX]"
                     GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(P.Form.MsgToCOMB, New Object() {New KeyEventArgs(Keys.Enter)})
                 End Sub)
            Assert.Equal("[STX]" & vbCr, R.Item3.WaitFor(vbCr))
            Assert.Contains("  >> [STX][CR]", P.Monitor())
        End Using
    End Sub

End Class
