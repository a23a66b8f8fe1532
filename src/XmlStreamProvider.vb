Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.XPath
Imports i = StringTable

Public NotInheritable Class XmlStreamProvider : Inherits StreamProvider

#Region " Inherited "

    Public Overrides Function ToString() As String
        Return i.aug(-352456121)
    End Function

    Public Overrides Function HandlesThisDomain(domain As String) As Boolean
        Return Regex.IsMatch(domain, i.aug(-352456016))
    End Function

    Public Overrides Function GetURL(pageUri As Uri) As List(Of StreamProviderSelector.FoundFileCommandLine)
        Dim url As String = pageUri.ToString
        Dim html As String = Functions.cgs(url, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)

        If String.IsNullOrEmpty(html) Then
            Return Nothing
        End If

        Dim key As String = Regex.Match(html, i.aug(-352511678)).Groups(1).Value
        Dim id As String = Regex.Match(html, i.aug(-352456026)).Groups(1).Value

        If String.IsNullOrEmpty(key) Or String.IsNullOrEmpty(id) Then
            Return Nothing
        End If

        Dim navi As XPathNavigator
        Try

            Using xmlReader As XmlReader = XmlReader.Create(String.Format(i.aug(-352456038), key, id), New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore})
                navi = New XPathDocument(xmlReader).CreateNavigator()
            End Using
            Dim urlPartOne = navi.SelectSingleNode(i.aug(-352457423)).Value
            Dim urlPartTwo As String = Nothing
            Try
                urlPartTwo = navi.SelectSingleNode(i.aug(-352457432)).Value
            Catch ex As Exception
                Try
                    urlPartTwo = navi.SelectSingleNode(i.aug(-352457451)).Value
                Catch ex2 As Exception

                End Try
            End Try
            If String.IsNullOrEmpty(urlPartTwo) Then urlPartTwo = key

            Dim tokenType = navi.SelectSingleNode(i.aug(-352457466)).Value
            Dim token As String = Nothing
            Try
                token = navi.SelectSingleNode(i.aug(-352457351) + tokenType + i.aug(-352568047)).Value
            Catch ex As Exception

            End Try

            If String.IsNullOrEmpty(token) Then token = tokenType
            Dim downloadUrl = String.Format(i.aug(-352457401), urlPartOne, id, token)

            Dim foundFile As New StreamProviderSelector.FoundFileCommandLine(downloadUrl,
                                                                             urlPartTwo,
                                                                             i.aug(-352573601),
                                                                             New ProcessStartInfo(AppConfig.DownloaderPath, i.aug(-352566937) & downloadUrl & i.aug(-352505718) & ProxySettings.GetProxyDescription()),
                                                                             Nothing,
                                                                             Nothing,
                                                                             Nothing)
            foundFile.SetSelected(True)
            Return New List(Of StreamProviderSelector.FoundFileCommandLine)({foundFile})

        Catch
            Return Nothing
        End Try
    End Function

#End Region

End Class
