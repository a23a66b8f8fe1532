''' <summary>
''' Work handed to a window's thread through Invoke.
''' </summary>
Public Delegate Sub SimpleCallback()
