''' <summary>
''' Bridges two serial ports, A and B, as a monitor placed between them. Bytes read in each port's
''' DataReceived handler are queued per port. RefreshTimer_Tick then takes at most one delimited
''' line per port per tick, shows and logs it, and runs the per-port regex replacement rules. It
''' then writes either the original line to the opposite port or the replaced text to the port the
''' rule names. Typed messages pass through ReplaceBinCode, which turns bracketed names into control
''' characters, and the same tick mirrors each port's DSR/CTS onto the other port's DTR/RTS and
''' retries a port that has dropped. UserSettings (line and replace rules) and SystemSettings
''' (paths, font, send history) are XML files read at load and written whenever a dialog changes
''' them.
''' </summary>
Public Class LTmain
    ''' <summary>
    ''' Largest number of bytes taken per Read call, and also the count of pending unterminated
    ''' bytes at which RefreshTimer_Tick flushes a port's partial line without waiting for the
    ''' newline timeout.
    ''' </summary>
    Public Const BufferSize As Integer = 1024

    Public SystemSettings As New SystemSettings
    Public UserSettings As New UserSettings
    ''' <summary>
    ''' True while the grid is scrolled away from its last row; MsgAreaRefresh flips it and picks
    ''' DspBuffHistoryRepaint or DspBuffRepaint to match.
    ''' </summary>
    Public MsgAreaHistoryMode As Boolean = False
    ''' <summary>
    ''' Kept in the per-user application data folder, apart from the user settings files, whose
    ''' paths are themselves stored inside SystemSettings.
    ''' </summary>
    Private SystemSettingsFileName As String = Application.UserAppDataPath & "\L-termSystemSettings.xml"

    ''' <summary>
    ''' Per-port count of timer ticks during which a partial line waited with no new bytes; the
    ''' DataReceived handlers reset it and RefreshTimer_Tick raises it.
    ''' </summary>
    Private NewLineTimeoutCountCOMA As Integer = 0
    Private NewLineTimeoutCountCOMB As Integer = 0
    ''' <summary>
    ''' Milliseconds added on each tick and wrapped to 0 once it reaches 1000; the PinDisplay
    ''' routines retry a lost port only on ticks where it is 0. With a 100 ms interval that is every
    ''' 10th tick, with 300 ms every 4th (300, 600, 900, 1200 becomes 0).
    ''' </summary>
    Private RetryTimer As Integer = 0

#Region "●●●Form Operations●●●"


    ''' <summary>
    ''' Order matters here: system settings must be read before FontChange and the history lists use
    ''' them, and the receive buffers need their delimiter before ComPortOpen starts the timer.
    ''' </summary>
    Private Sub LTmain_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' The binary log menu entries are hidden at start, although their click handlers stay
        ' attached.
        COMAバイナリログ開始DToolStripMenuItem.Visible = False
        COMAバイナリログ終了EToolStripMenuItem.Visible = False
        COMBバイナリログ開始ToolStripMenuItem.Visible = False
        COMBバイナリログ終了ToolStripMenuItem.Visible = False

        ' The grid gets a fixed set of 1025 empty rows and starts scrolled to its last page.
        ' MsgAreaRefresh treats "last row visible" as live mode.
        For i As Integer = 1 To 1024 + 1
            MsgArea.Rows.Add()
        Next

        MsgArea.FirstDisplayedScrollingRowIndex = MsgArea.Rows.Count - MsgArea.DisplayedRowCount(False)
        ' Under Mono the property above does not move the view; making the last row current does.
        ' DspBuffInit clears the current cell again.
        MsgArea.CurrentCell = MsgArea.Rows(MsgArea.Rows.Count - 1).Cells(0)

        ' A missing or unreadable system settings file is ignored, leaving the values of a freshly
        ' constructed SystemSettings.
        DeserializeSystemSettings()

        Call FontChange()

        Call SetHistoryMsgToCOMA()
        Call SetHistoryMsgToCOMB()

        ' The display buffer is set up with the loaded SystemSettings only after the grid rows
        ' exist.
        Call DspBuffInit(SystemSettings)
        Call RcvBuffInit()

        ' The delimiter is applied from the initial UserSettings and again after the default user
        ' settings file is read; when that read fails, both calls pass the same string. The
        ' default file is rewritten after every settings change, so it holds the settings last
        ' used.
        Call RcvBuffSetDelimiterString(UserSettings.NewLineString)
        Call DeserializeUserSettings(True)
        Call RcvBuffSetDelimiterString(UserSettings.NewLineString)

        ' Opening the ports also starts RefreshTimer, so this comes last, once buffers and
        ' delimiter are ready.
        Call ComPortOpen()

    End Sub

    ''' <summary>
    ''' Ports close here, before the Closed handler closes the logs and saves system settings.
    ''' </summary>
    Private Sub LTmain_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Call ComPortClose()

    End Sub

#End Region

