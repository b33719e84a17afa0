' Stand-in for the licence server that checks a registration key. No such server is reached from
' this build, so every key is refused and the program stays the demonstration version.

''' <summary>The licence server, as Help > Register... asks it.</summary>
Friend Module LicenceServer
    ''' <summary>Asks the server to accept a registration key; the stand-in refuses every key.</summary>
    Friend Function Register(ByVal key As String) As Boolean
        Return False
    End Function
End Module
