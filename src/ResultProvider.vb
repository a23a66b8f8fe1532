''' <summary>
''' Work handed to a window's thread through Invoke that gives back a result.
''' </summary>
Public Delegate Function ResultProvider(Of T)() As T
