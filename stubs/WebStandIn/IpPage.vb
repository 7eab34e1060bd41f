' Stand-in for the IP page at https://ip.example/ip/ that PcReader's GetExternalIPInfo reads: a page
' with the caller's address right after "lblIP".
Public Module IpPage
    Public Function Answer(pathOnly As String, callerAddress As String) As String
        If Not pathOnly.StartsWith("/ip") Then Return Nothing
        Return "<html><body>Your IP address: <span id=""lblIP"">" & callerAddress & "</span></body></html>"
    End Function
End Module
