''' <summary>
''' One binary log for each port, with module-level state as in TextLog. Each line is written as
''' it was received: the text encoded back to bytes with the encoding in force at open, with no
''' header and nothing added. A log is open while its stream is set.
''' </summary>
Module BinaryLog
    Private COMAStream As System.IO.FileStream
    Private COMBStream As System.IO.FileStream
    Private COMAEncoding As System.Text.Encoding
    Private COMBEncoding As System.Text.Encoding

    'Binary Log File Status
    Public Function BinaryLogCOMAIsOpen() As Boolean
        Return COMAStream IsNot Nothing
    End Function

    Public Function BinaryLogCOMBIsOpen() As Boolean
        Return COMBStream IsNot Nothing
    End Function

    'Open Binary Log File
    Public Sub BinaryLogCOMAOpen(ByVal SystemSettings As SystemSettings, ByVal UserSettings As UserSettings)
        BinaryLogOpen(SystemSettings.COMABinaryLogFileName, UserSettings, COMAStream, COMAEncoding)
    End Sub

    Public Sub BinaryLogCOMBOpen(ByVal SystemSettings As SystemSettings, ByVal UserSettings As UserSettings)
        BinaryLogOpen(SystemSettings.COMBBinaryLogFileName, UserSettings, COMBStream, COMBEncoding)
    End Sub

    'Close Binary Log File
    Public Sub BinaryLogCOMAClose()
        BinaryLogClose(COMAStream)
    End Sub

    Public Sub BinaryLogCOMBClose()
        BinaryLogClose(COMBStream)
    End Sub

    'Write to Binary Log
    Public Sub BinaryLogCOMAWrite(ByVal Buffer As String)
        BinaryLogWrite(COMAStream, COMAEncoding, Buffer)
    End Sub

    Public Sub BinaryLogCOMBWrite(ByVal Buffer As String)
        BinaryLogWrite(COMBStream, COMBEncoding, Buffer)
    End Sub

    Private Sub BinaryLogOpen(FileName As String, UserSettings As UserSettings, ByRef Stream As System.IO.FileStream, ByRef EncodingObject As System.Text.Encoding)
        '---- When the log is already open, do nothing and exit ----
        If Stream IsNot Nothing Then Exit Sub

        ' An unknown encoding name or a file that cannot be opened is reported and leaves the log
        ' off.
        Try
            EncodingObject = System.Text.Encoding.GetEncoding(UserSettings.Encode)
            Stream = New System.IO.FileStream(FileName, System.IO.FileMode.Append)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub BinaryLogClose(ByRef Stream As System.IO.FileStream)
        If Stream IsNot Nothing Then Stream.Close()
        Stream = Nothing
    End Sub

    Private Sub BinaryLogWrite(Stream As System.IO.FileStream, EncodingObject As System.Text.Encoding, Buffer As String)
        ' While the log is closed, writes are dropped silently.
        If Stream Is Nothing Then Exit Sub

        Dim Bytes() As Byte = EncodingObject.GetBytes(Buffer)
        Try
            Stream.Write(Bytes, 0, Bytes.Length)
            Stream.Flush()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Module
