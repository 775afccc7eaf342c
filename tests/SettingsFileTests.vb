''' <summary>
''' Checks a settings round trip through the menus: a save writes the current port into the XML
''' file, and a copy of that file with only NewLine changed to 1 is then loaded. After that load,
''' received text must be split into monitor lines at LF, and the default settings file must also
''' hold NewLine 1. Reloading the first file then restores CR and records its path as the current
''' user settings file.
''' </summary>
Public Class SettingsFileTests

    <Fact>
    Public Sub SavedSettingsLoadBackAndALoadedFileBecomesTheDefault()
        Using P As New Program()
            P.StartRelay()
            Dim Saved As String = Path.Combine(P.Folder, "saved.xml")
            P.UiLater(Sub() P.Form.名前を付けて設定を保存ToolStripMenuItem.PerformClick())
            P.Answer("Save", Saved)
            Assert.Contains("<COMA_port>" & P.A.Port & "</COMA_port>", Program.FileText(Saved, "</UserSettings>"))

            ' A file with LF as its newline: the receive buffers must split lines at LF once it is loaded.
            Dim LineFeed As String = Path.Combine(P.Folder, "lf.xml")
            ' The copy differs from the saved file only in this element, so any change in line
            ' splitting comes from NewLine alone.
            File.WriteAllText(LineFeed, File.ReadAllText(Saved).Replace("<NewLine>0</NewLine>", "<NewLine>1</NewLine>"))
            P.UiLater(Sub() P.Form.設定を読み込むToolStripMenuItem.PerformClick())
            P.Answer("Open", LineFeed)
            ' Polling on the UI thread until NewLine reads 1 ensures the load has finished before
            ' any data is sent.
            Program.WaitFor(Function() P.Ui(Function() P.Form.UserSettings.NewLine = 1))
            Threading.Thread.Sleep(300)
            P.A.Send("a" & vbLf & "b" & vbLf)
            P.B.WaitFor("b" & vbLf)
            Assert.Equal({"   > a[LF]", "   > b[LF]"}, P.Monitor())
            Assert.Contains("<NewLine>1</NewLine>", File.ReadAllText(P.SettingsFile("L-termDefaultUserSettings.xml")))

            P.UiLater(Sub() P.Form.設定を読み込むToolStripMenuItem.PerformClick())
            P.Answer("Open", Saved)
            ' The lambda yields Nothing until NewLine is back to 0, so the CR check runs only
            ' after the reload has taken effect.
            Assert.Equal(vbCr, Program.WaitFor(Function() P.Ui(Function() If(P.Form.UserSettings.NewLine = 0, P.Form.UserSettings.NewLineString, Nothing))))
            Assert.Equal(Saved, P.Ui(Function() P.Form.SystemSettings.UserSettingsFile))
        End Using
    End Sub

End Class