#Region "●●●COM Port Operations●●●"

    ''' <summary>
    ''' Sends the typed text to port A: the text is first recorded in the history, then bracket
    ''' codes are expanded and the configured newline appended. The box is refilled with the text as
    ''' typed, codes unexpanded, only when the write succeeded.
    ''' </summary>
    Private Sub SendToCOMA_Click(sender As Object, e As EventArgs) Handles SendToCOMA.Click

        If COMA.IsOpen Then

            Dim buffer As String = MsgToCOMA.Text

            ' History is updated against the combo box's current items before SetHistoryMsgToCOMA
            ' rebuilds them, since MsgToComXHistoryRefresh searches those items for the text.
            Call MsgToComXHistoryRefresh(MsgToCOMA, SystemSettings.mMsgToCOMAHistory)

            SetHistoryMsgToCOMA()

            ' Copy of the unexpanded text, because ReplaceBinCode rewrites buffer in place through
            ' ByRef.
            Dim buffer2 As String = buffer

            Call ReplaceBinCode(buffer)

            If SendMsgToCOMA(DspBuffer.LineType.KeyIn, buffer & UserSettings.NewLineString) Then
                MsgToCOMA.Text = buffer2
                MsgToCOMA.Select()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Writes to port A and returns False when the port is closed or the write fails. Only KeyIn
    ''' lines are shown and logged here; received and replaced lines are shown by RefreshTimer_Tick
    ''' before it calls this, so Normal or None just write. A keyed line for A is recorded in the
    ''' B-to-A direction, as if it came from B.
    ''' </summary>
    Private Function SendMsgToCOMA(MsgLineType As DspBuffer.LineType, buffer As String) As Boolean

        Dim Result As Boolean = True

        If COMA.IsOpen Then

            Try
                COMA.Write(buffer)

                If MsgLineType = DspBuffer.LineType.KeyIn Then
                    DspBuffAppend(DspBuffer.ComDirection.COMBtoA, MsgLineType, buffer)
                    TextLogWrite(DspBuffer.ComDirection.COMBtoA, MsgLineType, buffer)
                End If

            Catch ex As TimeoutException
                ' WriteTimeout is 1 ms, so a write that cannot be queued at once ends here with
                ' False and no message box.
                Result = False
            Catch ex As Exception
                MsgBox(ex.Message)
                Result = False
            End Try

        Else
            Result = False
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Mirror of SendMsgToCOMA for port B; keyed lines are recorded in the A-to-B direction.
    ''' </summary>
    Private Function SendMsgToCOMB(MsgLineType As DspBuffer.LineType, buffer As String) As Boolean

        Dim Result As Boolean = True

        If COMB.IsOpen Then

            Try
                COMB.Write(buffer)

                If MsgLineType = DspBuffer.LineType.KeyIn Then
                    DspBuffAppend(DspBuffer.ComDirection.COMAtoB, MsgLineType, buffer)
                    TextLogWrite(DspBuffer.ComDirection.COMAtoB, MsgLineType, buffer)
                End If

            Catch ex As TimeoutException
                Result = False
            Catch ex As Exception
                MsgBox(ex.Message)
                Result = False
            End Try

        Else
            Result = False
        End If

        Return Result

    End Function

    ''' <summary>
    ''' Runs on the serial port's event thread, not the UI thread, and only moves raw bytes into
    ''' receive buffer A; splitting into lines, display and forwarding happen in RefreshTimer_Tick.
    ''' Resetting the counter here makes the newline timeout count ticks since bytes last arrived,
    ''' not since the partial line began.
    ''' </summary>
    Private Sub COMA_DataReceived(sender As Object, e As IO.Ports.SerialDataReceivedEventArgs) Handles COMA.DataReceived

        NewLineTimeoutCountCOMA = 0

        Dim RcvData() As Byte
        Dim RcvLength As Integer

        If COMA.IsOpen Then

            ' An upper bound of BufferSize gives 1025 elements, one more than Read is asked to
            ' fill.
            ReDim RcvData(BufferSize)

            Try
                ' If Read throws, RcvLength stays 0 and nothing is queued.
                RcvLength = COMA.Read(RcvData, 0, BufferSize)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            If 0 < RcvLength Then

                ' With software handshaking, DC1 (17, XON) and DC3 (19, XOFF) bytes go straight to
                ' port B and are removed so they never reach the display or line buffer. Example:
                ' 41,17,42,19,43 writes 17 then 19 to B and leaves 41,42,43 with RcvLength 3; i
                ' does not advance after a removal because the next byte has moved into slot i.
                If UserSettings.XonXoffHandshake Then

                    Dim i As Integer = 0

                    Do
                        If RcvData(i) = 17 Or RcvData(i) = 19 Then

                            If COMB.IsOpen Then
                                Try
                                    If RcvData(i) = 17 Then
                                        COMB.Write(ChrW(17))
                                    Else
                                        COMB.Write(ChrW(19))
                                    End If
                                Catch ex As TimeoutException
                                Catch ex As Exception
                                    MsgBox(ex.Message)
                                End Try
                            End If

                            ' Shifts the bytes after i down by one; when i is the last byte the
                            ' copy count is 0 and only RcvLength shrinks.
                            Array.Copy(RcvData, i + 1, RcvData, i, RcvLength - i - 1)
                            RcvLength = RcvLength - 1

                        Else
                            i = i + 1
                        End If
                    Loop While i < RcvLength

                End If

                ' A chunk made only of XON/XOFF bytes ends at length 0 and is not appended.
                If RcvLength > 0 Then
                    Call RcvBuffAAppend(RcvData, RcvLength)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Each tick takes at most one complete line from each port's buffer, so a backlog drains one
    ''' line per port per interval, e.g. 10 lines a second at 100 ms. A line from A is shown and
    ''' logged as A-to-B, then either forwarded unchanged to B or, when a replace rule matches, only
    ''' the replaced text is sent: to A when the destination is 0, otherwise to B.
    ''' </summary>
    Private Sub RefreshTimer_Tick(sender As Object, e As EventArgs) Handles RefreshTimer.Tick

        Dim RcvText As String = ""
        Dim ReplacedText As String = ""
        Dim IsReplaced As Boolean = False
        Dim TextDestination As Integer = 0

        ' RetryTimer advances before the PinDisplay calls at the end of this tick read it.
        RetryTimer = RetryTimer + SystemSettings.RefreshInterval
        If RetryTimer >= 1000 Then
            RetryTimer = 0
        End If

        If RcvBuffAGetline(RcvText) Then

            NewLineTimeoutCountCOMA = 0

            Call BinaryLogCOMAWrite(RcvText)
            ' ReplacedText and TextDestination keep their earlier values when no rule matches, so
            ' they are used only when IsReplaced is True.
            Call ReplaceCOMA(RcvText, ReplacedText, IsReplaced, TextDestination)

            ' The original line is always shown and logged, even when only the replaced text is
            ' sent on.
            Call DspBuffAppend(DspBuffer.ComDirection.COMAtoB, DspBuffer.LineType.Normal, RcvText)
            Call TextLogWrite(DspBuffer.ComDirection.COMAtoB, DspBuffer.LineType.Normal, RcvText)

            If IsReplaced Then
                If TextDestination = 0 Then
                    Call DspBuffAppend(DspBuffer.ComDirection.COMBtoA, DspBuffer.LineType.Replaced, ReplacedText)
                    Call TextLogWrite(DspBuffer.ComDirection.COMBtoA, DspBuffer.LineType.Replaced, ReplacedText)
                    ' None makes SendMsgToCOMA write without showing again; the Replaced line
                    ' above already recorded it.
                    SendMsgToCOMA(DspBuffer.LineType.None, ReplacedText)
                Else
                    Call DspBuffAppend(DspBuffer.ComDirection.COMAtoB, DspBuffer.LineType.Replaced, ReplacedText)
                    Call TextLogWrite(DspBuffer.ComDirection.COMAtoB, DspBuffer.LineType.Replaced, ReplacedText)
                    SendMsgToCOMB(DspBuffer.LineType.Normal, ReplacedText)
                End If
            Else
                SendMsgToCOMB(DspBuffer.LineType.Normal, RcvText)
            End If

        ElseIf RcvBuffARemain() <> 0 Then

            ' No delimiter yet but bytes pending, so this tick counts towards the newline timeout.
            NewLineTimeoutCountCOMA = NewLineTimeoutCountCOMA + 1

            ' The partial line is flushed when the count passes NewLineTimeout / RefreshInterval
            ' or the pending bytes reach BufferSize. With a timeout of 500 and an interval of 50
            ' the limit is 10.0, so data left without a delimiter goes out on the 11th quiet tick.
            If NewLineTimeoutCountCOMA > UserSettings.NewLineTimeout / SystemSettings.RefreshInterval Or RcvBuffARemain() >= BufferSize Then

                If RcvBuffAGetRemain(RcvText) Then

                    Call BinaryLogCOMAWrite(RcvText)
                    Call ReplaceCOMA(RcvText, ReplacedText, IsReplaced, TextDestination)

                    Call DspBuffAppend(DspBuffer.ComDirection.COMAtoB, DspBuffer.LineType.Normal, RcvText)
                    Call TextLogWrite(DspBuffer.ComDirection.COMAtoB, DspBuffer.LineType.Normal, RcvText)

                    If IsReplaced Then
                        ' In this partial-line path the test is for destination 1 meaning B, so
                        ' any other value sends to A, while the complete-line path above sends to
                        ' A only for 0; for 0 and 1 the two paths agree.
                        If TextDestination = 1 Then
                            Call DspBuffAppend(DspBuffer.ComDirection.COMAtoB, DspBuffer.LineType.Replaced, ReplacedText)
                            Call TextLogWrite(DspBuffer.ComDirection.COMAtoB, DspBuffer.LineType.Replaced, ReplacedText)
                            SendMsgToCOMB(DspBuffer.LineType.None, ReplacedText)
                        Else
                            Call DspBuffAppend(DspBuffer.ComDirection.COMBtoA, DspBuffer.LineType.Replaced, ReplacedText)
                            Call TextLogWrite(DspBuffer.ComDirection.COMBtoA, DspBuffer.LineType.Replaced, ReplacedText)
                            SendMsgToCOMA(DspBuffer.LineType.Normal, ReplacedText)
                        End If
                    Else
                        SendMsgToCOMB(DspBuffer.LineType.Normal, RcvText)
                    End If

                End If

                ' Reset even if GetRemain returned nothing, so the next partial line starts a
                ' fresh count.
                NewLineTimeoutCountCOMA = 0

            End If

        Else
            ' Nothing pending, so the count restarts.
            NewLineTimeoutCountCOMA = 0
        End If

        ' Port B's data goes through the same steps; its unchanged lines go to A and its lines are
        ' recorded as B-to-A.
        If RcvBuffBGetline(RcvText) Then

            NewLineTimeoutCountCOMB = 0

            Call BinaryLogCOMBWrite(RcvText)
            Call ReplaceCOMB(RcvText, ReplacedText, IsReplaced, TextDestination)

            Call DspBuffAppend(DspBuffer.ComDirection.COMBtoA, DspBuffer.LineType.Normal, RcvText)
            Call TextLogWrite(DspBuffer.ComDirection.COMBtoA, DspBuffer.LineType.Normal, RcvText)

            If IsReplaced Then
                If TextDestination = 0 Then
                    Call DspBuffAppend(DspBuffer.ComDirection.COMBtoA, DspBuffer.LineType.Replaced, ReplacedText)
                    Call TextLogWrite(DspBuffer.ComDirection.COMBtoA, DspBuffer.LineType.Replaced, ReplacedText)
                    SendMsgToCOMA(DspBuffer.LineType.None, ReplacedText)
                Else
                    Call DspBuffAppend(DspBuffer.ComDirection.COMAtoB, DspBuffer.LineType.Replaced, ReplacedText)
                    Call TextLogWrite(DspBuffer.ComDirection.COMAtoB, DspBuffer.LineType.Replaced, ReplacedText)
                    SendMsgToCOMB(DspBuffer.LineType.Normal, ReplacedText)
                End If
            Else
                SendMsgToCOMA(DspBuffer.LineType.Normal, RcvText)
            End If

        ElseIf RcvBuffBRemain() <> 0 Then

            NewLineTimeoutCountCOMB = NewLineTimeoutCountCOMB + 1

            If NewLineTimeoutCountCOMB > UserSettings.NewLineTimeout / SystemSettings.RefreshInterval Or RcvBuffBRemain() >= BufferSize Then

                If RcvBuffBGetRemain(RcvText) Then

                    Call BinaryLogCOMBWrite(RcvText)
                    Call ReplaceCOMB(RcvText, ReplacedText, IsReplaced, TextDestination)

                    Call DspBuffAppend(DspBuffer.ComDirection.COMBtoA, DspBuffer.LineType.Normal, RcvText)
                    Call TextLogWrite(DspBuffer.ComDirection.COMBtoA, DspBuffer.LineType.Normal, RcvText)

                    If IsReplaced Then
                        If TextDestination = 1 Then
                            Call DspBuffAppend(DspBuffer.ComDirection.COMAtoB, DspBuffer.LineType.Replaced, ReplacedText)
                            Call TextLogWrite(DspBuffer.ComDirection.COMAtoB, DspBuffer.LineType.Replaced, ReplacedText)
                            SendMsgToCOMB(DspBuffer.LineType.None, ReplacedText)
                        Else
                            Call DspBuffAppend(DspBuffer.ComDirection.COMBtoA, DspBuffer.LineType.Replaced, ReplacedText)
                            Call TextLogWrite(DspBuffer.ComDirection.COMBtoA, DspBuffer.LineType.Replaced, ReplacedText)
                            SendMsgToCOMA(DspBuffer.LineType.Normal, ReplacedText)
                        End If
                    Else
                        SendMsgToCOMA(DspBuffer.LineType.Normal, RcvText)
                    End If

                End If

                NewLineTimeoutCountCOMB = 0

            End If

        Else
            NewLineTimeoutCountCOMB = 0
        End If

        ' Control-line refresh and reconnect attempts ride on this timer, so they stop whenever
        ' ComPortClose disables it.
        Call COMA_PinDisplay()
        Call COMB_PinDisplay()

    End Sub

    ''' <summary>
    ''' Same steps as SendToCOMA_Click, for port B.
    ''' </summary>
    Private Sub SendToCOMB_Click(sender As Object, e As EventArgs) Handles SendToCOMB.Click

        If COMB.IsOpen Then

            Dim buffer As String = MsgToCOMB.Text

            Call MsgToComXHistoryRefresh(MsgToCOMB, SystemSettings.mMsgToCOMBHistory)

            SetHistoryMsgToCOMB()

            Dim buffer2 As String = buffer

            Call ReplaceBinCode(buffer)

            If SendMsgToCOMB(DspBuffer.LineType.KeyIn, buffer & UserSettings.NewLineString) Then
                MsgToCOMB.Text = buffer2
                MsgToCOMB.Select()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Same as COMA_DataReceived with the ports swapped: XON/XOFF bytes from B go to A, and the
    ''' rest goes to receive buffer B.
    ''' </summary>
    Private Sub COMB_DataReceived(sender As Object, e As IO.Ports.SerialDataReceivedEventArgs) Handles COMB.DataReceived

        NewLineTimeoutCountCOMB = 0

        Dim RcvData() As Byte
        Dim RcvLength As Integer

        If COMB.IsOpen Then

            ReDim RcvData(BufferSize)

            Try
                RcvLength = COMB.Read(RcvData, 0, BufferSize)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

            If 0 < RcvLength Then

                If UserSettings.XonXoffHandshake Then

                    Dim i As Integer = 0

                    Do
                        If RcvData(i) = 17 Or RcvData(i) = 19 Then

                            If COMA.IsOpen Then
                                Try
                                    If RcvData(i) = 17 Then
                                        COMA.Write(ChrW(17))
                                    Else
                                        COMA.Write(ChrW(19))
                                    End If
                                Catch ex As TimeoutException
                                Catch ex As Exception
                                    MsgBox(ex.Message)
                                End Try
                            End If

                            Array.Copy(RcvData, i + 1, RcvData, i, RcvLength - i - 1)
                            RcvLength = RcvLength - 1

                        Else
                            i = i + 1
                        End If
                    Loop While i < RcvLength

                End If

                If RcvLength > 0 Then
                    Call RcvBuffBAppend(RcvData, RcvLength)
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' After the dialog, the current UserSettings are saved to the default file and both ports
    ''' reopened so new line parameters take effect. ComPortOpen also clears both receive buffers,
    ''' and the delimiter is set again afterwards for a changed newline setting.
    ''' </summary>
    Private Sub 通信設定ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 通信設定ToolStripMenuItem.Click

        ComSettings.ShowDialog(UserSettings, SystemSettings)
        ComSettings.Close()

        Call SerializeUserSettings(True)

        Call ComPortClose()
        Call ComPortOpen()

        Call RcvBuffSetDelimiterString(UserSettings.NewLineString)

    End Sub

    ''' <summary>
    ''' Closes whichever ports are open and stops RefreshTimer, so no line handling, flushes or
    ''' reopen attempts run until ComPortOpen enables it again; the control-line window and send
    ''' boxes are then greyed to match.
    ''' </summary>
    Private Sub ComPortClose()

        If COMA.IsOpen Then
            COMA.Close()
        End If

        If COMB.IsOpen Then
            COMB.Close()
        End If

        RefreshTimer.Enabled = False

        Call COM_PinDisplay_Enabled()

        COMAStatus.Enabled = COMA.IsOpen
        COMBStatus.Enabled = COMB.IsOpen

    End Sub

    ''' <summary>
    ''' Reopens from scratch: closes both ports, clears each receive buffer before opening its port,
    ''' then builds the shared status text. Both ports use the same line settings; only the port
    ''' names differ. Example: 9600 baud, parity 0, 8 data bits, stop bits 1 gives ",9600,N,8,1".
    ''' </summary>
    Private Sub ComPortOpen()

        Call ComPortClose()

        Call RcvBuffAClear()
        Call ComPortAOpen(True)

        Call RcvBuffBClear()
        Call ComPortBOpen(True)

        Dim StatusText As String

        ' Rates of 10000 and above are shown in thousands with one decimal, so 115200 shows as
        ' "115.2K" and 9600 as "9600".
        If UserSettings.BaudRate >= 10000 Then
            StatusText = "," & (UserSettings.BaudRate / 1000).ToString("F1") & "K,"
        Else
            StatusText = "," & UserSettings.BaudRate & ","
        End If

        ' The numbers follow IO.Ports.Parity (None 0, Odd 1, Even 2, Mark 3, Space 4), the same
        ' cast ComPortAOpen makes.
        Select Case UserSettings.Parity
            Case 0
                StatusText = StatusText & "N,"
            Case 2
                StatusText = StatusText & "E,"
            Case 1
                StatusText = StatusText & "O,"
            Case 3
                StatusText = StatusText & "M,"
            Case 4
                StatusText = StatusText & "S,"
        End Select

        StatusText = StatusText & UserSettings.DataBits & ","

        ' Follows IO.Ports.StopBits, where 3 is OnePointFive.
        Select Case UserSettings.StopBits
            Case 0
                StatusText = StatusText & "0"
            Case 1
                StatusText = StatusText & "1"
            Case 3
                StatusText = StatusText & "1.5"
            Case 2
                StatusText = StatusText & "2"
        End Select

        COMAStatus.Text = "COM A:" & UserSettings.COMA_port & StatusText
        COMBStatus.Text = " COM B:" & UserSettings.COMB_port & StatusText

        ' The timer runs if at least one port is configured, even when its Open failed, so the
        ' PinDisplay routines can keep retrying it.
        If COMA.PortName <> "None" Or COMB.PortName <> "None" Then
            RefreshTimer.Interval = SystemSettings.RefreshInterval
            RefreshTimer.Enabled = True
        End If

        Call COM_PinDisplay_Enabled()

    End Sub

    ''' <summary>
    ''' Applies UserSettings to port A and opens it unless its name is "None". ShowMessage is False
    ''' for the silent retries from COMA_PinDisplay, so an absent device does not raise a box on
    ''' every retry.
    ''' </summary>
    Private Sub ComPortAOpen(ShowMessage As Boolean)

        COMA.PortName = UserSettings.COMA_port
        COMA.BaudRate = UserSettings.BaudRate
        ' Parity, StopBits and HandShake are stored as the integer values of the IO.Ports enums
        ' and cast directly.
        COMA.Parity = CType(UserSettings.Parity, IO.Ports.Parity)
        COMA.DataBits = UserSettings.DataBits
        COMA.StopBits = CType(UserSettings.StopBits, IO.Ports.StopBits)
        COMA.Handshake = CType(UserSettings.HandShake, IO.Ports.Handshake)
        COMA.Encoding = System.Text.Encoding.GetEncoding(UserSettings.Encode)
        ' SerialPort.NewLine only affects ReadLine and WriteLine; received lines are split by
        ' UserSettings.NewLineString through RcvBuffSetDelimiterString.
        COMA.NewLine = vbCr
        ' One millisecond, so a blocked write throws TimeoutException at once; the send routines
        ' turn that into a False result.
        COMA.WriteTimeout = 1

        If COMA.PortName <> "None" Then
            Try
                COMA.Open()
            Catch ex As Exception
                If ShowMessage Then
                    MsgBox(ex.Message)
                End If
            End Try
        End If

        COMAStatus.Enabled = COMA.IsOpen

    End Sub

    ''' <summary>
    ''' Same as ComPortAOpen for port B.
    ''' </summary>
    Private Sub ComPortBOpen(ShowMessage As Boolean)

        COMB.PortName = UserSettings.COMB_port
        COMB.BaudRate = UserSettings.BaudRate
        COMB.Parity = CType(UserSettings.Parity, IO.Ports.Parity)
        COMB.DataBits = UserSettings.DataBits
        COMB.StopBits = CType(UserSettings.StopBits, IO.Ports.StopBits)
        COMB.Handshake = CType(UserSettings.HandShake, IO.Ports.Handshake)
        COMB.Encoding = System.Text.Encoding.GetEncoding(UserSettings.Encode)
        COMB.NewLine = vbCr
        COMB.WriteTimeout = 1

        If COMB.PortName <> "None" Then
            Try
                COMB.Open()
            Catch ex As Exception
                If ShowMessage Then
                    MsgBox(ex.Message)
                End If
            End Try
        End If

        COMBStatus.Enabled = COMB.IsOpen

    End Sub

