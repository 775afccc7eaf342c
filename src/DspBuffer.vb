''' <summary>
''' Keeps a fixed ring of the last 1024 lines of serial traffic and paints them into the
''' single-column MsgArea grid on LTmain. DspBuffInit must run first, because it builds the fonts
''' and the control-code tables and stores the settings whose header strings DspBuffAppend puts in
''' front of each line. DspBuffAppend writes one line at DspBuffNext, turning control characters
''' into bracketed names. It repaints the visible rows only when the grid is scrolled to the bottom.
''' DspBuffRepaint fills the visible window with the newest lines, DspBuffHistoryRepaint rewrites
''' the whole grid oldest first, and both pick each row's font from the stored line type.
''' </summary>
Module DspBuffer

    ''' <summary>
    ''' Ring of display lines with the header already prefixed; appends write slots 0 to 1023 with
    ''' wrapping, and slot 1024 is only ever cleared.
    ''' </summary>
    Private DspBuff(1024) As String
    ''' <summary>
    ''' Slot the next appended line goes to, so the newest line sits at DspBuffNext - 1 and, once
    ''' the ring has wrapped, the oldest sits at DspBuffNext itself.
    ''' </summary>
    Private DspBuffNext As Integer
    ''' <summary>
    ''' Per-slot direction and line type, kept parallel to DspBuff by index; the line type decides
    ''' the font used when a slot is painted.
    ''' </summary>
    Private DspBuffDirection(1024) As ComDirection
    Private DspBuffLineType(1024) As LineType

    ''' <summary>
    ''' Paired by index, so the character at Before(n) is replaced by the text at After(n);
    ''' DspBuffInit fills indices 0 to 33.
    ''' </summary>
    Private ReplaceCtrlCodeBefore(34) As String
    Private ReplaceCtrlCodeAfter(34) As String

    ''' <summary>
    ''' Variants of the grid's own font, built by DspBuffFontInit and chosen per row during repaint.
    ''' </summary>
    Private FontBold As Font
    Private FontItalic As Font
    Private FontRegular As Font

    ''' <summary>
    ''' Set by DspBuffInit and read by DspBuffAppend for the line headers.
    ''' </summary>
    Private SystemSettings As SystemSettings

    Public Enum ComDirection
        None = 0
        COMAtoB = 1
        COMBtoA = 2
    End Enum

    ''' <summary>
    ''' None marks a cleared slot, which is painted with the regular font.
    ''' </summary>
    Public Enum LineType
        None = 0
        Normal = 1
        KeyIn = 2
        Replaced = 3
    End Enum

    ''' <summary>
    ''' Fonts are copied from the grid's font at this point, so a later change to MsgArea.Font is
    ''' not picked up until DspBuffFontInit runs again.
    ''' </summary>
    Public Sub DspBuffInit(ByRef SystemSettingsArg As SystemSettings)

        DspBuffFontInit()

        LTmain.MsgArea.CurrentCell = Nothing

        ' Codes 0 to 31 and 127 map to their ASCII mnemonics, while slot 32 maps a space to a
        ' space and so leaves text unchanged.
        ReplaceCtrlCodeBefore(0) = vbNullChar
        ReplaceCtrlCodeBefore(1) = ChrW(1)
        ReplaceCtrlCodeBefore(2) = ChrW(2)
        ReplaceCtrlCodeBefore(3) = ChrW(3)
        ReplaceCtrlCodeBefore(4) = ChrW(4)
        ReplaceCtrlCodeBefore(5) = ChrW(5)
        ReplaceCtrlCodeBefore(6) = ChrW(6)
        ReplaceCtrlCodeBefore(7) = ChrW(7)
        ReplaceCtrlCodeBefore(8) = ChrW(8)
        ReplaceCtrlCodeBefore(9) = ChrW(9)
        ReplaceCtrlCodeBefore(10) = vbLf
        ReplaceCtrlCodeBefore(11) = ChrW(11)
        ReplaceCtrlCodeBefore(12) = ChrW(12)
        ReplaceCtrlCodeBefore(13) = vbCr
        ReplaceCtrlCodeBefore(14) = ChrW(14)
        ReplaceCtrlCodeBefore(15) = ChrW(15)
        ReplaceCtrlCodeBefore(16) = ChrW(16)
        ReplaceCtrlCodeBefore(17) = ChrW(17)
        ReplaceCtrlCodeBefore(18) = ChrW(18)
        ReplaceCtrlCodeBefore(19) = ChrW(19)
        ReplaceCtrlCodeBefore(20) = ChrW(20)
        ReplaceCtrlCodeBefore(21) = ChrW(21)
        ReplaceCtrlCodeBefore(22) = ChrW(22)
        ReplaceCtrlCodeBefore(23) = ChrW(23)
        ReplaceCtrlCodeBefore(24) = ChrW(24)
        ReplaceCtrlCodeBefore(25) = ChrW(25)
        ReplaceCtrlCodeBefore(26) = ChrW(26)
        ReplaceCtrlCodeBefore(27) = ChrW(27)
        ReplaceCtrlCodeBefore(28) = ChrW(28)
        ReplaceCtrlCodeBefore(29) = ChrW(29)
        ReplaceCtrlCodeBefore(30) = ChrW(30)
        ReplaceCtrlCodeBefore(31) = ChrW(31)
        ReplaceCtrlCodeBefore(32) = " "
        ReplaceCtrlCodeBefore(33) = Chr(127)

        ReplaceCtrlCodeAfter(0) = "[NUL]"
        ReplaceCtrlCodeAfter(1) = "[SOH]"
        ReplaceCtrlCodeAfter(2) = "[STX]"
        ReplaceCtrlCodeAfter(3) = "[ETX]"
        ReplaceCtrlCodeAfter(4) = "[EOT]"
        ReplaceCtrlCodeAfter(5) = "[ENQ]"
        ReplaceCtrlCodeAfter(6) = "[ACK]"
        ReplaceCtrlCodeAfter(7) = "[BEL]"
        ReplaceCtrlCodeAfter(8) = "[BS]"
        ReplaceCtrlCodeAfter(9) = "[HT]"
        ReplaceCtrlCodeAfter(10) = "[LF]"
        ReplaceCtrlCodeAfter(11) = "[VT]"
        ReplaceCtrlCodeAfter(12) = "[FF]"
        ReplaceCtrlCodeAfter(13) = "[CR]"
        ReplaceCtrlCodeAfter(14) = "[SO]"
        ReplaceCtrlCodeAfter(15) = "[SI]"
        ReplaceCtrlCodeAfter(16) = "[DLE]"
        ReplaceCtrlCodeAfter(17) = "[DC1]"
        ReplaceCtrlCodeAfter(18) = "[DC2]"
        ReplaceCtrlCodeAfter(19) = "[DC3]"
        ReplaceCtrlCodeAfter(20) = "[DC4]"
        ReplaceCtrlCodeAfter(21) = "[NAK]"
        ReplaceCtrlCodeAfter(22) = "[SYN]"
        ReplaceCtrlCodeAfter(23) = "[ETB]"
        ReplaceCtrlCodeAfter(24) = "[CAN]"
        ReplaceCtrlCodeAfter(25) = "[EM]"
        ReplaceCtrlCodeAfter(26) = "[SUB]"
        ReplaceCtrlCodeAfter(27) = "[ESC]"
        ReplaceCtrlCodeAfter(28) = "[FS]"
        ReplaceCtrlCodeAfter(29) = "[GS]"
        ReplaceCtrlCodeAfter(30) = "[RS]"
        ReplaceCtrlCodeAfter(31) = "[US]"
        ReplaceCtrlCodeAfter(32) = " "
        ReplaceCtrlCodeAfter(33) = "[DEL]"

        SystemSettings = SystemSettingsArg

    End Sub

    Public Sub DspBuffClear()

        ' Clears all 1025 slots, including 1024, and then resets the write position so the next
        ' append goes to slot 0.
        For i = 0 To 1024
            DspBuff(i) = ""
            DspBuffDirection(i) = ComDirection.None
            DspBuffLineType(i) = LineType.None
        Next

        DspBuffNext = 0

        DspBuffMsgAreaClear()

    End Sub

    Public Sub DspBuffAppend(ByVal Direction As ComDirection, ByVal AppendLineType As LineType, ByVal Buffer As String)

        DspBuffDirection(DspBuffNext) = Direction
        DspBuffLineType(DspBuffNext) = AppendLineType
        ' Buffer is ByVal, so the conversion changes only this local copy; for example "OK" & vbCr
        ' & vbLf becomes "OK[CR][LF]" before the header is added.
        DspBuffReplaceHexCode(Buffer)

        ' Only COMAtoB takes the ToCOMB headers, so COMBtoA and None both take the ToCOMA headers;
        ' KeyIn and Replaced get their own header and any other type gets the plain one.
        If Direction = ComDirection.COMAtoB Then
            Select Case AppendLineType
                Case LineType.KeyIn : DspBuff(DspBuffNext) = SystemSettings.ToCOMBKeyInHeadder & Buffer
                Case LineType.Replaced : DspBuff(DspBuffNext) = SystemSettings.ToCOMBReplacedHeadder & Buffer
                Case Else : DspBuff(DspBuffNext) = SystemSettings.ToCOMBHeadder & Buffer
            End Select
        Else
            Select Case AppendLineType
                Case LineType.KeyIn : DspBuff(DspBuffNext) = SystemSettings.ToCOMAKeyInHeadder & Buffer
                Case LineType.Replaced : DspBuff(DspBuffNext) = SystemSettings.ToCOMAReplacedHeadder & Buffer
                Case Else : DspBuff(DspBuffNext) = SystemSettings.ToCOMAHeadder & Buffer
            End Select
        End If

        ' Wraps after slot 1023 back to 0, so the 1025th append overwrites the first line.
        DspBuffNext = DspBuffNext + 1
        If DspBuffNext = 1024 Then DspBuffNext = 0

        ' True only when the last grid row is fully visible, for example first shown row 1000 plus
        ' 25 visible rows equals 1025 rows; if the user has scrolled up, the line is stored but
        ' the grid is left alone.
        If LTmain.MsgArea.FirstDisplayedScrollingRowIndex + LTmain.MsgArea.DisplayedRowCount(False) = LTmain.MsgArea.Rows.Count Then
            DspBuffRepaint()
        End If

    End Sub

    ''' <summary>
    ''' Writes the DisplayedRowCount - 1 newest lines into the grid, starting at the first visible
    ''' row with the oldest on top, and never writes the last fully visible row.
    ''' </summary>
    Public Sub DspBuffRepaint()

        Dim DspAreaBegin As Integer
        Dim BuffSeekPoint As Integer

        DspAreaBegin = LTmain.MsgArea.FirstDisplayedScrollingRowIndex
        For i = DspBuffNext - LTmain.MsgArea.DisplayedRowCount(False) + 1 To DspBuffNext - 1

            ' Adding 1024 keeps the index non-negative across the wrap; with DspBuffNext = 3 and
            ' 10 visible rows, i runs from -6 to 2 and reads slots 1018 to 1023 and then 0 to 2.
            BuffSeekPoint = (i + 1024) Mod 1024

            Select Case DspBuffLineType(BuffSeekPoint)
                Case LineType.Normal : LTmain.MsgArea.Rows(DspAreaBegin).Cells(0).Style.Font = FontRegular
                Case LineType.KeyIn : LTmain.MsgArea.Rows(DspAreaBegin).Cells(0).Style.Font = FontBold
                Case LineType.Replaced : LTmain.MsgArea.Rows(DspAreaBegin).Cells(0).Style.Font = FontItalic
                Case Else : LTmain.MsgArea.Rows(DspAreaBegin).Cells(0).Style.Font = FontRegular
            End Select

            LTmain.MsgArea.Rows(DspAreaBegin).Cells(0).Value = DspBuff(BuffSeekPoint)
            DspAreaBegin = DspAreaBegin + 1

        Next

    End Sub


    ''' <summary>
    ''' Repaints the whole history, 1024 slots oldest first, into rows 0 to 1023 and then blanks row
    ''' 1024, so the grid needs at least 1025 rows.
    ''' </summary>
    Public Sub DspBuffHistoryRepaint()
        Dim DspAreaBegin As Integer
        Dim BuffSeekPoint As Integer

        DspAreaBegin = 0
        ' Starts at the oldest slot, DspBuffNext; with DspBuffNext = 5 it paints slots 5 to 1023
        ' and then 0 to 4, and slots not written since the last clear show as empty regular-font
        ' rows.
        For i = DspBuffNext - 1024 To DspBuffNext - 1

            BuffSeekPoint = (i + 1024) Mod 1024

            Select Case DspBuffLineType(BuffSeekPoint)
                Case LineType.Normal : LTmain.MsgArea.Rows(DspAreaBegin).Cells(0).Style.Font = FontRegular
                Case LineType.KeyIn : LTmain.MsgArea.Rows(DspAreaBegin).Cells(0).Style.Font = FontBold
                Case LineType.Replaced : LTmain.MsgArea.Rows(DspAreaBegin).Cells(0).Style.Font = FontItalic
                Case Else : LTmain.MsgArea.Rows(DspAreaBegin).Cells(0).Style.Font = FontRegular
            End Select

            LTmain.MsgArea.Rows(DspAreaBegin).Cells(0).Value = DspBuff(BuffSeekPoint)
            DspAreaBegin = DspAreaBegin + 1

        Next

        LTmain.MsgArea.Rows(DspAreaBegin).Cells(0).Style.Font = FontRegular
        LTmain.MsgArea.Rows(DspAreaBegin).Cells(0).Value = ""

    End Sub

    ''' <summary>
    ''' Blanks the text of rows 0 to 1023 but keeps each cell's font, which the next repaint sets
    ''' again.
    ''' </summary>
    Public Sub DspBuffMsgAreaClear()

        For i = 0 To 1023
            LTmain.MsgArea.Rows(i).Cells(0).Value = ""
        Next

    End Sub

    ''' <summary>
    ''' The result goes back through the ByRef argument, and a Nothing or empty string returns
    ''' without change.
    ''' </summary>
    Public Sub DspBuffReplaceHexCode(ByRef Buffer As String)

        If Buffer = Nothing Then
            Exit Sub
        End If
        If Buffer.Length = 0 Then
            Exit Sub
        End If

        Dim ReplacedBuffer As String

        ' Each replacement adds only brackets and letters, none of which are in the table, so the
        ' order of the steps never makes a name get replaced again.
        ReplacedBuffer = Buffer.Replace(ReplaceCtrlCodeBefore(0), ReplaceCtrlCodeAfter(0))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(1), ReplaceCtrlCodeAfter(1)).Replace(ReplaceCtrlCodeBefore(2), ReplaceCtrlCodeAfter(2))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(3), ReplaceCtrlCodeAfter(3)).Replace(ReplaceCtrlCodeBefore(4), ReplaceCtrlCodeAfter(4))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(5), ReplaceCtrlCodeAfter(5)).Replace(ReplaceCtrlCodeBefore(6), ReplaceCtrlCodeAfter(6))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(7), ReplaceCtrlCodeAfter(7)).Replace(ReplaceCtrlCodeBefore(8), ReplaceCtrlCodeAfter(8))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(9), ReplaceCtrlCodeAfter(9)).Replace(ReplaceCtrlCodeBefore(10), ReplaceCtrlCodeAfter(10))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(11), ReplaceCtrlCodeAfter(11)).Replace(ReplaceCtrlCodeBefore(12), ReplaceCtrlCodeAfter(12))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(13), ReplaceCtrlCodeAfter(13)).Replace(ReplaceCtrlCodeBefore(14), ReplaceCtrlCodeAfter(14))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(15), ReplaceCtrlCodeAfter(15)).Replace(ReplaceCtrlCodeBefore(16), ReplaceCtrlCodeAfter(16))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(17), ReplaceCtrlCodeAfter(17)).Replace(ReplaceCtrlCodeBefore(18), ReplaceCtrlCodeAfter(18))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(19), ReplaceCtrlCodeAfter(19)).Replace(ReplaceCtrlCodeBefore(20), ReplaceCtrlCodeAfter(20))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(21), ReplaceCtrlCodeAfter(21)).Replace(ReplaceCtrlCodeBefore(22), ReplaceCtrlCodeAfter(22))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(23), ReplaceCtrlCodeAfter(23)).Replace(ReplaceCtrlCodeBefore(24), ReplaceCtrlCodeAfter(24))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(25), ReplaceCtrlCodeAfter(25)).Replace(ReplaceCtrlCodeBefore(26), ReplaceCtrlCodeAfter(26))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(27), ReplaceCtrlCodeAfter(27)).Replace(ReplaceCtrlCodeBefore(28), ReplaceCtrlCodeAfter(28))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(29), ReplaceCtrlCodeAfter(29)).Replace(ReplaceCtrlCodeBefore(30), ReplaceCtrlCodeAfter(30))
        ReplacedBuffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(31), ReplaceCtrlCodeAfter(31)).Replace(ReplaceCtrlCodeBefore(32), ReplaceCtrlCodeAfter(32))

        Buffer = ReplacedBuffer.Replace(ReplaceCtrlCodeBefore(33), ReplaceCtrlCodeAfter(33))


    End Sub

    ''' <summary>
    ''' Bold marks KeyIn lines, Italic marks Replaced lines and Regular is used for the rest.
    ''' </summary>
    Public Sub DspBuffFontInit()

        FontBold = New Font(LTmain.MsgArea.Font, FontStyle.Bold)
        FontItalic = New Font(LTmain.MsgArea.Font, FontStyle.Italic)
        FontRegular = New Font(LTmain.MsgArea.Font, FontStyle.Regular)

    End Sub

End Module
