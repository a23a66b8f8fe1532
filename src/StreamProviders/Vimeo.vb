' Lists Vimeo files for a page. GetURL pulls an id from the page text with a regular expression
' and formats it into a second URL. It reads the response to that URL as JSON and turns each file
' entry into one labelled command line. Entries are ordered by an integer field, highest first,
' and each file URL must pass ToCommandLineUrl.
Imports System.Text.RegularExpressions
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Namespace StreamProviders
    Public NotInheritable Class Vimeo
        Inherits StreamProvider

        Public Overrides Function ToString() As String
            Return "Vimeo"
        End Function

        Public Overrides Function HandlesThisDomain(domain As String) As Boolean
            Return domain.EndsWith(TextResources.aug(-352463184))
        End Function

        Public Overrides Function GetURL(URL As Uri) As List(Of StreamProviderSelector.FoundFileCommandLine)
            Dim L As New List(Of StreamProviderSelector.FoundFileCommandLine)
            Dim pageUrl = URL.ToString()
            Dim Source = Functions.cgs(pageUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
            If String.IsNullOrEmpty(Source) Then Return Nothing
            Dim m = Regex.Match(Source, TextResources.aug(-352463200), RegexOptions.IgnoreCase)
            Dim id = m.Groups(1).Value
            Dim RealURL As String
            ' Any exception here, such as a missing key or a failed cast, ends processing and
            ' returns the entries added so far, possibly none, whereas an empty page returns
            ' Nothing.
            Try
                RealURL = String.Format(TextResources.aug(-352463119), id)
                Dim j = CType(JsonConvert.DeserializeObject(Functions.cgs(RealURL, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)), JObject)
                Dim title As String = CType(j(TextResources.aug(-352583465))(TextResources.aug(-352572656)), String)
                ' The same integer field drives this order and the kbit figure in each label, so
                ' the first entry has the largest value.
                Dim files = j(TextResources.aug(-352463161))(TextResources.aug(-352542685))(TextResources.aug(-352464591)).OrderByDescending(Function(k As JProperty) k.Value.Value(Of Integer)(TextResources.aug(-352497330)))
                For Each file As JProperty In files
                    Dim value As JToken = file.Value
                    Dim fileUrl As String = CType(value(TextResources.aug(-352530430)), String)
                    Dim urlArgument = ToCommandLineUrl(fileUrl)
                    ' A file whose URL fails the check is skipped, and the remaining files are
                    ' still listed.
                    If urlArgument Is Nothing Then Continue For
                    Dim res As String = value(TextResources.aug(-352505683)).ToString() + TextResources.aug(-352568788) + value(TextResources.aug(-352505703)).ToString()
                    Dim bit As Integer = CType(value(TextResources.aug(-352497330)), Integer)
                    ' With a value of 2500 the label reads the title, a dash, the resolution text
                    ' and then (2500kbit).
                    L.Add(New StreamProviderSelector.FoundFileCommandLine(fileUrl, String.Format("{0} - {1} ({2}kbit)", title, res, bit), "Legacy", New ProcessStartInfo(AppConfig.StoreFolderPath3, TextResources.aug(-352566937) + urlArgument + TextResources.aug(-352505718) + ProxySettings.GetProxyDescription()), Nothing, Nothing, Nothing))
                Next
            Catch ex As Exception
            End Try
            Return L
        End Function

        Private Shared Function ToCommandLineUrl(value As String) As String
            Dim parsed As Uri = Nothing
            ' Input that is not an absolute URI after trimming gives Nothing.
            If value Is Nothing OrElse Not Uri.TryCreate(value.Trim(), UriKind.Absolute, parsed) Then Return Nothing
            Dim text = parsed.AbsoluteUri
            If text.IndexOf(""""c) >= 0 OrElse text.Any(Function(c) Char.IsWhiteSpace(c) OrElse Char.IsControl(c)) Then Return Nothing
            Return text
        End Function
    End Class
End Namespace
