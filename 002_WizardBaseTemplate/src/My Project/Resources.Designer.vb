Namespace My.Resources

    ''' <summary>
    ''' The strings of My Project\Resources.resx.
    ''' </summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("WizardBaseTemplate.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property movicon_SQL_RestoreDB() As String
            Get
                Return ResourceManager.GetString("movicon_SQL_RestoreDB")
            End Get
        End Property

        Friend ReadOnly Property OdbcConnectionUIControl_SQLAllocEnvFailed() As String
            Get
                Return ResourceManager.GetString("OdbcConnectionUIControl_SQLAllocEnvFailed")
            End Get
        End Property

        Friend ReadOnly Property OdbcConnectionUIControl_SQLAllocConnectFailed() As String
            Get
                Return ResourceManager.GetString("OdbcConnectionUIControl_SQLAllocConnectFailed")
            End Get
        End Property

        Friend ReadOnly Property OdbcConnectionUIControl_SQLDriverConnectFailed() As String
            Get
                Return ResourceManager.GetString("OdbcConnectionUIControl_SQLDriverConnectFailed")
            End Get
        End Property

        Friend ReadOnly Property movicon_StringCommand() As String
            Get
                Return ResourceManager.GetString("movicon_StringCommand")
            End Get
        End Property

        Friend ReadOnly Property movicon_Script_OEE() As String
            Get
                Return ResourceManager.GetString("movicon_Script_OEE")
            End Get
        End Property

        Friend ReadOnly Property movicon_Sinottico1() As String
            Get
                Return ResourceManager.GetString("movicon_Sinottico1")
            End Get
        End Property

        Friend ReadOnly Property movicon_Sinottico2() As String
            Get
                Return ResourceManager.GetString("movicon_Sinottico2")
            End Get
        End Property

        Friend ReadOnly Property movicon_SinotticoCommonButtons1() As String
            Get
                Return ResourceManager.GetString("movicon_SinotticoCommonButtons1")
            End Get
        End Property

        Friend ReadOnly Property movicon_SinotticoCommonButtons2() As String
            Get
                Return ResourceManager.GetString("movicon_SinotticoCommonButtons2")
            End Get
        End Property

    End Module

End Namespace
