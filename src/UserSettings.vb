''' <summary>
''' Defines user settings for two serial ports, COMA and COMB: port names, line parameters stored as
''' integers, newline handling, text encoding, and eleven text-replacement rules kept in parallel
''' public arrays. The constructor loads the defaults, and every property reads or writes its field
''' directly, except NewLine, whose setter also derives NewLineString. The class is marked
''' Serializable so that its fields, including the public arrays, can be serialized as a whole.
''' TextLogOpen passes Encode to Encoding.GetEncoding, so a bad encoding name surfaces there as a
''' message box.
''' </summary>
Public Enum EnumNewLine
    NewLineCR = 0
    NewLineLF = 1
    NewLineCRLF = 2
End Enum
''' <summary>
''' Serializable makes the runtime's field-based serializers include every field, public or private,
''' so renaming or retyping a field changes what such saved data holds.
''' </summary>
<Serializable()>
Public Class UserSettings
    Private mCOMA_port As String
    Private mCOMB_port As String
    Private mBaudRate As Integer
    Private mDataBits As Integer
    ''' <summary>
    ''' Parity, StopBits and HandShake are plain integers defaulting to 0, 1 and 0; nothing here
    ''' maps them to enum values or checks their range.
    ''' </summary>
    Private mParity As Integer
    Private mStopBits As Integer
    Private mHandShake As Integer

    ''' <summary>
    ''' mNewLine holds an EnumNewLine value as an Integer, and mNewLineString is the matching
    ''' terminator text, which only the NewLine setter keeps in step.
    ''' </summary>
    Private mNewLine As Integer
    Private mNewLineString As String
    Private mNewLineTimeout As Integer
    ''' <summary>
    ''' This encoding name, default sjis, goes to Encoding.GetEncoding in TextLogOpen; a name that
    ''' call does not recognise makes it throw.
    ''' </summary>
    Private mEncode As String
    Private mXonXoffHandshake As Boolean

    '-------- Replace Setting Parameter ---
    Public mReplaceEnable(10) As Boolean
    ''' <summary>
    ''' The eight replacement arrays are parallel, so slot i of each describes rule i; each has 11
    ''' slots, so the index-taking properties accept 0 through 10 and throw IndexOutOfRangeException
    ''' outside that range.
    ''' </summary>
    Public mReplaceFrom(10) As Integer
    Public mReplacePattern(10) As String
    Public mReplaceBefore(10) As String
    Public mReplaceAfter(10) As String
    Public mReplaceTo(10) As Integer
    Public mReplaceCOMAChkList(10) As Integer
    Public mReplaceCOMBChkList(10) As Integer

    'Set initial values for variables
    Public Sub New()
        mCOMA_port = "None"
        mCOMB_port = "None"

        mBaudRate = 9600
        mDataBits = 8
        mParity = 0
        mStopBits = 1
        mHandShake = 0

        ' These are set directly, bypassing the NewLine setter, so the two must be matched by
        ' hand: NewLineCRLF goes with vbCrLf.
        mNewLine = EnumNewLine.NewLineCRLF
        mNewLineString = vbCrLf
        mNewLineTimeout = 1000
        mEncode = "sjis"
        mXonXoffHandshake = True

        For i As Integer = 0 To 10
            mReplaceEnable(i) = False
            mReplaceFrom(i) = 0
            mReplacePattern(i) = ""
            mReplaceBefore(i) = ""
            mReplaceAfter(i) = ""
            ' ReplaceTo starts at 1 while ReplaceFrom starts at 0, so a fresh rule does not have
            ' equal From and To values.
            mReplaceTo(i) = 1
            mReplaceCOMAChkList(i) = 0
            mReplaceCOMBChkList(i) = 0
        Next
    End Sub

    Property COMA_port() As String
        Get
            Return mCOMA_port
        End Get
        Set(ByVal Value As String)
            mCOMA_port = Value
        End Set
    End Property
    Property COMB_port() As String
        Get
            Return mCOMB_port
        End Get
        Set(ByVal Value As String)
            mCOMB_port = Value
        End Set
    End Property
    Property BaudRate() As Integer
        Get
            Return mBaudRate
        End Get
        Set(ByVal Value As Integer)
            mBaudRate = Value
        End Set
    End Property
    Property DataBits() As Integer
        Get
            Return mDataBits
        End Get
        Set(ByVal Value As Integer)
            mDataBits = Value
        End Set
    End Property
    Property Parity() As Integer
        Get
            Return mParity
        End Get
        Set(ByVal Value As Integer)
            mParity = Value
        End Set
    End Property
    Property StopBits() As Integer
        Get
            Return mStopBits
        End Get
        Set(ByVal Value As Integer)
            mStopBits = Value
        End Set
    End Property
    Property HandShake() As Integer
        Get
            Return mHandShake
        End Get
        Set(ByVal Value As Integer)
            mHandShake = Value
        End Set
    End Property
    Property NewLine() As Integer
        Get
            Return mNewLine
        End Get
        Set(ByVal Value As Integer)
            ' The raw value is stored before it is mapped, so an out-of-range number such as 5
            ' stays in NewLine while NewLineString falls to vbCr through Case Else; 0 (NewLineCR)
            ' also reaches vbCr through Case Else.
            mNewLine = Value
            Select Case Value
                Case EnumNewLine.NewLineLF
                    mNewLineString = vbLf
                Case EnumNewLine.NewLineCRLF
                    mNewLineString = vbCrLf
                Case Else
                    mNewLineString = vbCr
            End Select
        End Set
    End Property
    Property NewLineString() As String
        Get
            Return mNewLineString
        End Get
        Set(ByVal Value As String)
            ' Setting NewLineString alone leaves NewLine unchanged, so the two can disagree
            ' afterwards, and a later NewLine assignment overwrites this value.
            mNewLineString = Value
        End Set
    End Property
    Property NewLineTimeout() As Integer
        Get
            Return mNewLineTimeout
        End Get
        Set(ByVal Value As Integer)
            mNewLineTimeout = Value
        End Set
    End Property
    Property Encode() As String
        Get
            Return mEncode
        End Get
        Set(ByVal Value As String)
            mEncode = Value
        End Set
    End Property
    Property XonXoffHandshake() As Boolean
        Get
            Return mXonXoffHandshake
        End Get
        Set(ByVal Value As Boolean)
            mXonXoffHandshake = Value
        End Set
    End Property

    '-------- Replace Setting Parameter ---
    Default Property ReplaceEnable(ByVal index As Integer) As Boolean
        Get
            ' As the Default property, ReplaceEnable is what indexing the object itself reaches,
            ' so settings(3) reads or writes mReplaceEnable(3).
            Return mReplaceEnable(index)
        End Get
        Set(ByVal Value As Boolean)
            mReplaceEnable(index) = Value
        End Set
    End Property
    Property ReplaceFrom(ByVal index As Integer) As Integer
        Get
            Return mReplaceFrom(index)
        End Get
        Set(ByVal Value As Integer)
            mReplaceFrom(index) = Value
        End Set
    End Property
    Property ReplacePattern(ByVal index As Integer) As String
        Get
            Return mReplacePattern(index)
        End Get
        Set(ByVal Value As String)
            mReplacePattern(index) = Value
        End Set
    End Property
    Property ReplaceBefore(ByVal index As Integer) As String
        Get
            Return mReplaceBefore(index)
        End Get
        Set(ByVal Value As String)
            mReplaceBefore(index) = Value
        End Set
    End Property
    Property ReplaceAfter(ByVal index As Integer) As String
        Get
            Return mReplaceAfter(index)
        End Get
        Set(ByVal Value As String)
            mReplaceAfter(index) = Value
        End Set
    End Property
    Property ReplaceTo(ByVal index As Integer) As Integer
        Get
            Return mReplaceTo(index)
        End Get
        Set(ByVal Value As Integer)
            mReplaceTo(index) = Value
        End Set
    End Property
    Property ReplaceCOMAChkList(ByVal index As Integer) As Integer
        Get
            Return mReplaceCOMAChkList(index)
        End Get
        Set(ByVal Value As Integer)
            mReplaceCOMAChkList(index) = Value
        End Set
    End Property
    Property ReplaceCOMBChkList(ByVal index As Integer) As Integer
        Get
            Return mReplaceCOMBChkList(index)
        End Get
        Set(ByVal Value As Integer)
            mReplaceCOMBChkList(index) = Value
        End Set
    End Property

End Class
