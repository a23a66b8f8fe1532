Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports i = StringTable

Friend NotInheritable Class ProcessProbe
    Private videoIdClass As String
    Private countryChar As Char
    Private videoIsValid As Boolean
    Private flagEvent As ManualResetEvent

    Public Sub New(videoIdClass As String, countryChar As Char, flagEvent As ManualResetEvent)
        Me.videoIdClass = videoIdClass
        Me.countryChar = countryChar
        Me.flagEvent = flagEvent
    End Sub

    Public Function IsSucceeded() As Boolean
        Return videoIsValid
    End Function

    Public Function GetDelimiter() As Char
        Return countryChar
    End Function

    Public Sub RunCheck(e As Object)
        Dim flag As Integer = e
        videoIsValid = CheckVideoValid()
        Console.WriteLine(i.aug(-352461113), videoIdClass, Me.countryChar, videoIsValid)
        Me.flagEvent.Set()
    End Sub

    Private Function CheckVideoValid() As Boolean
        Dim url As String = Captvty.StreamProviders.M6.dpt(videoIdClass & countryChar & i.aug(-352540352), False)
        Using probe As New Process()

        probe.StartInfo.FileName = AppConfig.MediaPlayerPath
        probe.StartInfo.Arguments = i.aug(-352540127) & url & i.aug(-352507762)
        probe.StartInfo.CreateNoWindow = True
        probe.StartInfo.ErrorDialog = False
        probe.StartInfo.UseShellExecute = False
        probe.StartInfo.RedirectStandardError = True

        Dim pipeReader As IO.StreamReader
        probe.Start()

        pipeReader = probe.StandardError
        Dim output As String = pipeReader.ReadToEnd()
        probe.WaitForExit()
        Return output.Contains(i.aug(-352540028))
        End Using

    End Function
End Class

Public NotInheritable Class JsonStreamProvider : Inherits StreamProvider

#Region " Inherited "

    Public Overrides Function ToString() As String
        Return i.aug(-352553103)
    End Function

    Public Overrides Function HandlesThisDomain(domain As String) As Boolean
        Return domain.EndsWith(i.aug(-352517195))
    End Function

    Public Overrides Function GetURL(pageUri As Uri) As List(Of StreamProviderSelector.FoundFileCommandLine)

        Dim html As String = Functions.cgs(pageUri.ToString, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)

        If String.IsNullOrEmpty(html) Then
            Return Nothing
        End If

        Dim lastMatch As Match = Regex.Matches(html, i.aug(-352517208), RegexOptions.IgnoreCase Or RegexOptions.Singleline) _
                                                                        .Cast(Of Match).LastOrDefault()
        If lastMatch Is Nothing Then
            Return Nothing
        End If
        Dim json As JObject = DirectCast(JsonConvert.DeserializeObject(lastMatch.Groups(1).Value.Trim.TrimEnd(";"c)), JObject)

        Dim filename As String = json.Item(i.aug(-352517127)).Item(i.aug(-352542665)).Item(i.aug(-352572656))
        Dim url As String = json.Item(i.aug(-352517127)).Item(i.aug(-352542665)).Item(i.aug(-352517142)).Item(i.aug(-352517154)).Item(0).Item(i.aug(-352572927))

        If String.IsNullOrEmpty(url) Then
            Return Nothing
        End If

        Return New List(Of StreamProviderSelector.FoundFileCommandLine)({
        New StreamProviderSelector.FoundFileCommandLine(url,
                                                        filename,
                                                        Path.GetExtension(url).TrimStart("."c),
                                                        New ProcessStartInfo(AppConfig.DownloaderPath, i.aug(-352566937) & url & i.aug(-352505718) & ProxySettings.GetProxyDescription()),
                                                        Nothing,
                                                        Nothing,
                                                        Nothing)})
    End Function

#End Region

End Class
