Namespace My.Resources

    ''' <summary>
    ''' Strongly typed access to StringResource.resx: the file-dialog filter names, the questions asked
    ''' before a log is stopped and the replace test's results.
    ''' </summary>
    Friend Module StringResource

        Private ResourceManagerObject As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If ResourceManagerObject Is Nothing Then
                    ResourceManagerObject = New Global.System.Resources.ResourceManager("L_term.StringResource", GetType(StringResource).Assembly)
                End If
                Return ResourceManagerObject
            End Get
        End Property

        Friend ReadOnly Property TextFile() As String
            Get
                Return ResourceManager.GetString("TextFile")
            End Get
        End Property

        Friend ReadOnly Property BinFile() As String
            Get
                Return ResourceManager.GetString("BinFile")
            End Get
        End Property

        Friend ReadOnly Property AllFile() As String
            Get
                Return ResourceManager.GetString("AllFile")
            End Get
        End Property

        Friend ReadOnly Property StopTextLog() As String
            Get
                Return ResourceManager.GetString("StopTextLog")
            End Get
        End Property

        Friend ReadOnly Property StopBinaryLogCOMA() As String
            Get
                Return ResourceManager.GetString("StopBinaryLogCOMA")
            End Get
        End Property

        Friend ReadOnly Property StopBinaryLogCOMB() As String
            Get
                Return ResourceManager.GetString("StopBinaryLogCOMB")
            End Get
        End Property

        Friend ReadOnly Property Match() As String
            Get
                Return ResourceManager.GetString("Match")
            End Get
        End Property

        Friend ReadOnly Property Unmatch() As String
            Get
                Return ResourceManager.GetString("Unmatch")
            End Get
        End Property

        Friend ReadOnly Property ReplacementSettingError() As String
            Get
                Return ResourceManager.GetString("ReplacementSettingError")
            End Get
        End Property

    End Module

End Namespace
