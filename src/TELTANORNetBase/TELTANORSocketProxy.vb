Namespace Global.LorroZo.TELTANORNetBase

    ''' <summary>
    ''' The names of the suite's socket requests that GlobalServerCalls is written against; nothing
    ''' in this program sends such a request.
    ''' </summary>
    Public Class TELTANORSocketProxy

        Public Enum ServerRequestStatus
            Completed
            TimedOut
        End Enum

        ''' <summary>
        ''' The header of a socket message: its command and option codes.
        ''' </summary>
        Public Structure MessageHeaderNET
            Public strCmd As String
            Public strOption As String
        End Structure

    End Class

End Namespace
