''' <summary>
''' Declares no members, so it offers only what Object provides.
''' </summary>
Public NotInheritable Class PlaceholderMarker
End Class
