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

#Region "guide"

    ''' <summary>
    ''' The date as the current culture writes it in full, with the time when it is exact.
    ''' </summary>
    Public Function FormatDate(value As Date, withTime As Boolean) As String
        If withTime Then Return value.ToString("D") & " " & value.ToString("t")
        Return value.ToString("D")
    End Function

    ''' <summary>
    ''' A length such as "45 min" or "1 h 30 min".
    ''' </summary>
    Public Function FormatDuration(value As TimeSpan) As String
        If value.TotalHours < 1 Then Return value.Minutes & " min"
        Return Math.Floor(value.TotalHours) & " h " & value.Minutes.ToString("00") & " min"
    End Function

    ''' <summary>
    ''' Pixels given at 96 dpi, scaled to the screen's dpi.
    ''' </summary>
    Public Function ScaleDpi(value As Integer) As Integer
        Return CInt(value * AppConfig.ScreenDpi / 96)
    End Function

    Public Function ScaleSize(value As Integer) As Integer
        Return ScaleDpi(value)
    End Function

    ''' <summary>
    ''' A channel sold in a package is not recorded from the guide: the user is told so.
    ''' </summary>
    Public Sub StartPacketRecording(showNotice As Boolean)
        If showNotice Then MessageBox.Show("This channel is part of a package: it cannot be recorded from the guide.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' The time to the minute, as the pickers show it: seconds and smaller parts are dropped.
    ''' </summary>
    Public Function cgs(value As Date) As Date
        Return New Date(value.Year, value.Month, value.Day, value.Hour, value.Minute, 0, value.Kind)
    End Function

    Private Const IDC_HAND As Integer = 32649

    ''' <summary>
    ''' LoadCursor's shape: a token for the system cursor asked for (only the hand is known), or 0.
    ''' </summary>
    Public Function LoadCursor(instance As Integer, cursorName As Integer) As Integer
        Return If(cursorName = IDC_HAND, IDC_HAND, 0)
    End Function

    Public Function cgs(instance As Integer, cursorName As Integer) As Integer
        Return LoadCursor(instance, cursorName)
    End Function

    ''' <summary>
    ''' SetCursor's shape: shows the cursor of a LoadCursor token; returns the token.
    ''' </summary>
    Public Function SetCursor(cursorToken As Integer) As Integer
        If cursorToken = IDC_HAND Then Cursor.Current = Cursors.Hand
        Return cursorToken
    End Function

    Public Function cgs(cursorToken As Integer) As Integer
        Return SetCursor(cursorToken)
    End Function

#End Region

#Region "conv"

    ''' <summary>
    ''' The format label of a file extension.
    ''' </summary>
    Public Function ejf(ByVal extension As String) As Object
        Return New ContainerFormatMapper().ResolveContainerFormat(extension)
    End Function

    ''' <summary>
    ''' Whether the MPEG-2 TS fixing program is on the PATH.
    ''' </summary>
    Public Function ejk() As Boolean
        For Each folder As String In If(Environment.GetEnvironmentVariable("PATH"), String.Empty).Split(Path.PathSeparator)
            Try
                If File.Exists(Path.Combine(folder, Mpeg2TsFixer.FixerProgram)) OrElse File.Exists(Path.Combine(folder, Mpeg2TsFixer.FixerProgram & ".exe")) Then Return True
            Catch ex As ArgumentException
            End Try
        Next
        Return False
    End Function

    ''' <summary>
    ''' Opens an address with the system's handler (xdg-open outside Windows).
    ''' </summary>
    Public Sub ejn(ByVal url As String)
        Try
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
            Else
                Process.Start(New ProcessStartInfo("xdg-open", """" & url & """") With {.UseShellExecute = False})
            End If
        Catch ex As ComponentModel.Win32Exception
        End Try
    End Sub

    Public ReadOnly cgn As IFormatProvider = Globalization.CultureInfo.CurrentCulture

#End Region

End Module
