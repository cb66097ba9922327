' Stand-in for the add-in's licence server. It answers that it is online and refuses every
' registration and every detach; no key or code passes it.
Public Class Server
    ''' <summary>Whether the server answers.</summary>
    Public Shared Function IsOnline() As Boolean
        Return True
    End Function

    ''' <summary>Asks to register a licence for this e-mail and code: always refused.</summary>
    Public Shared Function Register(email As String, code As String) As Boolean
        Return False
    End Function

    ''' <summary>Asks to detach the licence of this e-mail and code: always refused.</summary>
    Public Shared Function Detach(email As String, code As String) As Boolean
        Return False
    End Function
End Class
