Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text

''' <summary>
''' Helpers shared across the program. The settings file members keep the shapes of the Windows
''' profile functions (GetPrivateProfileString, WritePrivateProfileString), done in managed code.
''' </summary>
Module Functions

    ''' <summary>
    ''' Player executables the program knows, with the arguments that make each read the stream
    ''' from its standard input.
    ''' </summary>
    Public KnownPlayerFiles As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"vlc.exe", "-"}, {"vlc", "-"}, {"mpv.exe", "-"}, {"mpv", "-"}, {"ffplay.exe", "-"}, {"ffplay", "-"}, {"mplayer.exe", "-"}, {"mplayer", "-"}}

    ''' <summary>
    ''' The arguments of a known player; throws KeyNotFoundException for any other file name.
    ''' </summary>
    Public Function cgm(fileName As String) As String
        Return KnownPlayerFiles(fileName)
    End Function

    ''' <summary>
    ''' The rectangle that TCM_ADJUSTRECT carries in its LParam.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Public Structure TabAdjustRect
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

''' <summary>
    ''' Assigns value to target and returns it, for reading loops.
    ''' </summary>
    Public Function cgs(ByRef target As String, value As String) As String
        target = value
        Return value
    End Function

    Public Function PL(Of T)(ByRef target As T, value As T) As T
        target = value
        Return value
    End Function

#Region "Settings file"

    ''' <summary>
    ''' Copies the value of key in section into buffer, at most capacity - 1 characters, or
    ''' defaultValue when the file, section or key is missing; returns the length copied.
    ''' </summary>
    Public Function cgs(section As String, key As String, defaultValue As String, buffer As StringBuilder, capacity As Integer, file As String) As Integer
        Dim value As String = If(defaultValue, String.Empty)
        Dim lines As List(Of String) = ReadIniLines(file)
        Dim index As Integer = FindIniKey(lines, FindIniSection(lines, section), key)
        If index >= 0 Then
            value = lines(index).Substring(lines(index).IndexOf("="c) + 1).Trim()
            If value.Length > 1 AndAlso (value.StartsWith("""") AndAlso value.EndsWith("""") OrElse value.StartsWith("'") AndAlso value.EndsWith("'")) Then
                value = value.Substring(1, value.Length - 2)
            End If
        End If
        If value.Length > capacity - 1 Then value = value.Substring(0, Math.Max(capacity - 1, 0))
        buffer.Length = 0
        buffer.Append(value)
        Return value.Length
    End Function

    ''' <summary>
    ''' Writes key = value in section, adding the section and the file as needed. A value of
    ''' Nothing deletes the key, a key of Nothing the whole section.
    ''' </summary>
    Public Function cgs(section As String, key As String, value As String, file As String) As Boolean
        Try
            Dim lines As List(Of String) = ReadIniLines(file)
            Dim start As Integer = FindIniSection(lines, section)
            If key Is Nothing Then
                If start >= 0 Then lines.RemoveRange(start, SectionEnd(lines, start) - start)
            Else
                Dim index As Integer = FindIniKey(lines, start, key)
                If value Is Nothing Then
                    If index >= 0 Then lines.RemoveAt(index)
                ElseIf index >= 0 Then
                    lines(index) = key & "=" & value
                ElseIf start >= 0 Then
                    Dim last As Integer = SectionEnd(lines, start)
                    Do While last > start + 1 AndAlso lines(last - 1).Trim() = String.Empty
                        last -= 1
                    Loop
                    lines.Insert(last, key & "=" & value)
                Else
                    lines.Add("[" & section & "]")
                    lines.Add(key & "=" & value)
                End If
            End If
            IO.File.WriteAllLines(file, lines)
            Return True
        Catch ex As IOException
            Return False
        Catch ex As UnauthorizedAccessException
            Return False
        End Try
    End Function

    Public Function WriteIniValue(section As String, key As String, value As String, file As String) As Boolean
        Return cgs(section, key, value, file)
    End Function

    Private Function ReadIniLines(file As String) As List(Of String)
        If Not IO.File.Exists(file) Then Return New List(Of String)()
        Return IO.File.ReadAllLines(file).ToList()
    End Function

    ''' <summary>
    ''' The index of the section's header line, or -1.
    ''' </summary>
    Private Function FindIniSection(lines As List(Of String), section As String) As Integer
        For i As Integer = 0 To lines.Count - 1
            Dim line As String = lines(i).Trim()
            If line.StartsWith("[") AndAlso line.EndsWith("]") AndAlso
                String.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The index of the line after the section's last line.
    ''' </summary>
    Private Function SectionEnd(lines As List(Of String), start As Integer) As Integer
        Dim i As Integer = start + 1
        Do While i < lines.Count AndAlso Not lines(i).TrimStart().StartsWith("[")
            i += 1
        Loop
        Return i
    End Function

    Private Function FindIniKey(lines As List(Of String), start As Integer, key As String) As Integer
        If start < 0 OrElse key Is Nothing Then Return -1
        For i As Integer = start + 1 To SectionEnd(lines, start) - 1
            Dim equals As Integer = lines(i).IndexOf("="c)
            If equals > 0 AndAlso String.Equals(lines(i).Substring(0, equals).Trim(), key, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

#End Region

End Module
