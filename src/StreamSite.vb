''' <summary>
''' Describes a known site by a display name and a list of alias suffixes that are matched against
''' lowercased text. There are five shared instances, including a catch-all UnknownSite that has no
''' aliases. Resolve tries the four known sites in a fixed order and returns the first whose
''' TrimAlias accepts the given text, falling back to UnknownSite.
''' </summary>
Public NotInheritable Class StreamSite
    Private initialized As Boolean
    Private primaryAlias As String
    Private siteName As String
    Private alternateName As String
    Private aliases As List(Of String)

    Public Shared ReadOnly PrimarySite As New StreamSite(StringTable.aug(-352514699), StringTable.aug(-352514715), StringTable.aug(-352514751), New String() {StringTable.aug(-352514627)})
    Public Shared ReadOnly QuaternarySite As New StreamSite(StringTable.aug(-352514643), StringTable.aug(-352514658), StringTable.aug(-352514566), New String() {StringTable.aug(-352514602)})
    Public Shared ReadOnly TertiarySite As New StreamSite(StringTable.aug(-352514620), StringTable.aug(-352515017), StringTable.aug(-352515053), New String() {StringTable.aug(-352515057)})
    Public Shared ReadOnly SecondarySite As New StreamSite(StringTable.aug(-352514975), StringTable.aug(-352514990), StringTable.aug(-352514994), New String() {StringTable.aug(-352514902), StringTable.aug(-352514920), StringTable.aug(-352514829), StringTable.aug(-352514848), StringTable.aug(-352514860)})
    Public Shared ReadOnly UnknownSite As New StreamSite(StringTable.aug(-352514875), Nothing, Nothing, Nothing)

    ''' <summary>
    ''' Aliases are collected in the order main alias, alternate name, then the extras, skipping
    ''' Nothing; that order decides which alias TrimAlias tries first.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal mainAlias As String, ByVal otherName As String, ByVal extraAliases As String())
        If Not initialized Then
            aliases = New List(Of String)
            siteName = name
            primaryAlias = mainAlias
            alternateName = otherName
            If mainAlias IsNot Nothing Then
                aliases.Add(mainAlias)
            End If
            If otherName IsNot Nothing Then
                aliases.Add(otherName)
            End If
            If extraAliases IsNot Nothing AndAlso extraAliases.Count() > 0 Then
                aliases.AddRange(extraAliases)
            End If
        End If
    End Sub

    Public Function GetName() As String
        Return siteName
    End Function

    Public Function GetAlternateName() As String
        Return alternateName
    End Function

    Public Function TrimAlias(ByVal value As String) As String
        For Each siteAlias As String In aliases
            Dim position As Integer = -1
            ' Matching uses the lowercased value, so an alias containing uppercase letters never
            ' matches; the prefix returned below is cut from the original value and keeps its
            ' case.
            Dim found As Integer = value.ToLower.LastIndexOf(siteAlias)
            position = value.ToLower.LastIndexOf(siteAlias)
            ' The alias must end the value exactly and must either be the whole value or follow
            ' the separator table string. For example, a 3-character alias in a 7-character value
            ' must start at index 4, with the separator at index 3.
            If found <> -1 AndAlso position + siteAlias.Length = value.Length Then
                If position = 0 OrElse CStr(value(position - 1)) = StringTable.aug(-352567290) Then
                    ' The method returns at the first alias that fits, even when the result is
                    ' Nothing, so later aliases are not tried. A value equal to the alias, or one
                    ' lacking the second marker string, gives Nothing; otherwise the text before
                    ' the alias is returned, which in the 7-character case is the first four
                    ' characters, separator included.
                    Return If(position > 0 AndAlso value.ToLower.LastIndexOf(StringTable.aug(-352514249)) <> -1, value.Substring(0, position), Nothing)
                End If
            End If
        Next
        Return Nothing
    End Function

    Public Overrides Function ToString() As String
        Return siteName
    End Function

    Public Shared Function Resolve(ByVal value As String) As StreamSite
        ' Sites are tried in the order primary, secondary, tertiary, quaternary, not in
        ' declaration order. A site matches only when TrimAlias returns a prefix, so a value
        ' consisting of an alias alone falls through to UnknownSite.
        For Each site As StreamSite In New StreamSite() {PrimarySite, SecondarySite, TertiarySite, QuaternarySite}
            If site.TrimAlias(value) IsNot Nothing Then
                Return site
            End If
        Next
        Return UnknownSite
    End Function

End Class
