''' <summary>
''' Checks how the program handles a port that disappears and what it does on exit. Unplugging ends
''' the pseudo-terminal pair, so the program disables that port's status and send button until the
''' device returns.
''' </summary>
Public Class PortTests

    <Fact>
    Public Sub ALostPortIsShownDisabledDropsItsHalfLineAndReopens()
        Using P As New Program()
            ' The long newline timeout keeps half unsent until the unplug, and after reopening it
            ' must not reach B.
            P.StartRelay("<NewLineTimeout>10000</NewLineTimeout>")
            P.A.Send("half")
            Threading.Thread.Sleep(300)
            P.A.Unplug()
            Assert.True(Program.WaitFor(Function() P.Ui(Function() Not P.Form.COMAStatus.Enabled AndAlso Not P.Form.SendToCOMA.Enabled)))
            P.A.Plug()
            Assert.True(Program.WaitFor(Function() P.Ui(Function() P.Form.COMAStatus.Enabled AndAlso P.Form.SendToCOMA.Enabled)))
            P.A.Send("whole" & vbCr)
            Assert.Equal("whole" & vbCr, P.B.WaitFor(vbCr))
        End Using
    End Sub

    <Fact>
    Public Sub ExitClosesThePortsAndSavesTheSendHistory()
        Using P As New Program()
            P.StartRelay()
            P.Ui(Sub()
                     P.Form.MsgToCOMA.Text = "bye"
                     P.Form.SendToCOMA.PerformClick()
                 End Sub)
            P.A.WaitFor(vbCr)
            P.Close()
            Assert.False(P.Form.COMA.IsOpen)
            Assert.Contains("<string>bye</string>", File.ReadAllText(P.SettingsFile("L-termSystemSettings.xml")))
        End Using
    End Sub

End Class
