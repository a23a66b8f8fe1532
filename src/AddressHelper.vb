Imports System.Globalization
Imports System.Net

''' <summary>
''' Addresses the program may pin for some hosts, kept in AppConfig.ResolvedAddresses.
''' </summary>
Public NotInheritable Class AddressHelper

    Private Sub New()
    End Sub

    ''' <summary>
    ''' The address pinned for key, or Nothing to resolve the host normally.
    ''' </summary>
    Public Shared Function ResolveAddress(key As String) As IPAddress
        Dim address As IPAddress = Nothing
        If key IsNot Nothing Then AppConfig.ResolvedAddresses.TryGetValue(key, address)
        Return address
    End Function

    ''' <summary>
    ''' True when the computer is set to the channels' region (France).
    ''' </summary>
    Public Shared Function DetectRegion() As Boolean
        Return String.Equals(RegionInfo.CurrentRegion.TwoLetterISORegionName, "FR", StringComparison.OrdinalIgnoreCase)
    End Function

End Class
