''' <summary>
''' The guide's detail pane under the names the programme buttons fill it by.
''' </summary>
Partial Public Class EPGGrid

    Friend ReadOnly Property PreviewPicture As IllustrationBox
        Get
            Return pctIllustration
        End Get
    End Property

    Friend ReadOnly Property CurrentTitleLabel As Label
        Get
            Return lblTitle
        End Get
    End Property

    Friend ReadOnly Property CurrentDescriptionTextbox As Label
        Get
            Return lblTeaser
        End Get
    End Property

    Friend ReadOnly Property CurrentFromto As Label
        Get
            Return lblDiffusion
        End Get
    End Property

    Friend ReadOnly Property CurrentChannel As Label
        Get
            Return lblDiffusionType
        End Get
    End Property

    Friend ReadOnly Property CurrentDate As Label
        Get
            Return lblSubtitle
        End Get
    End Property

    Friend ReadOnly Property PreviewArea As Panel
        Get
            Return panRecordButton
        End Get
    End Property

    Friend Function GetDisplayAreaWidth() As Integer
        Return CellWidth()
    End Function

    ''' <summary>
    ''' The image size that replaces the placeholder in the guide's image addresses.
    ''' </summary>
    Friend Function GetImageServer() As String
        Return GetSizeText()
    End Function

End Class
