''' <summary>
''' Checks both logs. The text log is started and stopped from the menu, with its file and confirm
''' dialogs answered by Program.Answer. The binary log is driven through its module's functions,
''' with no program running.
''' </summary>
Public Class LogTests

    <Fact>
    Public Sub TextLogKeepsRelayedLinesUntilStopped()
        Using P As New Program()
            P.StartRelay()
            Dim LogFile As String = Path.Combine(P.Folder, "text.log")
            P.UiLater(Sub() P.Form.テキストログ開始ToolStripMenuItem.PerformClick())
            P.Answer("Save", LogFile)
            Assert.Equal(" TextLog ", Program.WaitFor(Function() P.Ui(Function() If(P.Form.TextLogStatus.Text = "", Nothing, P.Form.TextLogStatus.Text))))

            P.A.Send("logged" & vbCr)
            P.B.WaitFor(vbCr)
            ' Each logged line is a space, a timestamp down to milliseconds, COM> and the text
            ' with its CR written as [CR].
            Assert.Matches(" \d\d:\d\d:\d\d:\d\d\d COM> logged\[CR\]" & Environment.NewLine & "$", Program.FileText(LogFile, "logged[CR]" & Environment.NewLine))

            P.UiLater(Sub() P.Form.テキストログ終了ToolStripMenuItem.PerformClick())
            P.Answer("Yes")
            Program.WaitFor(Function() P.Ui(Function() P.Form.TextLogStatus.Text = ""))
            P.A.Send("unlogged" & vbCr)
            P.B.WaitFor("unlogged")
            Assert.DoesNotContain("unlogged", File.ReadAllText(LogFile))
        End Using
    End Sub

    <Fact>
    Public Sub BinaryLogAppendsTheReceivedBytesAsTheyCame()
        Dim LogFile As String = Path.GetTempFileName()
        ' The temp file is deleted, so the first open creates it and the byte check starts from an
        ' empty file.
        File.Delete(LogFile)
        Dim Settings As New SystemSettings With {.COMABinaryLogFileName = LogFile}
        BinaryLogCOMAOpen(Settings, New UserSettings())
        BinaryLogCOMAWrite("a" & ChrW(2) & vbCr)
        BinaryLogCOMAClose()
        Assert.Equal(New Byte() {97, 2, 13}, File.ReadAllBytes(LogFile))

        BinaryLogCOMAOpen(Settings, New UserSettings())
        Assert.True(BinaryLogCOMAIsOpen())
        BinaryLogCOMAWrite("b")
        BinaryLogCOMAClose()
        ' Written after close, so it is dropped: only the b from the second open is appended.
        BinaryLogCOMAWrite("c")
        Assert.Equal(New Byte() {97, 2, 13, 98}, File.ReadAllBytes(LogFile))
    End Sub

End Class
