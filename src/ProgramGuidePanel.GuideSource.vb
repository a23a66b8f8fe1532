Partial Public NotInheritable Class ProgramGuidePanel

    ''' <summary>
    ''' The EPG service a channel's guide is read from; each has its own request and reply shape.
    ''' </summary>
    Public Enum GuideSource
        Primary
        Secondary
    End Enum

End Class
