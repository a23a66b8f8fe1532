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

#Region "Guide and recordings"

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

#Region "Conversion"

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

#End Region

#Region "Web and text"

    ''' <summary>
    ''' The culture of the channels' pages and of the shown dates and numbers.
    ''' </summary>
    Public ReadOnly Culture As Globalization.CultureInfo = Globalization.CultureInfo.GetCultureInfo("fr-FR")

    Public ReadOnly Property cgn As IFormatProvider
        Get
            Return Culture
        End Get
    End Property

    Public ReadOnly Property InvariantCulture As Globalization.CultureInfo
        Get
            Return Globalization.CultureInfo.InvariantCulture
        End Get
    End Property

    ''' <summary>
    ''' Fetches url and returns the body, or with statusOnly the HTTP status code as text; an empty
    ''' String on failure. cookies is created when Nothing and receives the response's cookies;
    ''' headerValue receives the response header headerName (or, with no name, the final address).
    ''' A postData makes a POST; a userAgent of "HEAD" makes a HEAD request. address, when set, is
    ''' connected to in place of the host's own address. The role of reserved is not known.
    ''' </summary>
    Public Function cgs(url As String, ByRef cookies As Net.CookieContainer, postData As String, headerLines As String(), headerName As String, ByRef headerValue As String,
                        followRedirects As Boolean, referer As String, headers As Dictionary(Of String, String), encoding As Encoding, statusOnly As Boolean,
                        timeout As Integer, reserved As Boolean, forceTls12 As Boolean, address As Net.IPAddress, userAgent As String) As String
        Dim response As Net.HttpWebResponse = Nothing
        Try
            If forceTls12 Then Net.ServicePointManager.SecurityProtocol = Net.ServicePointManager.SecurityProtocol Or Net.SecurityProtocolType.Tls12
            Dim uri As New Uri(url)
            Dim target As Uri = uri
            If address IsNot Nothing Then
                target = New UriBuilder(uri) With {.Host = If(address.AddressFamily = Net.Sockets.AddressFamily.InterNetworkV6, "[" & address.ToString() & "]", address.ToString())}.Uri
            End If
            Dim request As Net.HttpWebRequest = CType(Net.WebRequest.Create(target), Net.HttpWebRequest)
            If address IsNot Nothing Then request.Host = uri.Authority
            If cookies Is Nothing Then cookies = New Net.CookieContainer()
            request.CookieContainer = cookies
            request.AllowAutoRedirect = followRedirects
            request.AutomaticDecompression = Net.DecompressionMethods.GZip Or Net.DecompressionMethods.Deflate
            If timeout > 0 Then
                request.Timeout = timeout
                request.ReadWriteTimeout = timeout
            End If
            If String.Equals(userAgent, "HEAD", StringComparison.OrdinalIgnoreCase) Then
                request.Method = "HEAD"
                request.UserAgent = AppConfig.DefaultUserAgent
            Else
                request.UserAgent = If(userAgent, AppConfig.DefaultUserAgent)
            End If
            If referer IsNot Nothing Then request.Referer = referer
            If headerLines IsNot Nothing Then
                For Each line As String In headerLines
                    Dim colon As Integer = line.IndexOf(":"c)
                    If colon > 0 Then SetHeader(request, line.Substring(0, colon).Trim(), line.Substring(colon + 1).Trim())
                Next
            End If
            If headers IsNot Nothing Then
                For Each pair As KeyValuePair(Of String, String) In headers
                    SetHeader(request, pair.Key, pair.Value)
                Next
            End If
            If postData IsNot Nothing Then
                Dim data As Byte() = If(encoding, Encoding.UTF8).GetBytes(postData)
                request.Method = "POST"
                If String.IsNullOrEmpty(request.ContentType) Then request.ContentType = "application/x-www-form-urlencoded"
                request.ContentLength = data.Length
                Using stream As IO.Stream = request.GetRequestStream()
                    stream.Write(data, 0, data.Length)
                End Using
            End If
            Try
                response = CType(request.GetResponse(), Net.HttpWebResponse)
            Catch ex As Net.WebException When ex.Response IsNot Nothing AndAlso (statusOnly OrElse Not followRedirects)
                response = CType(ex.Response, Net.HttpWebResponse)
            End Try
            If headerName IsNot Nothing Then
                headerValue = response.Headers(headerName)
            Else
                headerValue = response.ResponseUri.ToString()
            End If
            If statusOnly Then Return CInt(response.StatusCode).ToString(Globalization.CultureInfo.InvariantCulture)
            If request.Method = "HEAD" Then Return String.Empty
            Dim textEncoding As Encoding = encoding
            If textEncoding Is Nothing Then
                Try
                    textEncoding = If(String.IsNullOrEmpty(response.CharacterSet), Encoding.UTF8, Encoding.GetEncoding(response.CharacterSet))
                Catch ex As ArgumentException
                    textEncoding = Encoding.UTF8
                End Try
            End If
            Using reader As New IO.StreamReader(response.GetResponseStream(), textEncoding)
                Return reader.ReadToEnd()
            End Using
        Catch ex As Exception When TypeOf ex Is Net.WebException OrElse TypeOf ex Is UriFormatException OrElse TypeOf ex Is IOException OrElse
                                   TypeOf ex Is NotSupportedException OrElse TypeOf ex Is InvalidOperationException OrElse TypeOf ex Is ArgumentException OrElse
                                   TypeOf ex Is Security.SecurityException
            Return String.Empty
        Finally
            If response IsNot Nothing Then response.Close()
        End Try
    End Function

    ''' <summary>
    ''' Sets a request header, through its property where the header is restricted.
    ''' </summary>
    Private Sub SetHeader(request As Net.HttpWebRequest, name As String, value As String)
        Select Case name.ToLowerInvariant()
            Case "accept" : request.Accept = value
            Case "content-type" : request.ContentType = value
            Case "referer" : request.Referer = value
            Case "user-agent" : request.UserAgent = value
            Case "host" : request.Host = value
            Case Else : request.Headers(name) = value
        End Select
    End Sub

    Public Function GetSource(url As String, ByRef cookies As Net.CookieContainer, postData As String, headerLines As String(), headerName As String, ByRef headerValue As String,
                              followRedirects As Boolean, referer As String, headers As Dictionary(Of String, String), encoding As Encoding, statusOnly As Boolean,
                              timeout As Integer, reserved As Boolean, forceTls12 As Boolean, address As Net.IPAddress, userAgent As String) As String
        Return cgs(url, cookies, postData, headerLines, headerName, headerValue, followRedirects, referer, headers, encoding, statusOnly, timeout, reserved, forceTls12, address, userAgent)
    End Function

    Public Function DownloadString(url As String, ByRef cookies As Net.CookieContainer, postData As String, headerLines As String(), headerName As String, ByRef headerValue As String,
                                   followRedirects As Boolean, referer As String, headers As Dictionary(Of String, String), encoding As Encoding, statusOnly As Boolean,
                                   timeout As Integer, reserved As Boolean, forceTls12 As Boolean, address As Net.IPAddress, userAgent As String) As String
        Return cgs(url, cookies, postData, headerLines, headerName, headerValue, followRedirects, referer, headers, encoding, statusOnly, timeout, reserved, forceTls12, address, userAgent)
    End Function

    Public Function GetHTML(url As String, ByRef cookies As Net.CookieContainer, postData As String, headerLines As String(), headerName As String, ByRef headerValue As String,
                            followRedirects As Boolean, referer As String, headers As Dictionary(Of String, String), encoding As Encoding, statusOnly As Boolean,
                            timeout As Integer, reserved As Boolean, forceTls12 As Boolean, address As Net.IPAddress, userAgent As String) As String
        Return cgs(url, cookies, postData, headerLines, headerName, headerValue, followRedirects, referer, headers, encoding, statusOnly, timeout, reserved, forceTls12, address, userAgent)
    End Function

    Public Function GetURL(url As String, ByRef cookies As Net.CookieContainer, postData As String, headerLines As String(), headerName As String, ByRef headerValue As String,
                           followRedirects As Boolean, referer As String, headers As Dictionary(Of String, String), encoding As Encoding, statusOnly As Boolean,
                           timeout As Integer, reserved As Boolean, forceTls12 As Boolean, address As Net.IPAddress, userAgent As String) As String
        Return cgs(url, cookies, postData, headerLines, headerName, headerValue, followRedirects, referer, headers, encoding, statusOnly, timeout, reserved, forceTls12, address, userAgent)
    End Function

    Public Function GetWebData(url As String, ByRef cookies As Net.CookieContainer, postData As String, headerLines As String(), headerName As String, ByRef headerValue As String,
                               followRedirects As Boolean, referer As String, headers As Dictionary(Of String, String), encoding As Encoding, statusOnly As Boolean,
                               timeout As Integer, reserved As Boolean, forceTls12 As Boolean, address As Net.IPAddress, userAgent As String) As String
        Return cgs(url, cookies, postData, headerLines, headerName, headerValue, followRedirects, referer, headers, encoding, statusOnly, timeout, reserved, forceTls12, address, userAgent)
    End Function

    Public Function Download(url As String, ByRef cookies As Net.CookieContainer, postData As String, headerLines As String(), headerName As String, ByRef headerValue As String,
                             followRedirects As Boolean, referer As String, headers As Dictionary(Of String, String), encoding As Encoding, statusOnly As Boolean,
                             timeout As Integer, reserved As Boolean, forceTls12 As Boolean, address As Net.IPAddress, userAgent As String) As String
        Return cgs(url, cookies, postData, headerLines, headerName, headerValue, followRedirects, referer, headers, encoding, statusOnly, timeout, reserved, forceTls12, address, userAgent)
    End Function

    ''' <summary>
    ''' Text to append to a tool's arguments: a space, then the text on one line without quotes.
    ''' </summary>
    Public Function cgx(text As String) As String
        If String.IsNullOrEmpty(text) Then Return String.Empty
        Return " " & text.Replace("""", String.Empty).Replace(vbCr, " ").Replace(vbLf, " ").Replace(vbTab, " ").Trim()
    End Function

    ''' <summary>
    ''' A file name without the characters Windows refuses in one (each becomes "_"), trimmed of
    ''' spaces and trailing dots.
    ''' </summary>
    Public Function cgy(name As String) As String
        If name Is Nothing Then Return String.Empty
        Dim result As New StringBuilder(name.Length)
        For Each c As Char In name
            result.Append(If(c < " "c OrElse "\/:*?""<>|".IndexOf(c) >= 0, "_"c, c))
        Next
        Return result.ToString().Trim().TrimEnd("."c)
    End Function

    ''' <summary>
    ''' The output file name as it goes into a tool's quoted arguments and into a path: a safe file
    ''' name, so no quote or backslash can end the argument early.
    ''' </summary>
    Public Function cgs(fileName As String) As String
        Return cgy(fileName)
    End Function

    ''' <summary>
    ''' The digest that signs an address: MD5 of the UTF-8 text, as lower-case hexadecimal.
    ''' </summary>
    Public Function cgt(text As String) As String
        Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
            Dim hash As Byte() = md5.ComputeHash(Encoding.UTF8.GetBytes(text))
            Return String.Concat(hash.Select(Function(b) b.ToString("x2", Globalization.CultureInfo.InvariantCulture)))
        End Using
    End Function

    ''' <summary>
    ''' The token of an image address: the same digest as cgt.
    ''' </summary>
    Public Function GetToken(text As String) As String
        Return cgt(text)
    End Function

    ''' <summary>
    ''' Writes a duration given in milliseconds as h:mm:ss into buffer, at most capacity - 1
    ''' characters; returns the length written.
    ''' </summary>
    Public Function cgs(milliseconds As Long, buffer As StringBuilder, capacity As Integer) As Integer
        Dim duration As TimeSpan = TimeSpan.FromMilliseconds(milliseconds)
        Dim text As String = String.Format(Globalization.CultureInfo.InvariantCulture, "{0}:{1:00}:{2:00}", Math.Floor(duration.TotalHours), duration.Minutes, duration.Seconds)
        If text.Length > capacity - 1 Then text = text.Substring(0, Math.Max(capacity - 1, 0))
        buffer.Length = 0
        buffer.Append(text)
        Return text.Length
    End Function

#End Region

#Region "Downloads"

    ''' <summary>
    ''' What a programme request asks for: nothing (0), a download, watching in the program, or
    ''' watching in an external player.
    ''' </summary>
    Public Enum DownloadMode
        None = 0
        Download
        Watch
        WatchExternal
    End Enum

    ''' <summary>
    ''' Counts the downloads running at once: a stream download counts from the start of its worker
    ''' (Refresh) and an external tool from its start (Add, xm) until it finishes (ItemFinished) or
    ''' its row is removed (ReloadQueue).
    ''' </summary>
    Public NotInheritable Class DownloadCounter
        Private _running As Integer

        Public Sub Add()
            Threading.Interlocked.Increment(_running)
        End Sub

        Public Sub xm()
            Add()
        End Sub

        Public Sub Refresh()
            Add()
        End Sub

        ''' <summary>
        ''' stoppedByUser is True for a paused or cancelled download; either way it no longer runs.
        ''' </summary>
        Public Sub ItemFinished(stoppedByUser As Boolean)
            Release()
            If Not stoppedByUser AndAlso _running = 0 Then ApplyComputerState()
        End Sub

        ''' <summary>
        ''' Carries out the choice of "When the downloads are done": 1 sleep, 2 shut down.
        ''' </summary>
        Private Shared Sub ApplyComputerState()
            Dim choice As Integer = AppHost.GetForms().GetMainForm().computerStateComboBox.SelectedIndex
            If choice < 1 Then Return
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                Process.Start(New ProcessStartInfo(If(choice = 1, "rundll32", "shutdown"), If(choice = 1, "powrprof.dll,SetSuspendState 0,1,0", "/s /t 0")) With {.UseShellExecute = False, .CreateNoWindow = True})
            Else
                Process.Start(New ProcessStartInfo("systemctl", If(choice = 1, "suspend", "poweroff")) With {.UseShellExecute = False})
            End If
        End Sub

        ''' <summary>
        ''' removed is True when a running row was taken out of the list.
        ''' </summary>
        Public Sub ReloadQueue(removed As Boolean)
            If removed Then Release()
        End Sub

        Private Sub Release()
            Dim current As Integer
            Do
                current = _running
                If current = 0 Then Return
            Loop Until Threading.Interlocked.CompareExchange(_running, current - 1, current) = current
        End Sub
    End Class

    Public ReadOnly DownloadQueue As New DownloadCounter
    Public ReadOnly Playlist As DownloadCounter = DownloadQueue
    Public ReadOnly NumberOfRunningDownloads As DownloadCounter = DownloadQueue
    Public ReadOnly cgp As DownloadCounter = DownloadQueue

    ''' <summary>
    ''' Ids of the external processes the user stopped.
    ''' </summary>
    Public ReadOnly KilledProcessPIDs As New List(Of Long)

    ''' <summary>
    ''' The length of the file in bytes, or 0 when it cannot be read.
    ''' </summary>
    Public Function GetFileSize(path As String) As Long
        Try
            Return New FileInfo(path).Length
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' A byte count as short text with three significant digits, like StrFormatByteSize:
    ''' "532 bytes", "1.30 KB", "2.75 MB".
    ''' </summary>
    Public Function cgs(size As Long) As String
        If size < 1024 AndAlso size > -1024 Then Return size.ToString(Globalization.CultureInfo.CurrentCulture) & " bytes"
        Dim units As String() = {"KB", "MB", "GB", "TB", "PB", "EB"}
        Dim value As Double = size / 1024.0
        Dim unit As Integer = 0
        Do While Math.Abs(value) >= 1024 AndAlso unit < units.Length - 1
            value /= 1024
            unit += 1
        Loop
        Dim decimals As Integer = If(Math.Abs(value) >= 100, 0, If(Math.Abs(value) >= 10, 1, 2))
        Dim factor As Double = Math.Pow(10, decimals)
        value = Math.Truncate(value * factor) / factor
        Return value.ToString("F" & decimals, Globalization.CultureInfo.CurrentCulture) & " " & units(unit)
    End Function

    Public Function FormatUFS(size As Long) As String
        Return cgs(size)
    End Function

    ''' <summary>
    ''' The handle of the program's active window, or -1, a handle no window has, when another
    ''' program is in front (IntPtr.Zero is every process's MainWindowHandle under Mono).
    ''' </summary>
    Public Function cgs() As IntPtr
        Dim active As Form = Form.ActiveForm
        If active Is Nothing OrElse Not active.IsHandleCreated Then Return New IntPtr(-1)
        Return active.Handle
    End Function

    ''' <summary>
    ''' Tells the user that the stream found is protected and cannot be saved from this source.
    ''' </summary>
    Public Sub UIShowWrongSourceTip(asError As Boolean)
        MessageBox.Show(Form.ActiveForm, "This video is protected (DRM) and cannot be downloaded from this source.", Application.ProductName, MessageBoxButtons.OK, If(asError, MessageBoxIcon.Error, MessageBoxIcon.Information))
    End Sub

    ''' <summary>
    ''' Tells the user that the server refused the programme (HTTP 401 or 403), as it does for
    ''' age-restricted programmes outside their hours.
    ''' </summary>
    Public Sub ShowAgeRestrictionNotice(asError As Boolean)
        MessageBox.Show(Form.ActiveForm, "Access to this programme was refused. Age-restricted programmes can only be watched or downloaded during their permitted hours.", Application.ProductName, MessageBoxButtons.OK, If(asError, MessageBoxIcon.Error, MessageBoxIcon.Information))
    End Sub

#End Region

#Region "Main window and settings"

    <DllImport("user32.dll", EntryPoint:="SendMessage")>
    Private Function SendMessage(hWnd As IntPtr, msg As UInteger, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' SendMessage's shape. Outside Windows no control has a native window to send to, and the
    ''' answer is zero.
    ''' </summary>
    Public Function cgs(hWnd As IntPtr, msg As UInteger, wParam As IntPtr, lParam As IntPtr) As IntPtr
        If Environment.OSVersion.Platform <> PlatformID.Win32NT Then Return IntPtr.Zero
        Return SendMessage(hWnd, msg, wParam, lParam)
    End Function

    ''' <summary>
    ''' Writes a setting of the settings file (the Options dialog's name for the INI writer).
    ''' </summary>
    Public Function WriteRegistryValue(section As String, key As String, value As String, file As String) As Boolean
        Return cgs(section, key, value, file)
    End Function

    Public Function WriteSetting(section As String, key As String, value As String, file As String) As Boolean
        Return cgs(section, key, value, file)
    End Function

    ''' <summary>
    ''' The folder name of a channel, from its label.
    ''' </summary>
    Public Function GetChannelFolderName(label As String) As String
        Return cgy(label)
    End Function

    Public Function GetProviderName(label As String) As String
        Return cgy(label)
    End Function

    Public Function SanitizeFileName(name As String) As String
        Return cgy(name)
    End Function

    Public Function ValidFileNamePart(name As String) As String
        Return cgy(name)
    End Function

    ''' <summary>
    ''' Drops from a path the characters no path may hold.
    ''' </summary>
    Public Sub RemoveInvalidChars(ByRef path As String)
        If path Is Nothing Then Return
        For Each c As Char In IO.Path.GetInvalidPathChars()
            path = path.Replace(c.ToString(), String.Empty)
        Next
    End Sub

    ''' <summary>
    ''' Turns a name or path into ASCII: accented letters lose their accents, other characters
    ''' outside ASCII are dropped.
    ''' </summary>
    Public Sub MakeWebSubdirectories(ByRef path As String)
        If path Is Nothing Then Return
        Dim result As New StringBuilder(path.Length)
        For Each c As Char In path.Normalize(NormalizationForm.FormD)
            If AscW(c) < 128 Then result.Append(c)
        Next
        path = result.ToString()
    End Sub

    ''' <summary>
    ''' A custom file name format made safe: each part is a safe file name; with allowFolders the
    ''' parts stay separated by the directory separator, else they are joined.
    ''' </summary>
    Public Function SanitizeFilenameFormat(format As String, allowFolders As Boolean) As String
        If String.IsNullOrEmpty(format) Then Return format
        Dim parts As String() = format.Split(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar).Select(Function(part) cgy(part)).Where(Function(part) part <> String.Empty).ToArray()
        Return String.Join(If(allowFolders, IO.Path.DirectorySeparatorChar.ToString(), String.Empty), parts)
    End Function

    ''' <summary>
    ''' The addresses typed on the custom-address page, kept in the settings file.
    ''' </summary>
    Public NotInheritable Class ProgramHistory
        Public Shared Sub saveProgramHistorys()
            Dim items As ComboBox.ObjectCollection = AppHost.GetMainForm().cboUrl.Items
            cgs("History", Nothing, Nothing, AppConfig.SettingsFilePath)
            For i As Integer = 0 To items.Count - 1
                cgs("History", CStr(i), CStr(items(i)), AppConfig.SettingsFilePath)
            Next
        End Sub
    End Class

#End Region

End Module
