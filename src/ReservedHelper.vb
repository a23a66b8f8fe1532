''' <summary>
''' Empty non-inheritable class with no members; it holds no state and runs no code.
''' </summary>
Public NotInheritable Class ReservedHelper
End Class
