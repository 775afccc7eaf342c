''' <summary>
''' Holds application-wide display and logging settings, all of which the constructor fills with
''' fixed defaults: two settings-file paths under the per-user application data folder, a refresh
''' interval, six line prefixes, three log file names, a display font and two message history
''' arrays. Each private field is exposed through a plain get/set property with no validation, so
''' any value, including Nothing, is stored as given. TextLogOpen in TextLog reads TextLogFileName
''' from an instance of this class to open the text log.
''' </summary>
Public Class SystemSettings
    Private mUserSettingsFile As String
    Private mDefaultUserSettingsFile As String
    Private mRefreshInterval As Integer

    'Picture
    Private mToCOMAHeadder As String
    ''' <summary>
    ''' The constructor gives every COMA-side prefix 8 characters and every COMB-side prefix 5, so
    ''' lines in the same direction start their text at the same column; keep those lengths when
    ''' editing them.
    ''' </summary>
    Private mToCOMBHeadder As String
    Private mToCOMAKeyInHeadder As String
    Private mToCOMBKeyInHeadder As String
    Private mToCOMAReplacedHeadder As String
    Private mToCOMBReplacedHeadder As String

    '---- Log file Names ----
    Private mTextLogFileName As String
    ''' <summary>
    ''' These are bare file names with no directory, so TextLogOpen's StreamWriter resolves
    ''' TextLogFileName against the process's current working directory and appends to any existing
    ''' file instead of truncating it.
    ''' </summary>
    Private mCOMABinaryLogFileName As String
    Private mCOMBBinaryLogFileName As String


    Private mFontName As String
    Private mFontSize As Integer

    ''' <summary>
    ''' Declared with upper bound 10, so each array has 11 slots, indices 0 through 10, and is
    ''' reachable as a public field rather than through a property.
    ''' </summary>
    Public mMsgToCOMAHistory(10) As String
    Public mMsgToCOMBHistory(10) As String

    'Set initial values for variables
    Public Sub New()
        mUserSettingsFile = Application.UserAppDataPath() + "\L-termSettings.xml"
        mDefaultUserSettingsFile = Application.UserAppDataPath() + "\L-termDefaultUserSettings.xml"
        mRefreshInterval = 10

        'Picture
        mToCOMAHeadder = "      < "
        mToCOMBHeadder = "   > "
        mToCOMAKeyInHeadder = "     << "
        mToCOMBKeyInHeadder = "  >> "
        mToCOMAReplacedHeadder = "    <<< "
        mToCOMBReplacedHeadder = " >>> "

        '---- Log file Names ----
        mTextLogFileName = "TextLog.txt"
        mCOMABinaryLogFileName = "COMABinLog.bin"
        mCOMBBinaryLogFileName = "COMBBinlog.bin"

        'Display Font
        mFontName = "Courier New"
        ' Courier New is monospaced, which is what keeps the fixed-length prefixes above aligned.
        mFontSize = 9

        'Clear Message History
        For i As Integer = 0 To 10
            mMsgToCOMAHistory(i) = ""
            mMsgToCOMBHistory(i) = ""
        Next
    End Sub

    'Display Font
    Property FontName() As String
        Get
            Return mFontName
        End Get
        Set(ByVal Value As String)
            mFontName = Value
        End Set
    End Property

    Property FontSize() As Integer
        Get
            Return mFontSize
        End Get
        Set(ByVal Value As Integer)
            mFontSize = Value
        End Set
    End Property
    Property UserSettingsFile() As String
        Get
            Return mUserSettingsFile
        End Get
        Set(ByVal Value As String)
            mUserSettingsFile = Value
        End Set
    End Property
    Property DefaultUserSettingsFile() As String
        Get
            Return mDefaultUserSettingsFile
        End Get
        Set(ByVal Value As String)
            mDefaultUserSettingsFile = Value
        End Set
    End Property
    Property RefreshInterval() As Integer
        Get
            Return mRefreshInterval
        End Get
        Set(ByVal Value As Integer)
            mRefreshInterval = Value
        End Set
    End Property

    '------------------------------
    'Display change Arrow settings
    '------------------------------
    Property ToCOMAHeadder() As String
        Get
            Return mToCOMAHeadder
        End Get
        Set(ByVal Value As String)
            mToCOMAHeadder = Value
        End Set
    End Property
    Property ToCOMBHeadder() As String
        Get
            Return mToCOMBHeadder
        End Get
        Set(ByVal Value As String)
            mToCOMBHeadder = Value
        End Set
    End Property
    Property ToCOMAKeyInHeadder() As String
        Get
            Return mToCOMAKeyInHeadder
        End Get
        Set(ByVal Value As String)
            mToCOMAKeyInHeadder = Value
        End Set
    End Property
    Property ToCOMBKeyInHeadder() As String
        Get
            Return mToCOMBKeyInHeadder
        End Get
        Set(ByVal Value As String)
            mToCOMBKeyInHeadder = Value
        End Set
    End Property
    Property ToCOMAReplacedHeadder() As String
        Get
            Return mToCOMAReplacedHeadder
        End Get
        Set(ByVal Value As String)
            mToCOMAReplacedHeadder = Value
        End Set
    End Property
    Property ToCOMBReplacedHeadder() As String
        Get
            Return mToCOMBReplacedHeadder
        End Get
        Set(ByVal Value As String)
            mToCOMBReplacedHeadder = Value
        End Set
    End Property

    '---- Log file Names ----
    Property TextLogFileName() As String
        Get
            Return mTextLogFileName
        End Get
        Set(ByVal Value As String)
            mTextLogFileName = Value
        End Set
    End Property
    Property COMABinaryLogFileName() As String
        Get
            Return mCOMABinaryLogFileName
        End Get
        Set(ByVal Value As String)
            mCOMABinaryLogFileName = Value
        End Set
    End Property
    Property COMBBinaryLogFileName() As String
        Get
            Return mCOMBBinaryLogFileName
        End Get
        Set(ByVal Value As String)
            mCOMBBinaryLogFileName = Value
        End Set
    End Property


End Class
