' Stand-in for the program's hidden string table: the table itself is not part of this source.
' Every lookup answers the id it was given, as invariant decimal text, so hidden texts show their
' ids, and a hidden address or pattern is no address or pattern. TextResources is this module
' under another name (a project import in the .vbproj).
Namespace Global

    Friend Module StringTable

        Public Function aug(id As Integer) As String
            Return id.ToString(Globalization.CultureInfo.InvariantCulture)
        End Function

        Public Function GetString(id As Integer) As String
            Return aug(id)
        End Function

        Public Function GetText(id As Integer) As String
            Return aug(id)
        End Function

    End Module

End Namespace
