' Stand-in for the WorldDomination IP-to-country library, which can't be had here: its address
' database is not available, so every address's country is reported as not known (Nothing).
Imports System.Net
Imports System.Runtime.CompilerServices

Namespace WorldDomination.Net
    Public Module IPAddressExtensions
        <Extension()>
        Public Function Country(ip As IPAddress) As String
            Return Nothing
        End Function

        <Extension()>
        Public Function Iso3166TwoLetterCode(ip As IPAddress) As String
            Return Nothing
        End Function
    End Module
End Namespace
