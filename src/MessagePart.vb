''' <summary>
''' One stream of a StreamGroup.
''' </summary>
Public NotInheritable Class MessagePart
End Class