#End Region

#Region "●●●System Settings●●●"

    ''' <summary>
    ''' DefaultSettings True writes the default user settings file, False the file the user chose;
    ''' either is overwritten as UTF-8 without a byte order mark.
    ''' </summary>
    Private Sub SerializeUserSettings(DefaultSettings As Boolean)

        Dim xSerializer As New System.Xml.Serialization.XmlSerializer(GetType(UserSettings))

        Dim FileName As String

        If DefaultSettings Then
            FileName = SystemSettings.DefaultUserSettingsFile
        Else
            FileName = SystemSettings.UserSettingsFile
        End If

        Try

            Dim sw As New System.IO.StreamWriter(FileName, False, New Text.UTF8Encoding(False))

            xSerializer.Serialize(sw, UserSettings)
            sw.Close()

        Catch ex As Exception
            ' A failure only raises a message; UserSettings in memory is unaffected.
            MessageBox.Show("設定を保存できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the system settings, including send histories, font and log paths, to the per-user
    ''' file.
    ''' </summary>
    Private Sub SerializeSystemSettings()

        Dim xSerializer As New System.Xml.Serialization.XmlSerializer(GetType(SystemSettings))

        Try

            Dim sw As New System.IO.StreamWriter(SystemSettingsFileName, False, New Text.UTF8Encoding(False))

            xSerializer.Serialize(sw, SystemSettings)
            sw.Close()

        Catch ex As Exception
            MessageBox.Show("システム設定を保存できません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces UserSettings with the object read from the file, then derives NewLineString from
    ''' the NewLine choice: LF, CRLF, or CR for any other value. Callers pass the new string to
    ''' RcvBuffSetDelimiterString themselves.
    ''' </summary>
    Private Sub DeserializeUserSettings(DefaultSettings As Boolean)

        Dim xSerializer As New System.Xml.Serialization.XmlSerializer(GetType(UserSettings))

        Dim FileName As String

        If DefaultSettings Then
            FileName = SystemSettings.DefaultUserSettingsFile
        Else
            FileName = SystemSettings.UserSettingsFile
        End If

        ' A missing or unreadable file leaves the current UserSettings in place, and NewLineString
        ' is not derived again. Only a file that the user chose is reported.
        Try

            Using sr As New System.IO.StreamReader(FileName, New Text.UTF8Encoding(False))
                UserSettings = DirectCast(xSerializer.Deserialize(sr), UserSettings)
            End Using

            ' 改行コードの設定から改行文字列を得る
            Select Case UserSettings.NewLine
                Case EnumNewLine.NewLineLF
                    UserSettings.NewLineString = vbLf
                Case EnumNewLine.NewLineCRLF
                    UserSettings.NewLineString = vbCrLf
                Case Else
                    UserSettings.NewLineString = vbCr
            End Select

        Catch ex As Exception
            If Not DefaultSettings Then MessageBox.Show("設定を読み込めません。", "エラー", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try

    End Sub

    ''' <summary>
    ''' Failure is silent and keeps the previous SystemSettings, which at load is a freshly
    ''' constructed one.
    ''' </summary>
    Private Sub DeserializeSystemSettings()

        Dim xSerializer As New System.Xml.Serialization.XmlSerializer(GetType(SystemSettings))

        Try

            Using sr As New System.IO.StreamReader(SystemSettingsFileName, New Text.UTF8Encoding(False))

                SystemSettings = DirectCast(xSerializer.Deserialize(sr), SystemSettings)
            End Using

        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region "●●●Control Line Display●●●"

    ''' <summary>
    ''' Centres the control-line window over the main form and fills in its state before it is seen.
    ''' Setting TopMost on and then off brings it to the front without keeping it above other
    ''' windows.
    ''' </summary>
    Private Sub 制御ラインモニタCToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 制御ラインモニタCToolStripMenuItem.Click

        ControlLine.StartPosition = FormStartPosition.Manual
        ControlLine.Left = Left + (Me.Width - ControlLine.Width) \ 2
        ControlLine.Top = Me.Top + (Me.Height - ControlLine.Height) \ 2

        ControlLine.Owner = Me
        ControlLine.Show()
        Call COM_PinDisplay_Enabled()
        Call COMA_PinDisplay()
        Call COMB_PinDisplay()

        ControlLine.TopMost = True
        ControlLine.TopMost = False

    End Sub

    ''' <summary>
    ''' Three cases. Open: show A's DCD, DSR and CTS, and copy A's DSR to B's DTR and A's CTS to B's
    ''' RTS so the device on B sees A's readiness. Closed while COMAStatus is still enabled: the
    ''' port went away since the last check, so controls are greyed and buffer A cleared. Closed and
    ''' already greyed: try a silent reopen on ticks where RetryTimer is 0. Any exception is dropped
    ''' so the tick continues.
    ''' </summary>
    Private Sub COMA_PinDisplay()

        Try

            If COMA.IsOpen Then

                If COMA.CDHolding Then
                    ControlLine.COMA_DCD.Text = "OK"
                    ControlLine.COMA_DCD.BackColor = SystemColors.MenuHighlight
                Else
                    ControlLine.COMA_DCD.Text = "NG"
                    ControlLine.COMA_DCD.BackColor = System.Drawing.SystemColors.Control
                End If

                If COMA.DsrHolding Then
                    ControlLine.COMA_DSR.Text = "OK"
                    ControlLine.COMA_DSR.BackColor = SystemColors.MenuHighlight
                Else
                    ControlLine.COMA_DSR.Text = "NG"
                    ControlLine.COMA_DSR.BackColor = System.Drawing.SystemColors.Control
                End If

                If COMA.CtsHolding Then
                    ControlLine.COMA_CTS.Text = "OK"
                    ControlLine.COMA_CTS.BackColor = SystemColors.MenuHighlight
                Else
                    ControlLine.COMA_CTS.Text = "NG"
                    ControlLine.COMA_CTS.BackColor = System.Drawing.SystemColors.Control
                End If

                If COMB.IsOpen Then
                    COMB.DtrEnable = COMA.DsrHolding
                    COMB.RtsEnable = COMA.CtsHolding
                End If

            ElseIf COMAStatus.Enabled Then

                COMAStatus.Enabled = COMA.IsOpen
                Call COM_PinDisplay_Enabled()

                Call RcvBuffAClear()

            ElseIf RetryTimer = 0 Then

                If COMA.PortName <> "None" Then
                    Call ComPortAOpen(False) ' エラーメッセージの表示なしOpen()してみる
                End If

                ' The status follows the outcome, and controls are re-enabled only after a
                ' successful reopen.
                COMAStatus.Enabled = COMA.IsOpen
                If COMAStatus.Enabled Then
                    Call COM_PinDisplay_Enabled()
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Same three cases as COMA_PinDisplay for port B, mirroring B's DSR and CTS onto A's DTR and
    ''' RTS.
    ''' </summary>
    Private Sub COMB_PinDisplay()

        Try

            If COMB.IsOpen Then

                If COMB.CDHolding Then
                    ControlLine.COMB_DCD.Text = "OK"
                    ControlLine.COMB_DCD.BackColor = SystemColors.MenuHighlight
                Else
                    ControlLine.COMB_DCD.Text = "NG"
                    ControlLine.COMB_DCD.BackColor = System.Drawing.SystemColors.Control
                End If

                If COMB.DsrHolding Then
                    ControlLine.COMB_DSR.Text = "OK"
                    ControlLine.COMB_DSR.BackColor = SystemColors.MenuHighlight
                Else
                    ControlLine.COMB_DSR.Text = "NG"
                    ControlLine.COMB_DSR.BackColor = System.Drawing.SystemColors.Control
                End If

                If COMB.CtsHolding Then
                    ControlLine.COMB_CTS.Text = "OK"
                    ControlLine.COMB_CTS.BackColor = SystemColors.MenuHighlight
                Else
                    ControlLine.COMB_CTS.Text = "NG"
                    ControlLine.COMB_CTS.BackColor = System.Drawing.SystemColors.Control
                End If

                If COMA.IsOpen Then
                    COMA.DtrEnable = COMB.DsrHolding
                    COMA.RtsEnable = COMB.CtsHolding
                End If

            ElseIf COMBStatus.Enabled Then

                COMBStatus.Enabled = COMB.IsOpen
                Call COM_PinDisplay_Enabled()

                Call RcvBuffBClear()

            ElseIf RetryTimer = 0 Then

                If COMB.PortName <> "None" Then
                    Call ComPortBOpen(False) ' エラーメッセージの表示なしOpen()してみる
                End If

                COMBStatus.Enabled = COMB.IsOpen
                If COMBStatus.Enabled Then
                    Call COM_PinDisplay_Enabled()
                End If

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Enables each port's control-line labels and send controls by whether it is open. A closed
    ''' port shows "-" for DCD; if the other port is open, the closed port's DSR and CTS show OK and
    ''' the open port's DTR and RTS are asserted, so the device on the open side is not held back by
    ''' the absent one. With both closed, all show "-".
    ''' </summary>
    Private Sub COM_PinDisplay_Enabled()

        ControlLine.COMA.Enabled = COMA.IsOpen
        ControlLine.COMA_DCD_label.Enabled = COMA.IsOpen
        ControlLine.COMA_DSR_label.Enabled = COMA.IsOpen
        ControlLine.COMA_DTR_label.Enabled = COMA.IsOpen
        ControlLine.COMA_RTS_label.Enabled = COMA.IsOpen
        ControlLine.COMA_CTS_label.Enabled = COMA.IsOpen
        MsgToCOMA.Enabled = COMA.IsOpen
        SendToCOMA.Enabled = COMA.IsOpen

        If COMA.IsOpen = False Then
            ControlLine.COMA_DCD.Text = "-"
            ControlLine.COMA_DCD.BackColor = System.Drawing.SystemColors.Control
            If COMB.IsOpen Then
                ControlLine.COMA_DSR.Text = "OK"
                ControlLine.COMA_DSR.BackColor = SystemColors.MenuHighlight
                ControlLine.COMA_CTS.Text = "OK"
                ControlLine.COMA_CTS.BackColor = SystemColors.MenuHighlight
                COMB.DtrEnable = True
                COMB.RtsEnable = True
            Else
                ControlLine.COMA_DSR.Text = "-"
                ControlLine.COMA_DSR.BackColor = System.Drawing.SystemColors.Control
                ControlLine.COMA_CTS.Text = "-"
                ControlLine.COMA_CTS.BackColor = System.Drawing.SystemColors.Control
            End If
        End If

        ControlLine.COMB.Enabled = COMB.IsOpen
        ControlLine.COMB_DCD_label.Enabled = COMB.IsOpen
        ControlLine.COMB_DSR_label.Enabled = COMB.IsOpen
        ControlLine.COMB_DTR_label.Enabled = COMB.IsOpen
        ControlLine.COMB_RTS_label.Enabled = COMB.IsOpen
        ControlLine.COMB_CTS_label.Enabled = COMB.IsOpen
        MsgToCOMB.Enabled = COMB.IsOpen
        SendToCOMB.Enabled = COMB.IsOpen

        If COMB.IsOpen = False Then
            ControlLine.COMB_DCD.Text = "-"
            ControlLine.COMB_DCD.BackColor = System.Drawing.SystemColors.Control
            If COMA.IsOpen Then
                ControlLine.COMB_DSR.Text = "OK"
                ControlLine.COMB_DSR.BackColor = SystemColors.MenuHighlight
                ControlLine.COMB_CTS.Text = "OK"
                ControlLine.COMB_CTS.BackColor = SystemColors.MenuHighlight
                COMA.DtrEnable = True
                COMA.RtsEnable = True
            Else
                ControlLine.COMB_DSR.Text = "-"
                ControlLine.COMB_DSR.BackColor = System.Drawing.SystemColors.Control
                ControlLine.COMB_CTS.Text = "-"
                ControlLine.COMB_CTS.BackColor = System.Drawing.SystemColors.Control
            End If
        End If

    End Sub

#End Region

#Region "●●●Text Log Operations●●●"

    ''' <summary>
    ''' Opens the text log at a chosen path. The path stays in SystemSettings even if opening fails
    ''' and is saved at exit by LTmain_Closed; the menu state follows TextLogIsOpen, not the dialog
    ''' result.
    ''' </summary>
    Private Sub テキストログ開始ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles テキストログ開始ToolStripMenuItem.Click

        Dim FileDialog1 As New SaveFileDialog

        FileDialog1.FileName =
            IO.Path.GetFileName(SystemSettings.TextLogFileName)
        FileDialog1.InitialDirectory =
            IO.Path.GetDirectoryName(SystemSettings.TextLogFileName)

        FileDialog1.Filter =
            My.Resources.StringResource.TextFile &
            "|*.txt;*.log|" &
            My.Resources.StringResource.AllFile &
            "|*.*"

        ' No overwrite prompt is shown for an existing file; TextLogOpen decides what becomes of
        ' its content.
        FileDialog1.OverwritePrompt = False

        If FileDialog1.ShowDialog() = DialogResult.OK Then

            SystemSettings.TextLogFileName = FileDialog1.FileName
            Call TextLogOpen(SystemSettings, UserSettings)

        End If

        If TextLogIsOpen() Then

            Call SerializeSystemSettings()

            テキストログ開始ToolStripMenuItem.Enabled = False
            テキストログ終了ToolStripMenuItem.Enabled = True

            TextLogStatus.Text = " TextLog "

        End If

    End Sub

    ''' <summary>
    ''' Asks before closing, and resets the menu and status only if the log reports closed
    ''' afterwards.
    ''' </summary>
    Private Sub テキストログ終了ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles テキストログ終了ToolStripMenuItem.Click

        If MsgBoxResult.Yes =
            MsgBox(My.Resources.StringResource.StopTextLog,
                   MsgBoxStyle.YesNo, "L-term") Then
            Call TextLogClose()

            If TextLogIsOpen() = False Then

                テキストログ開始ToolStripMenuItem.Enabled = True
                テキストログ終了ToolStripMenuItem.Enabled = False

                TextLogStatus.Text = ""

            End If

        End If

    End Sub

#End Region

    ''' <summary>
    ''' Closes any open logs and saves system settings, which hold the send histories and last log
    ''' paths.
    ''' </summary>
    Private Sub LTmain_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        If TextLogIsOpen() Then TextLogClose()
        If BinaryLogCOMAIsOpen() Then BinaryLogCOMAClose()
        If BinaryLogCOMBIsOpen() Then BinaryLogCOMBClose()

        Call SerializeSystemSettings()

    End Sub

#Region "●●●Binary Log Operations●●●"

    ''' <summary>
    ''' Same steps as starting the text log, for port A's binary log.
    ''' </summary>
    Private Sub COMAバイナリログ開始DToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles COMAバイナリログ開始DToolStripMenuItem.Click

        Dim FileDialog1 As New SaveFileDialog

        FileDialog1.FileName =
            IO.Path.GetFileName(SystemSettings.COMABinaryLogFileName)
        FileDialog1.InitialDirectory =
            IO.Path.GetDirectoryName(SystemSettings.COMABinaryLogFileName)

        FileDialog1.Filter =
            My.Resources.StringResource.BinFile &
            "|*.bin|" &
            My.Resources.StringResource.AllFile &
            "|*.*"

        FileDialog1.OverwritePrompt = False

        If FileDialog1.ShowDialog() = DialogResult.OK Then

            SystemSettings.COMABinaryLogFileName = FileDialog1.FileName
            Call BinaryLogCOMAOpen(SystemSettings, UserSettings)

        End If

        If BinaryLogCOMAIsOpen() Then

            Call SerializeSystemSettings()

            COMAバイナリログ開始DToolStripMenuItem.Enabled = False
            COMAバイナリログ終了EToolStripMenuItem.Enabled = True

            BinaryLogCOMAStatus.Text = " COM_A_BinLog "

        End If

    End Sub

    ''' <summary>
    ''' Confirms, closes A's binary log, and restores the menu only if it reports closed.
    ''' </summary>
    Private Sub COMAバイナリログ終了EToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles COMAバイナリログ終了EToolStripMenuItem.Click

        If MsgBoxResult.Yes =
            MsgBox(My.Resources.StringResource.StopBinaryLogCOMA,
                   MsgBoxStyle.YesNo, "L-term") Then
            Call BinaryLogCOMAClose()

            If BinaryLogCOMAIsOpen() = False Then

                COMAバイナリログ開始DToolStripMenuItem.Enabled = True
                COMAバイナリログ終了EToolStripMenuItem.Enabled = False

                BinaryLogCOMAStatus.Text = ""

            End If

        End If

    End Sub

    ''' <summary>
    ''' Same steps as starting the text log, for port B's binary log.
    ''' </summary>
    Private Sub COMBバイナリログ開始ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles COMBバイナリログ開始ToolStripMenuItem.Click

        Dim FileDialog1 As New SaveFileDialog

        FileDialog1.FileName =
            IO.Path.GetFileName(SystemSettings.COMBBinaryLogFileName)
        FileDialog1.InitialDirectory =
            IO.Path.GetDirectoryName(SystemSettings.COMBBinaryLogFileName)

        FileDialog1.Filter =
            My.Resources.StringResource.BinFile &
            "|*.bin|" &
            My.Resources.StringResource.AllFile &
            "|*.*"

        FileDialog1.OverwritePrompt = False

        If FileDialog1.ShowDialog() = DialogResult.OK Then

            SystemSettings.COMBBinaryLogFileName = FileDialog1.FileName
            Call BinaryLogCOMBOpen(SystemSettings, UserSettings)

        End If

        If BinaryLogCOMBIsOpen() Then

            Call SerializeSystemSettings()

            COMBバイナリログ開始ToolStripMenuItem.Enabled = False
            COMBバイナリログ終了ToolStripMenuItem.Enabled = True

            BinaryLogCOMBStatus.Text = " COM_B_BinLog "

        End If

    End Sub

    Private Sub COMBバイナリログ終了ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles COMBバイナリログ終了ToolStripMenuItem.Click

        If MsgBoxResult.Yes =
            MsgBox(My.Resources.StringResource.StopBinaryLogCOMB,
                   MsgBoxStyle.YesNo, "L-term") Then
            Call BinaryLogCOMBClose()

            If BinaryLogCOMBIsOpen() = False Then

                COMBバイナリログ開始ToolStripMenuItem.Enabled = True
                COMBバイナリログ終了ToolStripMenuItem.Enabled = False

                BinaryLogCOMBStatus.Text = ""

            End If

        End If

    End Sub

#End Region

#Region "●●●保存と読み込み●●●"

    ''' <summary>
    ''' Saves the current settings to the chosen file and also to the default file so they load at
    ''' next start; the new path goes into system settings, which are saved too.
    ''' </summary>
    Private Sub 名前を付けて設定を保存ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 名前を付けて設定を保存ToolStripMenuItem.Click

        Using FileDialog1 = New SaveFileDialog

            FileDialog1.FileName =
                    IO.Path.GetFileName(SystemSettings.UserSettingsFile)
            FileDialog1.InitialDirectory =
                    IO.Path.GetDirectoryName(SystemSettings.UserSettingsFile)

            FileDialog1.Filter = "XML Files |*.xml"

            If FileDialog1.ShowDialog() = DialogResult.OK Then

                SystemSettings.UserSettingsFile = FileDialog1.FileName

                Call SerializeUserSettings(False)
                Call SerializeUserSettings(True)
                Call SerializeSystemSettings()

            End If

        End Using

    End Sub

    ''' <summary>
    ''' Reads settings from the chosen file and copies them to the default file for the next start.
    ''' Ports are reopened and the delimiter reset even when the dialog is cancelled, and a failed
    ''' read keeps the old UserSettings, which are then rewritten to the default file.
    ''' </summary>
    Private Sub 設定を読み込むToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 設定を読み込むToolStripMenuItem.Click

        Using FileDialog1 = New OpenFileDialog

            FileDialog1.FileName =
                    IO.Path.GetFileName(SystemSettings.UserSettingsFile)
            FileDialog1.InitialDirectory =
                    IO.Path.GetDirectoryName(SystemSettings.UserSettingsFile)

            FileDialog1.Filter = "XML Files |*.xml"

            If FileDialog1.ShowDialog() = DialogResult.OK Then

                SystemSettings.UserSettingsFile = FileDialog1.FileName

                Call DeserializeUserSettings(False)
                Call SerializeUserSettings(True)
                Call SerializeSystemSettings()

            End If

        End Using

        Call ComPortClose()
        Call ComPortOpen()

        Call RcvBuffSetDelimiterString(UserSettings.NewLineString)

    End Sub

#End Region

    Private Sub 電文モニター領域消去ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 電文モニター領域消去ToolStripMenuItem.Click
        Call DspBuffClear()
    End Sub

    ''' <summary>
    ''' Close raises Closing and Closed, which close the ports and logs and save system settings.
    ''' </summary>
    Private Sub 終了XToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 終了XToolStripMenuItem.Click
        Close()
    End Sub

    ''' <summary>
    ''' After the replace rules dialog, UserSettings are saved to the default file; ReplaceCOMA and
    ''' ReplaceCOMB read the rules for every line, so no reopen is needed.
    ''' </summary>
    Private Sub 置換設定RToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 置換設定RToolStripMenuItem.Click

        ReplaceSettings.ShowDialog(UserSettings, SystemSettings)
        ReplaceSettings.Close()

        Call SerializeUserSettings(True)

    End Sub

    ''' <summary>
    ''' Tries the rules listed in ReplaceCOMAChkList in order; each entry indexes the
    ''' ReplacePattern, ReplaceBefore, ReplaceAfter and ReplaceTo arrays, and the first 0 ends the
    ''' list, so index 0 never serves as a rule and the list must hold a 0. The first rule whose
    ''' ReplacePattern matches wins. Example: list 3, 5, 0 tries rule 3, then 5, then stops.
    ''' </summary>
    Private Sub ReplaceCOMA(BeforeText As String, ByRef AfterText As String, ByRef Replaced As Boolean, ByRef TextDestination As Integer)

        Dim CheckNum As Integer = 0

        Replaced = False
        TextDestination = 0

        ' The terminator test sits outside the Try, while a bad pattern inside it only skips that
        ' rule.
        Do Until UserSettings.ReplaceCOMAChkList(CheckNum) = 0
            Try
                If System.Text.RegularExpressions.Regex.IsMatch(BeforeText, UserSettings.ReplacePattern(UserSettings.ReplaceCOMAChkList(CheckNum))) Then
                    Replaced = True
                    ' The match test and the rewrite use different patterns; if ReplaceBefore
                    ' finds nothing, AfterText equals BeforeText yet Replaced is still True.
                    AfterText = System.Text.RegularExpressions.Regex.Replace(BeforeText, UserSettings.ReplaceBefore(UserSettings.ReplaceCOMAChkList(CheckNum)), UserSettings.ReplaceAfter(UserSettings.ReplaceCOMAChkList(CheckNum)))
                    TextDestination = UserSettings.ReplaceTo(UserSettings.ReplaceCOMAChkList(CheckNum))
                    Exit Do
                End If
            Catch ex As Exception
            End Try

            CheckNum += 1

        Loop

    End Sub

    ''' <summary>
    ''' Same rule search as ReplaceCOMA, over ReplaceCOMBChkList.
    ''' </summary>
    Private Sub ReplaceCOMB(BeforeText As String, ByRef AfterText As String, ByRef Replaced As Boolean, ByRef TextDestination As Integer)

        Dim CheckNum As Integer = 0

        Replaced = False
        TextDestination = 0

        Do Until UserSettings.ReplaceCOMBChkList(CheckNum) = 0

            Try
                If System.Text.RegularExpressions.Regex.IsMatch(BeforeText, UserSettings.ReplacePattern(UserSettings.ReplaceCOMBChkList(CheckNum))) Then
                    Replaced = True
                    AfterText = System.Text.RegularExpressions.Regex.Replace(BeforeText, UserSettings.ReplaceBefore(UserSettings.ReplaceCOMBChkList(CheckNum)), UserSettings.ReplaceAfter(UserSettings.ReplaceCOMBChkList(CheckNum)))
                    TextDestination = UserSettings.ReplaceTo(UserSettings.ReplaceCOMBChkList(CheckNum))
                    Exit Do
                End If
            Catch ex As Exception

            End Try

            CheckNum += 1

        Loop

    End Sub

    ''' <summary>
    ''' Rewrites Buffer character by character, turning a bracketed control-character name into the
    ''' single character it names: three-letter names such as [STX] or [DC1] and two-letter names
    ''' such as [CR] or [LF]. Anything else is copied unchanged. Example: "A[CR]B" gives "A", CR,
    ''' "B".
    ''' </summary>
    Public Sub ReplaceBinCode(ByRef Buffer As String)

        Dim Length As Integer = Buffer.Length
        Dim i As Integer
        Dim BackCode As String = vbNullChar
        Dim BackLen As Integer
        Dim Buffer2 As String = Buffer

        Buffer = ""

        i = 0

        Do While i < Length

            BackLen = 0

            If Buffer2.Chars(i) = "[" Then

                Dim FourLen As Boolean = False
                Dim FiveLen As Boolean = False

                ' Five characters left allow both forms to be tried; a two-letter name needs only
                ' four. The forms cannot both match at one position, because their closing "]"
                ' sits at different offsets.
                If Length - i >= 5 Then
                    FiveLen = True
                    FourLen = True
                ElseIf Length - i >= 4 Then
                    FourLen = True
                End If

                If FiveLen Then

                    Select Case Buffer2.Chars(i + 1)
                        Case "A"
                            If Buffer2.Chars(i + 2) = "C" And
                               Buffer2.Chars(i + 3) = "K" And
                               Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ChrW(&H6)
                                BackLen = 4
                            End If
                        Case "B"
                            If Buffer2.Chars(i + 2) = "E" And
                               Buffer2.Chars(i + 3) = "L" And
                               Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ChrW(&H7)
                                BackLen = 4
                            End If
                        Case "C"
                            If Buffer2.Chars(i + 2) = "A" And
                               Buffer2.Chars(i + 3) = "N" And
                               Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ChrW(&H18)
                                BackLen = 4
                            End If
                        Case "D"
                            ' [DC1] to [DC4] share a prefix and differ only in the digit; any
                            ' other digit leaves the text as is.
                            If Buffer2.Chars(i + 2) = "C" And
                               Buffer2.Chars(i + 4) = "]" Then
                                If Buffer2.Chars(i + 3) = "1" Then
                                    BackCode = ChrW(&H11)
                                    BackLen = 4
                                ElseIf Buffer2.Chars(i + 3) = "2" Then
                                    BackCode = ChrW(&H12)
                                    BackLen = 4
                                ElseIf Buffer2.Chars(i + 3) = "3" Then
                                    BackCode = ChrW(&H13)
                                    BackLen = 4
                                ElseIf Buffer2.Chars(i + 3) = "4" Then
                                    BackCode = ChrW(&H14)
                                    BackLen = 4
                                End If
                            ElseIf Buffer2.Chars(i + 2) = "L" And
                               Buffer2.Chars(i + 3) = "E" And
                               Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ChrW(&H10)
                                BackLen = 4
                            ElseIf Buffer2.Chars(i + 2) = "E" And
                               Buffer2.Chars(i + 3) = "L" And
                               Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ChrW(&H7F)
                                BackLen = 4
                            End If
                        Case "E"
                            If Buffer2.Chars(i + 2) = "N" And
                               Buffer2.Chars(i + 3) = "Q" And
                               Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ChrW(&H5)
                                BackLen = 4
                            ElseIf Buffer2.Chars(i + 2) = "O" And
                               Buffer2.Chars(i + 3) = "T" And
                               Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ChrW(&H4)
                                BackLen = 4
                            ElseIf Buffer2.Chars(i + 2) = "S" And
                               Buffer2.Chars(i + 3) = "C" And
                               Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ChrW(&H1B)
                                BackLen = 4
                            ElseIf Buffer2.Chars(i + 2) = "T" And
                               Buffer2.Chars(i + 3) = "B" And
                               Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ChrW(&H17)
                                BackLen = 4
                            ElseIf Buffer2.Chars(i + 2) = "T" And
                               Buffer2.Chars(i + 3) = "X" And
                               Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ChrW(&H3)
                                BackLen = 4
                            End If
                        Case "N"
                            If Buffer2.Chars(i + 2) = "A" And
                               Buffer2.Chars(i + 3) = "K" And
                               Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ChrW(&H15)
                                BackLen = 4
                            ElseIf Buffer2.Chars(i + 2) = "U" And
                               Buffer2.Chars(i + 3) = "L" And
                               Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ControlChars.NullChar
                                BackLen = 4
                            End If
                        Case "S"

                            If Buffer2.Chars(i + 2) = "O" And
                               Buffer2.Chars(i + 3) = "H" And
                               Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ChrW(&H1)
                                BackLen = 4
                            ElseIf Buffer2.Chars(i + 2) = "T" And
                                   Buffer2.Chars(i + 3) = "X" And
                                   Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ChrW(&H2)
                                BackLen = 4
                            ElseIf Buffer2.Chars(i + 2) = "U" And
                               Buffer2.Chars(i + 3) = "B" And
                               Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ChrW(&H1A)
                                BackLen = 4
                            ElseIf Buffer2.Chars(i + 2) = "Y" And
                               Buffer2.Chars(i + 3) = "N" And
                               Buffer2.Chars(i + 4) = "]" Then
                                BackCode = ChrW(&H16)
                                BackLen = 4
                            End If
                    End Select
                End If

                If FourLen Then

                    Select Case Buffer2.Chars(i + 1)
                        Case "B"
                            If Buffer2.Chars(i + 2) = "S" And
                                Buffer2.Chars(i + 3) = "]" Then
                                BackCode = ControlChars.Back
                                BackLen = 3
                            End If
                        Case "C"
                            If Buffer2.Chars(i + 2) = "R" And
                                Buffer2.Chars(i + 3) = "]" Then
                                BackCode = ControlChars.Cr
                                BackLen = 3
                            End If
                        Case "E"
                            If Buffer2.Chars(i + 2) = "M" And
                                Buffer2.Chars(i + 3) = "]" Then
                                BackCode = ChrW(&H19)
                                BackLen = 3
                            End If
                        Case "F"
                            If Buffer2.Chars(i + 2) = "F" And
                                Buffer2.Chars(i + 3) = "]" Then
                                BackCode = ControlChars.FormFeed
                                BackLen = 3
                            ElseIf Buffer2.Chars(i + 2) = "S" And
                                Buffer2.Chars(i + 3) = "]" Then
                                BackCode = ChrW(&H1C)
                                BackLen = 3
                            End If
                        Case "G"
                            If Buffer2.Chars(i + 2) = "S" And
                                Buffer2.Chars(i + 3) = "]" Then
                                BackCode = ChrW(&H1D)
                                BackLen = 3
                            End If
                        Case "H"
                            If Buffer2.Chars(i + 2) = "T" And
                                Buffer2.Chars(i + 3) = "]" Then
                                BackCode = ControlChars.Tab
                                BackLen = 3
                            End If
                        Case "L"
                            If Buffer2.Chars(i + 2) = "F" And
                                Buffer2.Chars(i + 3) = "]" Then
                                BackCode = ControlChars.Lf
                                BackLen = 3
                            End If
                        Case "R"
                            If Buffer2.Chars(i + 2) = "S" And
                                Buffer2.Chars(i + 3) = "]" Then
                                BackCode = ChrW(&H1E)
                                BackLen = 3
                            End If
                        Case "S"
                            If Buffer2.Chars(i + 2) = "I" And
                                Buffer2.Chars(i + 3) = "]" Then
                                BackCode = ChrW(&HF)
                                BackLen = 3
                            ElseIf Buffer2.Chars(i + 2) = "O" And
                                Buffer2.Chars(i + 3) = "]" Then
                                BackCode = ChrW(&HE)
                                BackLen = 3
                            End If
                        Case "U"
                            If Buffer2.Chars(i + 2) = "S" And
                                Buffer2.Chars(i + 3) = "]" Then
                                BackCode = ChrW(&H1F)
                                BackLen = 3
                            End If
                        Case "V"
                            If Buffer2.Chars(i + 2) = "T" And
                                Buffer2.Chars(i + 3) = "]" Then
                                BackCode = ControlChars.VerticalTab
                                BackLen = 3
                            End If
                    End Select

                End If


            End If

            ' BackLen is the token length after the "[". A "[" just before the token escapes it:
            ' that second "[" is dropped and the name copied as text, so "[[STX]" yields the
            ' literal "[STX]" while "[STX]" yields 0x02.
            If BackLen Then

                If i >= 1 Then
                    If Buffer2.Chars(i - 1) <> "[" Then
                        Buffer = Buffer & BackCode
                        ' Skips the "[" plus the BackLen characters after it.
                        i = i + BackLen + 1
                    Else
                        i = i + 1
                    End If
                Else
                    Buffer = Buffer & BackCode
                    i = i + BackLen + 1
                End If

            Else

                Buffer = Buffer & Buffer2.Chars(i)
                i = i + 1

            End If

        Loop

    End Sub

    ''' <summary>
    ''' Enter in the A box sends as the Send button does, but selects all of the refilled text so
    ''' new typing replaces it or Enter resends it. It does not check COMA.IsOpen first, so history
    ''' is updated even when the port is closed and the send returns False.
    ''' </summary>
    Private Sub MsgToCOMA_KeyDown(sender As Object, e As KeyEventArgs) Handles MsgToCOMA.KeyDown

        If e.KeyCode = Keys.Enter Then

            Dim buffer As String = MsgToCOMA.Text

            Call MsgToComXHistoryRefresh(MsgToCOMA, SystemSettings.mMsgToCOMAHistory)

            SetHistoryMsgToCOMA()

            Dim buffer2 As String = buffer

            Call ReplaceBinCode(buffer)

            If SendMsgToCOMA(DspBuffer.LineType.KeyIn, buffer & UserSettings.NewLineString) Then
                MsgToCOMA.Text = buffer2
                MsgToCOMA.SelectAll()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Marks the Enter character as handled so the box does not act on it as well; sending is done
    ''' in KeyDown.
    ''' </summary>
    Private Sub MsgToCOMA_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MsgToCOMA.KeyPress

        If e.KeyChar = vbCr Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Same as MsgToCOMA_KeyDown, for port B.
    ''' </summary>
    Private Sub MsgToCOMB_KeyDown(sender As Object, e As KeyEventArgs) Handles MsgToCOMB.KeyDown

        If e.KeyCode = Keys.Enter Then

            Dim buffer As String = MsgToCOMB.Text

            Call MsgToComXHistoryRefresh(MsgToCOMB, SystemSettings.mMsgToCOMBHistory)

            SetHistoryMsgToCOMB()

            Dim buffer2 As String = buffer

            Call ReplaceBinCode(buffer)

            If SendMsgToCOMB(DspBuffer.LineType.KeyIn, buffer & UserSettings.NewLineString) Then
                MsgToCOMB.Text = buffer2
                MsgToCOMB.SelectAll()
            End If
        End If

    End Sub

    Private Sub MsgToCOMB_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MsgToCOMB.KeyPress

        If e.KeyChar = vbCr Then
            e.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds A's dropdown from the first ten history entries, stopping at the first empty one.
    ''' </summary>
    Private Sub SetHistoryMsgToCOMA()

        MsgToCOMA.Items.Clear()

        For i As Integer = 0 To 9
            If SystemSettings.mMsgToCOMAHistory(i) = "" Then Exit For
            MsgToCOMA.Items.Add(SystemSettings.mMsgToCOMAHistory(i))
        Next
    End Sub

    Private Sub SetHistoryMsgToCOMB()

        MsgToCOMB.Items.Clear()

        For i As Integer = 0 To 9
            If SystemSettings.mMsgToCOMBHistory(i) = "" Then Exit For
            MsgToCOMB.Items.Add(SystemSettings.mMsgToCOMBHistory(i))
        Next
    End Sub

    ''' <summary>
    ''' Puts the box's text at the top of the history, moving it up if already listed, otherwise
    ''' pushing every entry down one. Matches are searched among the box's items, which
    ''' SetHistoryMsgToCOMA/B keep equal to the array. With history a, b, c: text "c" gives c, a, b;
    ''' "d" gives d, a, b, c; "a" changes nothing. Empty text leaves the history alone.
    ''' </summary>
    Private Sub MsgToComXHistoryRefresh(MsgToComX As Object, ByRef MsgToCOMXHistory() As String)

        Dim Buffer As String = MsgToComX.Text

        If Buffer = "" Then Exit Sub

        Dim Count As Integer
        Dim SelectNum As Integer
        Dim DestinationNum As Integer
        Dim History As Integer

        SelectNum = -1

        Count = MsgToComX.Items.Count

        DestinationNum = -1

        For History = 0 To Count - 1
            ' If the text occurs more than once, the last match is used.
            If Buffer = MsgToComX.Items.Item(History) Then SelectNum = History
        Next

        If SelectNum = -1 Then
            ' With ten items shown, a new entry shifts index 9 into index 10, so the array must
            ' have at least eleven slots, and the entry shifted there drops out of the dropdown.
            DestinationNum = Count - 1
            If DestinationNum < 0 Then DestinationNum = 0
        Else
            DestinationNum = SelectNum - 1
        End If

        If DestinationNum >= 0 Then
            For History = DestinationNum To 0 Step -1
                MsgToCOMXHistory(History + 1) = MsgToCOMXHistory(History)
            Next
        End If

        MsgToCOMXHistory(0) = Buffer
    End Sub

    Private Sub MsgArea_Scroll(sender As Object, e As ScrollEventArgs) Handles MsgArea.Scroll

        Call MsgAreaRefresh()

    End Sub

    Private Sub LTmain_Resize(sender As Object, e As EventArgs) Handles Me.Resize

        Call MsgAreaRefresh()

    End Sub

    ''' <summary>
    ''' Switches display by whether the grid's last row is in view: leaving the bottom enters
    ''' history mode and repaints with DspBuffHistoryRepaint; coming back so the last displayed row
    ''' is the grid's last returns to live mode with DspBuffRepaint. Example: with 1025 rows and 30
    ''' fully shown, a first displayed index of 995 counts as the bottom.
    ''' </summary>
    Private Sub MsgAreaRefresh()

        If MsgAreaHistoryMode Then
            If MsgArea.FirstDisplayedScrollingRowIndex + MsgArea.DisplayedRowCount(False) = MsgArea.Rows.Count Then
                MsgAreaHistoryMode = False
                DspBuffRepaint()
            End If
        Else
            If MsgArea.Rows.Count <> 0 Then
                If MsgArea.FirstDisplayedScrollingRowIndex + MsgArea.DisplayedRowCount(False) <> MsgArea.Rows.Count Then
                    MsgAreaHistoryMode = True
                    Call DspBuffHistoryRepaint()
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The dialog changes the font in SystemSettings, which is saved and then applied.
    ''' </summary>
    Private Sub FontToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FontToolStripMenuItem.Click

        FontSettings.ShowDialog(SystemSettings)
        FontSettings.Close()

        SerializeSystemSettings()

        FontChange()

    End Sub

    ''' <summary>
    ''' Builds one Font from SystemSettings and shares it among the main form's controls and the
    ''' control-line window; DspBuffFontInit runs before the history repaint so the redraw uses the
    ''' new font.
    ''' </summary>
    Private Sub FontChange()

        SendToCOMA.Font = New Drawing.Font(SystemSettings.FontName, SystemSettings.FontSize)
        SendToCOMB.Font = SendToCOMA.Font
        MsgToCOMA.Font = SendToCOMA.Font
        MsgToCOMB.Font = SendToCOMA.Font
        MsgArea.Font = SendToCOMA.Font
        COMAStatus.Font = SendToCOMA.Font
        COMBStatus.Font = SendToCOMA.Font
        COMStatus.Font = SendToCOMA.Font
        DspBuffFontInit()
        DspBuffHistoryRepaint()

        ControlLine.COMA.Font = SendToCOMA.Font
        ControlLine.COMA_DCD_label.Font = SendToCOMA.Font
        ControlLine.COMA_DSR_label.Font = SendToCOMA.Font
        ControlLine.COMA_DTR_label.Font = SendToCOMA.Font
        ControlLine.COMA_RTS_label.Font = SendToCOMA.Font
        ControlLine.COMA_CTS_label.Font = SendToCOMA.Font
        ControlLine.COMA_DCD.Font = SendToCOMA.Font
        ControlLine.COMA_DSR.Font = SendToCOMA.Font
        ControlLine.COMA_CTS.Font = SendToCOMA.Font
        ControlLine.COMB.Font = SendToCOMA.Font
        ControlLine.COMB_DCD_label.Font = SendToCOMA.Font
        ControlLine.COMB_DSR_label.Font = SendToCOMA.Font
        ControlLine.COMB_DTR_label.Font = SendToCOMA.Font
        ControlLine.COMB_RTS_label.Font = SendToCOMA.Font
        ControlLine.COMB_CTS_label.Font = SendToCOMA.Font
        ControlLine.COMB_DCD.Font = SendToCOMA.Font
        ControlLine.COMB_DSR.Font = SendToCOMA.Font
        ControlLine.COMB_CTS.Font = SendToCOMA.Font

    End Sub

End Class
