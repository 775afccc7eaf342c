' A modal dialog that shows serial port settings for two ports, lets the user change them, and
' writes the choices back into NewUserSettings. ShowDialog stores the caller's settings before the
' form opens. Load then fills every combo box and selects the entries that match the stored
' values. The Set button turns each selection back into the stored codes and closes the form,
' while Cancel only closes it. The index-to-code mappings in Load and in SetComSettings_Click are
' inverses of each other, so a change to one list must be made in both places.
Imports System.IO.Ports

Public Class ComSettings
    Dim SerialPorts() As String
    Public NewUserSettings As UserSettings
    Public CurrentSystemSettings As SystemSettings

    ''' <summary>
    ''' Load reads NewUserSettings and CurrentSystemSettings, so both fields are assigned here
    ''' before MyBase.ShowDialog raises the Load event.
    ''' </summary>
    Overloads Function ShowDialog(ByRef ParamSettings As UserSettings, ByRef ParamSystemSettings As SystemSettings) As DialogResult

        NewUserSettings = ParamSettings
        CurrentSystemSettings = ParamSystemSettings

        Return MyBase.ShowDialog()

    End Function

    Private Sub ComSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Index tracks each port's position in the two port lists; it starts at 1 because position
        ' 0 holds "None".
        Dim Index As Integer
        Dim PortName As String

        'Get a list of serial port names.
        SerialPorts = IO.Ports.SerialPort.GetPortNames

        'Index = 0は未接続。
        Index = 1

        'フォント設定
        lblCOMA_port.Font = New Font(CurrentSystemSettings.FontName, CurrentSystemSettings.FontSize)
        ' The font is built once from the system settings' name and size, and every other label,
        ' list and button shares that same Font object.
        lblCOMB_port.Font = lblCOMA_port.Font
        lblBaudRate.Font = lblCOMA_port.Font
        lblDataBits.Font = lblCOMA_port.Font
        lblParity.Font = lblCOMA_port.Font
        lblStopBits.Font = lblCOMA_port.Font
        lblHandShake.Font = lblCOMA_port.Font
        lblNewLine.Font = lblCOMA_port.Font
        lblNewLineTimeout.Font = lblCOMA_port.Font
        lblXonXoffHandshake.Font = lblCOMA_port.Font
        lblBaudRateUnit.Font = lblCOMA_port.Font
        lblDataBitsUnit.Font = lblCOMA_port.Font
        lblParityUnit.Font = lblCOMA_port.Font
        lblStopBitUnit.Font = lblCOMA_port.Font
        lblNewLineTimeoutUnit.Font = lblCOMA_port.Font
        COMA_port.Font = lblCOMA_port.Font
        COMB_port.Font = lblCOMA_port.Font
        BaudRate.Font = lblCOMA_port.Font
        DataBits.Font = lblCOMA_port.Font
        Parity.Font = lblCOMA_port.Font
        StopBits.Font = lblCOMA_port.Font
        HandShake.Font = lblCOMA_port.Font
        NewLine.Font = lblCOMA_port.Font
        NewLineTimeout.Font = lblCOMA_port.Font
        XonXoffHandShake.Font = lblCOMA_port.Font
        SetComSettings.Font = lblCOMA_port.Font
        CancelComSettings.Font = lblCOMA_port.Font


        'COMポート
        COMA_port.Items.Add("None")
        COMB_port.Items.Add("None")
        ' "None" is selected first, so a saved port that this machine no longer lists stays shown
        ' as "None".
        COMA_port.SelectedIndex = 0
        COMB_port.SelectedIndex = 0

        For Each PortName In SerialPorts
            COMA_port.Items.Add(PortName)
            COMB_port.Items.Add(PortName)

            ' The match is an exact, case-sensitive comparison. For example, with ports {"COM1",
            ' "COM3"} and a saved COMB_port of "COM3", COMB_port gets index 2. Both lists may
            ' select the same port.
            If String.Compare(NewUserSettings.COMA_port, PortName) = 0 Then COMA_port.SelectedIndex = Index
            If String.Compare(NewUserSettings.COMB_port, PortName) = 0 Then COMB_port.SelectedIndex = Index
            Index += 1

        Next

        'BaudRate
        BaudRate.Items.Add("110")
        ' The order of these rates gives the indexes that the Select Case on
        ' NewUserSettings.BaudRate below depends on.
        BaudRate.Items.Add("300")
        BaudRate.Items.Add("600")
        BaudRate.Items.Add("1200")
        BaudRate.Items.Add("2400")
        BaudRate.Items.Add("4800")
        BaudRate.Items.Add("9600")
        BaudRate.Items.Add("14400")
        BaudRate.Items.Add("19200")
        BaudRate.Items.Add("38400")
        BaudRate.Items.Add("57600")
        BaudRate.Items.Add("115200")

        'データビット
        DataBits.Items.Add("7")
        DataBits.Items.Add("8")

        'パリティ
        Parity.Items.Add("None")
        Parity.Items.Add("Even")
        Parity.Items.Add("Odd")

        'ストップビット
        StopBits.Items.Add("1")
        StopBits.Items.Add("1.5")
        StopBits.Items.Add("2")

        'ハンドシェーク
        HandShake.Items.Add("None")
        HandShake.Items.Add("XON/XOFF")
        HandShake.Items.Add("RTS/CTS")
        HandShake.Items.Add("RTS/CTS,XON/XOFF")

        '行終端
        NewLine.Items.Add("CR")
        NewLine.Items.Add("LF")
        NewLine.Items.Add("CR+LF")

        '行終端タイムアウト
        NewLineTimeout.Items.Add("1")
        NewLineTimeout.Items.Add("2")
        NewLineTimeout.Items.Add("3")
        NewLineTimeout.Items.Add("5")
        NewLineTimeout.Items.Add("10")

        'Xon/Xoff handshake
        XonXoffHandShake.Items.Add("DC1/DC3")
        XonXoffHandShake.Items.Add("XON/XOFF")

        '表示を初期化する

        'BaudRate
        Select Case NewUserSettings.BaudRate
            ' A rate that is not in the list falls back to index 0, which shows 110.
            Case 110
                BaudRate.SelectedIndex = 0
            Case 300
                BaudRate.SelectedIndex = 1
            Case 600
                BaudRate.SelectedIndex = 2
            Case 1200
                BaudRate.SelectedIndex = 3
            Case 2400
                BaudRate.SelectedIndex = 4
            Case 4800
                BaudRate.SelectedIndex = 5
            Case 9600
                BaudRate.SelectedIndex = 6
            Case 14400
                BaudRate.SelectedIndex = 7
            Case 19200
                BaudRate.SelectedIndex = 8
            Case 38400
                BaudRate.SelectedIndex = 9
            Case 57600
                BaudRate.SelectedIndex = 10
            Case 115200
                BaudRate.SelectedIndex = 11
            Case Else
                BaudRate.SelectedIndex = 0
        End Select

        'データビット
        Select Case NewUserSettings.DataBits
            ' Any value other than 7 shows 8.
            Case 7
                DataBits.SelectedIndex = 0
            Case Else
                DataBits.SelectedIndex = 1
        End Select

        'パリティ
        Select Case NewUserSettings.Parity
            ' Code 2 shows "Even" and code 1 shows "Odd", matching the numeric values of
            ' System.IO.Ports.Parity (Odd = 1, Even = 2). Any other code shows "None".
            Case 2
                Parity.SelectedIndex = 1
            Case 1
                Parity.SelectedIndex = 2
            Case Else
                Parity.SelectedIndex = 0
        End Select

        'StopBits
        Select Case NewUserSettings.StopBits
            ' Code 3 shows "1.5" and code 2 shows "2", matching the numeric values of
            ' System.IO.Ports.StopBits (One = 1, Two = 2, OnePointFive = 3). Anything else shows
            ' "1".
            Case 3
                StopBits.SelectedIndex = 1
            Case 2
                StopBits.SelectedIndex = 2
            Case Else
                StopBits.SelectedIndex = 0
        End Select

        'ハンドシェーク
        Select Case NewUserSettings.HandShake
            ' Codes 0 to 3 line up with the list order, as in System.IO.Ports.Handshake (None,
            ' XOnXOff, RequestToSend, RequestToSendXOnXOff).
            Case 1
                HandShake.SelectedIndex = 1
            Case 2
                HandShake.SelectedIndex = 2
            Case 3
                HandShake.SelectedIndex = 3
            Case Else
                HandShake.SelectedIndex = 0
        End Select

        '行終端
        Select Case NewUserSettings.NewLine
            Case EnumNewLine.NewLineLF
                NewLine.SelectedIndex = 1
            Case EnumNewLine.NewLineCRLF
                NewLine.SelectedIndex = 2
            Case Else
                NewLine.SelectedIndex = 0
        End Select

        '行終端タイムアウト
        Select Case NewUserSettings.NewLineTimeout
            ' The timeout is stored in milliseconds, but the list shows seconds. For example, 5000
            ' selects index 3, which shows "5". Any unlisted value, including 1000, shows "1".
            Case 2000
                NewLineTimeout.SelectedIndex = 1
            Case 3000
                NewLineTimeout.SelectedIndex = 2
            Case 5000
                NewLineTimeout.SelectedIndex = 3
            Case 10000
                NewLineTimeout.SelectedIndex = 4
            Case Else
                NewLineTimeout.SelectedIndex = 0
        End Select

        'Xon/Xoff
        If NewUserSettings.XonXoffHandshake = True Then
            XonXoffHandShake.SelectedIndex = 1
        Else
            XonXoffHandShake.SelectedIndex = 0
        End If
    End Sub

    Private Sub CancelComSettings_Click(sender As Object, e As EventArgs) Handles CancelComSettings.Click
        ' NewUserSettings is left unchanged here.
        Close()

    End Sub

    Private Sub SetComSettings_Click(sender As Object, e As EventArgs) Handles SetComSettings.Click
        'COMポート
        NewUserSettings.COMA_port = COMA_port.SelectedItem
        NewUserSettings.COMB_port = COMB_port.SelectedItem

        'BaudRate
        NewUserSettings.BaudRate = BaudRate.SelectedItem

        'データビット
        NewUserSettings.DataBits = DataBits.SelectedItem

        'パリティ
        Select Case Parity.SelectedIndex
            ' This is the inverse of the Load mapping: index 1 ("Even") becomes 2 and index 2
            ' ("Odd") becomes 1.
            Case 1
                NewUserSettings.Parity = 2
            Case 2
                NewUserSettings.Parity = 1
            Case Else
                NewUserSettings.Parity = 0
        End Select


        'StopBits
        Select Case StopBits.SelectedIndex
            ' There is no Case Else, but Load always selects an entry, so one of these three cases
            ' runs. Index 1 ("1.5") becomes code 3.
            Case 1
                NewUserSettings.StopBits = 3
            Case 2
                NewUserSettings.StopBits = 2
            Case 0
                NewUserSettings.StopBits = 1
        End Select

        'ハンドシェーク
        Select Case HandShake.SelectedIndex
            Case 1
                NewUserSettings.HandShake = 1
            Case 2
                NewUserSettings.HandShake = 2
            Case 3
                NewUserSettings.HandShake = 3
            Case Else
                NewUserSettings.HandShake = 0
        End Select

        '行終端
        Select Case NewLine.SelectedIndex
            ' NewLineString is set together with the enum, so the terminator characters always
            ' match the chosen code.
            Case 1
                NewUserSettings.NewLine = EnumNewLine.NewLineLF
                NewUserSettings.NewLineString = ControlChars.Lf
            Case 2
                NewUserSettings.NewLine = EnumNewLine.NewLineCRLF
                NewUserSettings.NewLineString = ControlChars.CrLf
            Case Else
                NewUserSettings.NewLine = EnumNewLine.NewLineCR
                NewUserSettings.NewLineString = ControlChars.Cr
        End Select
        '行終端タイムアウト
        Select Case NewLineTimeout.SelectedIndex
            ' The list index is converted back to milliseconds, so index 3 becomes 5000. Index 0
            ' becomes 1000.
            Case 1
                NewUserSettings.NewLineTimeout = 2000
            Case 2
                NewUserSettings.NewLineTimeout = 3000
            Case 3
                NewUserSettings.NewLineTimeout = 5000
            Case 4
                NewUserSettings.NewLineTimeout = 10000
            Case Else
                NewUserSettings.NewLineTimeout = 1000
        End Select

        'Xon/Xoff
        Select Case XonXoffHandShake.SelectedIndex
            ' Only indexes 0 and 1 exist, and Load always selects one of them.
            Case 0
                NewUserSettings.XonXoffHandshake = False
            Case 1
                NewUserSettings.XonXoffHandshake = True
        End Select
        ' The form closes only after every field has been written, so NewUserSettings is complete
        ' when ShowDialog returns.
        Close()

    End Sub
End Class
