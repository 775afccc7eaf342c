''' <summary>
''' Keeps two independent ring buffers of received bytes, A and B, and returns their contents as
''' text lines. The Append methods copy incoming bytes in at the End index and count complete line
''' endings as they arrive. Getline reads from Start only while that count is above zero, and
''' GetRemain also drains data that has no line ending. Both buffers share one delimiter setting:
''' SetDelimiterString changes it and empties both buffers, because counts made under the old
''' delimiter would no longer match. Every index change happens under RcvBuffLock, and the bytes
''' returned are decoded with the encoding named in LTmain.UserSettings.Encode.
''' </summary>
Module RcvBuffer
    ''' <summary>
    ''' Start is the next byte to read and End is the next slot to write, so Start = End means the
    ''' buffer is empty; both run from 0 to &amp;HFFFF and wrap back to 0.
    ''' </summary>
    Dim RcvBuffAStart, RcvBuffAEnd As Integer
    ''' <summary>
    ''' Number of complete line endings now held in A. RcvBuffAAppend raises it, and it drops when a
    ''' read consumes an ending.
    ''' </summary>
    Dim RcvBuffADelimiterNum As Integer
    ''' <summary>
    ''' Same roles as the A indices, for buffer B.
    ''' </summary>
    Dim RcvBuffBStart, RcvBuffBEnd As Integer
    ''' <summary>
    ''' Line-ending count for B, kept the same way as for A.
    ''' </summary>
    Dim RcvBuffBDelimiterNum As Integer
    ''' <summary>
    ''' The upper bound 65536 gives 65537 elements, but the ring only addresses 0 to &amp;HFFFF. One
    ''' slot is always left free, so a full buffer holds 65535 bytes.
    ''' </summary>
    Dim RcvBufferA(65536) As Byte
    Dim RcvBufferB(65536) As Byte
    ''' <summary>
    ''' The byte that ends a line. It is the last character of the delimiter string, so for CR+LF it
    ''' holds LF and the CR is checked separately.
    ''' </summary>
    Dim RcvBuffDelimiter As Byte = &HD
    ''' <summary>
    ''' Used only to be handed back by RcvBuffGetDelimiterString; all byte comparisons use
    ''' RcvBuffDelimiter.
    ''' </summary>
    Dim RcvBuffDelimiterString As String = ControlChars.Cr
    ''' <summary>
    ''' When True, a line ends only at an LF directly after a CR; when False, any occurrence of
    ''' RcvBuffDelimiter ends a line.
    ''' </summary>
    Dim RcvBuffDelimiterCRLF As Boolean = False
    ''' <summary>
    ''' Guards both buffers between the serial ports' reading threads and the UI thread. LTmain, named
    ''' from another thread, is that thread's own default instance, so it cannot serve as the lock.
    ''' </summary>
    ReadOnly RcvBuffLock As New Object
    ''' <summary>
    ''' バッファの初期化要求関数
    ''' </summary>
    Public Sub RcvBuffInit()
        ' 受信バッファAとBの内容を全てクリアする
        RcvBuffAClear()
        ' Each clear takes the lock on its own, so a reader can run between the two.
        RcvBuffBClear()
    End Sub

    ''' <summary>
    ''' 受信バッファAクリア要求関数
    ''' </summary>
    Public Sub RcvBuffAClear()
        Dim i As Integer
        SyncLock RcvBuffLock
            ' Zeroes every element, including index &H10000, which the ring never addresses.
            For i = 0 To &H10000
                RcvBufferA(i) = 0
            Next
            ' 各種ポインタの初期化を行う
            RcvBuffAStart = 0
            RcvBuffAEnd = 0
            RcvBuffADelimiterNum = 0
        End SyncLock
    End Sub

    ''' <summary>
    ''' 受信バッファBクリア要求関数
    ''' </summary>
    Public Sub RcvBuffBClear()
        Dim i As Integer
        SyncLock RcvBuffLock
            For i = 0 To &H10000
                RcvBufferB(i) = 0
            Next
            ' 各種ポインタの初期化を行う
            RcvBuffBStart = 0
            RcvBuffBEnd = 0
            RcvBuffBDelimiterNum = 0
        End SyncLock
    End Sub

    ''' <summary>
    ''' 受信バッファAに残っているデータの量を返す関数
    ''' </summary>
    ''' <returns>受信バッファAの未処理データの量</returns>
    Public Function RcvBuffARemain() As Integer
        SyncLock RcvBuffLock
            ' When End has wrapped below Start, the used span runs to the top and restarts at 0.
            ' Example: Start=65530 and End=4 give 4 + 65536 - 65530 = 10 bytes.
            If RcvBuffAStart = RcvBuffAEnd Then
                Return (0)

            Else

                If RcvBuffAStart < RcvBuffAEnd Then
                    Return (RcvBuffAEnd - RcvBuffAStart)
                Else
                    Return (RcvBuffAEnd + &H10000 - RcvBuffAStart)
                End If

            End If

        End SyncLock

    End Function

    ''' <summary>
    ''' 受信バッファBに残っているデータの量を返す関数
    ''' </summary>
    ''' <returns>受信バッファBの未処理データの量</returns>
    Public Function RcvBuffBRemain() As Integer
        SyncLock RcvBuffLock
            ' Same arithmetic as RcvBuffARemain, on B's indices.
            If RcvBuffBStart = RcvBuffBEnd Then
                Return (0)

            Else

                If RcvBuffBStart < RcvBuffBEnd Then
                    Return (RcvBuffBEnd - RcvBuffBStart)
                Else
                    Return (RcvBuffBEnd + &H10000 - RcvBuffBStart)
                End If

            End If

        End SyncLock

    End Function

    ''' <summary>
    ''' 受信バッファAへのデータ追加要求関数
    ''' </summary>
    ''' <param name="Buffer">受信バッファAに追加するデータ</param>
    ''' <param name="BufferLen">受信バッファAに追加するデータの長さ</param>
    ''' <returns>正常終了/失敗を表すbool値</returns>
    Public Function RcvBuffAAppend(ByVal Buffer() As Byte, ByRef BufferLen As Integer) As Boolean
        Dim i, j As Integer
        ' Zero-length input returns True without taking the lock. BufferLen is only read, never
        ' changed, although it is passed ByRef.
        If BufferLen = 0 Then
            Return True
        Else
            SyncLock RcvBuffLock
                For i = 1 To BufferLen
                    ' j is where End will move after this byte. If it would land on Start, the
                    ' ring is full, so the loop stops with j = -1; this byte and all later ones
                    ' are dropped, while bytes already stored stay.
                    j = RcvBuffAEnd + 1
                    If j = &H10000 Then j = 0
                    If j = RcvBuffAStart Then
                        j = -1
                        Exit For
                    End If
                    RcvBufferA(RcvBuffAEnd) = Buffer(i - 1)
                    If RcvBufferA(RcvBuffAEnd) = RcvBuffDelimiter Then
                        If RcvBuffDelimiterCRLF = True Then
                            ' In CRLF mode an LF counts only if the byte stored just before it
                            ' (End-1, wrapping to &HFFFF) is a CR still held. When End = Start the
                            ' buffer was empty before this byte, so the LF is not counted.
                            If RcvBuffAEnd <> RcvBuffAStart Then
                                Dim l As Integer = RcvBuffAEnd - 1
                                If l = -1 Then l = &HFFFF
                                If RcvBufferA(l) = &HD Then
                                    RcvBuffADelimiterNum = RcvBuffADelimiterNum + 1
                                End If
                            End If
                        Else
                            RcvBuffADelimiterNum = RcvBuffADelimiterNum + 1
                        End If
                    End If
                    ' End moves only after the byte is stored and counted.
                    RcvBuffAEnd = j
                Next

            End SyncLock

        End If
        ' False means the ring filled part-way; the result does not tell how many bytes were kept.
        If j = -1 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' 受信バッファBへのデータ追加要求関数
    ''' </summary>
    ''' <param name="Buffer">受信バッファBに追加するデータ</param>
    ''' <param name="BufferLen">受信バッファBに追加するデータの長さ</param>
    ''' <returns>正常終了/失敗を表すbool値</returns>
    Public Function RcvBuffBAppend(ByVal Buffer() As Byte, ByRef BufferLen As Integer) As Boolean
        Dim i, j As Integer
        If BufferLen = 0 Then
            Return True
        Else
            SyncLock RcvBuffLock
                For i = 1 To BufferLen
                    ' Same full-ring test and counting as RcvBuffAAppend, on buffer B.
                    j = RcvBuffBEnd + 1
                    If j = &H10000 Then j = 0
                    If j = RcvBuffBStart Then
                        j = -1
                        Exit For
                    End If
                    RcvBufferB(RcvBuffBEnd) = Buffer(i - 1)
                    If RcvBufferB(RcvBuffBEnd) = RcvBuffDelimiter Then
                        If RcvBuffDelimiterCRLF = True Then
                            If RcvBuffBEnd <> RcvBuffBStart Then
                                Dim l As Integer = RcvBuffBEnd - 1
                                If l = -1 Then l = &HFFFF
                                If RcvBufferB(l) = &HD Then
                                    RcvBuffBDelimiterNum = RcvBuffBDelimiterNum + 1
                                End If
                            End If
                        Else
                            RcvBuffBDelimiterNum = RcvBuffBDelimiterNum + 1
                        End If
                    End If
                    RcvBuffBEnd = j
                Next

            End SyncLock

        End If
        If j = -1 Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' 受信バッファAからデータを１行単位で取得する関数
    ''' </summary>
    ''' <param name="Buffer">取得したデータを返すバッファ</param>
    ''' <returns>正常終了/失敗(指定された行末コードがバッファにない)を表すbool値</returns>
    Public Function RcvBuffAGetline(ByRef Buffer As String) As Boolean
        Dim i As Integer
        Dim buff As Byte
        Dim bcnt As Integer
        buff = 0
        ' Without a counted line ending there is no complete line, so nothing is read even when
        ' bytes are waiting.
        If RcvBuffADelimiterNum = 0 Then
            Return False
        Else
            If RcvBuffARemain() = 0 Then
                Return False
            Else
                SyncLock RcvBuffLock
                    ' Scratch space. The loop copies at most 1024 bytes, and one more byte for the
                    ' line ending may follow.
                    Dim bbuff(4096) As Byte
                    i = 0
                    bcnt = 0
                    ' buff holds the previous byte, so in CRLF mode an LF stops the loop only
                    ' after a CR. Because buff starts at 0, an LF first in the buffer is copied as
                    ' data. There is no empty check: the loop relies on a counted ending lying
                    ' ahead, or on the 1024-byte stop, which returns part of a long line and
                    ' leaves the count unchanged.
                    Do
                        If (RcvBuffDelimiterCRLF = True And buff = &HD And RcvBufferA(RcvBuffAStart) = RcvBuffDelimiter) Or (RcvBuffDelimiterCRLF = False And RcvBufferA(RcvBuffAStart) = RcvBuffDelimiter) Or (bcnt > &H3FF) Then
                            Exit Do
                        End If
                        bbuff(i) = RcvBufferA(RcvBuffAStart)
                        buff = RcvBufferA(RcvBuffAStart)
                        RcvBuffAStart = RcvBuffAStart + 1
                        bcnt = bcnt + 1
                        If RcvBuffAStart = &H10000 Then RcvBuffAStart = 0
                        i = i + 1
                    Loop
                    ' The ending byte is copied too and the count drops by one, so the returned
                    ' text includes the line ending. Example: O, K, CR, LF gives 4 bytes.
                    If (RcvBuffDelimiterCRLF = True And buff = &HD And RcvBufferA(RcvBuffAStart) = RcvBuffDelimiter) Or (RcvBuffDelimiterCRLF = False And RcvBufferA(RcvBuffAStart) = RcvBuffDelimiter) Then
                        RcvBuffADelimiterNum = RcvBuffADelimiterNum - 1
                        bbuff(i) = RcvBufferA(RcvBuffAStart)
                        RcvBuffAStart = RcvBuffAStart + 1
                        bcnt = bcnt + 1
                        If RcvBuffAStart = &H10000 Then RcvBuffAStart = 0
                    End If
                    ' Decodes exactly bcnt bytes. Since Remain was nonzero, at least one byte is
                    ' always taken.
                    Buffer = System.Text.Encoding.GetEncoding(LTmain.UserSettings.Encode).GetString(bbuff, 0, bcnt)
                End SyncLock

            End If

        End If

        ' True is also returned for a line cut at 1024 bytes.
        Return True

    End Function


    ''' <summary>
    ''' 受信バッファBからデータを１行単位で取得する関数
    ''' </summary>
    ''' <param name="Buffer">取得したデータを返すバッファ</param>
    ''' <returns>正常終了/失敗(指定された行末コードがバッファにない)を表すbool値</returns>
    Public Function RcvBuffBGetline(ByRef Buffer As String) As Boolean
        Dim i As Integer
        Dim buff As Byte
        Dim bcnt As Integer
        buff = 0
        If RcvBuffBDelimiterNum = 0 Then
            Return False
        Else
            If RcvBuffBRemain() = 0 Then
                Return False
            Else
                SyncLock RcvBuffLock
                    Dim bbuff(4096) As Byte
                    i = 0
                    bcnt = 0
                    Do
                        ' Same stop rules as RcvBuffAGetline, on buffer B.
                        If (RcvBuffDelimiterCRLF = True And buff = &HD And RcvBufferB(RcvBuffBStart) = RcvBuffDelimiter) Or (RcvBuffDelimiterCRLF = False And RcvBufferB(RcvBuffBStart) = RcvBuffDelimiter) Or (bcnt > &H3FF) Then
                            Exit Do
                        End If
                        bbuff(i) = RcvBufferB(RcvBuffBStart)
                        buff = RcvBufferB(RcvBuffBStart)
                        RcvBuffBStart = RcvBuffBStart + 1
                        bcnt = bcnt + 1
                        If RcvBuffBStart = &H10000 Then RcvBuffBStart = 0
                        i = i + 1
                    Loop
                    ' Consumes B's ending byte and lowers B's count, as in RcvBuffAGetline.
                    If (RcvBuffDelimiterCRLF = True And buff = &HD And RcvBufferB(RcvBuffBStart) = RcvBuffDelimiter) Or (RcvBuffDelimiterCRLF = False And RcvBufferB(RcvBuffBStart) = RcvBuffDelimiter) Then
                        RcvBuffBDelimiterNum = RcvBuffBDelimiterNum - 1
                        bbuff(i) = RcvBufferB(RcvBuffBStart)
                        RcvBuffBStart = RcvBuffBStart + 1
                        bcnt = bcnt + 1
                        If RcvBuffBStart = &H10000 Then RcvBuffBStart = 0
                    End If
                    Buffer = System.Text.Encoding.GetEncoding(LTmain.UserSettings.Encode).GetString(bbuff, 0, bcnt)

                End SyncLock
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' 受信バッファAからデータを読出し要求関数
    ''' </summary>
    ''' <param name="Buffer">取得したデータを返すバッファ</param>
    ''' <returns>正常終了/失敗(バッファ内にデータがない)を表すbool値</returns>
    Public Function RcvBuffAGetRemain(ByRef Buffer As String) As Boolean
        ' Like Getline, but it also stops when the buffer runs empty. This lets trailing data
        ' without a line ending be read, up to 1024 bytes per call. If it stops on a delimiter,
        ' that delimiter is consumed and counted down; if it stops on an empty buffer, the slot at
        ' End holds no data and is left alone.
        Dim i As Integer
        Dim buff As Byte
        buff = 0
        If RcvBuffARemain() = 0 Then
            Return False
        End If
        SyncLock RcvBuffLock
            Dim bbuff(4096) As Byte
            i = 0
            Dim bcnt As Integer = 0
            Do
                ' The Start = End test is what lets this loop run without a counted ending.
                If (RcvBuffDelimiterCRLF = True And buff = &HD And RcvBufferA(RcvBuffAStart) = RcvBuffDelimiter) Or (RcvBuffDelimiterCRLF = False And RcvBufferA(RcvBuffAStart) = RcvBuffDelimiter) Or (bcnt > &H3FF) Or (RcvBuffAStart = RcvBuffAEnd) Then
                    Exit Do
                End If
                bbuff(i) = RcvBufferA(RcvBuffAStart)
                buff = RcvBufferA(RcvBuffAStart)
                RcvBuffAStart = RcvBuffAStart + 1
                bcnt = bcnt + 1
                If RcvBuffAStart = &H10000 Then RcvBuffAStart = 0
                i = i + 1
            Loop

            If RcvBuffAStart <> RcvBuffAEnd And ((RcvBuffDelimiterCRLF = True And buff = &HD And RcvBufferA(RcvBuffAStart) = RcvBuffDelimiter) Or (RcvBuffDelimiterCRLF = False And RcvBufferA(RcvBuffAStart) = RcvBuffDelimiter)) Then
                RcvBuffADelimiterNum = RcvBuffADelimiterNum - 1
                bbuff(i) = RcvBufferA(RcvBuffAStart)
                RcvBuffAStart = RcvBuffAStart + 1
                bcnt = bcnt + 1
                If RcvBuffAStart = &H10000 Then RcvBuffAStart = 0
            End If
            ' At least one byte is always decoded, because the empty case returned False before
            ' the lock.
            Buffer = System.Text.Encoding.GetEncoding(LTmain.UserSettings.Encode).GetString(bbuff, 0, bcnt)
        End SyncLock

        Return True
    End Function

    ''' <summary>
    ''' 受信バッファBからデータを読出し要求関数
    ''' </summary>
    ''' <param name="Buffer">取得したデータを返すバッファ</param>
    ''' <returns>正常終了/失敗(バッファ内にデータがない)を表すbool値</returns>
    Public Function RcvBuffBGetRemain(ByRef Buffer As String) As Boolean
        Dim i As Integer
        Dim buff As Byte
        buff = 0
        If RcvBuffBRemain() = 0 Then
            Return False
        End If
        SyncLock RcvBuffLock
            Dim bbuff(4096) As Byte
            i = 0
            Dim bcnt As Integer = 0
            Do
                ' Same stop rules as RcvBuffAGetRemain: a line ending, 1024 bytes, or an empty
                ' ring.
                If (RcvBuffDelimiterCRLF = True And buff = &HD And RcvBufferB(RcvBuffBStart) = RcvBuffDelimiter) Or (RcvBuffDelimiterCRLF = False And RcvBufferB(RcvBuffBStart) = RcvBuffDelimiter) Or (bcnt > &H3FF) Or (RcvBuffBStart = RcvBuffBEnd) Then
                    Exit Do
                End If
                bbuff(i) = RcvBufferB(RcvBuffBStart)
                buff = RcvBufferB(RcvBuffBStart)
                RcvBuffBStart = RcvBuffBStart + 1
                bcnt = bcnt + 1
                If RcvBuffBStart = &H10000 Then RcvBuffBStart = 0
                i = i + 1
            Loop

            ' The byte at End is not stored data, so it is never tested as a delimiter.
            If RcvBuffBStart <> RcvBuffBEnd And ((RcvBuffDelimiterCRLF = True And buff = &HD And RcvBufferB(RcvBuffBStart) = RcvBuffDelimiter) Or (RcvBuffDelimiterCRLF = False And RcvBufferB(RcvBuffBStart) = RcvBuffDelimiter)) Then
                RcvBuffBDelimiterNum = RcvBuffBDelimiterNum - 1
                bbuff(i) = RcvBufferB(RcvBuffBStart)
                RcvBuffBStart = RcvBuffBStart + 1
                bcnt = bcnt + 1
                If RcvBuffBStart = &H10000 Then RcvBuffBStart = 0
            End If
            Buffer = System.Text.Encoding.GetEncoding(LTmain.UserSettings.Encode).GetString(bbuff, 0, bcnt)
        End SyncLock

        Return True
    End Function

    ''' <summary>
    ''' ラインセパレーター要求関数
    ''' </summary>
    ''' <param name="Delimiter">ラインセパレーター</param>
    Private Sub RcvBuffSetDelimiter(ByVal Delimiter As Byte)
        ' Its only caller is RcvBuffSetDelimiterString, which holds the lock.
        RcvBuffDelimiter = Delimiter
    End Sub

    ''' <summary>
    ''' ラインセパレーター文字列要求関数
    ''' </summary>
    ''' <param name="DelimiterString">ラインセパレーター文字列</param>
    Public Sub RcvBuffSetDelimiterString(ByVal DelimiterString As String)
        ' The lock keeps the reading threads from appending until the delimiter and its mode agree.
        SyncLock RcvBuffLock
            RcvBuffDelimiterString = DelimiterString
            ' Only the last character becomes the compared byte, so vbCrLf stores LF (&HA); CByte
            ' requires that character's code to lie in 0–255.
            RcvBuffSetDelimiter(CByte(Asc(Right(DelimiterString, 1))))
            ' SyncLock can be re-entered by the thread that holds it, so the Clear calls take the
            ' lock again without blocking.
            RcvBuffAClear()
            RcvBuffBClear()
            ' Only exactly vbCrLf turns on the CR-before-LF check. Any other string, even one with
            ' several characters, is matched on its last byte alone.
            If DelimiterString = vbCrLf Then
                RcvBuffDelimiterCRLF = True
            Else
                RcvBuffDelimiterCRLF = False
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' ラインセパレーター文字列取得関数
    ''' </summary>
    ''' <returns>現在設定されているラインセパレーター文字列</returns>
    Public Function RcvBuffGetDelimiterString() As String
        ' Returns the string as last set, which stays CR until RcvBuffSetDelimiterString is
        ' called.
        Return RcvBuffDelimiterString
    End Function

End Module
