Option Strict On
Option Explicit On

' The program's messages (My Project/Resources.resx), for My.Resources and CoreResources.Resources.
Namespace My.Resources

    Friend Module Resources

        Private _resourceManager As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If _resourceManager Is Nothing Then _resourceManager = New Global.System.Resources.ResourceManager("Captvty.Resources", GetType(Resources).Assembly)
                Return _resourceManager
            End Get
        End Property

        Friend ReadOnly Property ErrorHash() As String
            Get
                Return ResourceManager.GetString("ErrorHash")
            End Get
        End Property

        Friend ReadOnly Property ErrorTryAgain() As String
            Get
                Return ResourceManager.GetString("ErrorTryAgain")
            End Get
        End Property

        Friend ReadOnly Property main_downloading_warning() As String
            Get
                Return ResourceManager.GetString("main_downloading_warning")
            End Get
        End Property

        Friend ReadOnly Property main_downloads_terminated() As String
            Get
                Return ResourceManager.GetString("main_downloads_terminated")
            End Get
        End Property

        Friend ReadOnly Property main_downloads_fail() As String
            Get
                Return ResourceManager.GetString("main_downloads_fail")
            End Get
        End Property

        Friend ReadOnly Property main_downloads_fail_playback() As String
            Get
                Return ResourceManager.GetString("main_downloads_fail_playback")
            End Get
        End Property

        Friend ReadOnly Property main_downloads_fail_playback_reason_drm() As String
            Get
                Return ResourceManager.GetString("main_downloads_fail_playback_reason_drm")
            End Get
        End Property

        Friend ReadOnly Property main_downloads_fail_playback_reason_duration() As String
            Get
                Return ResourceManager.GetString("main_downloads_fail_playback_reason_duration")
            End Get
        End Property

        Friend ReadOnly Property main_downloads_fail_playback_reason_hosting() As String
            Get
                Return ResourceManager.GetString("main_downloads_fail_playback_reason_hosting")
            End Get
        End Property

        Friend ReadOnly Property main_downloads_folder_fail() As String
            Get
                Return ResourceManager.GetString("main_downloads_folder_fail")
            End Get
        End Property

        Friend ReadOnly Property main_downloads_terminated_continue() As String
            Get
                Return ResourceManager.GetString("main_downloads_terminated_continue")
            End Get
        End Property

        Friend ReadOnly Property main_watching_fail() As String
            Get
                Return ResourceManager.GetString("main_watching_fail")
            End Get
        End Property

        Friend ReadOnly Property main_watching_fail_rtmp() As String
            Get
                Return ResourceManager.GetString("main_watching_fail_rtmp")
            End Get
        End Property

    End Module

End Namespace

Namespace CoreResources

    Friend Module Resources

        Friend ReadOnly Property ErrorReleaseSearch() As String
            Get
                Return Global.Captvty.My.Resources.ResourceManager.GetString("ErrorReleaseSearch")
            End Get
        End Property

        Friend ReadOnly Property ErrorProblem() As String
            Get
                Return Global.Captvty.My.Resources.ResourceManager.GetString("ErrorProblem")
            End Get
        End Property

    End Module

End Namespace
