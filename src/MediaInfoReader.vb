Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Reads the streams of a media file through the MediaInfo library, with UTF-8 text in and out.
''' The library's name is mapped to the platform's file by the assembly's configuration file.
''' </summary>
Public NotInheritable Class MediaInfoReader

    Private Const Library As String = "MediaInfo"

    <DllImport(Library)>
    Private Shared Function MediaInfoA_New() As IntPtr
    End Function
    <DllImport(Library)>
    Private Shared Sub MediaInfoA_Delete(ByVal handle As IntPtr)
    End Sub
    <DllImport(Library)>
    Private Shared Function MediaInfoA_Option(ByVal handle As IntPtr, ByVal [option] As Byte(), ByVal value As Byte()) As IntPtr
    End Function
    <DllImport(Library)>
    Private Shared Function MediaInfoA_Open(ByVal handle As IntPtr, ByVal fileName As Byte()) As IntPtr
    End Function
    <DllImport(Library)>
    Private Shared Sub MediaInfoA_Close(ByVal handle As IntPtr)
    End Sub
    <DllImport(Library)>
    Private Shared Function MediaInfoA_Get(ByVal handle As IntPtr, ByVal kind As StreamKind, ByVal streamNumber As IntPtr, ByVal parameter As Byte(), ByVal infoKind As InfoFormat, ByVal searchKind As InfoFormat) As IntPtr
    End Function
    <DllImport(Library)>
    Private Shared Function MediaInfoA_Count_Get(ByVal handle As IntPtr, ByVal kind As StreamKind, ByVal streamNumber As IntPtr) As IntPtr
    End Function

    Private handle As IntPtr

    Public Sub New()
        Me.handle = MediaInfoA_New()
        MediaInfoA_Option(Me.handle, ToNative("CharSet"), ToNative("UTF-8"))
    End Sub

    ''' <summary>
    ''' Opens a file; returns 1 when the library could read it, 0 otherwise.
    ''' </summary>
    Public Function asv(ByVal fileName As String) As Integer
        MediaInfoA_Close(Me.handle)
        Return MediaInfoA_Open(Me.handle, ToNative(fileName)).ToInt32()
    End Function

    ''' <summary>
    ''' The value of a parameter of one stream, or an empty string when the stream or the
    ''' parameter does not exist.
    ''' </summary>
    Public Function asv(ByVal kind As StreamKind, ByVal streamNumber As Integer, ByVal parameter As String, ByVal infoKind As InfoFormat, ByVal searchKind As InfoFormat) As String
        Return FromNative(MediaInfoA_Get(Me.handle, kind, New IntPtr(streamNumber), ToNative(parameter), infoKind, searchKind))
    End Function

    ''' <summary>
    ''' With UInteger.MaxValue, the number of streams of a kind; otherwise the number of
    ''' parameters of that stream.
    ''' </summary>
    Public Function asv(ByVal kind As StreamKind, ByVal streamNumber As UInteger) As Integer
        ' The library counts streams when the number is (size_t)-1, whatever the pointer size.
        Dim number As IntPtr = If(streamNumber = UInteger.MaxValue, New IntPtr(-1), New IntPtr(CLng(streamNumber)))
        Return CInt(MediaInfoA_Count_Get(Me.handle, kind, number).ToInt64())
    End Function

    Protected Overrides Sub Finalize()
        If Me.handle <> IntPtr.Zero Then
            MediaInfoA_Close(Me.handle)
            MediaInfoA_Delete(Me.handle)
            Me.handle = IntPtr.Zero
        End If
        MyBase.Finalize()
    End Sub

    Private Shared Function ToNative(ByVal text As String) As Byte()
        Return Encoding.UTF8.GetBytes(If(text, String.Empty) & ControlChars.NullChar)
    End Function

    Private Shared Function FromNative(ByVal pointer As IntPtr) As String
        If pointer = IntPtr.Zero Then Return String.Empty
        Dim length As Integer = 0
        Do While Marshal.ReadByte(pointer, length) <> 0
            length += 1
        Loop
        Dim bytes(length - 1) As Byte
        Marshal.Copy(pointer, bytes, 0, length)
        Return Encoding.UTF8.GetString(bytes)
    End Function

End Class
