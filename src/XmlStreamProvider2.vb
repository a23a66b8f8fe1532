Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Stream provider that reads an id from a page, fetches an XML listing built from it, and returns
''' one download entry per listed node.
''' </summary>
Public NotInheritable Class XmlStreamProvider2
    Inherits Captvty.StreamProvider

    Public Overrides Function ToString() As String
        Return StringTable.GetString(-352458910)
    End Function

    Public Overrides Function HandlesThisDomain(e As String) As Boolean
        Return e.EndsWith(StringTable.GetString(-352458928))
    End Function

    Public Overrides Function GetURL(e As Uri) As List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        Dim result As New List(Of Captvty.StreamProviderSelector.FoundFileCommandLine)
        Dim page As String
        page = Captvty.Functions.DownloadString(e.ToString(), Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
        ' Empty downloads return Nothing, as do pages lacking the marker string.
        If String.IsNullOrEmpty(page) Then
            Return Nothing
        ElseIf Not page.Contains(StringTable.GetString(-352458938)) Then
            Return Nothing
        Else
            Try
                ' If the pattern doesn't match, group 1 is empty and the XML URL is still built,
                ' with an empty id.
                Dim id As String = Regex.Match(page, StringTable.GetString(-352458847), RegexOptions.IgnoreCase Or RegexOptions.Singleline).Groups(1).Value
                Dim xmlUrl As String = StringTable.GetString(-352458773) & id & StringTable.GetString(-352459242)
                page = Captvty.Functions.DownloadString(xmlUrl, Nothing, Nothing, Nothing, Nothing, Nothing, True, Nothing, Nothing, Nothing, False, 0, False, False, Nothing, Nothing)
                ' DTDs are parsed, but with no resolver no external entity or DTD file is fetched.
                Dim settings As New XmlReaderSettings() With {.DtdProcessing = DtdProcessing.Parse, .XmlResolver = Nothing}
                ' A failed second download or malformed XML throws and is caught below, returning
                ' Nothing rather than an empty list.
                Dim doc As New XPathDocument(XmlReader.Create(New MemoryStream(Encoding.UTF8.GetBytes(page)), settings))
                Dim nodes As XPathNodeIterator = doc.CreateNavigator().Select(StringTable.GetString(-352459142))
                While nodes.MoveNext()
                    Try
                        ' Each node needs all three child values. A missing one gives Nothing, its
                        ' Value access throws, and the inner Catch skips only that node.
                        result.Add(New Captvty.StreamProviderSelector.FoundFileCommandLine(nodes.Current.SelectSingleNode(StringTable.GetString(-352459158)).Value, nodes.Current.SelectSingleNode(StringTable.GetString(-352459176)).Value, StringTable.GetString(-352573615), New ProcessStartInfo(AppConfig.StoreFolderPath2, StringTable.GetString(-352454736) & nodes.Current.SelectSingleNode(StringTable.GetString(-352459188)).Value.Replace("""", "") & StringTable.GetString(-352566937)), Nothing, Nothing, Nothing))
                    Catch
                    End Try
                End While
                ' An empty list means the XML loaded but no node was usable.
                Return result
            Catch
                Return Nothing
            End Try
        End If
    End Function
End Class
