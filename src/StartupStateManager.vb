''' <summary>
''' What the running system offers to drawing, read once at start.
''' </summary>
Public NotInheritable Class StartupStateManager
    Private ReadOnly _visualStyles As Boolean = Application.RenderWithVisualStyles
    Private ReadOnly _legacyWindows As Boolean = Environment.OSVersion.Platform = PlatformID.Win32NT AndAlso Environment.OSVersion.Version.Major < 6

    Public Function UsesVisualStyles() As Boolean
        Return _visualStyles
    End Function

    ''' <summary>
    ''' Themed controls draw a wider frame.
    ''' </summary>
    Public Function IsActive() As Boolean
        Return _visualStyles
    End Function

    ''' <summary>
    ''' The list view can place an image at the right of a cell.
    ''' </summary>
    Public Function anu() As Boolean
        Return Not _legacyWindows
    End Function

    ''' <summary>
    ''' The list view repaints stale rows while it is cleared, so they are blanked first.
    ''' </summary>
    Public Function anw() As Boolean
        Return _legacyWindows
    End Function
End Class
