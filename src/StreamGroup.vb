''' <summary>
''' Holds a named group of MessagePart streams with default and forced flags; the fields are set
''' only by the Friend constructor. GetStreamCount treats a Nothing array as zero, while GetStreams
''' hands back the stored array itself. HasName is False for a Nothing or empty name. EmptyStreams
''' is a shared zero-length array.
''' </summary>
Public NotInheritable Class StreamGroup
	Private _name As String
	Private _streams As MessagePart()
	Private _isDefault As Boolean
	Private _isForced As Boolean

	Friend Shared EmptyStreams As MessagePart() = New MessagePart(-1) {}
	Friend Sub New(name As String, streams As MessagePart(), isDefault As Boolean, isForced As Boolean)
		_name = name
		_streams = streams
		_isDefault = isDefault
		_isForced = isForced
	End Sub

	Public Function GetName() As String
		Return _name
	End Function

	Public Function GetStreamCount() As Integer
		If (_streams Is Nothing) Then
			Return 0
		End If
		Return _streams.Length
	End Function

	Public Function GetStreams() As MessagePart()
		Return _streams
	End Function

	Public Function IsDefault() As Boolean
		Return _isDefault
	End Function

	Public Function IsForced() As Boolean
		Return _isForced
	End Function

	Public Function HasName() As Boolean
		Return _name IsNot Nothing AndAlso _name <> String.Empty
	End Function
End Class
