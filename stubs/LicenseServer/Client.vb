' Stand-in for the licence server that AlviRio asks (activation, deactivation, purchased trials and
' network licences), which can't be had here. It reaches no network and always refuses: its answer
' is a refusal, never the code that AlviRio accepts.
Namespace LicenseServer
Public NotInheritable Class Client
    ''' <summary>
    ''' Asks the server at address (host or host:port, as AlviRio keeps it) and returns its answer.
    ''' </summary>
    Public Shared Function Ask(ByVal address As String, ByVal request As String) As String
        If String.IsNullOrEmpty(address) Then Return "No licence server is set."
        Return "The licence server " & address & " refused the request."
    End Function
End Class
End Namespace
