''' <summary>
''' The state is module-level, so only one text log can be open at a time.
''' </summary>
Module TextLog
    Dim TextLogEnable As Boolean = False

    Private sw As System.IO.StreamWriter
    Private EncodingObject As System.Text.Encoding

    'Text Log File Status
    Public Function TextLogIsOpen() As Boolean
        TextLogIsOpen = TextLogEnable
    End Function

    'Open Text Log File
    Public Sub TextLogOpen(ByVal SystemSettings As SystemSettings, ByVal UserSettings As UserSettings)

        '---- When the Text Logging is already open, do nothing and exit ----
        If TextLogEnable = True Then
            ' A repeat open keeps the current file and encoding; close first to switch either.
            Exit Sub
        End If

        '---- Open the Text log file ----
        Try
            ' An unknown encoding name or a file that cannot be opened is reported and leaves
            ' logging off.
            EncodingObject = System.Text.Encoding.GetEncoding(UserSettings.Encode)
            sw = New System.IO.StreamWriter(SystemSettings.TextLogFileName, True, EncodingObject)
            ' Each line reaches the file as soon as it is written, with no wait for TextLogClose.
            sw.AutoFlush = True
            TextLogEnable = True
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try


    End Sub

    'Close Text Log File
    Public Sub TextLogClose()
        If TextLogEnable = True Then
            ' sw is only valid after a successful open, so Close is guarded.
            sw.Close()
        End If
        TextLogEnable = False
    End Sub

    'Write to Text Log
    Public Sub TextLogWrite(ByVal Direction As DspBuffer.ComDirection, ByVal AppendLineType As DspBuffer.LineType, ByVal Buffer As String)
        Dim Header As String
        ' While the log is closed, writes are dropped silently.
        If TextLogEnable = True Then

            '---- Create Date and Time ----
            Header = System.DateTime.Today + System.DateTime.Now.ToString(" HH:mm:ss:fff ")

            '---- Message type ----
            Select Case AppendLineType
                Case DspBuffer.LineType.KeyIn
                    Header = Header & "Key"
                Case DspBuffer.LineType.Replaced
                    Header = Header & "Rep"
                Case Else                                 '------ LineData
                    Header = Header & "COM"
            End Select

            '---- Travel Direction  ----
            If Direction = DspBuffer.ComDirection.COMAtoB Then
                Header = Header & "> "
            Else
                Header = Header & "< "
            End If

            '---- Replace Hex Code ----
            DspBuffer.DspBuffReplaceHexCode(Buffer)

            '---- Write to Text Log File ----
            Header = Header & Buffer
            Try
                ' A failed write shows a message but leaves logging on, so later lines are still
                ' tried.
                sw.WriteLine(Header)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If
    End Sub


End Module
