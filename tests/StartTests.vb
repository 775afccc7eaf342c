''' <summary>
''' Checks the state right after start: 1025 monitor rows, the default port status text, and the
''' binary log menu item hidden.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartShowsTheMonitorAndTheDefaultPortSettings()
        Using P As New Program()
            P.Start()
            Assert.Equal(1025, P.Ui(Function() P.Form.MsgArea.Rows.Count))
            Assert.Equal("COM A:None,9600,N,8,1", P.Ui(Function() P.Form.COMAStatus.Text))
            Assert.False(P.Ui(Function() P.Form.COMAバイナリログ開始DToolStripMenuItem.Visible))
        End Using
    End Sub

End Class
